''' <summary>
''' Preferences (job 18), About (job 19), the download list (jobs 3, 6, 7, 17) and closing (job 23).
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub PreferencesShowTheSettingsAndOkSavesThem()
        Dim lstrGame As String = NewGame()
        SetValue("NumBots", "3")
        SetValue("ToolTips", True)
        Dim lstrShown As String = Nothing
        Using lfrmMain As frmMain = OpenMain()
            ' The callback runs once the dialog is shown. Clicking OK inside it closes the modal
            ' dialog, so the menu handler can return.
            Using lobjDialog As New WhenShown(Of frmPreferences)(Sub(f)
                                                                    lstrShown = f.lnkGameDir.Text & "|" & f.txtBots.Text & "|" & f.optUT2003.Checked & "|" & f.chkToolTips.Checked
                                                                    f.txtBots.Value = 7
                                                                    f.chkToolTips.Checked = False
                                                                    f.cmdOK.PerformClick()
                                                                End Sub)
                CallPrivate(lfrmMain, "mnuToolsPreferences_Click", Nothing, EventArgs.Empty)
            End Using
            ' The folder is shown with its "/" replaced by a trailing backslash. optUT2003 is
            ' checked because the server flag is off.
            Assert.Equal(lstrGame.TrimEnd("/"c) & "\|3|True|True", lstrShown)
            Assert.Equal(7, New clsRegistry().GetNumBots)
            ' OK also applies the unchecked tooltips option to the main form straight away.
            Assert.False(lfrmMain.ToolTip1.Active)
        End Using
    End Sub

    <Fact>
    Public Sub OkChecksTheFolderAsAClientOrAServer()
        ' A folder without Music is invalid for a client but valid for a server.
        Dim lstrGame As String = NewGame("Music")
        Using lfrmPreferences As New frmPreferences, lobjBoxes As New MsgBoxes
            ' Show is used instead of ShowDialog, so PerformClick returns and Visible can be
            ' checked.
            lfrmPreferences.Show()
            lfrmPreferences.cmdOK.PerformClick()
            Assert.True(lfrmPreferences.Visible)
            Assert.Equal("The folder " & lstrGame.TrimEnd("/"c) & "\ doesn't appear to be a valid installation of UT2003", Assert.Single(lobjBoxes.Texts))
            ' A rejected OK saves nothing, so the server flag stays off.
            Assert.False(New clsRegistry().GetServer)

            lfrmPreferences.optUT2003Server.Checked = True
            lfrmPreferences.cmdOK.PerformClick()
            ' With the server option the same folder passes, the form hides, and the server flag
            ' is saved.
            Assert.False(lfrmPreferences.Visible)
            Assert.True(New clsRegistry().GetServer)
        End Using
    End Sub

    <Fact>
    Public Sub CancelLeavesTheSettings()
        NewGame()
        SetValue("NumBots", "3")
        Using lfrmMain As frmMain = OpenMain()
            Using lobjDialog As New WhenShown(Of frmPreferences)(Sub(f)
                                                                    f.txtBots.Value = 9
                                                                    f.cmdCancel.PerformClick()
                                                                End Sub)
                CallPrivate(lfrmMain, "mnuToolsPreferences_Click", Nothing, EventArgs.Empty)
            End Using
            ' Cancel discards the 9 typed into the dialog.
            Assert.Equal(3, New clsRegistry().GetNumBots)
        End Using
    End Sub

    <Fact>
    Public Sub AboutOpensTheAboutBox()
        NewGame()
        Dim lblnShown As Boolean
        ' The callback closes About so the modal call returns.
        Using lfrmMain As frmMain = OpenMain(), lobjDialog As New WhenShown(Of frmAbout)(Sub(f)
                                                                                          lblnShown = True
                                                                                          f.Close()
                                                                                      End Sub)
            CallPrivate(lfrmMain, "mnuHelpAbout_Click", Nothing, EventArgs.Empty)
        End Using
        Assert.True(lblnShown)
    End Sub

    ''' <summary>
    ''' Dates: a.zip February 2003, b.zip January 2003, c.zip 2002. Newest-first order and name
    ''' order both give a, b, c. The caller owns the returned form and must dispose of it.
    ''' </summary>
    Private Function DownloadList() As frmMain
        NewGame()
        Dim lstrDownloads As String = NewTempDir()
        MakeZip(lstrDownloads & "b.zip", "x.ut2", "x")
        MakeZip(lstrDownloads & "a.zip", "y.ut2", "y")
        MakeZip(lstrDownloads & "c.zip", "z.ut2", "z")
        File.SetLastWriteTime(lstrDownloads & "b.zip", New Date(2003, 1, 1))
        File.SetLastWriteTime(lstrDownloads & "a.zip", New Date(2003, 2, 1))
        File.SetLastWriteTime(lstrDownloads & "c.zip", New Date(2002, 1, 1))
        SetValue("Download_Dir", lstrDownloads)
        Return OpenMain()
    End Function

    <Fact>
    Public Sub ColumnClicksSortByNameOrDateAndFlipOnTheSameColumn()
        Using lfrmMain As frmMain = DownloadList()
            Dim lobjClick = Sub(c As Integer) CallPrivate(lfrmMain, "lvwExtractFiles_ColumnClick", lfrmMain.lvwExtractFiles, New ColumnClickEventArgs(c))
            Dim lobjNames = Function() Texts(lfrmMain.lvwExtractFiles).Select(Function(t) Path.GetFileName(t)).ToArray()
            Assert.Equal({"a.zip", "b.zip", "c.zip"}, lobjNames())
            lobjClick(0)
            ' A first click on the name column sorts ascending, which is the same a, b, c.
            Assert.Equal({"a.zip", "b.zip", "c.zip"}, lobjNames())
            lobjClick(0)
            ' A second click on the same column flips it to descending.
            Assert.Equal({"c.zip", "b.zip", "a.zip"}, lobjNames())
            lobjClick(1)
            ' Switching to the date column starts ascending: c (2002), b, a.
            Assert.Equal({"c.zip", "b.zip", "a.zip"}, lobjNames())
            lobjClick(1)
            ' A second click on the date column flips it to newest first.
            Assert.Equal({"a.zip", "b.zip", "c.zip"}, lobjNames())
        End Using
    End Sub

    <Fact>
    Public Sub SelectAllAndClearCheckEveryRowAndDeleteNeedsTheConfirmation()
        Using lfrmMain As frmMain = DownloadList()
            CallPrivate(lfrmMain, "mnuInstallSelectAll_Click", Nothing, EventArgs.Empty)
            Assert.Equal(3, lfrmMain.lvwExtractFiles.CheckedItems.Count)
            CallPrivate(lfrmMain, "mnuInstallClear_Click", Nothing, EventArgs.Empty)
            Assert.Equal(0, lfrmMain.lvwExtractFiles.CheckedItems.Count)

            lfrmMain.lvwExtractFiles.Items(0).Checked = True
            Using lobjBoxes As New MsgBoxes(DialogResult.No)
                ' DeleteArchive is given the checked items. Answering No removes neither the row
                ' nor the file.
                CallPrivate(lfrmMain, "DeleteArchive", lfrmMain.lvwExtractFiles.CheckedItems)
            End Using
            Assert.Equal(3, lfrmMain.lvwExtractFiles.Items.Count)
            Using lobjBoxes As New MsgBoxes(DialogResult.Yes)
                CallPrivate(lfrmMain, "DeleteArchive", lfrmMain.lvwExtractFiles.CheckedItems)
            End Using
            Assert.Equal({"b.zip", "c.zip"}, Texts(lfrmMain.lvwExtractFiles).Select(Function(t) Path.GetFileName(t)).ToArray())
            ' mstrFolder holds the download folder with its trailing separator. The file itself is
            ' deleted, not only its row.
            Assert.False(File.Exists(CStr(GetPrivate(lfrmMain, "mstrFolder")) & "a.zip"))
        End Using
    End Sub

    <Fact>
    Public Sub ResultRowsCollapseAndExpandAndTheTempFolderGoesOnClose()
        ' No Using here, because the test closes the form itself to check that the temp folder is
        ' removed.
        Dim lfrmMain As frmMain = DownloadList()
        Install(lfrmMain)
        ' Three archives with one file each give 3 × (1 + 1) = 6 rows.
        Assert.Equal(6, lfrmMain.lvwInstalledFiles.Items.Count)
        ' Clicking the icon on archive row 0 hides its file row, leaving 5. A second click shows
        ' it again.
        ClickIcon(lfrmMain, lfrmMain.lvwInstalledFiles, 0)
        Assert.Equal(5, lfrmMain.lvwInstalledFiles.Items.Count)
        ClickIcon(lfrmMain, lfrmMain.lvwInstalledFiles, 0)
        Assert.Equal(6, lfrmMain.lvwInstalledFiles.Items.Count)

        ' A new clsTemp returns the same folder, so its existence can be checked before and after
        ' the close.
        Assert.True(Directory.Exists(New clsTemp().GetTempDir()))
        lfrmMain.Close()
        Assert.False(Directory.Exists(New clsTemp().GetTempDir()))
    End Sub

    <Fact>
    Public Sub TheSortersCompareTextDatesAndNumbers()
        Dim lobjLow As New ListViewItem({"b", "1 Jan 2003", "9"})
        Dim lobjHigh As New ListViewItem({"a", "2 Jan 2003", "10"})
        Assert.True(New ListViewStringSort(0, SortOrder.Ascending).Compare(lobjLow, lobjHigh) > 0)
        Assert.True(New ListViewStringSort(0, SortOrder.Descending).Compare(lobjLow, lobjHigh) < 0)
        Assert.True(New ListViewDateSort(1, SortOrder.Ascending).Compare(lobjLow, lobjHigh) < 0)
        Assert.True(New ListViewDateSort(1, SortOrder.Descending).Compare(lobjLow, lobjHigh) > 0)
        Assert.True(New ListViewNumericSort(2, SortOrder.Ascending).Compare(lobjLow, lobjHigh) < 0)
        ' As numbers 9 < 10, but as text "9" sorts after "10", which is the reason for a numeric
        ' sorter.
        Assert.True(New ListViewStringSort(2, SortOrder.Ascending).Compare(lobjLow, lobjHigh) > 0)
    End Sub

End Class
