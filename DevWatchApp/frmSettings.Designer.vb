<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpGeneral = New System.Windows.Forms.TabPage
        Me.tpSecurity = New System.Windows.Forms.TabPage
        Me.tpMail = New System.Windows.Forms.TabPage
        Me.bnOK = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.lbLoadFile = New System.Windows.Forms.Label
        Me.tbLoadFile = New System.Windows.Forms.TextBox
        Me.lbTTL = New System.Windows.Forms.Label
        Me.tbTTL = New System.Windows.Forms.TextBox
        Me.lbTout = New System.Windows.Forms.Label
        Me.tbTout = New System.Windows.Forms.TextBox
        Me.lbSendFrom = New System.Windows.Forms.Label
        Me.tbSendFrom = New System.Windows.Forms.TextBox
        Me.lbServiceName = New System.Windows.Forms.Label
        Me.tbServiceName = New System.Windows.Forms.TextBox
        Me.cbNotify = New System.Windows.Forms.CheckBox
        Me.cbRestartService = New System.Windows.Forms.CheckBox
        Me.lbStartup = New System.Windows.Forms.Label
        Me.cbStartup = New System.Windows.Forms.ComboBox
        Me.cbImpersonate = New System.Windows.Forms.CheckBox
        Me.lbSecUser = New System.Windows.Forms.Label
        Me.tbSecUser = New System.Windows.Forms.TextBox
        Me.lbSecDomain = New System.Windows.Forms.Label
        Me.tbSecDomain = New System.Windows.Forms.TextBox
        Me.lbSecPwd = New System.Windows.Forms.Label
        Me.tbSecPwd = New System.Windows.Forms.TextBox
        Me.lbMailServer = New System.Windows.Forms.Label
        Me.tbMailServer = New System.Windows.Forms.TextBox
        Me.lbMailDomain = New System.Windows.Forms.Label
        Me.tbMailDomain = New System.Windows.Forms.TextBox
        Me.lbMailAccount = New System.Windows.Forms.Label
        Me.tbMailAccount = New System.Windows.Forms.TextBox
        Me.lbMailDisplay = New System.Windows.Forms.Label
        Me.tbMailDisplay = New System.Windows.Forms.TextBox
        Me.lbMailUser = New System.Windows.Forms.Label
        Me.tbMailUser = New System.Windows.Forms.TextBox
        Me.lbMailPwd = New System.Windows.Forms.Label
        Me.tbMailPwd = New System.Windows.Forms.TextBox
        Me.cbMailAuth = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.tpSecurity.SuspendLayout()
        Me.tpMail.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpGeneral)
        Me.TabControl1.Controls.Add(Me.tpSecurity)
        Me.TabControl1.Controls.Add(Me.tpMail)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(432, 272)
        Me.TabControl1.TabIndex = 0
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.lbLoadFile)
        Me.tpGeneral.Controls.Add(Me.tbLoadFile)
        Me.tpGeneral.Controls.Add(Me.lbTTL)
        Me.tpGeneral.Controls.Add(Me.tbTTL)
        Me.tpGeneral.Controls.Add(Me.lbTout)
        Me.tpGeneral.Controls.Add(Me.tbTout)
        Me.tpGeneral.Controls.Add(Me.lbSendFrom)
        Me.tpGeneral.Controls.Add(Me.tbSendFrom)
        Me.tpGeneral.Controls.Add(Me.lbServiceName)
        Me.tpGeneral.Controls.Add(Me.tbServiceName)
        Me.tpGeneral.Controls.Add(Me.cbNotify)
        Me.tpGeneral.Controls.Add(Me.cbRestartService)
        Me.tpGeneral.Controls.Add(Me.lbStartup)
        Me.tpGeneral.Controls.Add(Me.cbStartup)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Size = New System.Drawing.Size(424, 246)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Text = "General"
        '
        'tpSecurity
        '
        Me.tpSecurity.Controls.Add(Me.cbImpersonate)
        Me.tpSecurity.Controls.Add(Me.lbSecUser)
        Me.tpSecurity.Controls.Add(Me.tbSecUser)
        Me.tpSecurity.Controls.Add(Me.lbSecDomain)
        Me.tpSecurity.Controls.Add(Me.tbSecDomain)
        Me.tpSecurity.Controls.Add(Me.lbSecPwd)
        Me.tpSecurity.Controls.Add(Me.tbSecPwd)
        Me.tpSecurity.Location = New System.Drawing.Point(4, 22)
        Me.tpSecurity.Name = "tpSecurity"
        Me.tpSecurity.Size = New System.Drawing.Size(424, 246)
        Me.tpSecurity.TabIndex = 1
        Me.tpSecurity.Text = "Security"
        '
        'tpMail
        '
        Me.tpMail.Controls.Add(Me.lbMailServer)
        Me.tpMail.Controls.Add(Me.tbMailServer)
        Me.tpMail.Controls.Add(Me.lbMailDomain)
        Me.tpMail.Controls.Add(Me.tbMailDomain)
        Me.tpMail.Controls.Add(Me.lbMailAccount)
        Me.tpMail.Controls.Add(Me.tbMailAccount)
        Me.tpMail.Controls.Add(Me.lbMailDisplay)
        Me.tpMail.Controls.Add(Me.tbMailDisplay)
        Me.tpMail.Controls.Add(Me.lbMailUser)
        Me.tpMail.Controls.Add(Me.tbMailUser)
        Me.tpMail.Controls.Add(Me.lbMailPwd)
        Me.tpMail.Controls.Add(Me.tbMailPwd)
        Me.tpMail.Controls.Add(Me.cbMailAuth)
        Me.tpMail.Location = New System.Drawing.Point(4, 22)
        Me.tpMail.Name = "tpMail"
        Me.tpMail.Size = New System.Drawing.Size(424, 246)
        Me.tpMail.TabIndex = 2
        Me.tpMail.Text = "Email"
        '
        'lbLoadFile
        '
        Me.lbLoadFile.Location = New System.Drawing.Point(16, 19)
        Me.lbLoadFile.Name = "lbLoadFile"
        Me.lbLoadFile.Size = New System.Drawing.Size(150, 16)
        Me.lbLoadFile.TabIndex = 0
        Me.lbLoadFile.Text = "Default device list"
        '
        'tbLoadFile
        '
        Me.tbLoadFile.Location = New System.Drawing.Point(176, 16)
        Me.tbLoadFile.Name = "tbLoadFile"
        Me.tbLoadFile.Size = New System.Drawing.Size(232, 20)
        Me.tbLoadFile.TabIndex = 1
        '
        'lbTTL
        '
        Me.lbTTL.Location = New System.Drawing.Point(16, 47)
        Me.lbTTL.Name = "lbTTL"
        Me.lbTTL.Size = New System.Drawing.Size(150, 16)
        Me.lbTTL.TabIndex = 2
        Me.lbTTL.Text = "Default ping TTL"
        '
        'tbTTL
        '
        Me.tbTTL.Location = New System.Drawing.Point(176, 44)
        Me.tbTTL.Name = "tbTTL"
        Me.tbTTL.Size = New System.Drawing.Size(232, 20)
        Me.tbTTL.TabIndex = 3
        '
        'lbTout
        '
        Me.lbTout.Location = New System.Drawing.Point(16, 75)
        Me.lbTout.Name = "lbTout"
        Me.lbTout.Size = New System.Drawing.Size(150, 16)
        Me.lbTout.TabIndex = 4
        Me.lbTout.Text = "Default ping timeout"
        '
        'tbTout
        '
        Me.tbTout.Location = New System.Drawing.Point(176, 72)
        Me.tbTout.Name = "tbTout"
        Me.tbTout.Size = New System.Drawing.Size(232, 20)
        Me.tbTout.TabIndex = 5
        '
        'lbSendFrom
        '
        Me.lbSendFrom.Location = New System.Drawing.Point(16, 103)
        Me.lbSendFrom.Name = "lbSendFrom"
        Me.lbSendFrom.Size = New System.Drawing.Size(150, 16)
        Me.lbSendFrom.TabIndex = 6
        Me.lbSendFrom.Text = "Send messages from"
        '
        'tbSendFrom
        '
        Me.tbSendFrom.Location = New System.Drawing.Point(176, 100)
        Me.tbSendFrom.Name = "tbSendFrom"
        Me.tbSendFrom.Size = New System.Drawing.Size(232, 20)
        Me.tbSendFrom.TabIndex = 7
        '
        'lbServiceName
        '
        Me.lbServiceName.Location = New System.Drawing.Point(16, 131)
        Me.lbServiceName.Name = "lbServiceName"
        Me.lbServiceName.Size = New System.Drawing.Size(150, 16)
        Me.lbServiceName.TabIndex = 8
        Me.lbServiceName.Text = "DEVWatch service name"
        '
        'tbServiceName
        '
        Me.tbServiceName.Location = New System.Drawing.Point(176, 128)
        Me.tbServiceName.Name = "tbServiceName"
        Me.tbServiceName.Size = New System.Drawing.Size(232, 20)
        Me.tbServiceName.TabIndex = 9
        '
        'cbNotify
        '
        Me.cbNotify.Location = New System.Drawing.Point(16, 156)
        Me.cbNotify.Name = "cbNotify"
        Me.cbNotify.Size = New System.Drawing.Size(392, 20)
        Me.cbNotify.TabIndex = 10
        Me.cbNotify.Text = "Send a notice when an alerted entry recovers"
        '
        'cbRestartService
        '
        Me.cbRestartService.Location = New System.Drawing.Point(16, 184)
        Me.cbRestartService.Name = "cbRestartService"
        Me.cbRestartService.Size = New System.Drawing.Size(392, 20)
        Me.cbRestartService.TabIndex = 11
        Me.cbRestartService.Text = "Restart the DEVWatch service when this program closes"
        '
        'lbStartup
        '
        Me.lbStartup.Location = New System.Drawing.Point(16, 215)
        Me.lbStartup.Name = "lbStartup"
        Me.lbStartup.Size = New System.Drawing.Size(150, 16)
        Me.lbStartup.TabIndex = 12
        Me.lbStartup.Text = "Service startup"
        '
        'cbStartup
        '
        Me.cbStartup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStartup.Items.AddRange(New Object() {"Automatic", "Manual", "Disabled"})
        Me.cbStartup.Location = New System.Drawing.Point(176, 212)
        Me.cbStartup.Name = "cbStartup"
        Me.cbStartup.Size = New System.Drawing.Size(232, 21)
        Me.cbStartup.TabIndex = 13
        '
        'cbImpersonate
        '
        Me.cbImpersonate.Location = New System.Drawing.Point(16, 16)
        Me.cbImpersonate.Name = "cbImpersonate"
        Me.cbImpersonate.Size = New System.Drawing.Size(360, 20)
        Me.cbImpersonate.TabIndex = 14
        Me.cbImpersonate.Text = "Run the checks as this user"
        '
        'lbSecUser
        '
        Me.lbSecUser.Location = New System.Drawing.Point(16, 51)
        Me.lbSecUser.Name = "lbSecUser"
        Me.lbSecUser.Size = New System.Drawing.Size(150, 16)
        Me.lbSecUser.TabIndex = 15
        Me.lbSecUser.Text = "User name"
        '
        'tbSecUser
        '
        Me.tbSecUser.Location = New System.Drawing.Point(176, 48)
        Me.tbSecUser.Name = "tbSecUser"
        Me.tbSecUser.Size = New System.Drawing.Size(232, 20)
        Me.tbSecUser.TabIndex = 16
        '
        'lbSecDomain
        '
        Me.lbSecDomain.Location = New System.Drawing.Point(16, 79)
        Me.lbSecDomain.Name = "lbSecDomain"
        Me.lbSecDomain.Size = New System.Drawing.Size(150, 16)
        Me.lbSecDomain.TabIndex = 17
        Me.lbSecDomain.Text = "Domain"
        '
        'tbSecDomain
        '
        Me.tbSecDomain.Location = New System.Drawing.Point(176, 76)
        Me.tbSecDomain.Name = "tbSecDomain"
        Me.tbSecDomain.Size = New System.Drawing.Size(232, 20)
        Me.tbSecDomain.TabIndex = 18
        '
        'lbSecPwd
        '
        Me.lbSecPwd.Location = New System.Drawing.Point(16, 107)
        Me.lbSecPwd.Name = "lbSecPwd"
        Me.lbSecPwd.Size = New System.Drawing.Size(150, 16)
        Me.lbSecPwd.TabIndex = 19
        Me.lbSecPwd.Text = "Password"
        '
        'tbSecPwd
        '
        Me.tbSecPwd.Location = New System.Drawing.Point(176, 104)
        Me.tbSecPwd.Name = "tbSecPwd"
        Me.tbSecPwd.Size = New System.Drawing.Size(232, 20)
        Me.tbSecPwd.TabIndex = 20
        Me.tbSecPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'lbMailServer
        '
        Me.lbMailServer.Location = New System.Drawing.Point(16, 19)
        Me.lbMailServer.Name = "lbMailServer"
        Me.lbMailServer.Size = New System.Drawing.Size(150, 16)
        Me.lbMailServer.TabIndex = 21
        Me.lbMailServer.Text = "SMTP server"
        '
        'tbMailServer
        '
        Me.tbMailServer.Location = New System.Drawing.Point(176, 16)
        Me.tbMailServer.Name = "tbMailServer"
        Me.tbMailServer.Size = New System.Drawing.Size(232, 20)
        Me.tbMailServer.TabIndex = 22
        '
        'lbMailDomain
        '
        Me.lbMailDomain.Location = New System.Drawing.Point(16, 47)
        Me.lbMailDomain.Name = "lbMailDomain"
        Me.lbMailDomain.Size = New System.Drawing.Size(150, 16)
        Me.lbMailDomain.TabIndex = 23
        Me.lbMailDomain.Text = "Domain"
        '
        'tbMailDomain
        '
        Me.tbMailDomain.Location = New System.Drawing.Point(176, 44)
        Me.tbMailDomain.Name = "tbMailDomain"
        Me.tbMailDomain.Size = New System.Drawing.Size(232, 20)
        Me.tbMailDomain.TabIndex = 24
        '
        'lbMailAccount
        '
        Me.lbMailAccount.Location = New System.Drawing.Point(16, 75)
        Me.lbMailAccount.Name = "lbMailAccount"
        Me.lbMailAccount.Size = New System.Drawing.Size(150, 16)
        Me.lbMailAccount.TabIndex = 25
        Me.lbMailAccount.Text = "Email account (from)"
        '
        'tbMailAccount
        '
        Me.tbMailAccount.Location = New System.Drawing.Point(176, 72)
        Me.tbMailAccount.Name = "tbMailAccount"
        Me.tbMailAccount.Size = New System.Drawing.Size(232, 20)
        Me.tbMailAccount.TabIndex = 26
        '
        'lbMailDisplay
        '
        Me.lbMailDisplay.Location = New System.Drawing.Point(16, 103)
        Me.lbMailDisplay.Name = "lbMailDisplay"
        Me.lbMailDisplay.Size = New System.Drawing.Size(150, 16)
        Me.lbMailDisplay.TabIndex = 27
        Me.lbMailDisplay.Text = "Display name"
        '
        'tbMailDisplay
        '
        Me.tbMailDisplay.Location = New System.Drawing.Point(176, 100)
        Me.tbMailDisplay.Name = "tbMailDisplay"
        Me.tbMailDisplay.Size = New System.Drawing.Size(232, 20)
        Me.tbMailDisplay.TabIndex = 28
        '
        'lbMailUser
        '
        Me.lbMailUser.Location = New System.Drawing.Point(16, 131)
        Me.lbMailUser.Name = "lbMailUser"
        Me.lbMailUser.Size = New System.Drawing.Size(150, 16)
        Me.lbMailUser.TabIndex = 29
        Me.lbMailUser.Text = "User name"
        '
        'tbMailUser
        '
        Me.tbMailUser.Location = New System.Drawing.Point(176, 128)
        Me.tbMailUser.Name = "tbMailUser"
        Me.tbMailUser.Size = New System.Drawing.Size(232, 20)
        Me.tbMailUser.TabIndex = 30
        '
        'lbMailPwd
        '
        Me.lbMailPwd.Location = New System.Drawing.Point(16, 159)
        Me.lbMailPwd.Name = "lbMailPwd"
        Me.lbMailPwd.Size = New System.Drawing.Size(150, 16)
        Me.lbMailPwd.TabIndex = 31
        Me.lbMailPwd.Text = "Password"
        '
        'tbMailPwd
        '
        Me.tbMailPwd.Location = New System.Drawing.Point(176, 156)
        Me.tbMailPwd.Name = "tbMailPwd"
        Me.tbMailPwd.Size = New System.Drawing.Size(232, 20)
        Me.tbMailPwd.TabIndex = 32
        Me.tbMailPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'cbMailAuth
        '
        Me.cbMailAuth.Location = New System.Drawing.Point(16, 184)
        Me.cbMailAuth.Name = "cbMailAuth"
        Me.cbMailAuth.Size = New System.Drawing.Size(392, 20)
        Me.cbMailAuth.TabIndex = 33
        Me.cbMailAuth.Text = "The server requires authentication"
        '
        'bnOK
        '
        Me.bnOK.Location = New System.Drawing.Point(280, 288)
        Me.bnOK.Name = "bnOK"
        Me.bnOK.Size = New System.Drawing.Size(76, 24)
        Me.bnOK.TabIndex = 34
        Me.bnOK.Text = "&Ok"
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(364, 288)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(76, 24)
        Me.bnCancel.TabIndex = 35
        Me.bnCancel.Text = "&Cancel"
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmSettings
        '
        Me.AcceptButton = Me.bnOK
        Me.CancelButton = Me.bnCancel
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 321)
        Me.Controls.Add(Me.bnCancel)
        Me.Controls.Add(Me.bnOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.TabControl1.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.tpSecurity.ResumeLayout(False)
        Me.tpMail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tpSecurity As System.Windows.Forms.TabPage
    Friend WithEvents tpMail As System.Windows.Forms.TabPage
    Friend WithEvents bnOK As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents lbLoadFile As System.Windows.Forms.Label
    Friend WithEvents tbLoadFile As System.Windows.Forms.TextBox
    Friend WithEvents lbTTL As System.Windows.Forms.Label
    Friend WithEvents tbTTL As System.Windows.Forms.TextBox
    Friend WithEvents lbTout As System.Windows.Forms.Label
    Friend WithEvents tbTout As System.Windows.Forms.TextBox
    Friend WithEvents lbSendFrom As System.Windows.Forms.Label
    Friend WithEvents tbSendFrom As System.Windows.Forms.TextBox
    Friend WithEvents lbServiceName As System.Windows.Forms.Label
    Friend WithEvents tbServiceName As System.Windows.Forms.TextBox
    Friend WithEvents cbNotify As System.Windows.Forms.CheckBox
    Friend WithEvents cbRestartService As System.Windows.Forms.CheckBox
    Friend WithEvents lbStartup As System.Windows.Forms.Label
    Friend WithEvents cbStartup As System.Windows.Forms.ComboBox
    Friend WithEvents cbImpersonate As System.Windows.Forms.CheckBox
    Friend WithEvents lbSecUser As System.Windows.Forms.Label
    Friend WithEvents tbSecUser As System.Windows.Forms.TextBox
    Friend WithEvents lbSecDomain As System.Windows.Forms.Label
    Friend WithEvents tbSecDomain As System.Windows.Forms.TextBox
    Friend WithEvents lbSecPwd As System.Windows.Forms.Label
    Friend WithEvents tbSecPwd As System.Windows.Forms.TextBox
    Friend WithEvents lbMailServer As System.Windows.Forms.Label
    Friend WithEvents tbMailServer As System.Windows.Forms.TextBox
    Friend WithEvents lbMailDomain As System.Windows.Forms.Label
    Friend WithEvents tbMailDomain As System.Windows.Forms.TextBox
    Friend WithEvents lbMailAccount As System.Windows.Forms.Label
    Friend WithEvents tbMailAccount As System.Windows.Forms.TextBox
    Friend WithEvents lbMailDisplay As System.Windows.Forms.Label
    Friend WithEvents tbMailDisplay As System.Windows.Forms.TextBox
    Friend WithEvents lbMailUser As System.Windows.Forms.Label
    Friend WithEvents tbMailUser As System.Windows.Forms.TextBox
    Friend WithEvents lbMailPwd As System.Windows.Forms.Label
    Friend WithEvents tbMailPwd As System.Windows.Forms.TextBox
    Friend WithEvents cbMailAuth As System.Windows.Forms.CheckBox
End Class
