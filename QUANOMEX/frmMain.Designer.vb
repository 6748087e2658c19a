Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbrbutRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuFileUpdateOfficialFiles As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpUpdateManageFiles As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpCheckForUpdate As System.Windows.Forms.MenuItem
    Friend WithEvents tbrbutResyncCache As System.Windows.Forms.ToolBarButton
    Friend WithEvents Thumbnail1 As Thumbnail
    Friend WithEvents lvwInstallLog As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents imglstFileIcons As System.Windows.Forms.ImageList
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lvwManageFiles As System.Windows.Forms.ListView
    Friend WithEvents tvwFolders As System.Windows.Forms.TreeView
    Friend WithEvents lvwCacheList As System.Windows.Forms.ListView
    Friend WithEvents chdInstalledFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents chdCacheName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCacheType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCacheFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuToolsPreferences As System.Windows.Forms.MenuItem
    Friend WithEvents imglstToolbar As System.Windows.Forms.ImageList
    Friend WithEvents tbrbutBrowse As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrbutDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrbutInstall As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrbutOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents imglstPlusMinus As System.Windows.Forms.ImageList
    Friend WithEvents tbrButtons As System.Windows.Forms.ToolBar
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileBrowseToFolder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents mnuInstallClear As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInstallSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInstallSplitter As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInstallChecked As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents chdSourceName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwExtractFiles As System.Windows.Forms.ListView
    Friend WithEvents lvwInstalledFiles As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Installed As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.mnuFileBrowseToFolder = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuToolsPreferences = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuHelpCheckForUpdate = New System.Windows.Forms.MenuItem
        Me.mnuHelpUpdateManageFiles = New System.Windows.Forms.MenuItem
        Me.mnuFileUpdateOfficialFiles = New System.Windows.Forms.MenuItem
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lvwInstalledFiles = New System.Windows.Forms.ListView
        Me.chdFilename = New System.Windows.Forms.ColumnHeader
        Me.chdType = New System.Windows.Forms.ColumnHeader
        Me.Installed = New System.Windows.Forms.ColumnHeader
        Me.imglstPlusMinus = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.lvwExtractFiles = New System.Windows.Forms.ListView
        Me.chdSourceName = New System.Windows.Forms.ColumnHeader
        Me.chdDate = New System.Windows.Forms.ColumnHeader
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.mnuInstallChecked = New System.Windows.Forms.MenuItem
        Me.mnuInstallSplitter = New System.Windows.Forms.MenuItem
        Me.mnuInstallSelectAll = New System.Windows.Forms.MenuItem
        Me.mnuInstallClear = New System.Windows.Forms.MenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lvwCacheList = New System.Windows.Forms.ListView
        Me.chdCacheFilename = New System.Windows.Forms.ColumnHeader
        Me.chdCacheType = New System.Windows.Forms.ColumnHeader
        Me.chdCacheName = New System.Windows.Forms.ColumnHeader
        Me.imglstFileIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.lvwManageFiles = New System.Windows.Forms.ListView
        Me.chdInstalledFilename = New System.Windows.Forms.ColumnHeader
        Me.Thumbnail1 = New QUANOMEX.Thumbnail
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.tvwFolders = New System.Windows.Forms.TreeView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.lblSearch = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.lvwInstallLog = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbrButtons = New System.Windows.Forms.ToolBar
        Me.tbrbutOpen = New System.Windows.Forms.ToolBarButton
        Me.tbrbutBrowse = New System.Windows.Forms.ToolBarButton
        Me.tbrSep1 = New System.Windows.Forms.ToolBarButton
        Me.tbrbutInstall = New System.Windows.Forms.ToolBarButton
        Me.tbrbutDelete = New System.Windows.Forms.ToolBarButton
        Me.tbrbutResyncCache = New System.Windows.Forms.ToolBarButton
        Me.tbrbutRefresh = New System.Windows.Forms.ToolBarButton
        Me.imglstToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.tabMain.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem6, Me.MenuItem8})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileOpen, Me.mnuFileBrowseToFolder, Me.MenuItem4, Me.mnuFileExit})
        Me.MenuItem1.Text = "&File"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Index = 0
        Me.mnuFileOpen.Text = "&Open"
        '
        'mnuFileBrowseToFolder
        '
        Me.mnuFileBrowseToFolder.Index = 1
        Me.mnuFileBrowseToFolder.Text = "&Browse to Folder"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 3
        Me.mnuFileExit.Text = "&Exit"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolsPreferences})
        Me.MenuItem6.Text = "&Tools"
        '
        'mnuToolsPreferences
        '
        Me.mnuToolsPreferences.Index = 0
        Me.mnuToolsPreferences.Text = "&Preferences"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 2
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpAbout, Me.MenuItem3, Me.mnuHelpCheckForUpdate, Me.mnuHelpUpdateManageFiles, Me.mnuFileUpdateOfficialFiles})
        Me.MenuItem8.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 0
        Me.mnuHelpAbout.Text = "&About"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        '
        'mnuHelpCheckForUpdate
        '
        Me.mnuHelpCheckForUpdate.Index = 2
        Me.mnuHelpCheckForUpdate.Text = "&Check for Update"
        '
        'mnuHelpUpdateManageFiles
        '
        Me.mnuHelpUpdateManageFiles.Index = 3
        Me.mnuHelpUpdateManageFiles.Text = "Update &Manage Files"
        '
        'mnuFileUpdateOfficialFiles
        '
        Me.mnuFileUpdateOfficialFiles.Index = 4
        Me.mnuFileUpdateOfficialFiles.Text = "Update &Official Files"
        '
        'tabMain
        '
        Me.tabMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabMain.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage2, Me.TabPage3, Me.TabPage4})
        Me.tabMain.Location = New System.Drawing.Point(0, 24)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(672, 380)
        Me.tabMain.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwInstalledFiles, Me.Splitter1, Me.lvwExtractFiles, Me.Panel1})
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(664, 354)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Install from zip/rar"
        Me.ToolTip1.SetToolTip(Me.TabPage1, "Use this tab to install files compressed in zip or rar files.")
        '
        'lvwInstalledFiles
        '
        Me.lvwInstalledFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdFilename, Me.chdType, Me.Installed})
        Me.lvwInstalledFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwInstalledFiles.FullRowSelect = True
        Me.lvwInstalledFiles.GridLines = True
        Me.lvwInstalledFiles.HideSelection = False
        Me.lvwInstalledFiles.Location = New System.Drawing.Point(314, 20)
        Me.lvwInstalledFiles.MultiSelect = False
        Me.lvwInstalledFiles.Name = "lvwInstalledFiles"
        Me.lvwInstalledFiles.Size = New System.Drawing.Size(350, 334)
        Me.lvwInstalledFiles.SmallImageList = Me.imglstPlusMinus
        Me.lvwInstalledFiles.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.lvwInstalledFiles, "This list displays files extracted and installed from the files selected on the l" & _
                "eft.")
        Me.lvwInstalledFiles.View = System.Windows.Forms.View.Details
        '
        'chdFilename
        '
        Me.chdFilename.Text = "Filename"
        Me.chdFilename.Width = 191
        '
        'chdType
        '
        Me.chdType.Text = "File Type"
        Me.chdType.Width = 80
        '
        'Installed
        '
        Me.Installed.Text = "Installed"
        Me.Installed.Width = 58
        '
        'imglstPlusMinus
        '
        Me.imglstPlusMinus.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imglstPlusMinus.ImageSize = New System.Drawing.Size(16, 16)
        Me.imglstPlusMinus.ImageStream = CType(resources.GetObject("imglstPlusMinus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstPlusMinus.TransparentColor = System.Drawing.Color.Transparent
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(310, 20)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 334)
        Me.Splitter1.TabIndex = 6
        Me.Splitter1.TabStop = False
        '
        'lvwExtractFiles
        '
        Me.lvwExtractFiles.CheckBoxes = True
        Me.lvwExtractFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdSourceName, Me.chdDate})
        Me.lvwExtractFiles.ContextMenu = Me.ContextMenu1
        Me.lvwExtractFiles.Dock = System.Windows.Forms.DockStyle.Left
        Me.lvwExtractFiles.FullRowSelect = True
        Me.lvwExtractFiles.GridLines = True
        Me.lvwExtractFiles.Location = New System.Drawing.Point(0, 20)
        Me.lvwExtractFiles.Name = "lvwExtractFiles"
        Me.lvwExtractFiles.Size = New System.Drawing.Size(310, 334)
        Me.lvwExtractFiles.TabIndex = 5
        Me.lvwExtractFiles.Tag = "/files/file"
        Me.ToolTip1.SetToolTip(Me.lvwExtractFiles, "This is a list of zip/rar files in the current directory.  Check the items you wi" & _
                "sh to install and select Install from the right click pop-up menu.")
        Me.lvwExtractFiles.View = System.Windows.Forms.View.Details
        '
        'chdSourceName
        '
        Me.chdSourceName.Text = "Filename"
        Me.chdSourceName.Width = 170
        '
        'chdDate
        '
        Me.chdDate.Text = "Date Modified"
        Me.chdDate.Width = 119
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuInstallChecked, Me.mnuInstallSplitter, Me.mnuInstallSelectAll, Me.mnuInstallClear})
        '
        'mnuInstallChecked
        '
        Me.mnuInstallChecked.Index = 0
        Me.mnuInstallChecked.Text = "&Install"
        '
        'mnuInstallSplitter
        '
        Me.mnuInstallSplitter.Index = 1
        Me.mnuInstallSplitter.Text = "-"
        '
        'mnuInstallSelectAll
        '
        Me.mnuInstallSelectAll.Index = 2
        Me.mnuInstallSelectAll.Text = "Select &All"
        '
        'mnuInstallClear
        '
        Me.mnuInstallClear.Index = 3
        Me.mnuInstallClear.Text = "&Clear"
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.LinkLabel1, Me.Label1})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(664, 20)
        Me.Panel1.TabIndex = 4
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LinkLabel1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabel1.Location = New System.Drawing.Point(72, 4)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(584, 16)
        Me.LinkLabel1.TabIndex = 6
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "c:\downloads\"
        Me.ToolTip1.SetToolTip(Me.LinkLabel1, "Click here to change the current folder listing.")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(0, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Current Folder :"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwCacheList})
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(664, 354)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Install from Cache"
        Me.ToolTip1.SetToolTip(Me.TabPage2, "Use this tab to install files downloaded automatically when you joined a server.")
        '
        'lvwCacheList
        '
        Me.lvwCacheList.CheckBoxes = True
        Me.lvwCacheList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdCacheFilename, Me.chdCacheType, Me.chdCacheName})
        Me.lvwCacheList.ContextMenu = Me.ContextMenu1
        Me.lvwCacheList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwCacheList.FullRowSelect = True
        Me.lvwCacheList.GridLines = True
        Me.lvwCacheList.HideSelection = False
        Me.lvwCacheList.Name = "lvwCacheList"
        Me.lvwCacheList.Size = New System.Drawing.Size(664, 354)
        Me.lvwCacheList.SmallImageList = Me.imglstFileIcons
        Me.lvwCacheList.TabIndex = 0
        Me.lvwCacheList.Tag = "/cache/file"
        Me.ToolTip1.SetToolTip(Me.lvwCacheList, "This is a list of files stored in your cache (files automatically downloaded by U" & _
                "T2003).  You can install these files permanently from here.")
        Me.lvwCacheList.View = System.Windows.Forms.View.Details
        '
        'chdCacheFilename
        '
        Me.chdCacheFilename.Text = "Filename"
        Me.chdCacheFilename.Width = 208
        '
        'chdCacheType
        '
        Me.chdCacheType.Text = "Type"
        Me.chdCacheType.Width = 94
        '
        'chdCacheName
        '
        Me.chdCacheName.Text = "Cache Name"
        Me.chdCacheName.Width = 340
        '
        'imglstFileIcons
        '
        Me.imglstFileIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imglstFileIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imglstFileIcons.ImageStream = CType(resources.GetObject("imglstFileIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstFileIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'TabPage3
        '
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwManageFiles, Me.Thumbnail1, Me.Splitter2, Me.tvwFolders, Me.Panel2})
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(664, 354)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "View Installed Files"
        Me.ToolTip1.SetToolTip(Me.TabPage3, "Use this tab to browse files already installed, and delete those you no longer wa" & _
                "nt.")
        '
        'lvwManageFiles
        '
        Me.lvwManageFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdInstalledFilename})
        Me.lvwManageFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwManageFiles.FullRowSelect = True
        Me.lvwManageFiles.GridLines = True
        Me.lvwManageFiles.HideSelection = False
        Me.lvwManageFiles.Location = New System.Drawing.Point(188, 0)
        Me.lvwManageFiles.Name = "lvwManageFiles"
        Me.lvwManageFiles.Size = New System.Drawing.Size(320, 326)
        Me.lvwManageFiles.SmallImageList = Me.imglstFileIcons
        Me.lvwManageFiles.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.lvwManageFiles, "These are the files of the selected type from the tree to the left.")
        Me.lvwManageFiles.View = System.Windows.Forms.View.Details
        '
        'chdInstalledFilename
        '
        Me.chdInstalledFilename.Text = "Filename"
        Me.chdInstalledFilename.Width = 299
        '
        'Thumbnail1
        '
        Me.Thumbnail1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Thumbnail1.Location = New System.Drawing.Point(508, 0)
        Me.Thumbnail1.Name = "Thumbnail1"
        Me.Thumbnail1.Size = New System.Drawing.Size(156, 326)
        Me.Thumbnail1.TabIndex = 4
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(184, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(4, 326)
        Me.Splitter2.TabIndex = 1
        Me.Splitter2.TabStop = False
        '
        'tvwFolders
        '
        Me.tvwFolders.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvwFolders.HideSelection = False
        Me.tvwFolders.ImageIndex = -1
        Me.tvwFolders.Name = "tvwFolders"
        Me.tvwFolders.SelectedImageIndex = -1
        Me.tvwFolders.Size = New System.Drawing.Size(184, 326)
        Me.tvwFolders.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.tvwFolders, "Select a folder to view files installed of that type.")
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdSearch, Me.txtSearch, Me.lblSearch})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 326)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(664, 28)
        Me.Panel2.TabIndex = 3
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSearch.Location = New System.Drawing.Point(628, 4)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(32, 20)
        Me.cmdSearch.TabIndex = 2
        Me.cmdSearch.Text = "Go"
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Location = New System.Drawing.Point(48, 4)
        Me.txtSearch.MaxLength = 50
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(572, 20)
        Me.txtSearch.TabIndex = 1
        Me.txtSearch.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtSearch, "Enter a map name to search for here and press ""Go""")
        Me.txtSearch.WordWrap = False
        '
        'lblSearch
        '
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Location = New System.Drawing.Point(4, 8)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(46, 13)
        Me.lblSearch.TabIndex = 0
        Me.lblSearch.Text = "Search :"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwInstallLog})
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(664, 354)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Installation Log"
        '
        'lvwInstallLog
        '
        Me.lvwInstallLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvwInstallLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwInstallLog.FullRowSelect = True
        Me.lvwInstallLog.GridLines = True
        Me.lvwInstallLog.HideSelection = False
        Me.lvwInstallLog.MultiSelect = False
        Me.lvwInstallLog.Name = "lvwInstallLog"
        Me.lvwInstallLog.Size = New System.Drawing.Size(664, 354)
        Me.lvwInstallLog.SmallImageList = Me.imglstPlusMinus
        Me.lvwInstallLog.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.lvwInstallLog, "This list displays a log of archives and files copied to your UT2003 folder.")
        Me.lvwInstallLog.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Filename"
        Me.ColumnHeader1.Width = 521
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Date"
        Me.ColumnHeader2.Width = 120
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 405)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(672, 20)
        Me.StatusBar1.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 410)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(644, 12)
        Me.ProgressBar1.TabIndex = 2
        '
        'tbrButtons
        '
        Me.tbrButtons.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrButtons.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbrbutOpen, Me.tbrbutBrowse, Me.tbrSep1, Me.tbrbutInstall, Me.tbrbutDelete, Me.tbrbutResyncCache, Me.tbrbutRefresh})
        Me.tbrButtons.DropDownArrows = True
        Me.tbrButtons.ImageList = Me.imglstToolbar
        Me.tbrButtons.Name = "tbrButtons"
        Me.tbrButtons.ShowToolTips = True
        Me.tbrButtons.Size = New System.Drawing.Size(672, 25)
        Me.tbrButtons.TabIndex = 0
        '
        'tbrbutOpen
        '
        Me.tbrbutOpen.ImageIndex = 0
        Me.tbrbutOpen.Tag = "Open"
        Me.tbrbutOpen.ToolTipText = "Open File"
        '
        'tbrbutBrowse
        '
        Me.tbrbutBrowse.ImageIndex = 1
        Me.tbrbutBrowse.Tag = "Browse"
        Me.tbrbutBrowse.ToolTipText = "Browse to Folder"
        '
        'tbrSep1
        '
        Me.tbrSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbrbutInstall
        '
        Me.tbrbutInstall.ImageIndex = 2
        Me.tbrbutInstall.Tag = "Install"
        Me.tbrbutInstall.ToolTipText = "Install Selected File"
        '
        'tbrbutDelete
        '
        Me.tbrbutDelete.ImageIndex = 3
        Me.tbrbutDelete.Tag = "Delete"
        Me.tbrbutDelete.ToolTipText = "Delete Selected File"
        '
        'tbrbutResyncCache
        '
        Me.tbrbutResyncCache.ImageIndex = 4
        Me.tbrbutResyncCache.Tag = "ResyncCache"
        Me.tbrbutResyncCache.ToolTipText = "Resync Cache.ini with files in Cache folder"
        '
        'tbrbutRefresh
        '
        Me.tbrbutRefresh.ImageIndex = 5
        Me.tbrbutRefresh.Tag = "Refresh"
        Me.tbrbutRefresh.ToolTipText = "Refresh list"
        '
        'imglstToolbar
        '
        Me.imglstToolbar.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imglstToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.imglstToolbar.ImageStream = CType(resources.GetObject("imglstToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstToolbar.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 425)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ProgressBar1, Me.StatusBar1, Me.tabMain, Me.tbrButtons})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QUANOMEX for Unreal Tournament 2003"
        Me.tabMain.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
