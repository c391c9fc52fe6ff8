Partial Class FrmSettings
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
    Friend WithEvents bnClose As System.Windows.Forms.Button
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents bnApply As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents rUseWmi As System.Windows.Forms.RadioButton
    Friend WithEvents rUseBrowse As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbHomeDir As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents apwd As System.Windows.Forms.TextBox
    Friend WithEvents bnchange As System.Windows.Forms.Button
    Friend WithEvents rball As System.Windows.Forms.RadioButton
    Friend WithEvents rbonly As System.Windows.Forms.RadioButton
    Friend WithEvents cbfunctions As System.Windows.Forms.CheckedListBox
    Friend WithEvents bnchgpass As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbsyslog As System.Windows.Forms.TextBox
    Friend WithEvents tbchlog As System.Windows.Forms.TextBox
    Friend WithEvents cbverify As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbselmethod As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents rbcheckup2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbcheckup1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbcheckup0 As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bnClose = New System.Windows.Forms.Button()
        Me.bnOk = New System.Windows.Forms.Button()
        Me.bnApply = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cbverify = New System.Windows.Forms.CheckBox()
        Me.tbchlog = New System.Windows.Forms.TextBox()
        Me.tbsyslog = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbHomeDir = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cbselmethod = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.rUseBrowse = New System.Windows.Forms.RadioButton()
        Me.rUseWmi = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.bnchgpass = New System.Windows.Forms.Button()
        Me.cbfunctions = New System.Windows.Forms.CheckedListBox()
        Me.rbonly = New System.Windows.Forms.RadioButton()
        Me.rball = New System.Windows.Forms.RadioButton()
        Me.bnchange = New System.Windows.Forms.Button()
        Me.apwd = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.rbcheckup2 = New System.Windows.Forms.RadioButton()
        Me.rbcheckup1 = New System.Windows.Forms.RadioButton()
        Me.rbcheckup0 = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'bnClose
        '
        Me.bnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnClose.Location = New System.Drawing.Point(288, 368)
        Me.bnClose.Name = "bnClose"
        Me.bnClose.Size = New System.Drawing.Size(64, 24)
        Me.bnClose.TabIndex = 0
        Me.bnClose.Text = "&Close"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(96, 368)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(64, 24)
        Me.bnOk.TabIndex = 1
        Me.bnOk.Text = "&Ok"
        '
        'bnApply
        '
        Me.bnApply.Enabled = False
        Me.bnApply.Location = New System.Drawing.Point(192, 368)
        Me.bnApply.Name = "bnApply"
        Me.bnApply.Size = New System.Drawing.Size(64, 24)
        Me.bnApply.TabIndex = 2
        Me.bnApply.Text = "&Apply"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(24, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(488, 336)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.cbverify)
        Me.TabPage1.Controls.Add(Me.tbchlog)
        Me.TabPage1.Controls.Add(Me.tbsyslog)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.lbHomeDir)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.CheckBox2)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.TextBox1)
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(480, 310)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        '
        'cbverify
        '
        Me.cbverify.Location = New System.Drawing.Point(24, 88)
        Me.cbverify.Name = "cbverify"
        Me.cbverify.Size = New System.Drawing.Size(352, 16)
        Me.cbverify.TabIndex = 11
        Me.cbverify.Text = "&Verify devices after loading"
        '
        'tbchlog
        '
        Me.tbchlog.Location = New System.Drawing.Point(144, 240)
        Me.tbchlog.Name = "tbchlog"
        Me.tbchlog.Size = New System.Drawing.Size(272, 20)
        Me.tbchlog.TabIndex = 10
        Me.tbchlog.Text = ""
        '
        'tbsyslog
        '
        Me.tbsyslog.Location = New System.Drawing.Point(144, 200)
        Me.tbsyslog.Name = "tbsyslog"
        Me.tbsyslog.Size = New System.Drawing.Size(272, 20)
        Me.tbsyslog.TabIndex = 9
        Me.tbsyslog.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(48, 240)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Change Log"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(48, 200)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "System Log"
        '
        'lbHomeDir
        '
        Me.lbHomeDir.Enabled = False
        Me.lbHomeDir.Location = New System.Drawing.Point(144, 152)
        Me.lbHomeDir.Name = "lbHomeDir"
        Me.lbHomeDir.Size = New System.Drawing.Size(272, 20)
        Me.lbHomeDir.TabIndex = 6
        Me.lbHomeDir.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 32)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "LANBrowser Home Directory"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(24, 112)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(352, 16)
        Me.CheckBox2.TabIndex = 4
        Me.CheckBox2.Text = "&Show Task List when submitting a job"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(376, 56)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(56, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "B&rowse"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "FileName:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(24, 56)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(344, 20)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Text = ""
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(16, 16)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(288, 16)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "&Auto Load Device List"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cbselmethod)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.rUseBrowse)
        Me.TabPage2.Controls.Add(Me.rUseWmi)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(480, 310)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Discovery"
        '
        'cbselmethod
        '
        Me.cbselmethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbselmethod.Location = New System.Drawing.Point(64, 160)
        Me.cbselmethod.Name = "cbselmethod"
        Me.cbselmethod.Size = New System.Drawing.Size(304, 21)
        Me.cbselmethod.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(424, 32)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "When devices are discovered, select the option below to determine if the device i" & _
        "s reachable.  If the device is not reachable, it will not be included in the dev" & _
        "ice list."
        '
        'rUseBrowse
        '
        Me.rUseBrowse.Location = New System.Drawing.Point(16, 72)
        Me.rUseBrowse.Name = "rUseBrowse"
        Me.rUseBrowse.Size = New System.Drawing.Size(312, 16)
        Me.rUseBrowse.TabIndex = 1
        Me.rUseBrowse.Text = "U&se Browsing first"
        '
        'rUseWmi
        '
        Me.rUseWmi.Location = New System.Drawing.Point(16, 40)
        Me.rUseWmi.Name = "rUseWmi"
        Me.rUseWmi.Size = New System.Drawing.Size(320, 16)
        Me.rUseWmi.TabIndex = 0
        Me.rUseWmi.Text = "&Use WMI First"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.bnchgpass)
        Me.TabPage3.Controls.Add(Me.cbfunctions)
        Me.TabPage3.Controls.Add(Me.rbonly)
        Me.TabPage3.Controls.Add(Me.rball)
        Me.TabPage3.Controls.Add(Me.bnchange)
        Me.TabPage3.Controls.Add(Me.apwd)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(480, 310)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Allowable features"
        '
        'bnchgpass
        '
        Me.bnchgpass.Enabled = False
        Me.bnchgpass.Location = New System.Drawing.Point(192, 80)
        Me.bnchgpass.Name = "bnchgpass"
        Me.bnchgpass.Size = New System.Drawing.Size(112, 24)
        Me.bnchgpass.TabIndex = 6
        Me.bnchgpass.Text = "Change &Password"
        '
        'cbfunctions
        '
        Me.cbfunctions.Location = New System.Drawing.Point(72, 184)
        Me.cbfunctions.Name = "cbfunctions"
        Me.cbfunctions.Size = New System.Drawing.Size(336, 109)
        Me.cbfunctions.TabIndex = 5
        '
        'rbonly
        '
        Me.rbonly.Enabled = False
        Me.rbonly.Location = New System.Drawing.Point(32, 152)
        Me.rbonly.Name = "rbonly"
        Me.rbonly.Size = New System.Drawing.Size(328, 16)
        Me.rbonly.TabIndex = 4
        Me.rbonly.Text = "&Use only these features"
        '
        'rball
        '
        Me.rball.Checked = True
        Me.rball.Enabled = False
        Me.rball.Location = New System.Drawing.Point(32, 128)
        Me.rball.Name = "rball"
        Me.rball.Size = New System.Drawing.Size(328, 16)
        Me.rball.TabIndex = 3
        Me.rball.TabStop = True
        Me.rball.Text = "&Use all features"
        '
        'bnchange
        '
        Me.bnchange.Location = New System.Drawing.Point(320, 32)
        Me.bnchange.Name = "bnchange"
        Me.bnchange.Size = New System.Drawing.Size(112, 24)
        Me.bnchange.TabIndex = 2
        Me.bnchange.Text = "&Change settings"
        '
        'apwd
        '
        Me.apwd.Location = New System.Drawing.Point(96, 32)
        Me.apwd.Name = "apwd"
        Me.apwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.apwd.Size = New System.Drawing.Size(200, 20)
        Me.apwd.TabIndex = 1
        Me.apwd.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Password:"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(376, 368)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 24)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "&Help"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "c:\test2\lanbrows20.chm"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label7)
        Me.TabPage4.Controls.Add(Me.rbcheckup0)
        Me.TabPage4.Controls.Add(Me.rbcheckup1)
        Me.TabPage4.Controls.Add(Me.rbcheckup2)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(480, 310)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Software Updates"
        '
        'rbcheckup2
        '
        Me.rbcheckup2.Location = New System.Drawing.Point(48, 72)
        Me.rbcheckup2.Name = "rbcheckup2"
        Me.rbcheckup2.Size = New System.Drawing.Size(312, 16)
        Me.rbcheckup2.TabIndex = 0
        Me.rbcheckup2.Text = "&Every time I launch LANBrowser."
        '
        'rbcheckup1
        '
        Me.rbcheckup1.Location = New System.Drawing.Point(48, 120)
        Me.rbcheckup1.Name = "rbcheckup1"
        Me.rbcheckup1.Size = New System.Drawing.Size(312, 16)
        Me.rbcheckup1.TabIndex = 1
        Me.rbcheckup1.Text = "&Once a week."
        '
        'rbcheckup0
        '
        Me.rbcheckup0.Location = New System.Drawing.Point(48, 160)
        Me.rbcheckup0.Name = "rbcheckup0"
        Me.rbcheckup0.Size = New System.Drawing.Size(392, 32)
        Me.rbcheckup0.TabIndex = 3
        Me.rbcheckup0.Text = "Don't check for updates automatically.  I'll check myself under the help menu."
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(40, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(376, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Specify when to check for updates to this software"
        '
        'FrmSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.bnClose
        Me.ClientSize = New System.Drawing.Size(538, 410)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.bnApply)
        Me.Controls.Add(Me.bnOk)
        Me.Controls.Add(Me.bnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "FrmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Program Settings"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
