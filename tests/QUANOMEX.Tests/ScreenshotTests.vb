Imports DalvaLia

''' <summary>
''' Map screenshots (job 15, DalvaLia's job 24) and the byte search they rest on.
''' </summary>
Public Class ScreenshotTests

    ''' <summary>
    ''' Runs DalvaLia.exe as frmMain does and returns the .bmp and .dds files it wrote.
    ''' </summary>
    Private Function RunDalvaLia(ByVal pstrMap As String, ByVal pstrFolder As String) As String()
        ' Only the new folder's contents are returned, so pstrFolder must be a fresh, empty
        ' folder.
        Dim lobjProcess As New Diagnostics.Process
        lobjProcess.StartInfo.FileName = Application.StartupPath & "\" & "DalvaLia.exe"
        ' One quoted argument holds the map path, the output folder and 0, separated by commas.
        lobjProcess.StartInfo.Arguments = Chr(34) & pstrMap & "," & pstrFolder & ",0" & Chr(34)
        lobjProcess.StartInfo.UseShellExecute = False
        lobjProcess.Start()
        ' The method waits for the process to exit, so every file it writes is there before the
        ' folder is listed.
        lobjProcess.WaitForExit()
        Return Directory.GetFiles(pstrFolder)
    End Function

    <Fact>
    Public Sub SelectingAMapShowsItsScreenshots()
        Dim lstrGame As String = NewGame()
        File.WriteAllBytes(lstrGame & "Maps/DM-Shots.ut2", Shot(8, Blocks({0, 248, 31, 0, 0, 0, 0, 0})))
        ' The placeholder for a map without screenshots comes from the entry assembly, which under
        ' the test host isn't QUANOMEX, so only the screenshots are followed here.
        File.WriteAllText(lstrGame & "Maps/DM-None.ut2", "no screenshot")

        Using lfrmMain As frmMain = OpenMain()
            ClickType(lfrmMain, "Maps")

            For Each lobjItem As ListViewItem In lfrmMain.lvwManageFiles.Items
                ' The comparison sets Selected to True only on DM-Shots.ut2 and to False on every
                ' other row.
                lobjItem.Selected = lobjItem.Text = "DM-Shots.ut2"
            Next
            Dim lobjShots As Control.ControlCollection = lfrmMain.Thumbnail1.pnlScroll.Controls
            Assert.Equal(1, lobjShots.Count)
            ' Each thumbnail's Tag holds the path of the extracted bitmap, named after the map
            ' with the suffix _0.
            Assert.EndsWith("DM-Shots_0.bmp", CStr(lobjShots(0).Tag))
            ' The thumbnail shows the image at its full size of 512 by 256.
            Assert.Equal(New Size(512, 256), CType(lobjShots(0), PictureBox).Image.Size)

        End Using
    End Sub

    <Fact>
    Public Sub EachKindOfScreenshotComesOutAsABitmap()
        Dim lstrFolder As String = NewTempDir()
        ' 65536 × 4 × 2 = 524288 bytes, which is 512 × 256 pixels of four bytes each.
        Dim lbytRGBA((65536 * 4 * 2) - 1) As Byte
        For i As Integer = 0 To lbytRGBA.Length - 1 Step 4
            ' For the byte index i, pixel p = i \ 4. The first byte is p Mod 100. The second is (i
            ' \ 2048) Mod 100, which is the row, because a 512-pixel row takes 2048 bytes. Then
            ' come 7 and 255.
            lbytRGBA(i) = CByte((i \ 4) Mod 100) : lbytRGBA(i + 1) = CByte((i \ 2048) Mod 100) : lbytRGBA(i + 2) = 7 : lbytRGBA(i + 3) = 255
        Next
        Using lobjMap As New MemoryStream
            ' Ten leading zero bytes keep the first screenshot away from offset 0.
            lobjMap.Write(New Byte(9) {}, 0, 10)
            ' Four screenshots of kinds 64, 8, 16 and 99. Only the first three come out, named _0
            ' to _2, so kind 99 is skipped.
            For Each lbytShot As Byte() In {Shot(64, lbytRGBA), Shot(8, Blocks({0, 248, 31, 0, 0, 0, 0, 0}), True), Shot(16, Blocks({0, 0, 0, 0, 0, 0, 0, 0, 224, 7, 0, 0, 0, 0, 0, 0})), Shot(99, New Byte(99) {})}
                lobjMap.Write(lbytShot, 0, lbytShot.Length)
            Next
            File.WriteAllBytes(lstrFolder & "DM-Kinds.ut2", lobjMap.ToArray())
        End Using

        Dim lstrOut As String = NewTempDir()
        Assert.Equal({"DM-Kinds_0.bmp", "DM-Kinds_1.bmp", "DM-Kinds_2.bmp"}, Array.ConvertAll(RunDalvaLia(lstrFolder & "DM-Kinds.ut2", lstrOut), AddressOf Path.GetFileName).OrderBy(Function(s) s).ToArray())

        For Each lstrBmp As String In Directory.GetFiles(lstrOut)
            Dim lbytBmp() As Byte = File.ReadAllBytes(lstrBmp)
            ' Each file is a 54-byte header plus 524288 bytes of 32-bit pixels. Offsets 18 and 22
            ' hold the width and height in the BMP info header.
            Assert.Equal(54 + 524288, lbytBmp.Length)
            Assert.Equal(512, BitConverter.ToInt32(lbytBmp, 18))
            Assert.Equal(256, BitConverter.ToInt32(lbytBmp, 22))
        Next
        ' The RGBA rows go out bottom first: the first stored pixel is the last row's first.
        Dim lbytFirst() As Byte = File.ReadAllBytes(lstrOut & "DM-Kinds_0.bmp")
        ' The last row is 255 and its first pixel is 255 × 512 = 130560, so the bytes are 60, 55,
        ' 7 and 255, in the same order as the input.
        Assert.Equal({CByte((255 * 512) Mod 100), CByte(255 Mod 100), CByte(7), CByte(255)}, lbytFirst.Skip(54).Take(4).ToArray())
        Assert.Equal({CByte(0), CByte(0), CByte(255), CByte(255)}, File.ReadAllBytes(lstrOut & "DM-Kinds_1.bmp").Skip(54).Take(4).ToArray())
        Assert.Equal({CByte(0), CByte(255), CByte(0), CByte(255)}, File.ReadAllBytes(lstrOut & "DM-Kinds_2.bmp").Skip(54).Take(4).ToArray())
    End Sub

    <Fact>
    Public Sub AMapWithoutAMarkerWritesNothing()
        Dim lstrFolder As String = NewTempDir()
        ' 5000 zero bytes hold no screenshot marker, so nothing is written.
        File.WriteAllBytes(lstrFolder & "DM-Plain.ut2", New Byte(4999) {})
        Assert.Empty(RunDalvaLia(lstrFolder & "DM-Plain.ut2", NewTempDir()))
    End Sub

    <Fact>
    Public Sub TheSearchHonoursWildcardsAndResumesAfterEachMatch()
        Dim lobjFinder As New clsBoyerMooreSearch
        lobjFinder.ToFind = New Byte() {1, 0, 3}
        ' With no Wildcard set, 0 in ToFind matches any byte. So {1,7,3}, {1,1,3} and {1,9,3}
        ' match at 3, 6 and 13, and {1,2,4} at 10 does not.
        lobjFinder.ToSearch = New Byte() {9, 9, 9, 1, 7, 3, 1, 1, 3, 5, 1, 2, 4, 1, 9, 3}
        Assert.True(lobjFinder.FindNext)
        Assert.Equal(3L, lobjFinder.Position)
        ' Each FindNext resumes after the previous match. It returns False once no match is left.
        Assert.True(lobjFinder.FindNext)
        Assert.Equal(6L, lobjFinder.Position)
        Assert.True(lobjFinder.FindNext)
        Assert.Equal(13L, lobjFinder.Position)
        Assert.False(lobjFinder.FindNext)

        lobjFinder.Wildcard = 255
        lobjFinder.ToFind = New Byte() {64, 128}
        ' Now 255 is the wildcard and 0 is an ordinary byte. Only offset 3 has 64 then 128.
        lobjFinder.ToSearch = New Byte() {0, 0, 64, 64, 128, 0, 128, 64}
        Assert.True(lobjFinder.FindNext)
        Assert.Equal(3L, lobjFinder.Position)
        Assert.False(lobjFinder.FindNext)

        ' A match at the very start, a wildcard as the last byte, and bytes below 16 beside others.
        lobjFinder.ToFind = New Byte() {64, 128}
        ' Giving a new ToFind and ToSearch starts the search again from offset 0.
        lobjFinder.ToSearch = New Byte() {64, 128, 0}
        Assert.True(lobjFinder.FindNext)
        Assert.Equal(0L, lobjFinder.Position)
        ' Wildcard is still 255, so {1,255} matches 1 followed by any byte.
        lobjFinder.ToFind = New Byte() {1, 255}
        lobjFinder.ToSearch = New Byte() {9, 1, 7}
        Assert.True(lobjFinder.FindNext)
        Assert.Equal(1L, lobjFinder.Position)
        lobjFinder.ToFind = New Byte() {1, 35, 4}
        lobjFinder.ToSearch = New Byte() {9, 9, 9, 18, 3, 4}
        Assert.False(lobjFinder.FindNext)
    End Sub

End Class
