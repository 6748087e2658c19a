' Drives the main window of a manager for downloaded game add-on archives, with four tabs:
' extracting archives from a download folder into the game folder, installing or deleting items in
' the game's cache, browsing installed files with thumbnails, and reviewing or undoing an install
' log. Most actions build an XML instruction string, either by concatenation or with an
' XmlTextWriter over a MemoryStream, and hand it to a helper class; the XML returned is shown in a
' list or tree view. Later click handlers re-parse XML held in a control's Tag with XPath to find
' the record behind a row. Folder paths and settings are read from the registry at load into
' fields shared by all handlers, and switching tab runs that tab's Setup routine, which refills
' its control and chooses the visible toolbar buttons.
Option Explicit On 
Imports System.Xml
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Reflection

Public Class frmMain
    ''' <summary>
    ''' Download folder holding the archives to extract; read from the registry at load and replaced
    ''' by BrowseToFolder, which gives it a trailing backslash.
    ''' </summary>
    Private mstrFolder As String
    ''' <summary>
    ''' Game installation folder, used as the extraction destination, the cache root and the base
    ''' for every launched or previewed file path; empty when the registry has no entry.
    ''' </summary>
    Private mstrUT2003Folder As String
    Private mintNumBots As Integer
    ''' <summary>
    ''' Whichever of the extract list or the cache list was last filled by its Setup routine, so the
    ''' Select All and Clear menu items act on the list the user is looking at.
    ''' </summary>
    Private mobjCurrentListView As System.Windows.Forms.ListView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Calls SetProcessWorkingSetSize on this process with -1 for both sizes, which asks Windows to
    ''' trim the working set as far as it can, and returns that call's result; handlers call it
    ''' after heavy work such as loading XML or thumbnails.
    ''' </summary>
    Public Function SaveMemory() As Integer
        SaveMemory = SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess.Handle, -1, -1)
    End Function

    ''' <summary>
    ''' Reads the folders and settings from the registry, warns if no usable game folder is found,
    ''' and fills the extract list only when the stored download folder exists.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objRegistry As clsRegistry

        objRegistry = New clsRegistry

        mstrUT2003Folder = objRegistry.GetUT2003Dir

        'If the user hasn't installed UT2003 in a regular location then the registry entry wont exist
        If mstrUT2003Folder.Length = 0 Then
            'They could be running the dedicated server (not installed with the setup program)
            If objRegistry.GetServer = False Then
                ' The server flag is set before the message, so on later launches GetServer
                ' returns True and this warning is not shown again; the folder check in the Else
                ' branch then treats the folder as a dedicated server one.
                objRegistry.SetServer(True)
                MsgBox("There doesn't appear to be an installation of UT2003 on this PC." & _
                        "  Please select the dedicated server folder you want to install to from the" & _
                        " preferences screen.", MsgBoxStyle.Exclamation)
            End If
        Else
            Dim objValidate As New clsValidate

            'Check we've got a valid UT2003 folder
            If objValidate.ValidateUT2003Folder(mstrUT2003Folder, objRegistry.GetServer) = False Then
                MsgBox("The folder " & mstrUT2003Folder & " doesn't appear to be a valid installation of UT2003", MsgBoxStyle.Exclamation)
            End If
        End If

        ' These settings load whether or not the game folder checks passed, so the extract tab can
        ' still list archives when the destination is unusable.
        mstrFolder = objRegistry.GetDownloadDir
        mintNumBots = objRegistry.GetNumBots
        ToolTip1.Active = objRegistry.GetToolTips

        ' A missing download folder leaves the list empty and turns the link label into the prompt
        ' that opens the folder browser.
        If System.IO.Directory.Exists(mstrFolder) Then
            'Set the label to the download dir, and list the files
            LinkLabel1.Text = mstrFolder
            Me.Setup_ExtractFiles()
        Else
            LinkLabel1.Text = "Click here to select download directory"
        End If

        Me.SaveMemory()
    End Sub

    ''' <summary>
    ''' Lists the archives in the download folder and shows the toolbar buttons that apply to the
    ''' extract tab; Refresh is visible here and ResyncCache is not.
    ''' </summary>
    Private Function Setup_ExtractFiles() As Boolean
        Dim objExtractFiles As New clsExtract
        Dim strFilelist As String
        Dim objListView As clsListview

        ' clsExtract returns the file list as an XML string, which clsListview turns into rows.
        strFilelist = objExtractFiles.GetFileList(mstrFolder)
        objExtractFiles = Nothing

        lvwExtractFiles.Items.Clear()
        ' The sorter is removed before filling so the rows are added without a comparer attached;
        ' assigning the date sorter afterwards sorts the filled list once, newest first by column
        ' 1.
        lvwExtractFiles.ListViewItemSorter = Nothing

        objListView = New clsListview
        objListView.FillListView(lvwExtractFiles, strFilelist)
        lvwExtractFiles.ListViewItemSorter = New ListViewDateSort(1, SortOrder.Descending)
        objListView = Nothing

        mobjCurrentListView = lvwExtractFiles

        tbrbutInstall.Visible = True
        tbrbutDelete.Visible = True
        tbrbutResyncCache.Visible = False
        tbrbutRefresh.Visible = True
    End Function

    ''' <summary>
    ''' Builds an extract instruction for the given list items and passes it to clsExtract, then
    ''' shows the returned XML of extracted files in the installed-files list. An empty collection
    ''' only shows a message, and an invalid game folder stops before any extraction.
    ''' </summary>
    Private Function ExtractFiles(ByVal pobjCollection As Object) As String
        Dim objItem As ListViewItem
        Dim objRegistry As clsRegistry
        Dim objValidate As clsValidate
        Dim objExtractFiles As clsExtract
        Dim objListView As clsListview
        Dim strInstalled As String

        ' Repaints the form first so a closing menu or dialog does not linger while the extraction
        ' runs.
        Me.Refresh()
        If pobjCollection.count = 0 Then
            MsgBox("There are no files selected to extract", MsgBoxStyle.Information)
            Exit Function
        End If

        objRegistry = New clsRegistry
        objValidate = New clsValidate

        If objValidate.ValidateUT2003Folder(mstrUT2003Folder, objRegistry.GetServer) = True Then
            Dim strInstruction As String

            Me.Cursor = Cursors.WaitCursor

            strInstruction = "<extract source=" & Chr(34)
            strInstruction = strInstruction & mstrFolder
            strInstruction = strInstruction & Chr(34) & " destination=" & Chr(34) & mstrUT2003Folder & Chr(34) & ">"

            For Each objItem In pobjCollection
                strInstruction = strInstruction & "<file name=" & Chr(34)
                ' Item text goes into a quoted attribute, so '&' is escaped to keep the string
                ' parseable as XML; for example "A&B.zip" becomes "A&amp;B.zip".
                strInstruction = strInstruction & Replace(objItem.Text, "&", "&amp;")
                strInstruction = strInstruction & Chr(34) & " />"
            Next

            strInstruction = strInstruction & "</extract>"

            objExtractFiles = New clsExtract
            'So that the extract mode can be reflected by the status bar
            objExtractFiles.frmForm = Me
            strInstalled = objExtractFiles.ExtractFiles(strInstruction, mstrUT2003Folder)
            objExtractFiles = Nothing

            'Print a list of added files into the list
            objListView = New clsListview
            ' "/extracted/archive" selects the top-level rows from the returned XML; each archive
            ' row can then expand into its files through the MouseDown handler.
            objListView.FillExpandedListView(lvwInstalledFiles, strInstalled, "/extracted/archive")
            objListView = Nothing
            Me.Cursor = Cursors.Default

        Else
            MsgBox("The folder " & mstrUT2003Folder & " doesn't appear to be a valid installation of UT2003", MsgBoxStyle.Exclamation)
        End If

        objValidate = Nothing
        objRegistry = Nothing
    End Function

    ''' <summary>
    ''' Shows the folder picker and, unless it was cancelled, stores the chosen folder in the field
    ''' and the registry and refills the extract list from it.
    ''' </summary>
    Private Function BrowseToFolder() As Boolean
        Dim tempDialog As clsFolderBrowser
        Dim objRegistry As clsRegistry

        tempDialog = New clsFolderBrowser
        tempDialog.ShowDialog()

        'If they didn't cancel the dialog then set the label
        'and the folder variable to the new folder

        If tempDialog.Cancelled = False Then
            Me.mstrFolder = tempDialog.DirectoryPath
            'Make sure the folder has a trailing backslash
            If Microsoft.VisualBasic.Right(Me.mstrFolder, 1) <> "\" Then Me.mstrFolder = Me.mstrFolder & "\"

            objRegistry = New clsRegistry
            objRegistry.SetDownloadDir(Me.mstrFolder)
            objRegistry = Nothing

            Me.LinkLabel1.Text = Me.mstrFolder
            Me.Setup_ExtractFiles()
        End If


        tempDialog = Nothing
    End Function

    ''' <summary>
    ''' Extracts one archive picked with the file dialog from any folder, building the same
    ''' single-file extract instruction as ExtractFiles with the archive's own folder as source.
    ''' </summary>
    Private Function OpenFile() As Boolean
        Dim strInstruction As String
        Dim strInstalled As String
        Dim objExtractFiles As clsExtract
        Dim objListView As clsListview

        'Display a dialog box which allows the user to select a .zip file
        OpenFileDialog1.InitialDirectory = mstrFolder
        OpenFileDialog1.Filter = "Compressed Folders (*.zip;*.rar)|*.zip;*.rar"
        OpenFileDialog1.ShowDialog()

        ' If the dialog is cancelled FileName stays as it was, so nothing runs unless it names an
        ' existing file.
        If System.IO.File.Exists(OpenFileDialog1.FileName) Then
            Me.Cursor = Cursors.WaitCursor

            strInstruction = "<extract source=" & Chr(34)
            strInstruction = strInstruction & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName)
            strInstruction = strInstruction & Chr(34) & " destination=" & Chr(34) & mstrUT2003Folder & Chr(34) & ">"

            strInstruction = strInstruction & "<file name=" & Chr(34)
            strInstruction = strInstruction & System.IO.Path.GetFileName(OpenFileDialog1.FileName)

            strInstruction = strInstruction & Chr(34) & " />"

            strInstruction = strInstruction & "</extract>"

            objExtractFiles = New clsExtract
            objExtractFiles.frmForm = Me

            strInstalled = objExtractFiles.ExtractFiles(strInstruction, mstrUT2003Folder)
            objExtractFiles = Nothing

            'Print a list of added files into the list
            objListView = New clsListview
            objListView.FillExpandedListView(lvwInstalledFiles, strInstalled, "/extracted/archive")
            objListView = Nothing
            Me.Cursor = Cursors.Default
        End If

    End Function

    ''' <summary>
    ''' Asks for confirmation, then sends clsExtract a &lt;archive&gt;&lt;delete
    ''' file="..."/&gt;&lt;/archive&gt; document listing full paths of the checked archives, and
    ''' refreshes the extract list afterwards whether or not the delete reported success.
    ''' </summary>
    Private Function DeleteArchive(ByVal pobjCollection As Object) As Boolean
        Dim objItem As ListViewItem
        Dim strXML As String
        Dim objDeleteFiles As clsExtract
        Dim objStream As MemoryStream
        Dim objWriter As XmlTextWriter

        Me.Refresh()
        If pobjCollection.count = 0 Then
            MsgBox("There are no files selected to delete", MsgBoxStyle.Information)
            Exit Function
        End If

        'Get confirmation
        If MsgBox("Please confirm you want to delete the selected files", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor

            objStream = New MemoryStream
            'Create the xml stream
            objWriter = New XmlTextWriter(objStream, System.Text.Encoding.ASCII)

            objWriter.Formatting = Formatting.Indented
            objWriter.Indentation = 4
            objWriter.WriteStartDocument()

            objWriter.WriteStartElement("archive")

            For Each objItem In pobjCollection
                objWriter.WriteStartElement("delete")
                'We need to pass the full file path to the extract object
                'as it hasn't got a reference to the download folder
                objWriter.WriteAttributeString("file", mstrFolder & "\" & objItem.Text)
                objWriter.WriteEndElement()
            Next

            objWriter.WriteEndElement()

            objWriter.WriteEndDocument()
            ' Flush pushes the buffered XML into the stream before it is read back as a string.
            objWriter.Flush()
            objWriter = Nothing

            strXML = MemoryStreamToString(objStream)

            objStream.Close()
            objStream = Nothing

            objDeleteFiles = New clsExtract
            If objDeleteFiles.DeleteArchive(strXML) = True Then
                MsgBox("Files deleted from cache", MsgBoxStyle.Information)
            End If
            objDeleteFiles = Nothing

            'Refresh the listview
            Me.Setup_ExtractFiles()

            Me.Cursor = Cursors.Default
        End If
    End Function

    ''' <summary>
    ''' Sorts the extract list by the clicked column; the two Static variables remember the last
    ''' column and order between clicks. Starting from -1, a first click on column 0 sorts
    ''' ascending, a second click on column 0 descending, and a click on column 1 then starts
    ''' ascending again.
    ''' </summary>
    Private Sub lvwExtractFiles_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwExtractFiles.ColumnClick
        Static intColumn As Integer = -1
        Static objSortOrder As SortOrder = SortOrder.Ascending

        Dim objNewSortOrder As SortOrder


        If intColumn = e.Column Then
            If objSortOrder = SortOrder.Ascending Then
                'Sort in the opposite order
                objNewSortOrder = SortOrder.Descending
            Else
                'Sort in the opposite order
                objNewSortOrder = SortOrder.Ascending
            End If
        Else
            objNewSortOrder = SortOrder.Ascending
        End If

        ' Column 0 sorts as text and column 1 as dates; clicks on other columns assign no sorter
        ' but are still recorded as the last column clicked.
        Select Case e.Column
            Case 0
                lvwExtractFiles.ListViewItemSorter = New ListViewStringSort(0, objNewSortOrder)
            Case 1
                lvwExtractFiles.ListViewItemSorter = New ListViewDateSort(1, objNewSortOrder)
        End Select

        intColumn = e.Column
        objSortOrder = objNewSortOrder
        ' Assigning the sorter above sorts the list at once; clearing it afterwards keeps that
        ' order while leaving later item additions unsorted.
        lvwExtractFiles.ListViewItemSorter = Nothing
    End Sub

    Private Sub lvwInstalledFiles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwInstalledFiles.MouseDown
        Dim objListview As clsListview

        'Expand the item
        objListview = New clsListview
        ' The '<tag>' placeholder in this XPath is filled by clsListview from the clicked row, so
        ' the archive name in the row's Tag selects that archive's file nodes.
        objListview.ExpandItem(lvwInstalledFiles, e, "/extracted/archive[@name='<tag>']/file")
        objListview = Nothing
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        BrowseToFolder()
    End Sub

    ''' <summary>
    ''' Opens the double-clicked file from the installed-files list by finding its record in the XML
    ''' kept in the list's Tag and passing its "path" attribute to clsShell.
    ''' </summary>
    Private Sub lvwInstalledFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwInstalledFiles.DoubleClick
        Dim objDoc As XmlDocument
        Dim objNode As XmlNode
        Dim strPath As String
        Dim strFilename As String
        Dim objShell As clsShell

        If lvwInstalledFiles.SelectedItems.Count <> 1 Then Exit Sub

        objDoc = New XmlDocument
        ' Load the DOM
        objDoc.LoadXml(CStr(lvwInstalledFiles.Tag))

        ' Row tags that start with "=" mark file rows, and the rest of the tag is the archive
        ' name; archive rows use other prefixes and are ignored here. For a tag of "=maps.zip",
        ' strPath becomes "maps.zip".
        If Microsoft.VisualBasic.Left(CStr(lvwInstalledFiles.SelectedItems(0).Tag), 1) = "=" Then
            strPath = Microsoft.VisualBasic.Right(CStr(lvwInstalledFiles.SelectedItems(0).Tag), Len((lvwInstalledFiles.SelectedItems(0).Tag)) - 1)
            ' Row text is trimmed because file rows can carry leading spaces that set them apart
            ' from their archive row.
            strFilename = Trim(lvwInstalledFiles.SelectedItems(0).Text)
            objNode = objDoc.SelectSingleNode("/extracted/archive[@name=" & Chr(34) & strPath & Chr(34) & "]/file[@name=" & Chr(34) & strFilename & Chr(34) & "]")

            objShell = New clsShell
            objShell.LaunchFile(objNode.Attributes.GetNamedItem("path").Value, mstrUT2003Folder, Me)
            objShell = Nothing

            objNode = Nothing
            Me.SaveMemory()
        End If
        objDoc = Nothing
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        ' Open and Browse apply only on the extract tab (index 0), so the menu item does nothing
        ' on other tabs.
        If tabMain.SelectedIndex = 0 Then
            OpenFile()
        End If
    End Sub

    Private Sub mnuFileBrowseToFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileBrowseToFolder.Click
        If tabMain.SelectedIndex = 0 Then
            BrowseToFolder()
        End If
    End Sub

    ''' <summary>
    ''' Fills the folder tree with the installed-file categories returned by clsManageFiles for the
    ''' game folder and hides all four context toolbar buttons. If the folder fails validation the
    ''' tree keeps its previous contents.
    ''' </summary>
    Private Function Setup_ManageFiles() As Boolean
        '1. Loop through files
        '2. Look for matching file(s) in bots.xml, copy matching records to output file
        '3. Convert output file to a DOM
        '4. Populate treeview
        Dim objRegistry As clsRegistry
        Dim objValidate As clsValidate
        Dim objManageFiles As clsManageFiles
        Dim objTreeView As clsTreeView
        Dim strFiles As String

        objRegistry = New clsRegistry
        objValidate = New clsValidate
        If objValidate.ValidateUT2003Folder(mstrUT2003Folder, objRegistry.GetServer) = True Then
            objManageFiles = New clsManageFiles
            strFiles = objManageFiles.GetManageFiles(mstrUT2003Folder)
            objManageFiles = Nothing

            tvwFolders.Nodes.Clear()
            objTreeview = New clsTreeView
            objTreeview.FillTreeView(tvwFolders, strFiles)
            objTreeview = Nothing

        End If
        objValidate = Nothing
        objRegistry = Nothing

        tbrbutInstall.Visible = False
        tbrbutDelete.Visible = False
        tbrbutResyncCache.Visible = False
        tbrbutRefresh.Visible = False
    End Function

    ''' <summary>
    ''' Shows in the manage-files list the files under the clicked tree node. Each node's Tag holds
    ''' an element name or path, used in "//" + Tag both to find the node in the tree's XML and,
    ''' with "/file", as the list's Tag for later lookups.
    ''' </summary>
    Private Sub tvwFolders_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwFolders.MouseDown
        Dim objPoint As Point
        Dim objTreeNode As TreeNode
        Dim objDoc As XmlDocument
        Dim objNode As XmlNode
        Dim objListview As clsListview

        objPoint = New Point(e.X, e.Y)
        objTreenode = Me.tvwFolders.GetNodeAt(objPoint)

        ' The thumbnail strip is cleared on every press, even when the click misses all nodes, so
        ' stale previews of the previous selection never remain.
        Thumbnail1.Clear()
        If Not objTreeNode Is Nothing Then
            lvwManageFiles.Items.Clear()
            lvwManageFiles.ListViewItemSorter = Nothing
            objDoc = New XmlDocument
            objDoc.LoadXml(CStr(tvwFolders.Tag))
            objNode = objDoc.SelectSingleNode("//" & objTreeNode.Tag)
            If Not objNode Is Nothing Then
                lvwManageFiles.Tag = "//" & objTreeNode.Tag & "/file"
                'Now expand it
                objListview = New clsListview

                objListview.FillListView(lvwManageFiles, objNode.OuterXml)
                lvwManageFiles.ListViewItemSorter = New ListViewStringSort(0, SortOrder.Ascending)
                objListview = Nothing

                ' Colouring runs after the list is filled because it walks the list's current
                ' items.
                Me.HighlightOfficialFiles()
                Me.SaveMemory()
            End If

        End If
        objTreeNode = Nothing

    End Sub

    ''' <summary>
    ''' Colours rows of the manage-files list whose names appear in OfficialFiles.xml, read from the
    ''' current working directory, and does nothing if that file is missing.
    ''' </summary>
    Private Function HighlightOfficialFiles() As Object
        Dim objItem As ListViewItem
        Dim objDoc As XmlDocument
        Dim objNode As XmlNode
        Dim strFilename As String
        Dim strColour() As String

        If System.IO.File.Exists("OfficialFiles.xml") = False Then
            Exit Function
        End If

        objDoc = New XmlDocument
        objDoc.Load("OfficialFiles.xml")

        For Each objItem In Me.lvwManageFiles.Items
            ' Names are lowercased before matching and the XPath compares text exactly, so entries
            ' in OfficialFiles.xml must be written in lower case to match.
            strFilename = objItem.Text.ToLower
            objNode = objDoc.SelectSingleNode("//file[text()=""" & strFilename & """]")
            If Not objNode Is Nothing Then
                Try
                    ' The parent element's "colour" attribute holds four comma-separated numbers
                    ' passed to FromArgb as alpha, red, green and blue; "255,0,128,0" gives opaque
                    ' green. A missing attribute, fewer than four parts, non-numeric text or
                    ' values outside 0 to 255 all throw, and the empty Catch leaves that row in
                    ' its default colour.
                    strColour = objNode.ParentNode.Attributes("colour").Value.Split(","c)
                    objItem.ForeColor = System.Drawing.Color.FromArgb(CInt(strColour(0)), CInt(strColour(1)), CInt(strColour(2)), CInt(strColour(3)))
                Catch
                End Try
                objNode = Nothing
            End If
        Next

        objDoc = Nothing
    End Function

    ''' <summary>
    ''' Searches the file nodes of searchable categories in the tree's XML for names containing the
    ''' text, ignoring case, and shows the matches in the manage-files list.
    ''' </summary>
    Private Function PerformSearch(ByVal pstrText As String) As Boolean
        Dim objDoc As XmlDocument
        Dim objNodeList As XmlNodeList
        Dim objNode As XmlNode
        Dim objStream As MemoryStream
        Dim objWriter As XmlTextWriter
        Dim objListview As clsListview

        ' Empty search text does nothing, and if no category is marked search='true' the list is
        ' left as it was; if categories exist but nothing matches, the list is emptied.
        If pstrText.Length > 0 Then
            objDoc = New XmlDocument
            objDoc.LoadXml(CStr(tvwFolders.Tag))
            objNodeList = objDoc.SelectNodes("//type[@search='true']/file")
            If objNodeList.Count > 0 Then
                objStream = New MemoryStream
                objWriter = New XmlTextWriter(objStream, System.Text.Encoding.ASCII)
                objWriter.Formatting = Formatting.Indented
                objWriter.Indentation = 4

                objWriter.WriteStartDocument()
                objWriter.WriteStartElement("files")

                For Each objNode In objNodeList
                    If InStr(LCase(objNode.Attributes("name").Value), LCase(pstrText)) > 0 Then
                        objWriter.WriteStartElement("file")
                        objWriter.WriteAttributeString("name", objNode.Attributes("name").Value)
                        objWriter.WriteAttributeString("type", "file")
                        objWriter.WriteEndElement()
                    End If
                Next

                objWriter.WriteEndElement()
                objWriter.WriteEndDocument()
                objWriter.Flush()

                'Clear the listview
                lvwManageFiles.Items.Clear()
                ' The list's Tag is set to a path that reaches every file node, since search
                ' results span several categories.
                lvwManageFiles.Tag = "//file"
                lvwManageFiles.ListViewItemSorter = Nothing
                objListview = New clsListview

                objListview.FillListView(lvwManageFiles, MemoryStreamToString(objStream))
                lvwManageFiles.ListViewItemSorter = New ListViewStringSort(0, SortOrder.Ascending)
                objListview = Nothing

                objStream.Close()
                objStream = Nothing
            End If

            objNodeList = Nothing
            objDoc = Nothing
        End If
    End Function

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        PerformSearch(txtSearch.Text)
    End Sub

    Private Sub txtSearch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress
        If e.KeyChar = Chr(13) Then
            PerformSearch(txtSearch.Text)
        End If
    End Sub

    ''' <summary>
    ''' Opens the double-clicked managed file: its path is the game folder, then the parent
    ''' category's "folder" attribute, then the file name. The lookup takes the first file node with
    ''' that name across all categories, so duplicate names resolve to the first one found.
    ''' </summary>
    Private Sub lvwManageFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwManageFiles.DoubleClick
        Dim objDoc As XmlDocument
        Dim objNode As XmlNode
        Dim strPath As String
        Dim objShell As clsShell

        If lvwManageFiles.SelectedItems.Count <> 1 Then Exit Sub

        objDoc = New XmlDocument
        ' Load the DOM
        objDoc.LoadXml(CStr(tvwFolders.Tag))

        objNode = objDoc.SelectSingleNode("//file[@name=" & Chr(34) & lvwManageFiles.SelectedItems(0).Text & Chr(34) & "]")
        If Not objNode Is Nothing Then
            strPath = mstrUT2003Folder & objNode.ParentNode.Attributes.GetNamedItem("folder").Value & "\" & lvwManageFiles.SelectedItems(0).Text

            objShell = New clsShell
            objShell.LaunchFile(strPath, mstrUT2003Folder, Me)
            objShell = Nothing
            Me.SaveMemory()
        End If

        objDoc = Nothing
        objNode = Nothing

    End Sub

    ''' <summary>
    ''' Generates and shows preview thumbnails for the single selected file by running a helper
    ''' program and then loading the bitmaps it writes into a temp Screenshots folder.
    ''' </summary>
    Private Sub lvwManageFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwManageFiles.SelectedIndexChanged
        Dim objDoc As XmlDocument
        Dim objNode As XmlNode
        Dim strThumbnailDir As String
        Dim i As Short
        Dim strFullpath As String
        Dim intScreenshots As Short
        Dim objProcess As System.Diagnostics.Process

        If lvwManageFiles.SelectedItems.Count <> 1 Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        lvwManageFiles.Refresh()
        objDoc = New XmlDocument
        ' Load the DOM
        objDoc.LoadXml(CStr(tvwFolders.Tag))

        ' The file is found by name anywhere in the tree's XML, as in the double-click handler,
        ' and its full path is built the same way.
        objNode = objDoc.SelectSingleNode("//file[@name=" & Chr(34) & lvwManageFiles.SelectedItems(0).Text & Chr(34) & "]")
        If Not objNode Is Nothing Then
            strFullpath = mstrUT2003Folder & objNode.ParentNode.Attributes.GetNamedItem("folder").Value & "\" & lvwManageFiles.SelectedItems(0).Text
            Dim objTemp As New clsTemp
            strThumbnailDir = objTemp.GetTempDir & "Screenshots\"
            objTemp = Nothing

            objProcess = New System.Diagnostics.Process
            objProcess.StartInfo.FileName() = Application.StartupPath & "\" & "DalvaLia.exe"
            objProcess.StartInfo.Arguments() = Chr(34) & strFullpath & "," & strThumbnailDir & "," & Me.Handle.ToString & Chr(34)
            ' The helper receives its three values as one quoted, comma-joined argument (file path,
            ' thumbnail folder, then this window's handle), not as separate space-delimited
            ' arguments.
            objProcess.StartInfo.UseShellExecute() = False
            ' The helper runs hidden, and WaitForExit blocks the form until it finishes, so the
            ' thumbnails exist before the folder is scanned.
            objProcess.StartInfo.CreateNoWindow = True
            objProcess.StartInfo.RedirectStandardOutput = True
            objProcess.Start()
            objProcess.WaitForExit()
            objProcess = Nothing

            ' UBound of the matched file array plus one gives the count, and an empty array gives
            ' -1, so the count is 0. For "DM-Foo.ut2" the pattern is "DM-Foo_*.bmp"; three matches
            ' give UBound 2 and a count of 3.
            intScreenshots = Microsoft.VisualBasic.UBound(Directory.GetFiles(strThumbnailDir, System.IO.Path.GetFileNameWithoutExtension(strFullpath) & "_*.bmp")) + 1

            Thumbnail1.Clear()
            If intScreenshots > 0 Then
                Dim strImage As String
                For i = 0 To intScreenshots - 1
                    ' Images are loaded by index from 0 to count minus 1, which relies on the
                    ' helper naming them "_0.bmp", "_1.bmp" and so on without gaps.
                    strImage = strThumbnailDir & System.IO.Path.GetFileNameWithoutExtension(strFullpath) & "_" & i & ".bmp"
                    Thumbnail1.AddImage(strImage)
                Next
            Else
                ' When no thumbnails were produced, a placeholder image is read from the resources
                ' embedded in the entry assembly.
                Thumbnail1.AddImage(System.Drawing.Image.FromStream(System.Reflection.Assembly.GetEntryAssembly.GetManifestResourceStream("QUANOMEX.Unavailable.jpg")))
            End If
        End If
        objDoc = Nothing
        objNode = Nothing

        SaveMemory()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Launches the clicked thumbnail's file; an empty file name means no real image was clicked,
    ''' so nothing is launched. Here the download folder is passed to clsShell, where the other
    ''' launch calls pass the game folder.
    ''' </summary>
    Private Sub Thumbnail1_ThumbClick(ByVal Filename As String) Handles Thumbnail1.ThumbClick
        Dim objShell As clsShell

        If Filename.Length > 0 Then
            'Send the full path and Filename we want to check to server.ini to the file launcher
            objShell = New clsShell
            objShell.LaunchFile(Filename, mstrFolder, Me)
            objShell = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Lists the game cache contents from clsCache, sorted by name, and shows Install, Delete and
    ''' ResyncCache but not Refresh.
    ''' </summary>
    Private Function Setup_Cache()
        Dim objCache As clsCache
        Dim objListView As clsListview
        Dim strFilelist As String

        objCache = New clsCache
        strFilelist = objCache.GetCache(mstrUT2003Folder)
        objCache = Nothing

        lvwCacheList.Items.Clear()
        lvwCacheList.ListViewItemSorter = Nothing

        objListView = New clsListview
        objListView.FillListView(lvwCacheList, strFilelist)
        lvwCacheList.ListViewItemSorter = New ListViewStringSort(0, SortOrder.Ascending)
        objListView = Nothing

        mobjCurrentListView = lvwCacheList

        tbrbutInstall.Visible = True
        tbrbutDelete.Visible = True
        tbrbutResyncCache.Visible = True
        tbrbutRefresh.Visible = False
    End Function

    ''' <summary>
    ''' Sends clsCache an instruction of the form &lt;cache path="game folder"&gt;&lt;install
    ''' file="..."/&gt;&lt;/cache&gt; for the checked cache items, then reloads the cache list.
    ''' Validation passes False for the server flag here instead of the registry value.
    ''' </summary>
    Private Function InstallFromCache(ByVal pobjCollection As Object) As Boolean
        Dim objItem As ListViewItem
        Dim objValidate As clsValidate
        Dim objCache As clsCache
        Dim objStream As MemoryStream
        Dim strInstruction As String
        Dim objWriter As XmlTextWriter

        Me.Refresh()
        If pobjCollection.count = 0 Then
            MsgBox("There are no files selected to install", MsgBoxStyle.Information)
            Exit Function
        End If

        objValidate = New clsValidate

        If objValidate.ValidateUT2003Folder(mstrUT2003Folder, False) = True Then
            Me.Cursor = Cursors.WaitCursor

            objStream = New MemoryStream
            'Create the xml stream
            objWriter = New XmlTextWriter(objStream, System.Text.Encoding.ASCII)

            objWriter.Formatting = Formatting.Indented
            objWriter.Indentation = 4
            objWriter.WriteStartDocument()

            objWriter.WriteStartElement("cache")
            objWriter.WriteAttributeString("path", mstrUT2003Folder)

            For Each objItem In pobjCollection
                objWriter.WriteStartElement("install")
                ' Column index 2 of each cache row holds the identifier clsCache needs to locate
                ' the cached file.
                objWriter.WriteAttributeString("file", objItem.SubItems(2).Text)
                objWriter.WriteEndElement()
            Next

            objWriter.WriteEndElement()
            objWriter.WriteEndDocument()
            objWriter.Flush()
            objWriter = Nothing

            strInstruction = MemoryStreamToString(objStream)

            objStream.Close()
            objStream = Nothing

            objCache = New clsCache
            If objCache.InstallFromCache(strInstruction) = True Then
                MsgBox("Files installed from cache", MsgBoxStyle.Information)
            End If

            objCache = Nothing

            'Refresh the listview
            Me.Setup_Cache()

            Me.Cursor = Cursors.Default

        Else
            MsgBox("The folder " & mstrUT2003Folder & " doesn't appear to be a valid installation of UT2003", MsgBoxStyle.Exclamation)
        End If

        objValidate = Nothing
    End Function

    ''' <summary>
    ''' Asks clsCache to bring the cache index file in the game folder back in line with the cache
    ''' folder's contents and reports when it succeeds; the list is not reloaded.
    ''' </summary>
    Private Function ResyncCache() As Boolean
        Dim objCache As clsCache

        objCache = New clsCache

        If objCache.ResyncCacheIni(mstrUT2003Folder) = True Then
            MsgBox("Cache.ini synchronized with Cache Folder", MsgBoxStyle.Information)
        End If
        objCache = Nothing
    End Function

    ''' <summary>
    ''' Like InstallFromCache but builds &lt;delete file="..."/&gt; entries after a confirmation
    ''' prompt; a "No" answer skips validation and leaves everything unchanged.
    ''' </summary>
    Private Function DeleteCacheItems(ByVal pobjCollection As Object) As Boolean
        Dim objItem As ListViewItem
        Dim objValidate As clsValidate
        Dim objCache As clsCache
        Dim objStream As MemoryStream
        Dim strInstruction As String
        Dim objWriter As XmlTextWriter

        Me.Refresh()
        If pobjCollection.count = 0 Then
            MsgBox("There are no files selected to delete", MsgBoxStyle.Information)
            Exit Function
        End If

        'Get confirmation
        If MsgBox("Please confirm you want to delete the selected files", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            objValidate = New clsValidate

            If objValidate.ValidateUT2003Folder(mstrUT2003Folder, False) = True Then
                Me.Cursor = Cursors.WaitCursor

                objStream = New MemoryStream
                'Create the xml stream
                objWriter = New XmlTextWriter(objStream, System.Text.Encoding.ASCII)

                objWriter.Formatting = Formatting.Indented
                objWriter.Indentation = 4
                objWriter.WriteStartDocument()

                objWriter.WriteStartElement("cache")
                objWriter.WriteAttributeString("path", mstrUT2003Folder)

                For Each objItem In pobjCollection
                    objWriter.WriteStartElement("delete")
                    objWriter.WriteAttributeString("file", objItem.SubItems(2).Text)
                    objWriter.WriteEndElement()
                Next

                objWriter.WriteEndElement()
                objWriter.WriteEndDocument()
                objWriter.Flush()
                objWriter = Nothing

                strInstruction = MemoryStreamToString(objStream)

                objStream.Close()
                objStream = Nothing

                objCache = New clsCache
                If objCache.DeleteFromCache(strInstruction) = True Then
                    MsgBox("Files deleted from cache", MsgBoxStyle.Information)
                End If

                objCache = Nothing

                'Refresh the listview
                Me.Setup_Cache()

                Me.Cursor = Cursors.Default

            Else
                MsgBox("The folder " & mstrUT2003Folder & " doesn't appear to be a valid installation of UT2003", MsgBoxStyle.Exclamation)
            End If
        End If
    End Function

    ''' <summary>
    ''' Same toggle logic as the extract list's column click, but every column of the cache list
    ''' sorts as text.
    ''' </summary>
    Private Sub lvwCacheList_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwCacheList.ColumnClick
        Static intColumn As Integer = -1
        Static objSortOrder As SortOrder = SortOrder.Ascending

        Dim objNewSortOrder As SortOrder

        If intColumn = e.Column Then
            If objSortOrder = SortOrder.Ascending Then
                'Sort in the opposite order
                objNewSortOrder = SortOrder.Descending
            Else
                'Sort in the opposite order
                objNewSortOrder = SortOrder.Ascending
            End If
        Else
            objNewSortOrder = SortOrder.Ascending
        End If

        lvwCacheList.ListViewItemSorter = New ListViewStringSort(e.Column, objNewSortOrder)

        intColumn = e.Column
        objSortOrder = objNewSortOrder
        lvwCacheList.ListViewItemSorter = Nothing
    End Sub

    ''' <summary>
    ''' Rechecks the install log against the files on disk through clsExtract, writes the checked
    ''' result back to InstallLog.xml in the application folder, and shows it as expandable archive
    ''' rows. With no log file it exits before touching the list or the toolbar buttons.
    ''' </summary>
    Private Function Setup_InstallationLog() As Boolean
        Dim objDoc As XmlDocument
        Dim objExtract As clsExtract
        Dim objListview As clsListview
        Dim strValidationRecord As String

        objDoc = New XmlDocument
        If System.IO.File.Exists(Application.StartupPath & "\InstallLog.xml") = False Then Exit Function

        objDoc.Load(Application.StartupPath & "\InstallLog.xml")
        objExtract = New clsExtract
        strValidationRecord = objExtract.ValidateCacheFiles(objDoc.OuterXml)
        objDoc.LoadXml(strValidationRecord)
        objExtract = Nothing
        ' Saving here means records changed by ValidateCacheFiles persist, so the next load starts
        ' from the checked log.
        objDoc.Save(Application.StartupPath & "\InstallLog.xml")

        lvwInstallLog.Items.Clear()
        objListview = New clsListview
        objListview.FillExpandedListView(lvwInstallLog, objDoc.OuterXml, "/log/archive")
        objListview = Nothing

        tbrbutInstall.Visible = False
        tbrbutDelete.Visible = True
        tbrbutResyncCache.Visible = False
        tbrbutRefresh.Visible = False
    End Function

    ''' <summary>
    ''' Uninstalls the selected install log entry, either a whole archive or one file, by passing
    ''' its XML node to clsExtract, then reloads the log and reselects the same position.
    ''' </summary>
    Private Function Delete_LogItem() As Boolean
        Dim objDoc As XmlDocument
        Dim objNode As XmlNode
        Dim strTag As Object
        Dim strName As Object
        Dim objExtract As clsExtract
        Dim intIndex As Integer

        If lvwInstallLog.SelectedItems.Count <> 1 Then Exit Function

        objDoc = New XmlDocument
        ' Load the DOM
        objDoc.LoadXml(CStr(lvwInstallLog.Tag))

        ' The first character of the row Tag marks the row kind, "+" or "-" for an archive row
        ' (expanded or not) and "=" for a file row, and the remainder is the archive's file name.
        strTag = Microsoft.VisualBasic.Left(CStr(lvwInstallLog.SelectedItems(0).Tag), 1)
        strName = Microsoft.VisualBasic.Right(CStr(lvwInstallLog.SelectedItems(0).Tag), Len((lvwInstallLog.SelectedItems(0).Tag)) - 1)

        Select Case strTag
            Case "+", "-"
                ' Delete archive
                If Microsoft.VisualBasic.Left(strName, 5) = "Cache" Then
                    MsgBox("Please use the Cache Manager to delete cache files", MsgBoxStyle.Information)
                Else
                    If MsgBox("Are you sure you want to uninstall the seleted file(s), and delete the archive?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        objNode = objDoc.SelectSingleNode("/log/archive[@filename=" & Chr(34) & strName & Chr(34) & "]")
                    End If
                End If

            Case "="
                'Delete file
                If MsgBox("Are you sure you want to uninstall the seleted file?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    objNode = objDoc.SelectSingleNode("/log/archive[@filename=" & Chr(34) & strName & Chr(34) & "]/file[@filename=" & Chr(34) & Trim(lvwInstallLog.SelectedItems(0).Text) & Chr(34) & "]")
                End If
        End Select

        ' objNode is Nothing when the user answered No, the entry was not found or the tag had
        ' another prefix, and in all those cases nothing is deleted or refreshed.
        If Not objNode Is Nothing Then
            ' Call object
            objExtract = New clsExtract
            objExtract.DeleteLoggedFile(objNode.OuterXml)
            objExtract = Nothing
            ' The index is captured before the reload because refreshing the list replaces its
            ' items and the selection.
            intIndex = lvwInstallLog.SelectedItems(0).Index

            ' Refresh list
            Setup_InstallationLog()

            ' Reselect last selected item
            If intIndex < lvwInstallLog.Items.Count Then
                lvwInstallLog.Items.Item(intIndex).Selected = True
                lvwInstallLog.Items.Item(intIndex).EnsureVisible()
            End If
        End If
        objNode = Nothing
    End Function

    Private Sub lvwInstallLog_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwInstallLog.MouseDown
        Dim objListview As clsListview

        ' Expand the item
        objListview = New clsListview
        ' The log keys archives by a "filename" attribute, where the installed-files list uses
        ' "name", so this XPath differs from the one in lvwInstalledFiles_MouseDown.
        objListview.ExpandItem(lvwInstallLog, e, "/log/archive[@filename='<tag>']/file")
        objListview = Nothing
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Dispatches toolbar buttons by their Tag and then by the selected tab (0 extract, 1 cache, 2
    ''' manage, 3 log); combinations not listed do nothing, which matches the buttons each Setup
    ''' routine hides.
    ''' </summary>
    Private Sub tbrButtons_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrButtons.ButtonClick
        Select Case e.Button.Tag
            Case "Open"
                If tabMain.SelectedIndex = 0 Then
                    Me.OpenFile()
                End If
            Case "Browse"
                If tabMain.SelectedIndex = 0 Then
                    BrowseToFolder()
                End If

            Case "Install"
                Select Case tabMain.SelectedIndex
                    Case 0
                        Me.ExtractFiles(lvwExtractFiles.CheckedItems)
                    Case 1
                        Me.InstallFromCache(lvwCacheList.CheckedItems)
                End Select

            Case "Delete"
                Select Case tabMain.SelectedIndex
                    Case 0
                        Me.DeleteArchive(lvwExtractFiles.CheckedItems)
                    Case 1
                        Me.DeleteCacheItems(lvwCacheList.CheckedItems)
                    Case 3
                        Me.Delete_LogItem()
                End Select

            Case "ResyncCache"
                Select Case tabMain.SelectedIndex
                    Case 1
                        Me.ResyncCache()
                End Select

            Case "Refresh"
                Select Case tabMain.SelectedIndex
                    Case 0
                        Me.Setup_ExtractFiles()
                End Select
        End Select

        Me.SaveMemory()
    End Sub

    ''' <summary>
    ''' The tooltip setting is re-read from the registry after the preferences dialog closes so a
    ''' change made there takes effect at once.
    ''' </summary>
    Private Sub mnuToolsPreferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsPreferences.Click
        Dim objPreferences As frmPreferences
        Dim objRegistry As clsRegistry

        objPreferences = New frmPreferences
        objPreferences.ShowDialog()
        objPreferences = Nothing

        objRegistry = New clsRegistry
        ToolTip1.Active = objRegistry.GetToolTips
        objRegistry = Nothing
    End Sub

    ''' <summary>
    ''' Tab changes are handled on Click, and each tab's list is rebuilt from disk and the registry
    ''' every time it is selected.
    ''' </summary>
    Private Sub tabMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabMain.Click
        Select Case tabMain.SelectedIndex
            Case 0
                Me.Setup_ExtractFiles()
            Case 1
                Me.Setup_Cache()
            Case 2
                Me.Setup_ManageFiles()
            Case 3
                Me.Setup_InstallationLog()
        End Select
        Me.SaveMemory()
    End Sub

    ''' <summary>
    ''' Any tab other than the extract tab sends the cache list's checked items to InstallFromCache.
    ''' </summary>
    Private Sub mnuInstallChecked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInstallChecked.Click
        If tabMain.SelectedIndex = 0 Then
            Me.ExtractFiles(lvwExtractFiles.CheckedItems)
        Else
            Me.InstallFromCache(lvwCacheList.CheckedItems)
        End If
    End Sub

    Private Sub mnuInstallSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInstallSelectAll.Click
        Dim objItem As ListViewItem

        For Each objItem In mobjCurrentListView.Items
            objItem.Checked = True
        Next
    End Sub

    Private Sub mnuInstallClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInstallClear.Click
        Dim objItem As ListViewItem

        For Each objItem In mobjCurrentListView.CheckedItems
            objItem.Checked = False
        Next
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Dim objAbout As frmAbout
        objAbout = New frmAbout
        objAbout.ShowDialog()
        objAbout = Nothing
    End Sub

    ''' <summary>
    ''' Removes the temp folder, which holds the generated thumbnails, when the window closes, and
    ''' asks the user to delete it by hand if that fails.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim objTemp As clsTemp
        Dim strDir As String
        Dim objError As Boolean

        objTemp = New clsTemp
        strDir = objTemp.GetTempDir()

        If System.IO.Directory.Exists(strDir) Then
            If objTemp.DeleteTempDir(strDir) = False Then objError = True
        End If

        If objError = True Then
            MsgBox("An error occured deleting " & strDir & vbCrLf & "Please delete the directory manually", MsgBoxStyle.Exclamation)
        End If

        objTemp = Nothing

    End Sub

    ''' <summary>
    ''' Compares the running assembly's version with the latest version reported by
    ''' clsCheckForUpdate; any exception raised by the check is caught and its message shown
    ''' instead.
    ''' </summary>
    Private Sub mnuHelpCheckForUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpCheckForUpdate.Click
        Dim objCheck As clsCheckForUpdate

        objCheck = New clsCheckForUpdate
        objCheck.URL = "http://updates.example/QUANOMEX/UT2003/version.txt"
        objCheck.CurrentVersion = Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

        Try
            If objCheck.UpdateAvailable = True Then
                MessageBox.Show("Version " & objCheck.LatestVersion & " is available for download from http://www.quanomex-downloads.example", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("No update available", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "Please visit http://www.quanomex-downloads.example for update news", "QUANOMEX for UT2003", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        objCheck = Nothing

        Me.SaveMemory()

    End Sub

    ''' <summary>
    ''' Asks clsUpdateXml to refresh the data behind the manage-files tab; the tree is not rebuilt
    ''' until that tab is selected again.
    ''' </summary>
    Private Sub mnuHelpUpdateManageFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpUpdateManageFiles.Click
        Dim objUpdate As clsUpdateXml

        objUpdate = New clsUpdateXml
        objUpdate.UpdateManageFiles()
        objUpdate = Nothing

        Me.SaveMemory()
    End Sub

    ''' <summary>
    ''' Asks clsUpdateXml to refresh the official-files data, which HighlightOfficialFiles reads on
    ''' the next fill of the manage-files list.
    ''' </summary>
    Private Sub mnuFileUpdateOfficialFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileUpdateOfficialFiles.Click
        Dim objUpdate As clsUpdateXml

        objUpdate = New clsUpdateXml
        objUpdate.UpdateOfficialFiles()
        objUpdate = Nothing

        Me.SaveMemory()
    End Sub
End Class
