''' <summary>
''' Installing from .rar (job 4) and launching files (job 8) through clsShell, with the Recorder
''' standing in for the game's programs and the .ogg player.
''' </summary>
Public Class LaunchTests

    ''' <summary>
    ''' Polls for the log file up to 100 times, 100 ms apart, so it waits at most about ten seconds.
    ''' It returns the file's text with trailing whitespace trimmed, or Nothing if the file never
    ''' appears, so the assertion that follows fails instead of the test hanging.
    ''' </summary>
    Private Function Recorded(ByVal pstrLog As String) As String
        ' Setup.exe and the player are not waited for.
        For i As Integer = 1 To 100
            If File.Exists(pstrLog) Then Return File.ReadAllText(pstrLog).TrimEnd()
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub InstallingARarExtractsItsFilesAndADamagedOneIsReported()
        Dim lstrGame As String = NewGame()
        Dim lstrDownloads As String = NewTempDir()
        File.Copy(Path.Combine(BinDir, "data", "Pack.rar"), lstrDownloads & "Pack.rar")
        ' Broken.rar holds plain text, so its extraction fails. The test expects that failure to
        ' be reported on its own archive entry while Pack.rar is still installed.
        File.WriteAllText(lstrDownloads & "Broken.rar", "not a rar archive")
        SetValue("Download_Dir", lstrDownloads)

        Using lfrmMain As frmMain = OpenMain()
            Dim lobjResult As XmlDocument = Install(lfrmMain)
            Assert.Equal("rarmap", File.ReadAllText(lstrGame & "Maps/DM-Rar.ut2"))
            Assert.Equal("rartex", File.ReadAllText(lstrGame & "Textures/RarTex.utx"))
            ' Both files from Pack.rar, the map and the texture, must sit under an archive entry
            ' that is not marked failed, and each must be marked installed as Yes.
            Assert.Equal(2, lobjResult.SelectNodes("//archive[@failed='false']/file[@installed='Yes']").Count)
            ' The entry is found with contains() because its name attribute holds more than the
            ' bare file name. The damaged archive is identified by archive='true'.
            Assert.Equal("true", lobjResult.SelectSingleNode("//archive[contains(@name,'Broken.rar')]").Attributes("archive").Value)
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickingAMapStartsTheGameWithTheBotCount()
        Dim lstrGame As String = NewGame()
        ' Recorder.exe is copied in as the game's executable, so launching only writes its
        ' arguments to System/UT2003.log next to it.
        File.Copy(Path.Combine(BinDir, "Recorder.exe"), lstrGame & "System/UT2003.exe")
        ' This is the same map content the screenshot tests use, so selecting the row finds a
        ' screenshot.
        File.WriteAllBytes(lstrGame & "Maps/DM-Launch.ut2", Shot(8, Blocks({0, 248, 31, 0, 0, 0, 0, 0})))
        SetValue("NumBots", "5")

        Using lfrmMain As frmMain = OpenMain()
            ClickType(lfrmMain, "Maps")
            lfrmMain.lvwManageFiles.Items(0).Selected = True
            ' The private handler is called directly with row 0 already selected, which is the
            ' state a real double-click would leave.
            CallPrivate(lfrmMain, "lvwManageFiles_DoubleClick", lfrmMain.lvwManageFiles, EventArgs.Empty)
            ' The arguments are the map's file name, then ?numbots= and the stored NumBots value
            ' of 5. The log is read at once, without Recorded, so this launch has finished by the
            ' time the handler returns.
            Assert.Equal("DM-Launch.ut2?numbots=5", File.ReadAllText(lstrGame & "System/UT2003.log").TrimEnd())
            ' Once the launch call returns, the main window is expected back in the Normal state.
            Assert.Equal(FormWindowState.Normal, lfrmMain.WindowState)
        End Using
    End Sub

    <Fact>
    Public Sub AModInAnArchiveIsHandedToSetup()
        Dim lstrGame As String = NewGame()
        Dim lstrDownloads As String = NewTempDir()
        File.Copy(Path.Combine(BinDir, "Recorder.exe"), lstrGame & "System/Setup.exe")
        ' MakeZip takes the archive path and then pairs of entry name and content. The space in
        ' the mod's name puts a space into the path that Setup receives.
        MakeZip(lstrDownloads & "Mod.zip", "Big Mod.ut2mod", "mod")
        SetValue("Download_Dir", lstrDownloads)

        Using lfrmMain As frmMain = OpenMain()
            Dim lobjResult As XmlDocument = Install(lfrmMain)
            ' A mod is marked Run rather than Yes, because it is handed to Setup instead of being
            ' copied.
            Assert.Equal("Run", lobjResult.SelectSingleNode("//file[@name='Big Mod.ut2mod']").Attributes("installed").Value)
            Dim lstrArguments As String = Recorded(lstrGame & "System/Setup.log")
            Assert.StartsWith("install ", lstrArguments)
            Assert.EndsWith("Big Mod.ut2mod", lstrArguments)
            ' Substring(8) skips the eight characters of "install ", leaving the extracted path.
            ' That file must still exist with its content when the test reads it.
            Assert.Equal("mod", File.ReadAllText(lstrArguments.Substring(8)))
        End Using
    End Sub

    <Fact>
    Public Sub OggOpensInTheRegisteredPlayerAndTextAndPicturesInTheViewer()
        Dim lstrFolder As String = NewTempDir()
        File.Copy(Path.Combine(BinDir, "Recorder.exe"), lstrFolder & "Player.exe")
        ' Points .ogg at a TestOgg class in HKEY_CLASSES_ROOT. The shell then resolves the player
        ' through TestOgg's open command.
        Using lobjKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".ogg")
            lobjKey.SetValue("", "TestOgg")
        End Using
        Using lobjKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("TestOgg\shell\open\command")
            ' "%1" is quoted so the path with a space in "My Song.ogg" reaches the player as one
            ' argument.
            lobjKey.SetValue("", lstrFolder & "Player.exe ""%1""")
        End Using
        File.WriteAllText(lstrFolder & "My Song.ogg", "song")
        File.WriteAllText(lstrFolder & "readme.txt", "Read me")
        ' A 300 by 200 picture, so the viewer's picture size and form height can be checked
        ' against known numbers.
        Using lobjBitmap As New Bitmap(300, 200)
            lobjBitmap.Save(lstrFolder & "shot.bmp", Imaging.ImageFormat.Bmp)
        End Using

        Using lfrmMain As frmMain = OpenMain()
            Dim lobjShell As New clsShell
            lobjShell.LaunchFile(lstrFolder & "My Song.ogg", "", lfrmMain)
            Assert.Equal(lstrFolder & "My Song.ogg", Recorded(lstrFolder & "Player.log"))

            lobjShell.LaunchFile(lstrFolder & "readme.txt", "", lfrmMain)
            lobjShell.LaunchFile(lstrFolder & "shot.bmp", "", lfrmMain)
            ' LaunchFile returns no form, so the text and picture viewers are collected from
            ' Application.OpenForms.
            Dim lobjViewers As New Collections.Generic.List(Of frmDisplay)
            For Each lobjForm As Form In Application.OpenForms
                If TypeOf lobjForm Is frmDisplay Then lobjViewers.Add(CType(lobjForm, frmDisplay))
            Next
            Assert.Equal("Read me", lobjViewers.Single(Function(f) f.Text = "readme.txt").TextBox1.Text)
            Dim lfrmPicture As frmDisplay = lobjViewers.Single(Function(f) f.Text = "shot.bmp")
            Assert.Equal(New Size(300, 200), lfrmPicture.PictureBox1.Image.Size)
            ' The viewer's height is set to the picture's height of 200. Its width is not checked.
            Assert.Equal(200, lfrmPicture.Height)
            For Each lfrmViewer As frmDisplay In lobjViewers
                lfrmViewer.Close()
            Next

            Using lobjBoxes As New MsgBoxes
                ' Pack.zip does not exist in this folder. The refusal depends only on the
                ' extension, and exactly one message is expected.
                lobjShell.LaunchFile(lstrFolder & "Pack.zip", "", lfrmMain)
                Assert.Equal("You can not load this file from QUANOMEX", Assert.Single(lobjBoxes.Texts))
            End Using
        End Using
    End Sub

End Class
