''' <summary>
''' Byte-pattern search using a skip table. Assign ToFind, which restarts the search, and ToSearch
''' before calling FindNext. Each call resumes after the previous match.
''' </summary>
Public Class clsBoyerMooreSearch
    Private mbytToFind() As Byte    'String to find
    Private mbytToSearch() As Byte  'String to be searched
    Private mintPosition As Long        'Position of the first search value
    Private mbytWildCard As Byte    'Byte value of the wildcard character
    Private mintIndex As Integer    'Current index in the searched string
    Private mintFindLen As Integer  'Number used to move through the searched string
    Private mintLength As Integer   ' the number of bytes to be searched

    'Skip table
    Private mintSkipTable(255) As Integer

    ''' <summary>
    ''' Position is reset to 0 here and set only on a match, so assigning Position does not move
    ''' where the search resumes.
    ''' </summary>
    Public Function FindNext() As Boolean
        'Reset initial position
        mintPosition = 0

        'Search till we reach the end
        Dim found As Boolean = False
        Do While (mintIndex < mintLength) And Not found
            'Get an increment value (zero if characters match else
            'length of the portion to find
            Dim intInc As Integer = mintSkipTable(mbytToSearch(mintIndex))

            'If there is a match let's check if the input really matches
            If intInc > 0 Then
                'Increase the index
                mintIndex += intInc
            Else

                'There seems to be a match. Let's go through the sting to test it.
                Dim i As Integer
                Dim strToFind As String = ""       'Initial values
                Dim strPossibleMatch As String = ""

                For i = 1 To mintFindLen
                    'Compare only those characters which are not wildcards. 
                    If mbytToFind(i - 1) <> mbytWildCard Then
                        'Two digits a byte, so no two byte runs give the same text
                        strToFind &= Hex(mbytToFind(i - 1)).PadLeft(2, "0"c)    'Add values
                        strPossibleMatch &= Hex(mbytToSearch(mintIndex - mintFindLen + i)).PadLeft(2, "0"c)
                    End If
                Next i
                'Compare the two values 
                If StrComp(strToFind, strPossibleMatch, CompareMethod.Binary) = 0 Then
                    ' mintIndex is the last byte of the candidate. With a 2-byte pattern, a match
                    ' ending at 10 gives 9.
                    mintPosition = mintIndex - mintFindLen + 1
                    found = True 'Value are equal
                End If
                'Increase the index
                mintIndex += 1
            End If
        Loop

        'Return result
        Return found
    End Function

    'Resets the index to the last byte of the first candidate
    Public Sub ResetIndex()
        mintIndex = Math.Max(mintFindLen - 1, 0)
    End Sub

    'Property to sent value to find
    Public WriteOnly Property ToFind() As Byte()
        Set(ByVal lbytToFind() As Byte)
            Dim i As Long
            mbytToFind = lbytToFind     'Copy into mbytToFind
            ' An empty pattern leaves every skip value at 0, so each examined byte reports a
            ' match.
            mintFindLen = mbytToFind.Length 'Find the length

            'Fill up the values in the skip table
            For i = 0 To 255
                mintSkipTable(i) = mintFindLen
            Next i
            'If we have a value in the table than skip ahead
            For i = 0 To mintFindLen - 1
                ' Later occurrences overwrite earlier ones, so each byte keeps the distance from
                ' its last occurrence to the pattern end.
                mintSkipTable(mbytToFind(i)) = mintFindLen - i - 1
            Next i
            'A wildcard matches any byte, so no skip may jump past its position
            For i = 0 To mintFindLen - 1
                If mbytToFind(i) = mbytWildCard Then
                    For j As Integer = 0 To 255
                        mintSkipTable(j) = Math.Min(mintSkipTable(j), mintFindLen - i - 1)
                    Next j
                End If
            Next i
            'Reset index position
            ResetIndex()
        End Set
    End Property

    'Property for the input to be searched through
    Public WriteOnly Property ToSearch() As Byte()
        Set(ByVal Value() As Byte)
            ' The array is kept by reference. The index is not reset, so assigning a new input
            ' alone continues from the old index.
            mbytToSearch = Value    'Copy value into class variable
            mintLength = Value.Length 'Get length of the input
        End Set
    End Property

    'Read or write the position.
    Public Property Position() As Long
        Get
            Position = mintPosition
        End Get
        Set(ByVal Value As Long)
            mintPosition = Value
        End Set
    End Property

    'Write only wildcard value, from 0-255.
    Public WriteOnly Property Wildcard() As Byte
        Set(ByVal Value As Byte)
            mbytWildCard = Value
        End Set
    End Property
    ''' <summary>
    ''' After Close, FindNext throws while the index is still below the old length.
    ''' </summary>
    Public Sub Close()
        mbytToFind = Nothing
        mbytToSearch = Nothing
    End Sub
End Class
