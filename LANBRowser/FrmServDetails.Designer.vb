Partial Class FrmServDetails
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

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents rblsa As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents rbthisaccount As System.Windows.Forms.RadioButton
    Friend WithEvents tbaccount As System.Windows.Forms.TextBox
    Friend WithEvents tbpwd1 As System.Windows.Forms.TextBox
    Friend WithEvents tbpwd2 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents intwithdesktop As System.Windows.Forms.CheckBox
    Friend WithEvents bbrowse As System.Windows.Forms.Button
    Friend WithEvents tbdesc As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbStartupParms As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbdisplayName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents recompafter As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbbr As System.Windows.Forms.CheckBox
    Friend WithEvents brsendmessage As System.Windows.Forms.TextBox
    Friend WithEvents ssf As System.Windows.Forms.ComboBox
    Friend WithEvents sf As System.Windows.Forms.ComboBox
    Friend WithEvents ff As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents afc As System.Windows.Forms.CheckBox
    Friend WithEvents clp As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents bnbrowse As System.Windows.Forms.Button
    Friend WithEvents tbprogram As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents sDelay As System.Windows.Forms.TextBox
    Friend WithEvents rsetFailCount As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents cbstartup As System.Windows.Forms.ComboBox
    Friend WithEvents lbservname As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents svstatus As System.Windows.Forms.Label
    Friend WithEvents bnContinue As System.Windows.Forms.Button
    Friend WithEvents bnPause As System.Windows.Forms.Button
    Friend WithEvents bnStop As System.Windows.Forms.Button
    Friend WithEvents bnStart As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tbexepath As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.svstatus = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cbstartup = New System.Windows.Forms.ComboBox()
        Me.tbdesc = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbStartupParms = New System.Windows.Forms.TextBox()
        Me.bnContinue = New System.Windows.Forms.Button()
        Me.bnPause = New System.Windows.Forms.Button()
        Me.bnStop = New System.Windows.Forms.Button()
        Me.bnStart = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbservname = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbdisplayName = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.bbrowse = New System.Windows.Forms.Button()
        Me.intwithdesktop = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbpwd2 = New System.Windows.Forms.TextBox()
        Me.tbpwd1 = New System.Windows.Forms.TextBox()
        Me.tbaccount = New System.Windows.Forms.TextBox()
        Me.rbthisaccount = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.rblsa = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.recompafter = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbbr = New System.Windows.Forms.CheckBox()
        Me.brsendmessage = New System.Windows.Forms.TextBox()
        Me.ssf = New System.Windows.Forms.ComboBox()
        Me.sf = New System.Windows.Forms.ComboBox()
        Me.ff = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.afc = New System.Windows.Forms.CheckBox()
        Me.clp = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.bnbrowse = New System.Windows.Forms.Button()
        Me.tbprogram = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.sDelay = New System.Windows.Forms.TextBox()
        Me.rsetFailCount = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.tbexepath = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(16, 24)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(480, 448)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.tbexepath)
        Me.TabPage1.Controls.Add(Me.svstatus)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label24)
        Me.TabPage1.Controls.Add(Me.cbstartup)
        Me.TabPage1.Controls.Add(Me.tbdesc)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.tbStartupParms)
        Me.TabPage1.Controls.Add(Me.bnContinue)
        Me.TabPage1.Controls.Add(Me.bnPause)
        Me.TabPage1.Controls.Add(Me.bnStop)
        Me.TabPage1.Controls.Add(Me.bnStart)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.lbservname)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.tbdisplayName)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(472, 422)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        '
        'svstatus
        '
        Me.svstatus.Location = New System.Drawing.Point(136, 208)
        Me.svstatus.Name = "svstatus"
        Me.svstatus.Size = New System.Drawing.Size(272, 16)
        Me.svstatus.TabIndex = 37
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 208)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Status:"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(56, 296)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(112, 16)
        Me.Label24.TabIndex = 35
        Me.Label24.Text = "Startup Parameters"
        '
        'cbstartup
        '
        Me.cbstartup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbstartup.Location = New System.Drawing.Point(140, 161)
        Me.cbstartup.Name = "cbstartup"
        Me.cbstartup.Size = New System.Drawing.Size(248, 21)
        Me.cbstartup.TabIndex = 34
        '
        'tbdesc
        '
        Me.tbdesc.Location = New System.Drawing.Point(140, 81)
        Me.tbdesc.Name = "tbdesc"
        Me.tbdesc.Size = New System.Drawing.Size(272, 20)
        Me.tbdesc.TabIndex = 33
        Me.tbdesc.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Description"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(40, 161)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 16)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Startup Type"
        '
        'tbStartupParms
        '
        Me.tbStartupParms.Location = New System.Drawing.Point(120, 328)
        Me.tbStartupParms.Name = "tbStartupParms"
        Me.tbStartupParms.Size = New System.Drawing.Size(280, 20)
        Me.tbStartupParms.TabIndex = 30
        Me.tbStartupParms.Text = ""
        '
        'bnContinue
        '
        Me.bnContinue.Location = New System.Drawing.Point(336, 248)
        Me.bnContinue.Name = "bnContinue"
        Me.bnContinue.Size = New System.Drawing.Size(72, 24)
        Me.bnContinue.TabIndex = 29
        Me.bnContinue.Text = "&Continue"
        '
        'bnPause
        '
        Me.bnPause.Location = New System.Drawing.Point(248, 248)
        Me.bnPause.Name = "bnPause"
        Me.bnPause.Size = New System.Drawing.Size(72, 24)
        Me.bnPause.TabIndex = 28
        Me.bnPause.Text = "&Pause"
        '
        'bnStop
        '
        Me.bnStop.Location = New System.Drawing.Point(152, 248)
        Me.bnStop.Name = "bnStop"
        Me.bnStop.Size = New System.Drawing.Size(80, 24)
        Me.bnStop.TabIndex = 27
        Me.bnStop.Text = "S&top"
        '
        'bnStart
        '
        Me.bnStart.Location = New System.Drawing.Point(64, 248)
        Me.bnStart.Name = "bnStart"
        Me.bnStart.Size = New System.Drawing.Size(72, 24)
        Me.bnStart.TabIndex = 26
        Me.bnStart.Text = "&Start"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(40, 123)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "File Path"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Display Name"
        '
        'lbservname
        '
        Me.lbservname.Location = New System.Drawing.Point(144, 24)
        Me.lbservname.Name = "lbservname"
        Me.lbservname.Size = New System.Drawing.Size(184, 16)
        Me.lbservname.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Service Name:"
        '
        'tbdisplayName
        '
        Me.tbdisplayName.Location = New System.Drawing.Point(140, 49)
        Me.tbdisplayName.Name = "tbdisplayName"
        Me.tbdisplayName.Size = New System.Drawing.Size(272, 20)
        Me.tbdisplayName.TabIndex = 19
        Me.tbdisplayName.Text = ""
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.bbrowse)
        Me.TabPage2.Controls.Add(Me.intwithdesktop)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.tbpwd2)
        Me.TabPage2.Controls.Add(Me.tbpwd1)
        Me.TabPage2.Controls.Add(Me.tbaccount)
        Me.TabPage2.Controls.Add(Me.rbthisaccount)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.rblsa)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(472, 422)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Logon"
        '
        'bbrowse
        '
        Me.bbrowse.Location = New System.Drawing.Point(368, 104)
        Me.bbrowse.Name = "bbrowse"
        Me.bbrowse.Size = New System.Drawing.Size(72, 24)
        Me.bbrowse.TabIndex = 16
        Me.bbrowse.Text = "&Browse"
        '
        'intwithdesktop
        '
        Me.intwithdesktop.Location = New System.Drawing.Point(72, 72)
        Me.intwithdesktop.Name = "intwithdesktop"
        Me.intwithdesktop.Size = New System.Drawing.Size(304, 16)
        Me.intwithdesktop.TabIndex = 15
        Me.intwithdesktop.Text = "&Interact with the desktop"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(48, 168)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 16)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Confirm password:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(48, 136)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Password:"
        '
        'tbpwd2
        '
        Me.tbpwd2.Location = New System.Drawing.Point(152, 168)
        Me.tbpwd2.Name = "tbpwd2"
        Me.tbpwd2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbpwd2.Size = New System.Drawing.Size(200, 20)
        Me.tbpwd2.TabIndex = 12
        Me.tbpwd2.Text = ""
        '
        'tbpwd1
        '
        Me.tbpwd1.Location = New System.Drawing.Point(152, 136)
        Me.tbpwd1.Name = "tbpwd1"
        Me.tbpwd1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbpwd1.Size = New System.Drawing.Size(200, 20)
        Me.tbpwd1.TabIndex = 11
        Me.tbpwd1.Text = ""
        '
        'tbaccount
        '
        Me.tbaccount.Location = New System.Drawing.Point(152, 104)
        Me.tbaccount.Name = "tbaccount"
        Me.tbaccount.Size = New System.Drawing.Size(200, 20)
        Me.tbaccount.TabIndex = 10
        Me.tbaccount.Text = ""
        '
        'rbthisaccount
        '
        Me.rbthisaccount.Location = New System.Drawing.Point(40, 104)
        Me.rbthisaccount.Name = "rbthisaccount"
        Me.rbthisaccount.Size = New System.Drawing.Size(96, 16)
        Me.rbthisaccount.TabIndex = 9
        Me.rbthisaccount.Text = "This account"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Log on as:"
        '
        'rblsa
        '
        Me.rblsa.Location = New System.Drawing.Point(48, 48)
        Me.rblsa.Name = "rblsa"
        Me.rblsa.Size = New System.Drawing.Size(232, 16)
        Me.rblsa.TabIndex = 0
        Me.rblsa.Text = "Local System account"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.ssf)
        Me.TabPage3.Controls.Add(Me.sf)
        Me.TabPage3.Controls.Add(Me.ff)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Controls.Add(Me.Label18)
        Me.TabPage3.Controls.Add(Me.Label17)
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.sDelay)
        Me.TabPage3.Controls.Add(Me.rsetFailCount)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.Label12)
        Me.TabPage3.Controls.Add(Me.Label23)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(472, 422)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Recovery"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.recompafter)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.cbbr)
        Me.GroupBox2.Controls.Add(Me.brsendmessage)
        Me.GroupBox2.Location = New System.Drawing.Point(24, 272)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(432, 128)
        Me.GroupBox2.TabIndex = 50
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Restart Computer"
        '
        'recompafter
        '
        Me.recompafter.Enabled = False
        Me.recompafter.Location = New System.Drawing.Point(224, 24)
        Me.recompafter.Name = "recompafter"
        Me.recompafter.Size = New System.Drawing.Size(48, 20)
        Me.recompafter.TabIndex = 32
        Me.recompafter.Text = ""
        Me.recompafter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(288, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "minutes"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(72, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 16)
        Me.Label11.TabIndex = 30
        Me.Label11.Text = "Restart Computer after "
        '
        'cbbr
        '
        Me.cbbr.Enabled = False
        Me.cbbr.Location = New System.Drawing.Point(8, 48)
        Me.cbbr.Name = "cbbr"
        Me.cbbr.Size = New System.Drawing.Size(352, 24)
        Me.cbbr.TabIndex = 34
        Me.cbbr.Text = "Before Restart, send this message to computers on the network"
        '
        'brsendmessage
        '
        Me.brsendmessage.Enabled = False
        Me.brsendmessage.Location = New System.Drawing.Point(8, 72)
        Me.brsendmessage.Multiline = True
        Me.brsendmessage.Name = "brsendmessage"
        Me.brsendmessage.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.brsendmessage.Size = New System.Drawing.Size(400, 40)
        Me.brsendmessage.TabIndex = 33
        Me.brsendmessage.Text = ""
        '
        'ssf
        '
        Me.ssf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ssf.Location = New System.Drawing.Point(144, 80)
        Me.ssf.Name = "ssf"
        Me.ssf.Size = New System.Drawing.Size(296, 21)
        Me.ssf.TabIndex = 49
        '
        'sf
        '
        Me.sf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sf.Location = New System.Drawing.Point(144, 56)
        Me.sf.Name = "sf"
        Me.sf.Size = New System.Drawing.Size(296, 21)
        Me.sf.TabIndex = 48
        '
        'ff
        '
        Me.ff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ff.Location = New System.Drawing.Point(144, 32)
        Me.ff.Name = "ff"
        Me.ff.Size = New System.Drawing.Size(296, 21)
        Me.ff.TabIndex = 47
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.afc)
        Me.GroupBox1.Controls.Add(Me.clp)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.bnbrowse)
        Me.GroupBox1.Controls.Add(Me.tbprogram)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(432, 136)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Run Program"
        '
        'afc
        '
        Me.afc.Enabled = False
        Me.afc.Location = New System.Drawing.Point(16, 104)
        Me.afc.Name = "afc"
        Me.afc.Size = New System.Drawing.Size(304, 16)
        Me.afc.TabIndex = 13
        Me.afc.Text = "Append fail count to end of command line(/fail=1%)"
        '
        'clp
        '
        Me.clp.Enabled = False
        Me.clp.Location = New System.Drawing.Point(160, 80)
        Me.clp.Name = "clp"
        Me.clp.Size = New System.Drawing.Size(216, 20)
        Me.clp.TabIndex = 12
        Me.clp.Text = ""
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(16, 80)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(152, 16)
        Me.Label20.TabIndex = 11
        Me.Label20.Text = "Command line parameters:"
        '
        'bnbrowse
        '
        Me.bnbrowse.Enabled = False
        Me.bnbrowse.Location = New System.Drawing.Point(304, 48)
        Me.bnbrowse.Name = "bnbrowse"
        Me.bnbrowse.Size = New System.Drawing.Size(72, 24)
        Me.bnbrowse.TabIndex = 10
        Me.bnbrowse.Text = "B&rowse"
        '
        'tbprogram
        '
        Me.tbprogram.Enabled = False
        Me.tbprogram.Location = New System.Drawing.Point(16, 48)
        Me.tbprogram.Name = "tbprogram"
        Me.tbprogram.Size = New System.Drawing.Size(264, 20)
        Me.tbprogram.TabIndex = 9
        Me.tbprogram.Text = ""
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(104, 16)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "Program:"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(232, 104)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(112, 24)
        Me.Label18.TabIndex = 45
        Me.Label18.Text = "Restart service after:"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(392, 104)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(48, 16)
        Me.Label17.TabIndex = 44
        Me.Label17.Text = "minutes"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(192, 104)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(32, 16)
        Me.Label16.TabIndex = 43
        Me.Label16.Text = "days"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(32, 104)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(112, 16)
        Me.Label15.TabIndex = 42
        Me.Label15.Text = "Reset fail count after:"
        '
        'sDelay
        '
        Me.sDelay.Enabled = False
        Me.sDelay.Location = New System.Drawing.Point(352, 104)
        Me.sDelay.Name = "sDelay"
        Me.sDelay.Size = New System.Drawing.Size(32, 20)
        Me.sDelay.TabIndex = 41
        Me.sDelay.Text = "1"
        '
        'rsetFailCount
        '
        Me.rsetFailCount.Location = New System.Drawing.Point(144, 104)
        Me.rsetFailCount.Name = "rsetFailCount"
        Me.rsetFailCount.Size = New System.Drawing.Size(48, 20)
        Me.rsetFailCount.TabIndex = 40
        Me.rsetFailCount.Text = "0"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(32, 80)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(112, 16)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "Subsequent failures:"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(32, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(112, 16)
        Me.Label13.TabIndex = 38
        Me.Label13.Text = "Second Failure"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(32, 32)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(104, 16)
        Me.Label12.TabIndex = 37
        Me.Label12.Text = "First failure:"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(48, 8)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(224, 16)
        Me.Label23.TabIndex = 36
        Me.Label23.Text = "How to respond when the service fails"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label22)
        Me.TabPage4.Controls.Add(Me.Label21)
        Me.TabPage4.Controls.Add(Me.ListBox2)
        Me.TabPage4.Controls.Add(Me.ListBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(472, 422)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Dependencies"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(24, 176)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(344, 16)
        Me.Label22.TabIndex = 3
        Me.Label22.Text = "Components that depend on this service"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(24, 24)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(344, 16)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "Services this service depends on"
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(24, 192)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(424, 108)
        Me.ListBox2.TabIndex = 1
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(24, 40)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(424, 108)
        Me.ListBox1.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(248, 480)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "&Ok"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(336, 480)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "&Cancel"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(424, 480)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 24)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "&Apply"
        '
        'tbexepath
        '
        Me.tbexepath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbexepath.Location = New System.Drawing.Point(144, 120)
        Me.tbexepath.Name = "tbexepath"
        Me.tbexepath.Size = New System.Drawing.Size(264, 24)
        Me.tbexepath.TabIndex = 38
        '
        'FrmServDetails
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(514, 514)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "FrmServDetails"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Service Details"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
