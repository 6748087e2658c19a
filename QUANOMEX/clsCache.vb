''' <summary>
''' Keeps a cache folder of .uxx files and its Cache.ini index in step: GetCache lists the cached
''' files as XML, InstallFromCache copies chosen ones into place, and DeleteFromCache removes
''' others. Cache.ini lines map a key to a real filename as key=filename or key-1=filename, and a
''' .uxx name is its key, possibly followed by a dash and a suffix. GetFilenameFromCache resolves
''' names through that index, while DeleteFromCacheIni and ResyncCacheIni rewrite it through
''' Cache.tmp. Every folder argument is joined to "Cache\" with no separator added, so it must
''' already end with one.
''' </summary>
Public Class clsCache
	
	''' <summary>
	''' Builds the listing in memory; when Cache.ini is missing the result is an empty cache
	''' element, not an error.
	''' </summary>
	Public Function GetCache(ByVal pstrFolder As String) As String
		Dim lobjMS As System.IO.MemoryStream
        Dim lobjXml As Xml.XmlTextWriter
        Dim lobjUT2003 As clsUT2003
		
		Dim lstrFiles() As String
		Dim lstrFile As String
        Dim lstrCacheName As String
        Dim lstrFilename As String
        Dim lstrType As String

        lobjMS = New System.IO.MemoryStream
        lobjXml = New Xml.XmlTextWriter(lobjMS, System.Text.Encoding.ASCII)
        lobjXml.Formatting = Xml.Formatting.Indented
        lobjXml.Indentation = 4
        lobjXml.WriteStartDocument()
        lobjXml.WriteStartElement("cache")

		If System.IO.File.Exists(pstrFolder & "Cache\Cache.ini")=True Then
			' Every file in the folder is listed, but only .uxx files, matched case-insensitively,
			' are used below.
			lstrFiles=System.IO.Directory.GetFiles(pstrFolder & "Cache")
			lobjUT2003=New clsUT2003
			
			For Each lstrFile In lstrFiles
                              If LCase(System.IO.Path.GetExtension(lstrFile)) = ".uxx" Then
                                     lstrFilename = ""

                                     lstrCacheName = System.IO.Path.GetFileNameWithoutExtension(lstrFile)

                                     ' The lookup key is the name up to the first dash, e.g.
                                     ' ABC-1.uxx looks up key ABC, while the cachename attribute
                                     ' keeps ABC-1.
                                     If InStr(lstrCacheName, "-") > 0 Then
                                            lstrFilename = GetFilenameFromCache(Left(lstrCacheName, (InStr(lstrCacheName, "-") - 1)), pstrFolder)
                                     Else
                                            lstrFilename = GetFilenameFromCache(lstrCacheName, pstrFolder)
                                     End If

                                     lstrType = lobjUT2003.FileType(lstrFilename)

                                     ' A .uxx with no Cache.ini entry resolves to an empty name
                                     ' and is left out of the listing.
                                     If lstrFilename.Length > 0 Then
                                            lobjXml.WriteStartElement("file")
                                            lobjXml.WriteAttributeString("name", lstrFilename)
                                            lobjXml.WriteAttributeString("type", lstrType)
                                            lobjXml.WriteAttributeString("cachename", lstrCacheName)
                                            lobjXml.WriteEndElement()
                                     End If
                              End If
			Next
	
			lobjUT2003=Nothing
		End If		
        lobjXml.WriteEndElement()
        lobjXml.WriteEndDocument()
        ' Flushing pushes the writer's buffered output into the stream before the stream is read
        ' back.
        lobjXml.Flush()
        lobjXml = Nothing

        GetCache = MemoryStreamToString(lobjMS)
        lobjMS.Close()
        lobjMS = Nothing
	End Function
	
	''' <summary>
	''' Reads a cache element whose path attribute is the base folder and whose install children
	''' name cache files in their file attribute; returns True once any file was installed, and
	''' False if none were or there were no install elements.
	''' </summary>
	Public Function InstallFromCache(ByVal pstrXML As String) As Boolean
        Dim lstrPath As String
        Dim lobjNodes As Xml.XmlNodeList
		Dim lstrCacheName,lstrFilename, lstrDestination As String
		Dim lstrInstallPath As String
		Dim lobjUT2003 As clsUT2003
		Dim ldatNow As DateTime
        Dim lobjNode As Xml.XmlNode
        Dim lobjXML As Xml.XmlDocument
		Dim lobjExtract As clsExtract
		
		lobjXML=New Xml.XmlDocument
		lobjXML.LoadXml(pstrXML)
		' A missing root cache element or path attribute ends in an exception here.
		lstrPath=lobjXML.SelectSingleNode("/cache").Attributes("path").Value
		
		lobjNodes=lobjXML.SelectNodes("//cache/install")
		
		' Taken once, so every file installed in this call is logged with the same time.
		ldatNow=Now()
		
		If lobjNodes.Count>0 Then
			lobjUT2003=New clsUT2003
			
			For Each lobjNode In lobjNodes
                              lstrCacheName = lobjNode.Attributes("file").Value
                              ' lstrDestination is the cached .uxx, which is the source of the
                              ' copy below.
                              lstrDestination = lstrPath & "Cache\" & lstrCacheName & ".uxx"

                              ' The name must be resolved before DeleteFromCacheIni below removes
                              ' its Cache.ini line, or the lookup would find nothing.
                              If InStr(lstrCacheName, "-") > 0 Then
                                     lstrFilename = GetFilenameFromCache(Left(lstrCacheName, (InStr(lstrCacheName, "-") - 1)), lstrPath)
                              Else
                                     lstrFilename = GetFilenameFromCache(lstrCacheName, lstrPath)
                              End If

                              If System.IO.File.Exists(lstrDestination) = True Then
                                     ' The target folder comes from the real filename's extension,
                                     ' e.g. path C:\Game\ and Map.ut2 give C:\Game\Maps\Map.ut2;
                                     ' an extension FileDir does not list gives an empty folder
                                     ' part.
                                     lstrInstallPath = lstrPath & lobjUT2003.FileDir(lstrFilename) & "\" & lstrFilename

                                     ' Copy overwrites an installed file of the same name, and the
                                     ' cached copy is deleted only after the copy returns.
                                     System.IO.File.Copy(lstrDestination, lstrInstallPath, True)
                                     System.IO.File.Delete(lstrDestination)

                                     ' Cache.ini keys hold no dash suffix.
                                     DeleteFromCacheIni(Split(lstrCacheName, "-")(0), lstrPath)

                                     lobjExtract = New clsExtract
                                     ' The log entry is labelled with the shared timestamp and
                                     ' names the installed path.
                                     lobjExtract.LogFile("Cache - " & Format(ldatNow, "dd MMM yyyy HH:mm:ss"), lstrInstallPath)
                                     lobjExtract = Nothing

                                     InstallFromCache = True
                              Else
                                     ' A missing cache file is reported and skipped, and the loop
                                     ' goes on with the next element.
                                     MsgBox("Unable to locate cache file for " & lstrFilename, MsgBoxStyle.Exclamation)
                              End If
                       Next
			
			lobjUT2003=Nothing
		End If
		
		lobjNodes=Nothing		
		lobjXML=Nothing
	End Function
	
	''' <summary>
	''' Takes the same path attribute but reads delete children; returns True when there was at
	''' least one, whether or not any .uxx file was found.
	''' </summary>
	Public Function DeleteFromCache(ByVal pstrXML As String) As Boolean
		Dim lstrPath As String
		Dim lstrFilename,lstrCacheName As String
		Dim lobjUT2003 As clsUT2003
		Dim lobjNodes As Xml.XmlNodeList
		Dim lobjNode As Xml.XmlNode		
		Dim lobjXML As Xml.XmlDocument
		
		lobjXML=New Xml.XmlDocument
		lobjXML.LoadXml(pstrXML)
		lstrPath=lobjXML.SelectSingleNode("/cache").Attributes("path").Value
		
		lobjNodes=lobjXML.SelectNodes("//cache/delete")
		If lobjNodes.Count>0 Then
			lobjUT2003=New clsUT2003
			
			For Each lobjNode In lobjNodes
                              lstrFilename = lobjNode.Attributes("file").Value
                              ' lstrCacheName here is the full path of the .uxx to remove.
                              lstrCacheName = lstrPath & "Cache\" & lstrFilename & ".uxx"

                              If System.IO.File.Exists(lstrCacheName) = True Then
                                     System.IO.File.Delete(lstrCacheName)
                              End If

                              ' The Cache.ini entry is dropped even when the .uxx was already
                              ' gone, using the key before the first dash, e.g. ABC-1 becomes ABC,
                              ' so lines keyed ABC and ABC-1 are removed.
                              If InStr(lstrFilename, "-") > 0 Then
                                     lstrFilename = Left(lstrFilename, (InStr(lstrFilename, "-") - 1))
                              End If
                              DeleteFromCacheIni(lstrFilename, lstrPath)

                              DeleteFromCache = True
                       Next
			
			lobjUT2003=Nothing
		End If
		
		lobjNodes=Nothing		
		lobjXML=Nothing
	End Function
	
	''' <summary>
	''' Returns the filename of the first Cache.ini line whose key is pstrCache or pstrCache
	''' followed by -1, or an empty string when none matches; when Cache.ini is missing no Return
	''' runs, so the result is Nothing.
	''' </summary>
	Private Function GetFilenameFromCache(ByVal pstrCache As String, ByVal pstrFolder As String) As String
		Dim lobjFile As System.IO.TextReader
		Dim lstrResult As String = ""
		Dim lstrLine As String
		
		If System.IO.File.Exists(pstrFolder & "Cache\Cache.ini")=True Then
			lobjFile=System.IO.File.OpenText(pstrFolder & "Cache\Cache.ini")
			lstrLine=lobjFile.ReadLine()
			' Stops at end of file or at the first match, so an earlier line wins over later
			' duplicates.
			Do While (lstrLine Is Nothing = False) And (lstrResult.Length = 0)
				If InStr(lstrLine, "=") > 0 Then
					If Left(lstrLine, InStr(lstrLine, "=") - 1) = pstrCache Then
						' Skips the key and the equals sign, e.g. ABC=Map.ut2 with key ABC keeps
						' the last 11 - 3 - 1 = 7 characters, Map.ut2.
						lstrResult = Right(lstrLine, lstrLine.Length - pstrCache.Length - 1)
					ElseIf InStr(Left(lstrLine, InStr(lstrLine, "=") - 1), "-1") > 0 Then
                                            If Left(lstrLine, InStr(lstrLine, "-1") - 1) = pstrCache Then
                                                   ' Also skips the two characters of -1, e.g.
                                                   ' ABC-1=Map.ut2 keeps 13 - 3 - 3 = 7 characters,
                                                   ' Map.ut2.
                                                   lstrResult = Right(lstrLine, lstrLine.Length - pstrCache.Length - 3)
                                            End If
                                     End If
				End If
				lstrLine=lobjFile.ReadLine()
			Loop			
            lobjFile.Close()
			
			lobjFile=Nothing
			
			Return lstrResult
		End If		
	End Function
	
	''' <summary>
	''' Rewrites Cache.ini through Cache.tmp, dropping only lines whose key is pstrCache or
	''' pstrCache followed by "-1", as GetFilenameFromCache reads them. Lines without "=" are kept.
	''' Returns True when Cache.ini existed.
	''' </summary>
	Private Function DeleteFromCacheIni(ByVal pstrCache As String, ByVal pstrFolder As String) As Boolean
        Dim lobjNewFile As System.IO.TextWriter
		Dim lobjOldFile As System.IO.TextReader
		Dim lstrLine As String
		
		' Returns False, the default, when Cache.ini is missing, without touching anything.
		If System.IO.File.Exists(pstrFolder & "Cache\Cache.ini")=True Then
			lobjOldFile=System.IO.File.OpenText(pstrFolder & "Cache\Cache.ini")
			
			' A leftover Cache.tmp from an earlier run is removed so the new copy starts empty.
			If System.IO.File.Exists(pstrFolder & "Cache\Cache.tmp")=True Then
                              System.IO.File.Delete(pstrFolder & "Cache\Cache.tmp")
			End If
			
			lobjNewFile=System.IO.File.CreateText(pstrFolder & "Cache\Cache.tmp")

			lstrLine=lobjOldFile.ReadLine()
			Do While lstrLine Is Nothing = False
				' Only the text before the first equals sign is compared, so a line whose filename
				' merely contains the key is kept.
				If InStr(lstrLine, "=") > 0 Then
                                     If Left(lstrLine, InStr(lstrLine, "=") - 1) = pstrCache Or Left(lstrLine, InStr(lstrLine, "=") - 1) = pstrCache & "-1" Then
                                            'Don't write line to file
                                     Else
                                            lobjNewFile.WriteLine(lstrLine)
                                     End If
                              Else
                                     lobjNewFile.WriteLine(lstrLine)
				End If
				lstrLine=lobjOldFile.ReadLine()
			Loop
			
			' Both files are closed before the swap, since Cache.ini can't be deleted while it is
			' still open for reading.
			lobjNewFile.Close()
			lobjNewFile=Nothing
			
            lobjOldFile.Close()
            lobjOldFile = Nothing

            ' The old index is deleted, the new one copied into its place, then the temporary file
            ' removed; a failure in any step only shows a message, and the function still returns
            ' True.
            Try
                System.IO.File.Delete(pstrFolder & "Cache\Cache.ini")
                System.IO.File.Copy(pstrFolder & "Cache\Cache.tmp", pstrFolder & "Cache\Cache.ini")
                System.IO.File.Delete(pstrFolder & "Cache\Cache.tmp")
            Catch objException As Exception
                MsgBox("An error occured replacing Cache.ini with Cache.tmp")
            Finally
            End Try

            DeleteFromCacheIni = True
        End If
    End Function


    ''' <summary>
    ''' Drops Cache.ini entries whose key has no .uxx file of the same name in the cache folder, a
    ''' key ending in "-1" naming the .uxx without it, as GetFilenameFromCache reads it. Lines
    ''' without "=" are kept.
    ''' </summary>
    Public Function ResyncCacheIni(ByVal pstrFolder As String) As Boolean
        Dim objNewFile As System.IO.TextWriter
        Dim objOldFile As System.IO.TextReader
        Dim strLine As String
        Dim strKey As String

        ' Returns False, the default, when there is no Cache.ini to check.
        If System.IO.File.Exists(pstrFolder & "Cache\Cache.ini") = True Then
            objOldFile = System.IO.File.OpenText(pstrFolder & "Cache\Cache.ini")

            If System.IO.File.Exists(pstrFolder & "Cache\Cache.tmp") = True Then
                System.IO.File.Delete(pstrFolder & "Cache\Cache.tmp")
            End If

            objNewFile = System.IO.File.CreateText(pstrFolder & "Cache\Cache.tmp")

            strLine = objOldFile.ReadLine()
            Do While strLine Is Nothing = False
                If InStr(strLine, "=") > 0 Then
                    strKey = Left(strLine, InStr(strLine, "=") - 1)
                    ' Only a trailing -1 is stripped, e.g. key ABC-1 checks Cache\ABC.uxx, while
                    ' key ABC-2 checks Cache\ABC-2.uxx.
                    If Right(strKey, 2) = "-1" Then strKey = Left(strKey, Len(strKey) - 2)
                    If System.IO.File.Exists(pstrFolder & "Cache\" & strKey & ".uxx") Then
                        objNewFile.WriteLine(strLine)
                    End If
                Else
                    objNewFile.WriteLine(strLine)
                End If
                strLine = objOldFile.ReadLine()
            Loop

            objNewFile.Close()
            objNewFile = Nothing

            objOldFile.Close()
            objOldFile = Nothing

            ' Same swap as in DeleteFromCacheIni; the result is True whenever Cache.ini existed,
            ' even if the swap failed.
            Try
                System.IO.File.Delete(pstrFolder & "Cache\Cache.ini")
                System.IO.File.Copy(pstrFolder & "Cache\Cache.tmp", pstrFolder & "Cache\Cache.ini")
                System.IO.File.Delete(pstrFolder & "Cache\Cache.tmp")
            Catch objException As Exception
                MsgBox("An error occured replacing Cache.ini with Cache.tmp")
            Finally
            End Try

            ResyncCacheIni = True
        End If
    End Function

End Class
