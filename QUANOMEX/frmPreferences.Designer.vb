Partial Public Class frmPreferences
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lnkGameDir As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optUT2003Server As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents optUT2003 As System.Windows.Forms.RadioButton
    Friend WithEvents txtBots As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkToolTips As System.Windows.Forms.CheckBox
    Friend WithEvents chkConfirmReplace As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPreferences))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.optUT2003Server = New System.Windows.Forms.RadioButton
        Me.optUT2003 = New System.Windows.Forms.RadioButton
        Me.chkConfirmReplace = New System.Windows.Forms.CheckBox
        Me.chkToolTips = New System.Windows.Forms.CheckBox
        Me.txtBots = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.lnkGameDir = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.txtBots, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label5, Me.optUT2003Server, Me.optUT2003, Me.chkConfirmReplace, Me.chkToolTips, Me.txtBots, Me.Label2, Me.lnkGameDir, Me.Label1})
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(4, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(412, 204)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Preferences"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Directory Type :"
        '
        'optUT2003Server
        '
        Me.optUT2003Server.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optUT2003Server.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUT2003Server.Location = New System.Drawing.Point(136, 48)
        Me.optUT2003Server.Name = "optUT2003Server"
        Me.optUT2003Server.Size = New System.Drawing.Size(156, 16)
        Me.optUT2003Server.TabIndex = 12
        Me.optUT2003Server.Text = "UT2003 Dedicated Server"
        '
        'optUT2003
        '
        Me.optUT2003.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optUT2003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUT2003.Location = New System.Drawing.Point(136, 24)
        Me.optUT2003.Name = "optUT2003"
        Me.optUT2003.Size = New System.Drawing.Size(64, 16)
        Me.optUT2003.TabIndex = 11
        Me.optUT2003.Text = "UT2003"
        '
        'chkConfirmReplace
        '
        Me.chkConfirmReplace.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkConfirmReplace.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkConfirmReplace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkConfirmReplace.Location = New System.Drawing.Point(16, 176)
        Me.chkConfirmReplace.Name = "chkConfirmReplace"
        Me.chkConfirmReplace.Size = New System.Drawing.Size(136, 20)
        Me.chkConfirmReplace.TabIndex = 10
        Me.chkConfirmReplace.Text = "Confirm Replace"
        Me.ToolTip1.SetToolTip(Me.chkConfirmReplace, "Prompt to overwrite existing files when extracting from archives")
        '
        'chkToolTips
        '
        Me.chkToolTips.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkToolTips.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkToolTips.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkToolTips.Location = New System.Drawing.Point(16, 140)
        Me.chkToolTips.Name = "chkToolTips"
        Me.chkToolTips.Size = New System.Drawing.Size(136, 20)
        Me.chkToolTips.TabIndex = 9
        Me.chkToolTips.Text = "Tool Tips"
        Me.ToolTip1.SetToolTip(Me.chkToolTips, "Enable tool tips (pop up descriptions like this)")
        '
        'txtBots
        '
        Me.txtBots.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBots.Location = New System.Drawing.Point(136, 104)
        Me.txtBots.Name = "txtBots"
        Me.txtBots.Size = New System.Drawing.Size(40, 20)
        Me.txtBots.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.txtBots, "The number of bots to spawn when launching maps from QUANOMEX")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 108)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Number of Bots :"
        '
        'lnkGameDir
        '
        Me.lnkGameDir.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lnkGameDir.Location = New System.Drawing.Point(136, 76)
        Me.lnkGameDir.Name = "lnkGameDir"
        Me.lnkGameDir.Size = New System.Drawing.Size(256, 16)
        Me.lnkGameDir.TabIndex = 1
        Me.lnkGameDir.TabStop = True
        Me.lnkGameDir.Text = "lnkGameDir"
        Me.ToolTip1.SetToolTip(Me.lnkGameDir, "Click here to change the directory QUANOMEX will install to.")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Installation Directory :"
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(260, 216)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(76, 20)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(340, 216)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 20)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown1.Location = New System.Drawing.Point(140, 28)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(40, 20)
        Me.NumericUpDown1.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.NumericUpDown1, "The number of bots to spawn when launching maps from QUANOMEX")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.NumericUpDown1, Me.Label3})
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(4, 260)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(412, 68)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Unreal Tournament 2003 Cache Settings"
        Me.GroupBox3.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(188, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "days"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(20, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Auto Empty Cache :"
        '
        'frmPreferences
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 240)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox3, Me.cmdCancel, Me.cmdOK, Me.GroupBox1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPreferences"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.txtBots, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
