Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a registry and folders of their own, a game folder laid out as the game
''' installs it, and calls into the forms' private members as their event handlers make them.
''' </summary>
Public Module Helpers

    Public Const AppKey As String = "Software\evbelor.com\QUANOMEX\Games\UT2003\"
    Public Const GameKey As String = "Software\Unreal Technology\Installed Apps\UT2003"

    ''' <summary>
    ''' The tests' own build folder, which holds the program and its helpers.
    ''' </summary>
    Public ReadOnly BinDir As String = Path.GetDirectoryName(New Uri(GetType(Helpers).Assembly.CodeBase).LocalPath)

    Sub New()
        ' The program's settings go to a registry folder of the tests' own.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", NewTempDir())
        ' Under dotnet test, Mono's Application.StartupPath is the test host's folder, not the
        ' program's: the files the program looks for there are laid out beside it, and the helpers
        ' find their assemblies through MONO_PATH, as start.sh sets it.
        Environment.SetEnvironmentVariable("MONO_PATH", BinDir)
        For Each lstrFile As String In {"managefiles.xml", "DalvaLia.exe", "Unrar.exe"}
            File.Copy(Path.Combine(BinDir, lstrFile), Path.Combine(Application.StartupPath, lstrFile), True)
        Next
    End Sub

    Public Function NewTempDir() As String
        Dim lstrDir As String = Path.Combine(Path.GetTempPath(), "quanomex-tests", Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(lstrDir)
        Return lstrDir
    End Function

    ''' <summary>
    ''' Clears the settings and the install log, and returns a new game folder, registered as the
    ''' program's own setting.
    ''' </summary>
    Public Function NewGame(Optional ByVal pstrLeaveOut As String = "") As String
        Dim lstrGame As String = NewTempDir()
        ClearKey(AppKey)
        ClearKey(GameKey)
        File.Delete(Path.Combine(Application.StartupPath, "InstallLog.xml"))
        For Each lstrFolder As String In {"Maps", "Music", "Textures", "StaticMeshes", "Sounds", "System", "Animations", "KarmaData", "Cache"}
            If lstrFolder <> pstrLeaveOut Then Directory.CreateDirectory(lstrGame & lstrFolder)
        Next
        SetValue("UT2003_Dir", lstrGame.TrimEnd("/"c))
        Return lstrGame
    End Function

    ' Mono keeps the keys that the program left open, so values are cleared rather than keys deleted.
    Public Sub ClearKey(ByVal pstrKey As String)
        Using lobjKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(pstrKey)
            For Each lstrName As String In lobjKey.GetValueNames()
                lobjKey.DeleteValue(lstrName)
            Next
        End Using
    End Sub

    Public Sub SetValue(ByVal pstrName As String, ByVal pobjValue As Object)
        Using lobjKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(AppKey)
            lobjKey.SetValue(pstrName, pobjValue)
        End Using
    End Sub

    Public Function MakeZip(ByVal pstrZip As String, ByVal ParamArray pstrEntries() As String) As String
        ' Entries come in pairs: name, then content.
        Using lobjZip As Compression.ZipArchive = Compression.ZipFile.Open(pstrZip, Compression.ZipArchiveMode.Create)
            For i As Integer = 0 To pstrEntries.Length - 1 Step 2
                Using lobjWriter As New StreamWriter(lobjZip.CreateEntry(pstrEntries(i)).Open())
                    lobjWriter.Write(pstrEntries(i + 1))
                End Using
            Next
        End Using
        Return pstrZip
    End Function

    ''' <summary>
    ''' One embedded screenshot as Screenshots.vb finds it: the marker 64,128 at P, 512 as Int16 at
    ''' P-17 (or 34 there and 512 at P-16), 256 at P-10, the kind at P+2, the image from P+3.
    ''' </summary>
    Public Function Shot(ByVal pbytKind As Byte, ByVal pbytImage() As Byte, Optional ByVal pblnShifted As Boolean = False) As Byte()
        Dim lbytShot(22 + pbytImage.Length) As Byte
        If pblnShifted Then lbytShot(3) = 34 : lbytShot(5) = 2 Else lbytShot(4) = 2
        lbytShot(11) = 1
        lbytShot(20) = 64 : lbytShot(21) = 128 : lbytShot(22) = pbytKind
        pbytImage.CopyTo(lbytShot, 23)
        Return lbytShot
    End Function

    ''' <summary>
    ''' Blocks of a DXT image: 87400 bytes for DXT1, twice that for DXT5, each block repeated.
    ''' </summary>
    Public Function Blocks(ByVal pbytBlock() As Byte) As Byte()
        Dim lbytImage(87400 * pbytBlock.Length \ 8 - 1) As Byte
        For i As Integer = 0 To lbytImage.Length - 1
            lbytImage(i) = pbytBlock(i Mod pbytBlock.Length)
        Next
        Return lbytImage
    End Function

    ''' <summary>
    ''' Checks every archive in the download list, installs them as the Install button does, and
    ''' returns the result list's XML.
    ''' </summary>
    Public Function Install(ByVal pfrmMain As frmMain) As XmlDocument
        For Each lobjItem As ListViewItem In pfrmMain.lvwExtractFiles.Items
            lobjItem.Checked = True
        Next
        CallPrivate(pfrmMain, "ExtractFiles", pfrmMain.lvwExtractFiles.CheckedItems)
        Dim lobjResult As New XmlDocument
        lobjResult.LoadXml(CStr(pfrmMain.lvwInstalledFiles.Tag))
        Return lobjResult
    End Function

    Public Function CallPrivate(ByVal pobjTarget As Object, ByVal pstrName As String, ByVal ParamArray pobjArgs() As Object) As Object
        Return pobjTarget.GetType().GetMethod(pstrName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(pobjTarget, pobjArgs)
    End Function

    Public Function GetPrivate(ByVal pobjTarget As Object, ByVal pstrName As String) As Object
        Return pobjTarget.GetType().GetField(pstrName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(pobjTarget)
    End Function

    ''' <summary>
    ''' Opens the main window as the program does, and returns it.
    ''' </summary>
    Public Function OpenMain() As frmMain
        Dim lfrmMain As New frmMain
        lfrmMain.Show()
        Application.DoEvents()
        Return lfrmMain
    End Function

    ''' <summary>
    ''' Clicks a list's row at its left edge, where the expand and collapse icon is.
    ''' </summary>
    Public Sub ClickIcon(ByVal pfrmMain As frmMain, ByVal plvwList As ListView, ByVal pintRow As Integer)
        Dim lobjBounds As Rectangle = plvwList.Items(pintRow).Bounds
        CallPrivate(pfrmMain, plvwList.Name & "_MouseDown", plvwList, New MouseEventArgs(MouseButtons.Left, 1, 5, lobjBounds.Y + 2, 0))
    End Sub

    Public Function Texts(ByVal plvwList As ListView) As String()
        Return plvwList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>
    ''' Selects a tab by its header, as a click does.
    ''' </summary>
    Public Function ClickTab(ByVal pfrmMain As frmMain, ByVal pintTab As Integer) As frmMain
        pfrmMain.tabMain.SelectedIndex = pintTab
        CallPrivate(pfrmMain, "tabMain_Click", pfrmMain.tabMain, EventArgs.Empty)
        Return pfrmMain
    End Function

    ''' <summary>
    ''' Opens View Installed Files and clicks the type of that name in its tree.
    ''' </summary>
    Public Sub ClickType(ByVal pfrmMain As frmMain, ByVal pstrType As String)
        ClickTab(pfrmMain, 2)
        Application.DoEvents()
        For Each lobjGroup As TreeNode In pfrmMain.tvwFolders.Nodes(0).Nodes
            For Each lobjType As TreeNode In lobjGroup.Nodes
                If lobjType.Text = pstrType Then
                    CallPrivate(pfrmMain, "tvwFolders_MouseDown", pfrmMain.tvwFolders, New MouseEventArgs(MouseButtons.Left, 1, lobjType.Bounds.X + 2, lobjType.Bounds.Y + 2, 0))
                End If
            Next
        Next
    End Sub

End Module

''' <summary>
''' Acts once on the first open form of a type, from a timer on the test's thread, so that a modal
''' dialog can be filled in and closed.
''' </summary>
Public Class WhenShown(Of T As Form)
    Implements IDisposable

    Private ReadOnly mobjAction As Action(Of T)
    Private WithEvents mobjTimer As New Timer

    Public Sub New(ByVal pobjAction As Action(Of T))
        mobjAction = pobjAction
        mobjTimer.Interval = 50
        mobjTimer.Start()
    End Sub

    Private Sub mobjTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mobjTimer.Tick
        For Each lobjForm As Form In New Collections.ArrayList(Application.OpenForms)
            If TypeOf lobjForm Is T And lobjForm.Visible Then
                mobjTimer.Stop()
                mobjAction(CType(lobjForm, T))
                Exit For
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTimer.Dispose()
    End Sub
End Class

''' <summary>
''' Answers the message boxes that the code under test shows: a timer on the test's thread finds
''' each open message box, records its text and closes it with the answer the test chose.
''' </summary>
Public Class MsgBoxes
    Implements IDisposable

    Public ReadOnly Texts As New Collections.Generic.List(Of String)
    Private ReadOnly mintAnswer As DialogResult
    Private WithEvents mobjTimer As New Timer

    Public Sub New(Optional ByVal pintAnswer As DialogResult = DialogResult.Yes)
        mintAnswer = pintAnswer
        mobjTimer.Interval = 50
        mobjTimer.Start()
    End Sub

    Private Sub mobjTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mobjTimer.Tick
        For Each lobjForm As Form In New Collections.ArrayList(Application.OpenForms)
            If lobjForm.GetType().Name = "MessageBoxForm" And lobjForm.Visible Then
                Texts.Add(CStr(lobjForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(lobjForm)))
                lobjForm.DialogResult = mintAnswer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTimer.Dispose()
    End Sub
End Class
