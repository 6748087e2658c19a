''' <summary>
''' Install from Cache (jobs 9 to 12): Cache\*.uxx named through Cache\Cache.ini.
''' </summary>
Public Class CacheTests

    ''' <summary>
    ''' Builds a game whose Cache.ini and Cache folder disagree on purpose. Each .uxx holds its own
    ''' name as text, so the asserts can tell which file ended up where. CCC has a line but no file,
    ''' and ZZZ has a file but no line. BBB and BBB-2 both have files, but the only line is BBB-1.
    ''' </summary>
    Private Function CacheGame() As String
        Dim lstrGame As String = NewGame()
        File.WriteAllText(lstrGame & "Cache/Cache.ini", "[Cache]" & vbCrLf & "AAA=DM-One.ut2" & vbCrLf & "BBB-1=Two.utx" & vbCrLf & "CCC=Gone.ogg" & vbCrLf)
        For Each lstrName As String In {"AAA", "BBB", "BBB-2", "ZZZ"}
            File.WriteAllText(lstrGame & "Cache/" & lstrName & ".uxx", lstrName)
        Next
        Return lstrGame
    End Function

    ''' <summary>
    ''' Leaves checked only the rows whose third column, the cache file name, is among the given
    ''' names, and unchecks every other row.
    ''' </summary>
    Private Sub Check(ByVal pfrmMain As frmMain, ByVal ParamArray pstrCacheNames() As String)
        For Each lobjItem As ListViewItem In pfrmMain.lvwCacheList.Items
            lobjItem.Checked = pstrCacheNames.Contains(lobjItem.SubItems(2).Text)
        Next
    End Sub

    <Fact>
    Public Sub TheCacheListNamesEachUxxThroughCacheIniAndSortsByColumn()
        CacheGame()
        Using lfrmMain As frmMain = ClickTab(OpenMain(), 1)
            ' Rows are joined as name|type|cache file and sorted here, so the assert doesn't
            ' depend on the list's own order. ZZZ and CCC are expected to be missing, and BBB-2 is
            ' expected to carry the same name as BBB.
            Dim lobjRows = lfrmMain.lvwCacheList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(2).Text).OrderBy(Function(r) r).ToArray()
            Assert.Equal({"DM-One.ut2|Map|AAA", "Two.utx|Texture|BBB", "Two.utx|Texture|BBB-2"}, lobjRows)

            ' The first click on the cache file column is expected to sort ascending, putting AAA
            ' on top. The second click reverses it, putting BBB-2 on top.
            CallPrivate(lfrmMain, "lvwCacheList_ColumnClick", lfrmMain.lvwCacheList, New ColumnClickEventArgs(2))
            Assert.Equal("AAA", lfrmMain.lvwCacheList.Items(0).SubItems(2).Text)
            CallPrivate(lfrmMain, "lvwCacheList_ColumnClick", lfrmMain.lvwCacheList, New ColumnClickEventArgs(2))
            Assert.Equal("BBB-2", lfrmMain.lvwCacheList.Items(0).SubItems(2).Text)
        End Using
    End Sub

    <Fact>
    Public Sub InstallingFromTheCacheMovesTheFileDropsItsLineAndLogsIt()
        Dim lstrGame As String = CacheGame()
        Using lfrmMain As frmMain = ClickTab(OpenMain(), 1), lobjBoxes As New MsgBoxes
            Check(lfrmMain, "AAA", "BBB")
            CallPrivate(lfrmMain, "InstallFromCache", lfrmMain.lvwCacheList.CheckedItems)

            ' Assert.Single also fails if a second message box appeared, so the install must
            ' report once for both files.
            Assert.Equal("Files installed from cache", Assert.Single(lobjBoxes.Texts))
            Assert.Equal("AAA", File.ReadAllText(lstrGame & "Maps/DM-One.ut2"))
            Assert.Equal("BBB", File.ReadAllText(lstrGame & "Textures/Two.utx"))
            Assert.False(File.Exists(lstrGame & "Cache/AAA.uxx"))
            Assert.False(File.Exists(lstrGame & "Cache/BBB.uxx"))
            ' Both installed files take their lines with them, BBB-1 included, while CCC's line
            ' stays even though its file was never there.
            Assert.Equal({"[Cache]", "CCC=Gone.ogg"}, File.ReadAllLines(lstrGame & "Cache/Cache.ini"))
            Assert.Empty(lfrmMain.lvwCacheList.Items)

            Dim lobjLog As New XmlDocument
            lobjLog.Load(Path.Combine(Application.StartupPath, "InstallLog.xml"))
            Assert.StartsWith("Cache - ", lobjLog.SelectSingleNode("/log/archive").Attributes("filename").Value)
            Assert.Equal(2, lobjLog.SelectNodes("/log/archive/file").Count)
        End Using
    End Sub

    <Fact>
    Public Sub DeletingFromTheCacheNeedsTheConfirmation()
        Dim lstrGame As String = CacheGame()
        Using lfrmMain As frmMain = ClickTab(OpenMain(), 1)
            Check(lfrmMain, "AAA")
            ' Answering No is expected to leave AAA.uxx in place. The same checked items are then
            ' deleted again with Yes.
            Using lobjBoxes As New MsgBoxes(DialogResult.No)
                CallPrivate(lfrmMain, "DeleteCacheItems", lfrmMain.lvwCacheList.CheckedItems)
            End Using
            Assert.True(File.Exists(lstrGame & "Cache/AAA.uxx"))

            Using lobjBoxes As New MsgBoxes(DialogResult.Yes)
                CallPrivate(lfrmMain, "DeleteCacheItems", lfrmMain.lvwCacheList.CheckedItems)
                Assert.Equal({"Please confirm you want to delete the selected files", "Files deleted from cache"}, lobjBoxes.Texts)
            End Using
            Assert.False(File.Exists(lstrGame & "Cache/AAA.uxx"))
            Assert.Equal({"[Cache]", "BBB-1=Two.utx", "CCC=Gone.ogg"}, File.ReadAllLines(lstrGame & "Cache/Cache.ini"))
            Assert.Equal(2, lfrmMain.lvwCacheList.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ResyncDropsTheLinesWhoseUxxIsGone()
        Dim lstrGame As String = CacheGame()
        Using lfrmMain As frmMain = ClickTab(OpenMain(), 1), lobjBoxes As New MsgBoxes
            CallPrivate(lfrmMain, "ResyncCache")
            Assert.Equal("Cache.ini synchronized with Cache Folder", Assert.Single(lobjBoxes.Texts))
            ' CCC's line goes because its .uxx is missing, and ZZZ.uxx gets no line of its own.
            Assert.Equal({"[Cache]", "AAA=DM-One.ut2", "BBB-1=Two.utx"}, File.ReadAllLines(lstrGame & "Cache/Cache.ini"))
        End Using
    End Sub

End Class
