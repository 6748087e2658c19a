''' <summary>
''' Reads and writes the program's settings as named values under one base key in the local machine
''' hive. Each getter swallows any exception and falls back to a default, so callers never see
''' registry errors. Each setter opens the key with CreateSubKey, which also creates it when
''' missing, and reports success as True or False. Boolean settings are written with SetValue and
''' read back as strings through CBool, which accepts the 'True' and 'False' text the registry
''' stores for them.
''' </summary>
Public Class clsRegistry
    ' This class wraps all the registry access and is responsible for the read/write of values

    Private Const mcstRegistryKey As String = "Software\evbelor.com\QUANOMEX\Games\UT2003\" ' Base Key

    Function GetDownloadDir() As String ' Returns the download directory
        ' A missing base key makes OpenSubKey return Nothing, so GetValue throws and the result is
        ' an empty string; a present key without the value returns Nothing instead.
        Try
            GetDownloadDir = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mcstRegistryKey).GetValue("Download_Dir")
        Catch mobjException As Exception
            GetDownloadDir = ""
        End Try
    End Function

    Function SetDownloadDir(ByVal pstrDownloadDir As String) As Boolean ' Sets the download directory
        Dim mobjAppKey As Microsoft.Win32.RegistryKey
        Try
            ' Writing to the machine hive can be refused without administrative rights; that, like
            ' any other failure here, comes back as False.
            mobjAppKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(mcstRegistryKey)
            mobjAppKey.SetValue("Download_Dir", pstrDownloadDir)
            SetDownloadDir = True
        Catch mobjException As Exception
            SetDownloadDir = False
        End Try
        mobjAppKey = Nothing
    End Function

    ''' <summary>
    ''' Tries the program's own value first, then the folder recorded under the installer's key, and
    ''' appends a trailing backslash so callers can join file names; 'C:\Game' becomes 'C:\Game\'.
    ''' When neither value can be read the result is an empty string.
    ''' </summary>
    Function GetUT2003Dir() As String ' Returns the game directory
        Dim mstrUT2003Dir As String = Nothing
        Try
            ' Errors are ignored here so that the installer's key is still tried.
            mstrUT2003Dir = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mcstRegistryKey).GetValue("UT2003_Dir")
        Catch mobjException As Exception
        End Try
        If mstrUT2003Dir Is Nothing Then
            Try
                mstrUT2003Dir = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Unreal Technology\Installed Apps\UT2003").GetValue("Folder")
            Catch mobjException As Exception
            End Try
        End If
        If Not mstrUT2003Dir Is Nothing Then
            If Not Right(mstrUT2003Dir, 1) = "\" Then mstrUT2003Dir = mstrUT2003Dir & "\"
        Else
            mstrUT2003Dir = ""
        End If
        Return mstrUT2003Dir
    End Function

    Function SetUT2003Dir(ByVal pstrUT2003Dir As String) As Boolean ' Sets the game directory
        Dim mobjAppKey As Microsoft.Win32.RegistryKey
        Try
            mobjAppKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(mcstRegistryKey)
            mobjAppKey.SetValue("UT2003_Dir", pstrUT2003Dir)
            SetUT2003Dir = True
        Catch mobjException As Exception
            SetUT2003Dir = False
        End Try
        mobjAppKey = Nothing
    End Function

    ''' <summary>
    ''' Returns 0 when the value is missing, unreadable or not numeric, since the function result
    ''' then keeps its default; a stored '4' gives 4.
    ''' </summary>
    Function GetNumBots() As Integer
        Dim mstrNumBots As String
        Try
            mstrNumBots = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mcstRegistryKey).GetValue("NumBots")
            If IsNumeric(mstrNumBots) Then GetNumBots = CInt(mstrNumBots)
        Catch mobjException As Exception
        End Try
    End Function

    ''' <summary>
    ''' The count is stored as text, which GetNumBots converts back after an IsNumeric check.
    ''' </summary>
    Function SetNumbots(ByVal pstrNumBots As String) As Boolean
        Dim mobjAppKey As Microsoft.Win32.RegistryKey
        Try
            mobjAppKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(mcstRegistryKey)
            mobjAppKey.SetValue("NumBots", pstrNumBots)
            SetNumbots = True
        Catch mobjException As Exception
            SetNumbots = False
        End Try
        mobjAppKey = Nothing
    End Function

    ''' <summary>
    ''' Defaults to True when the value is absent or cannot be parsed; the Finally block hands back
    ''' whichever value was settled on.
    ''' </summary>
    Function GetToolTips() As Boolean
        Dim mstrToolTips As String
        Dim mblnToolTips As Boolean
        Try
            mstrToolTips = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mcstRegistryKey).GetValue("ToolTips")
            If mstrToolTips Is Nothing Then
                mblnToolTips = True
            Else
                mblnToolTips = CBool(mstrToolTips)
            End If
        Catch mobjException As Exception
            mblnToolTips = True
        Finally
            GetToolTips = mblnToolTips
        End Try
    End Function

    Function SetToolTips(ByVal pblnToolTips As Boolean) As Boolean
        Dim mobjAppKey As Microsoft.Win32.RegistryKey
        Try
            mobjAppKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(mcstRegistryKey)
            mobjAppKey.SetValue("ToolTips", pblnToolTips)
            SetToolTips = True
        Catch mobjException As Exception
            SetToolTips = False
        End Try
        mobjAppKey = Nothing
    End Function

    ''' <summary>
    ''' Same pattern as GetToolTips: an absent or unparsable value means confirmation is on.
    ''' </summary>
    Function GetConfirmReplace() As Boolean
        Dim mstrConfirmReplace As String
        Dim mblnConfirmReplace As Boolean
        Try
            mstrConfirmReplace = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mcstRegistryKey).GetValue("ConfirmReplace")
            If mstrConfirmReplace Is Nothing Then
                mblnConfirmReplace = True
            Else
                mblnConfirmReplace = CBool(mstrConfirmReplace)
            End If
        Catch mobjException As Exception
            mblnConfirmReplace = True
        Finally
            GetConfirmReplace = mblnConfirmReplace
        End Try
    End Function

    Function SetConfirmReplace(ByVal pblnConfirmReplace As Boolean) As Boolean
        Dim mobjAppKey As Microsoft.Win32.RegistryKey
        Try
            mobjAppKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(mcstRegistryKey)
            mobjAppKey.SetValue("ConfirmReplace", pblnConfirmReplace)
            SetConfirmReplace = True
        Catch mobjException As Exception
            SetConfirmReplace = False
        End Try
        mobjAppKey = Nothing
    End Function

    ''' <summary>
    ''' Unlike the other flags this one defaults to False, both when the value is absent and when
    ''' reading or parsing fails.
    ''' </summary>
    Function GetServer() As Boolean
        Dim mstrServer As String
        Dim mblnServer As Boolean
        Try
            mstrServer = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mcstRegistryKey).GetValue("Server")
            If mstrServer Is Nothing Then
                mblnServer = False
            Else
                mblnServer = CBool(mstrServer)
            End If
        Catch mobjException As Exception
            mblnServer = False
        Finally
            GetServer = mblnServer
        End Try
    End Function

    Function SetServer(ByVal pblnServer As Boolean) As Boolean
        Dim mobjAppKey As Microsoft.Win32.RegistryKey
        Try
            mobjAppKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(mcstRegistryKey)
            mobjAppKey.SetValue("Server", pblnServer)
            SetServer = True
        Catch mobjException As Exception
            SetServer = False
        End Try
        mobjAppKey = Nothing
    End Function
End Class
