Partial Class Thumbnail
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents lblThumbnails As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlScroll As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlContainer = New System.Windows.Forms.Panel
        Me.pnlScroll = New System.Windows.Forms.Panel
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblThumbnails = New System.Windows.Forms.Label
        Me.pnlContainer.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlContainer
        '
        Me.pnlContainer.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.pnlScroll, Me.VScrollBar1})
        Me.pnlContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContainer.Name = "pnlContainer"
        Me.pnlContainer.Size = New System.Drawing.Size(160, 150)
        Me.pnlContainer.TabIndex = 13
        '
        'pnlScroll
        '
        Me.pnlScroll.Location = New System.Drawing.Point(4, 28)
        Me.pnlScroll.Name = "pnlScroll"
        Me.pnlScroll.Size = New System.Drawing.Size(136, 112)
        Me.pnlScroll.TabIndex = 20
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.LargeChange = 1
        Me.VScrollBar1.Location = New System.Drawing.Point(144, 0)
        Me.VScrollBar1.Maximum = 0
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(16, 150)
        Me.VScrollBar1.TabIndex = 19
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblThumbnails})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(144, 28)
        Me.Panel1.TabIndex = 21
        '
        'lblThumbnails
        '
        Me.lblThumbnails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblThumbnails.AutoSize = True
        Me.lblThumbnails.Location = New System.Drawing.Point(8, 8)
        Me.lblThumbnails.Name = "lblThumbnails"
        Me.lblThumbnails.Size = New System.Drawing.Size(69, 13)
        Me.lblThumbnails.TabIndex = 23
        Me.lblThumbnails.Text = "Thumbnails :"
        '
        'Thumbnail
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlContainer})
        Me.Name = "Thumbnail"
        Me.Size = New System.Drawing.Size(160, 150)
        Me.pnlContainer.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
