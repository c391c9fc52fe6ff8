''' <summary>
''' File > Options: shows the program's registry settings (DWMain, DWGMod.MailStuff) and, on Ok,
''' writes them back through DWMain.SaveRegSettings and SaveMailRegSettings. The startup type of
''' the DEVWatch service is read and set through the service manager (getserviceStartupStatus,
''' setservicestartup).
''' </summary>
Public Class frmSettings
    Inherits System.Windows.Forms.Form

    Private OldStartup As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        LoadMyStuff()
    End Sub

    Private Sub LoadMyStuff()
        tbLoadFile.Text = DWMain.CurrentDefault
        tbTTL.Text = DWMain.Default_ttl
        tbTout.Text = DWMain.Default_tout
        tbSendFrom.Text = DWMain.DefSendFrom
        tbServiceName.Text = DWMain.ServiceName
        cbNotify.Checked = DWMain.NotifyEnable
        ' ServiceOption 1 restarts the service on exit (ResetService); 2 leaves it stopped.
        cbRestartService.Checked = (DWGMod.ServiceOption <> 2)
        OldStartup = DWMain.getserviceStartupStatus()
        If OldStartup IsNot Nothing Then cbStartup.Text = OldStartup

        cbImpersonate.Checked = DWMain.UseImpersonation
        tbSecUser.Text = DWMain.SecurityContext
        tbSecDomain.Text = DWMain.SecurityContextDomain
        tbSecPwd.Text = DWMain.SecurityContextPassword

        With DWGMod.MailStuff
            tbMailServer.Text = ._mMailServer
            tbMailDomain.Text = ._mDomain
            tbMailAccount.Text = ._mEmailAccount
            tbMailDisplay.Text = ._mEmailDisplayName
            cbMailAuth.Checked = ._mReqAuth
            tbMailUser.Text = ._mUserName
            tbMailPwd.Text = ._mPassword
        End With
        EnableSecurity()
    End Sub

    Private Sub EnableSecurity()
        tbSecUser.Enabled = cbImpersonate.Checked
        tbSecDomain.Enabled = cbImpersonate.Checked
        tbSecPwd.Enabled = cbImpersonate.Checked
        tbMailUser.Enabled = cbMailAuth.Checked
        tbMailPwd.Enabled = cbMailAuth.Checked
    End Sub

    Private Sub cbImpersonate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbImpersonate.CheckedChanged, cbMailAuth.CheckedChanged
        EnableSecurity()
    End Sub

    Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click
        If cbImpersonate.Checked And tbSecUser.Text.Length = 0 Then
            MsgBox("You must specify a user name to run the checks as", MsgBoxStyle.OKOnly, Nothing)
            Exit Sub
        End If
        DWMain.CurrentDefault = tbLoadFile.Text
        DWMain.Default_ttl = tbTTL.Text
        DWMain.Default_tout = tbTout.Text
        DWMain.DefSendFrom = tbSendFrom.Text
        DWMain.ServiceName = tbServiceName.Text
        DWMain.NotifyEnable = cbNotify.Checked
        If cbRestartService.Checked Then DWGMod.ServiceOption = 1 Else DWGMod.ServiceOption = 2
        DWMain.UseImpersonation = cbImpersonate.Checked
        DWMain.SecurityContext = tbSecUser.Text
        DWMain.SecurityContextDomain = tbSecDomain.Text
        DWMain.SecurityContextPassword = tbSecPwd.Text
        DWMain.SaveRegSettings()

        With DWGMod.MailStuff
            ._mMailServer = tbMailServer.Text
            ._mDomain = tbMailDomain.Text
            ._mEmailAccount = tbMailAccount.Text
            ._mEmailDisplayName = tbMailDisplay.Text
            ._mReqAuth = cbMailAuth.Checked
            ._mUserName = tbMailUser.Text
            ._mPassword = tbMailPwd.Text
        End With
        DWMain.SaveMailRegSettings()

        If cbStartup.Text.Length > 0 And cbStartup.Text <> OldStartup Then
            If Not DWMain.setservicestartup(cbStartup.Text) Then
                MsgBox("Unable to set the startup type of service " & DWMain.ServiceName, MsgBoxStyle.OKOnly, Nothing)
            End If
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
