''' <summary>
''' Stand-in for the two kernel32 functions that QUANOMEX declared, which can't be had off
''' Windows. Compiled into QUANOMEX, so the calls in frmMain and clsExtract reach it.
''' </summary>
Module kernel32

    ''' <summary>
    ''' Plain stand-in: there is no working set to trim here, so it only reports success.
    ''' </summary>
    Public Function SetProcessWorkingSetSize(ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer
        Return 1
    End Function

    ''' <summary>
    ''' Sets key=value in [section] of the INI file: the key's line is replaced where the section
    ''' has one, else the line is added at the end of the section, else the section is added at
    ''' the end of the file. A missing file is created. Names match without regard to case.
    ''' Returns nonzero on success.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Long
        Dim lobjLines As New Collections.Generic.List(Of String)
        Dim lintSection As Integer = -1
        Dim lintInsert As Integer
        Dim lintLine As Integer
        Dim lstrLine As String

        Try
            If IO.File.Exists(lpFileName) Then lobjLines.AddRange(IO.File.ReadAllLines(lpFileName))

            For lintLine = 0 To lobjLines.Count - 1
                lstrLine = Trim(lobjLines(lintLine))
                If Left(lstrLine, 1) = "[" Then
                    ' The next section ends the one we were in.
                    If lintSection >= 0 Then Exit For
                    If String.Compare(lstrLine.Trim("["c, "]"c), lpApplicationName, True) = 0 Then lintSection = lintLine
                ElseIf lintSection >= 0 And InStr(lstrLine, "=") > 0 Then
                    If String.Compare(Trim(Left(lstrLine, InStr(lstrLine, "=") - 1)), lpKeyName, True) = 0 Then
                        lobjLines(lintLine) = lpKeyName & "=" & lpString
                        lintInsert = -1
                        Exit For
                    End If
                End If
                ' New keys go after the section's last line that isn't blank.
                If lintSection >= 0 And lstrLine.Length > 0 Then lintInsert = lintLine + 1
            Next

            If lintSection < 0 Then
                lobjLines.Add("[" & lpApplicationName & "]")
                lobjLines.Add(lpKeyName & "=" & lpString)
            ElseIf lintInsert >= 0 Then
                lobjLines.Insert(lintInsert, lpKeyName & "=" & lpString)
            End If

            IO.File.WriteAllText(lpFileName, String.Join(vbCrLf, lobjLines.ToArray()) & vbCrLf)
            Return 1
        Catch
            Return 0
        End Try
    End Function

End Module
