' Preferences dialog that loads the server mode, game folder, bot count, tooltip and
' replace-confirmation settings from clsRegistry into its controls when it opens. The folder link
' lets the user pick a folder, which is only accepted if it validates for the selected mode. OK
' checks the folder again before saving every setting back through clsRegistry. Until then, the
' controls alone hold the edited values.
Partial Public Class frmPreferences

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmPreferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Reg As clsRegistry = New clsRegistry

        'load up preferences
        optUT2003Server.Checked = Reg.GetServer
        ' The two options are set as opposites, so exactly one mode is selected after loading.
        optUT2003.Checked = Not optUT2003Server.Checked

        lnkGameDir.Text = Reg.GetUT2003Dir
        txtBots.Text = CStr(Reg.GetNumBots)
        chkToolTips.Checked = Reg.GetToolTips
        chkConfirmReplace.Checked = Reg.GetConfirmReplace

        Reg = Nothing

    End Sub

    Private Sub lnkGameDir_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkGameDir.LinkClicked
        Dim Browser As clsFolderBrowser = New clsFolderBrowser

        Browser.ShowDialog()

        If Browser.Cancelled = False Then
            Dim FolderV As String = Browser.DirectoryPath
            ' A trailing backslash is added so the path matches the stored form, e.g. "C:\UT2003"
            ' becomes "C:\UT2003\".
            If Strings.Right(FolderV, 1) <> "\" Then
                FolderV = FolderV & "\"
            End If
            Dim validate As New clsValidate
            ' The folder is validated for whichever mode is selected now.
            If validate.ValidateUT2003Folder(FolderV, optUT2003Server.Checked) Then
                ' The restart notice appears only when the path actually changed.
                If FolderV <> lnkGameDir.Text Then
                    MsgBox("This setting will take effect next time QUANOMEX is started", MsgBoxStyle.Information)
                End If
                lnkGameDir.Text = FolderV
            Else
                MsgBox("The folder " & FolderV & " doesn't appear to be a valid installation of UT2003", MsgBoxStyle.Exclamation)
            End If
        End If

        Browser = Nothing
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'check it validates, if it does, then save all the setings
        Dim validate As New clsValidate
        ' The folder is validated again because the mode may have changed after the folder was
        ' picked.
        If validate.ValidateUT2003Folder(lnkGameDir.Text, optUT2003Server.Checked) Then
            Dim Reg As clsRegistry = New clsRegistry
            Reg.SetUT2003Dir(lnkGameDir.Text)
            Reg.SetNumbots(txtBots.Text)
            Reg.SetToolTips(chkToolTips.Checked)
            Reg.SetConfirmReplace(chkConfirmReplace.Checked)
            Reg.SetServer(optUT2003Server.Checked)
            Reg = Nothing

            ' The dialog closes only after a successful save; a failed check leaves it open.
            Close()
        Else
            If optUT2003Server.Checked Then
                MsgBox("The folder " & lnkGameDir.Text & " doesn't appear to be a valid installation of UT2003 Dedicated Server", MsgBoxStyle.Exclamation)
            Else
                MsgBox("The folder " & lnkGameDir.Text & " doesn't appear to be a valid installation of UT2003", MsgBoxStyle.Exclamation)
            End If
        End If

    End Sub

End Class
