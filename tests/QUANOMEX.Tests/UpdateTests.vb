''' <summary>
''' Starts the stand-in update site on 127.0.0.1 and points the program's web requests at it
''' through http_proxy, as start.sh does. Each test writes the site's files it needs.
''' </summary>
Public Class UpdateSite
    Implements IDisposable

    ''' <summary>
    ''' The site serves the files under Folder by their paths relative to it.
    ''' </summary>
    Public ReadOnly Folder As String = NewTempDir()
    Private ReadOnly mobjProcess As Diagnostics.Process

    Public Sub New()
        Dim lintPort As Integer = 18731
        ' The site gets its root folder and port as arguments.
        mobjProcess = Diagnostics.Process.Start(Path.Combine(BinDir, "UpdateSite.exe"), Folder & " " & lintPort)
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & lintPort)
        ' Waits up to 50 × 100 ms until the port accepts a connection. The connection is closed at
        ' once, and if the port never opens the tests fail on their requests.
        For i As Integer = 1 To 50
            Try
                Using lobjClient As New Net.Sockets.TcpClient("127.0.0.1", lintPort)
                End Using
                Exit For
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' pstrPath is relative to Folder, so its parent folders are created before the file is
    ''' written.
    ''' </summary>
    Public Sub Serve(ByVal pstrPath As String, ByVal pstrContent As String)
        Directory.CreateDirectory(Path.GetDirectoryName(Folder & pstrPath))
        File.WriteAllText(Folder & pstrPath, pstrContent)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit creates one UpdateSite for all tests in UpdateTests and disposes of it after them,
        ' which ends the site.
        mobjProcess.Kill()
    End Sub
End Class

''' <summary>
''' Check for Update, Update Manage Files and Update Official Files (jobs 20 to 22), and the
''' official files' colour in View Installed Files (job 13).
''' </summary>
Public Class UpdateTests
    Implements IClassFixture(Of UpdateSite)

    ''' <summary>
    ''' The site path that holds the two definition files.
    ''' </summary>
    Private Const Downloads As String = "QUANOMEX/UT2003/downloads/"
    Private ReadOnly mobjSite As UpdateSite

    Public Sub New(ByVal pobjSite As UpdateSite)
        mobjSite = pobjSite
        ' The two definition files are read from and saved to the working directory.
        Environment.CurrentDirectory = NewTempDir()
    End Sub

    Private Function Latest(ByVal pstrCurrent As String) As Boolean
        ' The request goes through the proxy, so the site answers the path from Folder.
        Return New clsCheckForUpdate("http://updates.example/QUANOMEX/UT2003/version.txt", pstrCurrent).UpdateAvailable
    End Function

    <Fact>
    Public Sub CheckForUpdateComparesTheSitesVersionWithTheProgramsVersion()
        mobjSite.Serve("QUANOMEX/UT2003/version.txt", "1.0.0.1" & vbCrLf)
        NewGame()
        Using lfrmMain As frmMain = OpenMain(), lobjBoxes As New MsgBoxes
            CallPrivate(lfrmMain, "mnuHelpCheckForUpdate_Click", Nothing, EventArgs.Empty)
            Assert.StartsWith("Version 1.0.0.1 is available", Assert.Single(lobjBoxes.Texts))
        End Using

        Assert.True(Latest("1.0.0.0"))
        Assert.True(Latest("0.9.9.9"))
        Assert.False(Latest("1.0.0.1"))
        Assert.False(Latest("1.0.0.2"))
        Assert.False(Latest("2.0"))
        ' Parts compare as numbers, and a missing part counts as 0.
        Assert.False(Latest("1.0.0.01"))
        Assert.False(Latest("1.0.0.1.0"))
    End Sub

    <Fact>
    Public Sub CheckForUpdateFailsOnABadPageNoServerOrNoVersion()
        mobjSite.Serve("QUANOMEX/UT2003/version.txt", "<html>Not here</html>")
        ' Every failure is thrown as a plain Exception, whose message tells the cause: a page
        ' without a version, an empty current version, or a file the site lacks.
        Assert.Equal("Unable to retrieve version number from webpage", Assert.Throws(Of Exception)(Function() Latest("1.0")).Message)
        Assert.Equal("Current version not set", Assert.Throws(Of Exception)(Function() Latest("")).Message)
        Assert.Equal("Unable to connect to webpage", Assert.Throws(Of Exception)(Function() New clsCheckForUpdate("http://updates.example/missing.txt", "1.0").UpdateAvailable).Message)

        Dim lobjProxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        Try
            ' The proxy is pointed at a local address the site does not listen on. Finally
            ' restores it so later tests in the shared fixture still reach the site.
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9")
            Assert.Equal("Unable to connect to webpage", Assert.Throws(Of Exception)(Function() Latest("1.0")).Message)
        Finally
            Net.WebRequest.DefaultWebProxy = lobjProxy
        End Try
    End Sub

    <Fact>
    Public Sub UpdateManageFilesAddsNewGroupsAndTypesInNameOrder()
        File.Copy(Path.Combine(BinDir, "managefiles.xml"), "managefiles.xml")
        ' The site's copy adds Demos to Game and a new Mods group.
        mobjSite.Serve(Downloads & "managefiles.xml", "<ut2003 name='UT2003' type='folder'><group name='Game' type='folder'>" & _
            "<type name='Demos' type='folder' folder='Demos' filter='*.demo4' search='false' /><type name='Maps' type='folder' folder='Maps' filter='*.ut2' search='true' /></group>" & _
            "<group name='Mods' type='folder'><type name='Mod Installers' type='folder' folder='System' filter='*.ut2mod' search='false' /></group></ut2003>")

        Using lobjBoxes As New MsgBoxes
            Call New clsUpdateXml().UpdateManageFiles()
            Dim lobjDoc As New XmlDocument
            lobjDoc.Load("managefiles.xml")
            ' Groups that exist only in the local file, Resources and System, are kept. All groups
            ' end up in name order.
            Assert.Equal({"Game", "Mods", "Resources", "System"}, lobjDoc.SelectNodes("/ut2003/group").Cast(Of XmlNode).Select(Function(n) n.Attributes("name").Value).ToArray())
            ' Demos is added, Maps is kept, and the local-only Music stays. Types are sorted by
            ' name.
            Assert.Equal({"Demos", "Maps", "Music"}, lobjDoc.SelectNodes("/ut2003/group[@name='Game']/type").Cast(Of XmlNode).Select(Function(n) n.Attributes("name").Value).ToArray())

            File.SetLastWriteTime("managefiles.xml", New Date(2003, 1, 1))
            Call New clsUpdateXml().UpdateManageFiles()
            ' With nothing new to add, the file is not written again, so its 2003 time stays.
            Assert.Equal(New Date(2003, 1, 1), File.GetLastWriteTime("managefiles.xml"))
            Assert.Equal({"Manage Files definition updated", "Manage Files definition is up to date"}, lobjBoxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateOfficialFilesReplacesTheFileOnlyWhenTheCountDiffers()
        Dim lstrOfficial As String = "<official><game colour='255,0,128,0'><file>dm-official.ut2</file></game></official>"
        mobjSite.Serve(Downloads & "OfficialFiles.xml", lstrOfficial)
        File.WriteAllText("OfficialFiles.xml", "<official><game colour='255,0,0,0' /></official>")

        Using lobjBoxes As New MsgBoxes
            Call New clsUpdateXml().UpdateOfficialFiles()
            ' The local file lists no files and the site's lists one, so the counts differ and the
            ' file is replaced.
            Assert.Contains("dm-official.ut2", File.ReadAllText("OfficialFiles.xml"))
            File.WriteAllText("OfficialFiles.xml", lstrOfficial.Replace("dm-official", "other"))
            Call New clsUpdateXml().UpdateOfficialFiles()
            ' Both copies now list one file, so the local file stays even though the names differ.
            Assert.Contains("other.ut2", File.ReadAllText("OfficialFiles.xml"))
            Assert.Equal({"Official Files definition updated", "Official Files definition is up to date"}, lobjBoxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub OfficialFilesShowInTheirColour()
        Dim lstrGame As String = NewGame()
        File.WriteAllText(lstrGame & "Maps/DM-Official.ut2", "")
        File.WriteAllText(lstrGame & "Maps/DM-Other.ut2", "")
        ' The colour attribute holds alpha, red, green and blue, giving Color.FromArgb(255, 0,
        ' 128, 0). The entry is in lower case, but DM-Official.ut2 is still matched.
        File.WriteAllText("OfficialFiles.xml", "<official><game colour='255,0,128,0'><file>dm-official.ut2</file></game></official>")

        Using lfrmMain As frmMain = OpenMain()
            ' The list's default colour is read before the maps are listed, to compare against the
            ' file that is not official.
            Dim lobjDefault As Color = lfrmMain.lvwManageFiles.ForeColor
            ClickType(lfrmMain, "Maps")
            Assert.Equal(Color.FromArgb(255, 0, 128, 0), lfrmMain.lvwManageFiles.Items(0).ForeColor)
            Assert.Equal(lobjDefault, lfrmMain.lvwManageFiles.Items(1).ForeColor)
        End Using
    End Sub

End Class
