''' <summary>
''' View Installed Files (jobs 13 and 14) and the Installation Log (job 16).
''' </summary>
Public Class InstalledFilesTests

    <Fact>
    Public Sub TheTreeShowsEachGroupAndAClickListsATypesFiles()
        ' Two maps written out of order, and a .txt beside them, test both the sorting and the
        ' file filter: only the .ut2 names are expected.
        Dim lstrGame As String = NewGame()
        File.WriteAllText(lstrGame & "Maps/DM-B.ut2", "")
        File.WriteAllText(lstrGame & "Maps/DM-A.ut2", "")
        File.WriteAllText(lstrGame & "Maps/notes.txt", "")
        Using lfrmMain As frmMain = OpenMain()
            ClickType(lfrmMain, "Maps")
            ' The tree's root is expected to hold the three groups, with types such as Maps one
            ' level below, where ClickType looks for them.
            Assert.Equal({"Game", "Resources", "System"}, lfrmMain.tvwFolders.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
            Assert.Equal({"DM-A.ut2", "DM-B.ut2"}, Texts(lfrmMain.lvwManageFiles))
        End Using
    End Sub

    <Fact>
    Public Sub SearchLooksInTheSearchableTypesByGoOrEnter()
        ' Rank.utx contains RANK too, yet only the map is expected, even though Textures was the
        ' type last clicked. The upper-case text against DM-Rankin shows that case is ignored.
        Dim lstrGame As String = NewGame()
        File.WriteAllText(lstrGame & "Maps/DM-Rankin.ut2", "")
        File.WriteAllText(lstrGame & "Maps/CTF-Face.ut2", "")
        File.WriteAllText(lstrGame & "Textures/Rank.utx", "")
        Using lfrmMain As frmMain = OpenMain()
            ClickType(lfrmMain, "Textures")
            lfrmMain.txtSearch.Text = "RANK"
            CallPrivate(lfrmMain, "cmdSearch_Click", lfrmMain.cmdSearch, EventArgs.Empty)
            Assert.Equal({"DM-Rankin.ut2"}, Texts(lfrmMain.lvwManageFiles))

            lfrmMain.txtSearch.Text = "face"
            ' Chr(13) is the Enter key, which is expected to run the same search as the Go button.
            CallPrivate(lfrmMain, "txtSearch_KeyPress", lfrmMain.txtSearch, New KeyPressEventArgs(Chr(13)))
            Assert.Equal({"CTF-Face.ut2"}, Texts(lfrmMain.lvwManageFiles))
        End Using
    End Sub

    ''' <summary>
    ''' Writes a log of an archive in the downloads and a cache install, each with files in the game.
    ''' </summary>
    Private Function LogGame(ByRef pstrArchive As String) As String
        ' The archive only has to exist as a file, so that the delete test can see it go. DM-Gone
        ' is logged but never written, and the cache entry's name begins with "Cache - " as cache
        ' installs write it.
        Dim lstrGame As String = NewGame()
        pstrArchive = NewTempDir() & "Pack.zip"
        File.WriteAllText(pstrArchive, "zip")
        For Each lstrFile As String In {"Maps/DM-A.ut2", "Maps/DM-B.ut2", "Textures/C.utx"}
            File.WriteAllText(lstrGame & lstrFile, "")
        Next
        Dim lobjExtract As New clsExtract
        lobjExtract.LogFile(pstrArchive, lstrGame & "Maps/DM-A.ut2")
        lobjExtract.LogFile(pstrArchive, lstrGame & "Maps/DM-B.ut2")
        lobjExtract.LogFile(pstrArchive, lstrGame & "Maps/DM-Gone.ut2")
        lobjExtract.LogFile("Cache - 01 Jan 2003 10:00:00", lstrGame & "Textures/C.utx")
        Return lstrGame
    End Function

    <Fact>
    Public Sub TheLogShowsArchivesExpandableAndFilesGoneAsUninstalled()
        Dim lstrArchive As String = Nothing
        Dim lstrGame As String = LogGame(lstrArchive)
        Using lfrmMain As frmMain = ClickTab(OpenMain(), 3)
            ' Each archive row is followed by its files, indented by four spaces and in the order
            ' they were logged.
            Assert.Equal({lstrArchive, "    " & lstrGame & "Maps/DM-A.ut2", "    " & lstrGame & "Maps/DM-B.ut2", "    " & lstrGame & "Maps/DM-Gone.ut2", "Cache - 01 Jan 2003 10:00:00", "    " & lstrGame & "Textures/C.utx"}, Texts(lfrmMain.lvwInstallLog))
            Assert.Equal("Uninstalled", lfrmMain.lvwInstallLog.Items(3).SubItems(1).Text)
            Assert.NotEqual("Uninstalled", lfrmMain.lvwInstallLog.Items(1).SubItems(1).Text)

            ' Clicking row 0's icon collapses the archive, leaving its own row plus the cache
            ' entry and its file, 3 rows in all. A second click expands it back to 6.
            ClickIcon(lfrmMain, lfrmMain.lvwInstallLog, 0)
            Assert.Equal(3, lfrmMain.lvwInstallLog.Items.Count)
            ClickIcon(lfrmMain, lfrmMain.lvwInstallLog, 0)
            Assert.Equal(6, lfrmMain.lvwInstallLog.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteUninstallsAFileOrAWholeArchiveAfterTheConfirmation()
        Dim lstrArchive As String = Nothing
        Dim lstrGame As String = LogGame(lstrArchive)
        File.Delete(lstrGame & "Maps/DM-Gone.ut2")
        Using lfrmMain As frmMain = ClickTab(OpenMain(), 3)
            ' Row 1 is DM-A.ut2. With a single file row selected, only that file is uninstalled,
            ' and its row stays, marked Uninstalled.
            lfrmMain.lvwInstallLog.Items(1).Selected = True
            Using lobjBoxes As New MsgBoxes(DialogResult.No)
                CallPrivate(lfrmMain, "Delete_LogItem")
            End Using
            Assert.True(File.Exists(lstrGame & "Maps/DM-A.ut2"))
            Using lobjBoxes As New MsgBoxes(DialogResult.Yes)
                CallPrivate(lfrmMain, "Delete_LogItem")
            End Using
            Assert.False(File.Exists(lstrGame & "Maps/DM-A.ut2"))
            Assert.Equal("Uninstalled", lfrmMain.lvwInstallLog.Items(1).SubItems(1).Text)

            ' Row 4 is the cache entry. Its file is expected to stay, and the only message points
            ' to the Cache Manager.
            lfrmMain.lvwInstallLog.Items(4).Selected = True
            Using lobjBoxes As New MsgBoxes(DialogResult.Yes)
                CallPrivate(lfrmMain, "Delete_LogItem")
                Assert.Equal("Please use the Cache Manager to delete cache files", Assert.Single(lobjBoxes.Texts))
            End Using
            Assert.True(File.Exists(lstrGame & "Textures/C.utx"))
        End Using
    End Sub

    <Fact>
    Public Sub DeletingAnArchiveRemovesItAndItsFiles()
        Dim lstrArchive As String = Nothing
        Dim lstrGame As String = LogGame(lstrArchive)
        ' DM-Gone is written here so that every logged file of the archive exists before the whole
        ' archive is deleted.
        File.WriteAllText(lstrGame & "Maps/DM-Gone.ut2", "")
        Using lfrmMain As frmMain = ClickTab(OpenMain(), 3), lobjBoxes As New MsgBoxes(DialogResult.Yes)
            lfrmMain.lvwInstallLog.Items(0).Selected = True
            CallPrivate(lfrmMain, "Delete_LogItem")
            ' Deleting the archive row removes the downloaded archive itself as well as its files,
            ' and leaves the cache entry's file alone.
            Assert.False(File.Exists(lstrArchive))
            Assert.False(File.Exists(lstrGame & "Maps/DM-B.ut2"))
            Assert.True(File.Exists(lstrGame & "Textures/C.utx"))
        End Using
    End Sub

    <Fact>
    Public Sub TheLogKeepsOneArchiveElementWithEachFileOnce()
        ' NewGame deletes InstallLog.xml, so the log starts empty. The calls below repeat file a
        ' and return to One.zip after Two.zip.
        NewGame()
        Dim lobjExtract As New clsExtract
        lobjExtract.LogFile("One.zip", "a")
        lobjExtract.LogFile("Two.zip", "b")
        lobjExtract.LogFile("One.zip", "c")
        lobjExtract.LogFile("One.zip", "a")
        Dim lobjLog As New XmlDocument
        lobjLog.Load(Path.Combine(Application.StartupPath, "InstallLog.xml"))
        ' Archives keep their first-seen order and each appears once. One.zip's files are a, then
        ' c, with the repeated a not added again.
        Assert.Equal({"One.zip", "Two.zip"}, lobjLog.SelectNodes("/log/archive/@filename").Cast(Of XmlNode).Select(Function(n) n.Value).ToArray())
        Assert.Equal({"a", "c"}, lobjLog.SelectNodes("/log/archive[@filename='One.zip']/file/@filename").Cast(Of XmlNode).Select(Function(n) n.Value).ToArray())
    End Sub

End Class
