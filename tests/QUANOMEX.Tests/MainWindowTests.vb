''' <summary>
''' The start and installing from the download folder (jobs 1, 2 and 4), through frmMain.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub StartListsTheStoredDownloadFolderNewestFirst()
        Dim lstrGame As String = NewGame()
        Dim lstrDownloads As String = NewTempDir()
        ' Old.zip is dated 2003 and New.rar keeps the current time. notes.pdf has an extension
        ' that is not listed.
        MakeZip(lstrDownloads & "Old.zip", "a.ut2", "a")
        File.SetLastWriteTime(lstrDownloads & "Old.zip", New Date(2003, 1, 1))
        File.WriteAllText(lstrDownloads & "New.rar", "")
        File.WriteAllText(lstrDownloads & "notes.pdf", "")
        SetValue("Download_Dir", lstrDownloads)

        Using lfrmMain As frmMain = OpenMain()
            Assert.Equal(lstrDownloads, lfrmMain.LinkLabel1.Text)
            ' Only the .zip and .rar are listed. The empty New.rar still appears, so listing does
            ' not open the archives.
            Assert.Equal(2, lfrmMain.lvwExtractFiles.Items.Count)
            Assert.EndsWith("New.rar", lfrmMain.lvwExtractFiles.Items(0).Text)
            Assert.EndsWith("Old.zip", lfrmMain.lvwExtractFiles.Items(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutAGameWarnsAndTurnsOnTheServerFlag()
        NewGame()
        ' Clearing the program's key removes the stored game folder, so the start finds no
        ' installation.
        ClearKey(AppKey)

        Using lobjBoxes As New MsgBoxes, lfrmMain As frmMain = OpenMain()
            Assert.Contains("doesn't appear to be an installation of UT2003", Assert.Single(lobjBoxes.Texts))
            ' A fresh clsRegistry reads the flag back, which shows it was stored and not only held
            ' in the form.
            Assert.True(New clsRegistry().GetServer)
            Assert.Equal("Click here to select download directory", lfrmMain.LinkLabel1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub InstallingACheckedZipPutsEachFileInItsFolderAndLogsIt()
        Dim lstrGame As String = NewGame()
        Dim lstrDownloads As String = NewTempDir()
        ' The installed xmaps.int has an Old entry to be replaced, a Kept entry, and an [Other]
        ' section after [Maps].
        File.WriteAllText(lstrGame & "System/xmaps.int", "[Maps]" & vbCrLf & "Old=1" & vbCrLf & "Kept=2" & vbCrLf & "[Other]" & vbCrLf & "Z=3" & vbCrLf)
        ' The archive holds one map under a Maps/ folder, a texture and a song at the root, an
        ' xmaps.int to merge, a readme with one quoted character line, and two files of unknown
        ' type.
        MakeZip(lstrDownloads & "Pack.zip", "Maps/DM-Test.ut2", "map", "Test.utx", "tex", "Test.ogg", "song", "xmaps.int", "[Maps]" & vbCrLf & "Old=new" & vbCrLf & "Added=4" & vbCrLf & "[New]" & vbCrLf & "K=5" & vbCrLf, _
            "readme.txt", "Bob=""Name: Bob Age: 20 Race: Human Data: fast""" & vbCrLf & "Other=plain" & vbCrLf, "unknown.xyz", "?", "Extra.dat", "data")
        SetValue("Download_Dir", lstrDownloads)

        Using lfrmMain As frmMain = OpenMain()
            Dim lobjResult As XmlDocument = Install(lfrmMain)

            Assert.Equal("map", File.ReadAllText(lstrGame & "Maps/DM-Test.ut2"))
            Assert.Equal("tex", File.ReadAllText(lstrGame & "Textures/Test.utx"))
            Assert.Equal("song", File.ReadAllText(lstrGame & "Music/Test.ogg"))
            ' Merge trace: Old takes the new value in place, Kept stays, Added is appended to the
            ' end of [Maps] before [Other], and the new [New] section is appended at the end of
            ' the file.
            Assert.Equal({"[Maps]", "Old=new", "Kept=2", "Added=4", "[Other]", "Z=3", "[New]", "K=5"}, File.ReadAllLines(lstrGame & "System/xmaps.int"))
            ' Only the quoted Name/Age/Race/Data line goes into XPlayers.INT, under [DecoText].
            ' Other=plain is left out.
            Assert.Equal({"[DecoText]", "Bob=""Name: Bob Age: 20 Race: Human Data: fast"""}, File.ReadAllLines(lstrGame & "System/XPlayers.INT"))
            Assert.False(File.Exists(lstrGame & "unknown.xyz"))

            Assert.EndsWith("Pack.zip", lobjResult.SelectSingleNode("/extracted/archive").Attributes("name").Value)
            Assert.Equal("Yes", lobjResult.SelectSingleNode("//file[@name='DM-Test.ut2']").Attributes("installed").Value)
            Assert.Equal("Merged", lobjResult.SelectSingleNode("//file[@name='xmaps.int']").Attributes("installed").Value)
            Assert.Equal("Merged with XPlayers.INT", lobjResult.SelectSingleNode("//file[@name='readme.txt']").Attributes("installed").Value)
            Assert.Equal("No", lobjResult.SelectSingleNode("//file[@name='unknown.xyz']").Attributes("installed").Value)
            Assert.Equal("Unknown", lobjResult.SelectSingleNode("//file[@name='Extra.dat']").Attributes("type").Value)
            Assert.Equal("No", lobjResult.SelectSingleNode("//file[@name='Extra.dat']").Attributes("installed").Value)
            ' There is one row for the archive plus one for each of its seven files: 1 + 7 = 8.
            Assert.Equal(8, lfrmMain.lvwInstalledFiles.Items.Count)

            Dim lobjLog As New XmlDocument
            lobjLog.Load(Path.Combine(Application.StartupPath, "InstallLog.xml"))
            ' Only three files are logged, not all seven in the archive.
            Assert.Equal(3, lobjLog.SelectNodes("/log/archive/file").Count)
            ' The game folder ends in "/", so it is trimmed before the expected path is built. The
            ' log stores the rest with backslashes.
            Assert.NotNull(lobjLog.SelectSingleNode("/log/archive/file[@filename='" & lstrGame.TrimEnd("/"c) & "\Maps\DM-Test.ut2']"))
        End Using
    End Sub

    <Fact>
    Public Sub AnOlderFileReplacesTheInstalledOneOnlyAfterTheConfirmation()
        Dim lstrGame As String = NewGame()
        Dim lstrDownloads As String = NewTempDir()
        File.WriteAllText(lstrGame & "Maps/DM-Test.ut2", "installed")
        MakeZip(lstrDownloads & "Pack.zip", "DM-Test.ut2", "older")
        ' The installed copy is dated tomorrow, so the archive's file counts as older and the
        ' replacement must be confirmed.
        File.SetLastWriteTime(lstrGame & "Maps/DM-Test.ut2", Date.Now.AddDays(1))
        SetValue("Download_Dir", lstrDownloads)

        Using lfrmMain As frmMain = OpenMain()
            Using lobjBoxes As New MsgBoxes(DialogResult.No)
                Install(lfrmMain)
                Assert.Contains("Replace this file?", Assert.Single(lobjBoxes.Texts))
            End Using
            ' Answering No leaves the installed content untouched.
            Assert.Equal("installed", File.ReadAllText(lstrGame & "Maps/DM-Test.ut2"))

            Using lobjBoxes As New MsgBoxes(DialogResult.Yes)
                ' The archive is still in the download list, so the same install can run again.
                ' This time Yes is answered.
                Install(lfrmMain)
            End Using
            Assert.Equal("older", File.ReadAllText(lstrGame & "Maps/DM-Test.ut2"))
        End Using
    End Sub

End Class
