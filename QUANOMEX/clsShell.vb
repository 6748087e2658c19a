Public Class clsShell

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Looks up the extension's file type under HKEY_CLASSES_ROOT, then that type's
    ''' shell\open\command default value, and runs it with the file as argument. Returns True only
    ''' once a process has been started. No extension, no registered type or any exception gives
    ''' False.
    ''' </summary>
    Public Function ShellFile(ByVal pstrFilename As String) As Boolean
        ' shells a file according to the extension registered to windows

        Dim strExt As String = System.IO.Path.GetExtension(pstrFilename)
        Dim rkType As Microsoft.Win32.RegistryKey
        Dim strFilePath As String

        Try

            If strExt IsNot Nothing Then
                rkType = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(strExt)

                If rkType IsNot Nothing Then
                    ' When the type has no open command, OpenSubKey returns Nothing and GetValue
                    ' throws, so the Catch turns this into False.
                    strFilePath = CStr(Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(rkType.GetValue("") & "\shell\open\command").GetValue(""))

                    If strFilePath IsNot Nothing Then

                        ' Remove any dir params from the filepath
                        strFilePath = Replace(strFilePath, " ""%1""", "")

                        ' Quote the filename unless it is quoted already
                        If Left(pstrFilename, 1) <> """" Then
                            ' Quoting keeps the path as one argument, with its spaces and
                            ' backslashes. A path that is already quoted is left alone.
                            pstrFilename = """" & pstrFilename & """"
                        End If

                        System.Diagnostics.Process.Start(strFilePath, pstrFilename)

                        Return True
                    End If
                End If
            End If

        Catch ex As Exception
            ' Might not have been able to open bloody registry!
        Finally

        End Try

    End Function

    ''' <summary>
    ''' The folder must end with a path separator, since "System\..." is appended directly.
    ''' Extensions are compared in lower case. Returns True once the file was started or shown.
    ''' </summary>
    Public Function LaunchFile(ByVal pstrPath As String, ByVal pstrUT2003Folder As String, ByVal pfrm As Form) As Boolean
        ' Launch the File according to registered viewer

        Dim strExt As String = LCase(System.IO.Path.GetExtension(pstrPath))

        ' Launch the file according to it's type
        If strExt = ".ut2" Then

            ' Dont forget to add the bots!
            Dim wndState As FormWindowState
            Try
                Dim lngBots As Integer

                Dim newRegistry As New clsRegistry
                lngBots = newRegistry.GetNumBots
                newRegistry = Nothing

                ' Start a process, and wait for it to finish
                Dim objProcess As System.Diagnostics.Process
                wndState = pfrm.WindowState

                ' WaitForExit blocks the UI thread, so the caller's form is minimized while the
                ' game runs and restored after it exits.
                pfrm.WindowState = FormWindowState.Minimized

                ' Only the map's file name goes to the game, with the bot count appended, e.g.
                ' "Map.ut2?numbots=4", quoted as a single argument. The program path goes unquoted.
                objProcess = System.Diagnostics.Process.Start(pstrUT2003Folder & "System\UT2003.exe", chr(34) & System.IO.Path.GetFileName(pstrPath) & "?numbots=" & lngBots & chr(34))
                objProcess.WaitForExit()

                objProcess = Nothing
                pfrm.WindowState = wndState
                LaunchFile = True

            Catch ex As Exception
                pfrm.WindowState = wndState
                MsgBox("Unable to start map", MsgBoxStyle.Information)
            End Try

        ElseIf strExt = ".ut2mod" Then

            Try
                ' The installer is not waited for, so this returns as soon as it starts.
                System.Diagnostics.Process.Start(pstrUT2003Folder & "System\Setup.exe", "install " & chr(34) & pstrPath & chr(34))
                LaunchFile = True
            Catch ex As Exception
                MsgBox("Unable to install ut2mod", MsgBoxStyle.Information)
            End Try

        ElseIf strExt = ".ogg" Then

            Dim objSh As New clsShell()

            If Not objSh.ShellFile(pstrPath) Then
                MsgBox("QUANOMEX was unable to start this file", MsgBoxStyle.Information)
            Else
                LaunchFile = True
            End If

            objSh = Nothing


        ElseIf strExt = ".txt" Or strExt = ".doc" Or strExt = ".jpg" Or strExt = ".bmp" Or strExt = ".int" Or strExt = ".ini" Or strExt = ".upl" Or strExt = ".itt" Or strExt = ".est" Or strExt = ".frt" Then

            'show form that views .txt .doc
            Dim newfrm As New frmDisplay
            ' The extension list must match frmDisplay's. An extension shown here but not handled
            ' there opens an empty window.
            newfrm.strFilename = pstrPath
            newfrm.Show()
            newfrm = Nothing
            LaunchFile = True

        Else
            ' Don't know how to open this
            MsgBox("You can not load this file from QUANOMEX", MsgBoxStyle.Information)

        End If

    End Function

End Class
