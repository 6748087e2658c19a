''' <summary>
''' Compares a dotted version with the one served as the whole body of a web page.
''' </summary>
Public Class clsCheckForUpdate
    Private mstrCurrentVersion As String
	Private mstrURL As String
	Private mstrLatestVersion As String
	
	'Default constructor
    Public Sub New()
		
	End Sub
	
	Public Sub New (ByVal URL As String, ByVal Version As String)
		mstrURL=URL
		mstrCurrentVersion=Version
	End Sub	

    Public WriteOnly Property CurrentVersion() As String
        Set(ByVal Value As String)
            mstrCurrentVersion = Value
        End Set
    End Property

    Public WriteOnly Property URL() As String
        Set(ByVal Value As String)
            mstrURL = Value
        End Set
    End Property
	
	Public Function UpdateAvailable() As Boolean
		' Dots are stripped and the rest must be numeric, so "1.2.3" passes and "1.2b" is
		' rejected.
		If mstrCurrentVersion Is Nothing OrElse mstrCurrentVersion.Length = 0 OrElse IsNumeric(mstrCurrentVersion.Replace(".", "")) = False Then
			'Invalid version
			Throw New System.Exception("Current version not set")			
		Else
			If mstrURL Is Nothing OrElse mstrURL.Length = 0 Then
				'Invalid URL
				Throw New System.Exception("URL not set")
			Else
				' Any connection or read error becomes this one generic exception, and its detail
				' is lost.
				Try
					mstrLatestVersion = GetLatestVersion()
				Catch
					Throw New System.Exception("Unable to connect to webpage")
				End Try

				If mstrLatestVersion Is Nothing OrElse mstrLatestVersion.Length = 0 OrElse IsNumeric(mstrLatestVersion.Replace(".", "")) = False Then
					'Unable to retrieve latest version from homepage
					Throw New System.Exception("Unable to retrieve version number from webpage")
				Else
					Return NewerVersion()
				End If
			End If
        End If
    End Function

	Private Function GetLatestVersion() As String
        Dim lobjRequest As System.Net.WebRequest
		Dim lobjResponse As System.Net.WebResponse
		Dim lobjStreamReader As System.IO.StreamReader
        Dim lstrPage As String
		
		lobjRequest = System.Net.WebRequest.Create(mstrURL)
    		lobjResponse = lobjRequest.GetResponse()
		' Closing the response, on a failed read too, closes its stream.
		Try
     			lobjStreamReader = New IO.StreamReader(lobjResponse.GetResponseStream())

    			lstrPage = lobjStreamReader.ReadToEnd()
			' The entire trimmed page is taken as the version, so the page must hold only the number.
			lstrPage = lstrPage.Trim
         
     			lobjStreamReader.Close()
     			lobjStreamReader = Nothing
		Finally
    			lobjResponse.Close()
		End Try
    		lobjResponse = Nothing
		
		lobjRequest = Nothing
		
		Return lstrPage
	End Function 
	
	''' <summary>
	''' Compares parts from the left and stops at the first difference, e.g. 1.4 against 1.10 gives
	''' True since 10 &gt; 4. A missing part counts as 0, so 1.2 and 1.2.0 are the same version.
	''' If all parts match, the result stays False.
	''' </summary>
	Private Function NewerVersion() As Boolean
        Dim lintLoop As Integer
        Dim astrCurrent(), astrLatest() As String

        Dim blnResult As Boolean
		
		' Only identical strings return early. "1.02" against "1.2" goes through the loop.
		If mstrCurrentVersion = mstrLatestVersion Then
			'Versions are identical
			Return False
		End If
		
		astrCurrent = mstrCurrentVersion.Split("."c)
		astrLatest = mstrLatestVersion.Split("."c)
		lintLoop = Math.Max(UBound(astrCurrent), UBound(astrLatest))
		ReDim Preserve astrCurrent(lintLoop)
		ReDim Preserve astrLatest(lintLoop)
		
		blnResult = False
		
		For lintLoop = 0 To UBound(astrCurrent)
			If Convert.ToInt32(astrLatest(lintLoop)) < Convert.ToInt32(astrCurrent(lintLoop)) Then
				blnResult = False
				Exit For
			ElseIf Convert.ToInt32(astrLatest(lintLoop)) <> Convert.ToInt32(astrCurrent(lintLoop)) Then
				blnResult = True
				'Found one section where one is bigger/smaller than
				'the other, so we don't need to check any more text
				Exit For
			End If
		Next
		
		Return blnResult	
	End Function
	
	''' <summary>
	''' Empty until UpdateAvailable has fetched it.
	''' </summary>
	Public ReadOnly Property LatestVersion() As String
		Get
			Return 	mstrLatestVersion
		End Get
	End Property
End Class
