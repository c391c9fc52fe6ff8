Partial Public Class frmLoUser
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLoUser))
        Me.Button3 = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpGeneral = New System.Windows.Forms.TabPage
        Me.lbLastfailedlogin = New System.Windows.Forms.Label
        Me.lblastlogoff = New System.Windows.Forms.Label
        Me.lbLastLogin = New System.Windows.Forms.Label
        Me.lbAccount = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cbdisabled = New System.Windows.Forms.CheckBox
        Me.cblocked = New System.Windows.Forms.CheckBox
        Me.cbpwnoexpire = New System.Windows.Forms.CheckBox
        Me.cbUserCantChangePassword = New System.Windows.Forms.CheckBox
        Me.cbUserMustchangepwd = New System.Windows.Forms.CheckBox
        Me.tbdescription = New System.Windows.Forms.TextBox
        Me.tbfullname = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.tpProfile = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cbhdd = New System.Windows.Forms.ComboBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.cbconnect = New System.Windows.Forms.TextBox
        Me.rbconnect = New System.Windows.Forms.RadioButton
        Me.tblocalpath = New System.Windows.Forms.TextBox
        Me.cblocalpath = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.tbloginscript = New System.Windows.Forms.TextBox
        Me.tbprofilepath = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.tpDialin = New System.Windows.Forms.TabPage
        Me.tbvc = New System.Windows.Forms.TextBox
        Me.rbvc = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.tbac = New System.Windows.Forms.TextBox
        Me.rbac = New System.Windows.Forms.RadioButton
        Me.rbsc = New System.Windows.Forms.RadioButton
        Me.rbnc = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbca = New System.Windows.Forms.RadioButton
        Me.rbdid = New System.Windows.Forms.RadioButton
        Me.rbdia = New System.Windows.Forms.RadioButton
        Me.tbtermserv1 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.rbis = New System.Windows.Forms.RadioButton
        Me.rbvus = New System.Windows.Forms.RadioButton
        Me.cbrequp = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbenrc = New System.Windows.Forms.CheckBox
        Me.tbTermserv2 = New System.Windows.Forms.TabPage
        Me.tbtsprof = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cbtsallow = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.ddbtsdrive = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbtscp = New System.Windows.Forms.TextBox
        Me.rbtscn = New System.Windows.Forms.RadioButton
        Me.tbtslp = New System.Windows.Forms.TextBox
        Me.rbtslp = New System.Windows.Forms.RadioButton
        Me.TBEnv = New System.Windows.Forms.TabPage
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.tbStartIn = New System.Windows.Forms.TextBox
        Me.tbInitprogram = New System.Windows.Forms.TextBox
        Me.cbsp = New System.Windows.Forms.CheckBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.cbConnectCD = New System.Windows.Forms.CheckBox
        Me.cbclientprinters = New System.Windows.Forms.CheckBox
        Me.cbdefaultclientprinter = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.TBSess = New System.Windows.Forms.TabPage
        Me.ddbisl = New System.Windows.Forms.ComboBox
        Me.ddbasl = New System.Windows.Forms.ComboBox
        Me.ddbeds = New System.Windows.Forms.ComboBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.sdfs = New System.Windows.Forms.RadioButton
        Me.ses = New System.Windows.Forms.RadioButton
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.rbfac = New System.Windows.Forms.RadioButton
        Me.foc = New System.Windows.Forms.RadioButton
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.tpMemberof = New System.Windows.Forms.TabPage
        Me.bngrRemove = New System.Windows.Forms.Button
        Me.bngrAdd = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.tpProfile.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tpDialin.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tbtermserv1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.tbTermserv2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TBEnv.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.TBSess.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.tpMemberof.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(367, 428)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(64, 24)
        Me.Button3.TabIndex = 19
        Me.Button3.Text = "&Apply"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpGeneral)
        Me.TabControl1.Controls.Add(Me.tpProfile)
        Me.TabControl1.Controls.Add(Me.tpDialin)
        Me.TabControl1.Controls.Add(Me.tbtermserv1)
        Me.TabControl1.Controls.Add(Me.tbTermserv2)
        Me.TabControl1.Controls.Add(Me.TBEnv)
        Me.TabControl1.Controls.Add(Me.TBSess)
        Me.TabControl1.Controls.Add(Me.tpMemberof)
        Me.TabControl1.Location = New System.Drawing.Point(7, 12)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(440, 392)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.TabControl1.TabIndex = 16
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.lbLastfailedlogin)
        Me.tpGeneral.Controls.Add(Me.lblastlogoff)
        Me.tpGeneral.Controls.Add(Me.lbLastLogin)
        Me.tpGeneral.Controls.Add(Me.lbAccount)
        Me.tpGeneral.Controls.Add(Me.PictureBox1)
        Me.tpGeneral.Controls.Add(Me.cbdisabled)
        Me.tpGeneral.Controls.Add(Me.cblocked)
        Me.tpGeneral.Controls.Add(Me.cbpwnoexpire)
        Me.tpGeneral.Controls.Add(Me.cbUserCantChangePassword)
        Me.tpGeneral.Controls.Add(Me.cbUserMustchangepwd)
        Me.tpGeneral.Controls.Add(Me.tbdescription)
        Me.tpGeneral.Controls.Add(Me.tbfullname)
        Me.tpGeneral.Controls.Add(Me.Label1)
        Me.tpGeneral.Controls.Add(Me.Label5)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 40)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Size = New System.Drawing.Size(432, 348)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Text = "General"
        '
        'lbLastfailedlogin
        '
        Me.lbLastfailedlogin.Location = New System.Drawing.Point(88, 336)
        Me.lbLastfailedlogin.Name = "lbLastfailedlogin"
        Me.lbLastfailedlogin.Size = New System.Drawing.Size(264, 16)
        Me.lbLastfailedlogin.TabIndex = 25
        '
        'lblastlogoff
        '
        Me.lblastlogoff.Location = New System.Drawing.Point(96, 312)
        Me.lblastlogoff.Name = "lblastlogoff"
        Me.lblastlogoff.Size = New System.Drawing.Size(248, 16)
        Me.lblastlogoff.TabIndex = 24
        '
        'lbLastLogin
        '
        Me.lbLastLogin.Location = New System.Drawing.Point(96, 288)
        Me.lbLastLogin.Name = "lbLastLogin"
        Me.lbLastLogin.Size = New System.Drawing.Size(248, 16)
        Me.lbLastLogin.TabIndex = 23
        '
        'lbAccount
        '
        Me.lbAccount.Location = New System.Drawing.Point(80, 24)
        Me.lbAccount.Name = "lbAccount"
        Me.lbAccount.Size = New System.Drawing.Size(136, 16)
        Me.lbAccount.TabIndex = 22
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(24, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(40, 32)
        Me.PictureBox1.TabIndex = 21
        Me.PictureBox1.TabStop = False
        '
        'cbdisabled
        '
        Me.cbdisabled.Location = New System.Drawing.Point(72, 240)
        Me.cbdisabled.Name = "cbdisabled"
        Me.cbdisabled.Size = New System.Drawing.Size(240, 16)
        Me.cbdisabled.TabIndex = 20
        Me.cbdisabled.Text = "Account is disabled"
        '
        'cblocked
        '
        Me.cblocked.Location = New System.Drawing.Point(72, 264)
        Me.cblocked.Name = "cblocked"
        Me.cblocked.Size = New System.Drawing.Size(240, 16)
        Me.cblocked.TabIndex = 19
        Me.cblocked.Text = "Account is locked out"
        '
        'cbpwnoexpire
        '
        Me.cbpwnoexpire.Location = New System.Drawing.Point(72, 216)
        Me.cbpwnoexpire.Name = "cbpwnoexpire"
        Me.cbpwnoexpire.Size = New System.Drawing.Size(240, 16)
        Me.cbpwnoexpire.TabIndex = 18
        Me.cbpwnoexpire.Text = "Password never expires"
        '
        'cbUserCantChangePassword
        '
        Me.cbUserCantChangePassword.Location = New System.Drawing.Point(72, 192)
        Me.cbUserCantChangePassword.Name = "cbUserCantChangePassword"
        Me.cbUserCantChangePassword.Size = New System.Drawing.Size(240, 16)
        Me.cbUserCantChangePassword.TabIndex = 17
        Me.cbUserCantChangePassword.Text = "User can't change password"
        '
        'cbUserMustchangepwd
        '
        Me.cbUserMustchangepwd.Location = New System.Drawing.Point(72, 168)
        Me.cbUserMustchangepwd.Name = "cbUserMustchangepwd"
        Me.cbUserMustchangepwd.Size = New System.Drawing.Size(240, 16)
        Me.cbUserMustchangepwd.TabIndex = 16
        Me.cbUserMustchangepwd.Text = "User must change password at next logon"
        '
        'tbdescription
        '
        Me.tbdescription.Location = New System.Drawing.Point(120, 120)
        Me.tbdescription.Name = "tbdescription"
        Me.tbdescription.Size = New System.Drawing.Size(240, 20)
        Me.tbdescription.TabIndex = 14
        Me.tbdescription.Text = ""
        '
        'tbfullname
        '
        Me.tbfullname.Location = New System.Drawing.Point(120, 80)
        Me.tbfullname.Name = "tbfullname"
        Me.tbfullname.Size = New System.Drawing.Size(240, 20)
        Me.tbfullname.TabIndex = 12
        Me.tbfullname.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(56, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Full name"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(56, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Description"
        '
        'tpProfile
        '
        Me.tpProfile.Controls.Add(Me.GroupBox3)
        Me.tpProfile.Controls.Add(Me.GroupBox2)
        Me.tpProfile.Location = New System.Drawing.Point(4, 40)
        Me.tpProfile.Name = "tpProfile"
        Me.tpProfile.Size = New System.Drawing.Size(432, 348)
        Me.tpProfile.TabIndex = 2
        Me.tpProfile.Text = "Profile"
        Me.tpProfile.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbhdd)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.cbconnect)
        Me.GroupBox3.Controls.Add(Me.rbconnect)
        Me.GroupBox3.Controls.Add(Me.tblocalpath)
        Me.GroupBox3.Controls.Add(Me.cblocalpath)
        Me.GroupBox3.Location = New System.Drawing.Point(36, 115)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(336, 144)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Home Folder"
        '
        'cbhdd
        '
        Me.cbhdd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbhdd.Items.AddRange(New Object() {"D:", "E:", "F:", "G:", "H:", "I:", "J:", "K:", "L:", "M:", "N:", "O:", "P:", "Q:", "R:", "S:", "T:", "U:", "V:", "W:", "X:", "Y:", "Z:"})
        Me.cbhdd.Location = New System.Drawing.Point(96, 48)
        Me.cbhdd.MaxLength = 2
        Me.cbhdd.Name = "cbhdd"
        Me.cbhdd.Size = New System.Drawing.Size(56, 21)
        Me.cbhdd.TabIndex = 8
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(48, 80)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(24, 16)
        Me.Label22.TabIndex = 7
        Me.Label22.Text = "To"
        '
        'cbconnect
        '
        Me.cbconnect.Location = New System.Drawing.Point(96, 80)
        Me.cbconnect.Name = "cbconnect"
        Me.cbconnect.Size = New System.Drawing.Size(216, 20)
        Me.cbconnect.TabIndex = 6
        Me.cbconnect.Text = ""
        '
        'rbconnect
        '
        Me.rbconnect.Location = New System.Drawing.Point(16, 48)
        Me.rbconnect.Name = "rbconnect"
        Me.rbconnect.Size = New System.Drawing.Size(80, 16)
        Me.rbconnect.TabIndex = 5
        Me.rbconnect.Text = "Connect"
        '
        'tblocalpath
        '
        Me.tblocalpath.Location = New System.Drawing.Point(96, 20)
        Me.tblocalpath.Name = "tblocalpath"
        Me.tblocalpath.Size = New System.Drawing.Size(224, 20)
        Me.tblocalpath.TabIndex = 4
        Me.tblocalpath.Text = ""
        '
        'cblocalpath
        '
        Me.cblocalpath.Location = New System.Drawing.Point(16, 24)
        Me.cblocalpath.Name = "cblocalpath"
        Me.cblocalpath.Size = New System.Drawing.Size(80, 16)
        Me.cblocalpath.TabIndex = 3
        Me.cblocalpath.Text = "Local Path"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tbloginscript)
        Me.GroupBox2.Controls.Add(Me.tbprofilepath)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Location = New System.Drawing.Point(36, 11)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(328, 96)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "User Profile"
        '
        'tbloginscript
        '
        Me.tbloginscript.Location = New System.Drawing.Point(88, 56)
        Me.tbloginscript.Name = "tbloginscript"
        Me.tbloginscript.Size = New System.Drawing.Size(216, 20)
        Me.tbloginscript.TabIndex = 5
        Me.tbloginscript.Text = ""
        '
        'tbprofilepath
        '
        Me.tbprofilepath.Location = New System.Drawing.Point(88, 24)
        Me.tbprofilepath.Name = "tbprofilepath"
        Me.tbprofilepath.Size = New System.Drawing.Size(216, 20)
        Me.tbprofilepath.TabIndex = 4
        Me.tbprofilepath.Text = ""
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(16, 56)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(72, 16)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "Login Script"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(16, 24)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(64, 16)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "Profile Path"
        '
        'tpDialin
        '
        Me.tpDialin.Controls.Add(Me.tbvc)
        Me.tpDialin.Controls.Add(Me.rbvc)
        Me.tpDialin.Controls.Add(Me.GroupBox4)
        Me.tpDialin.Controls.Add(Me.GroupBox1)
        Me.tpDialin.Location = New System.Drawing.Point(4, 40)
        Me.tpDialin.Name = "tpDialin"
        Me.tpDialin.Size = New System.Drawing.Size(432, 348)
        Me.tpDialin.TabIndex = 3
        Me.tpDialin.Text = "Dial-in"
        Me.tpDialin.Visible = False
        '
        'tbvc
        '
        Me.tbvc.Enabled = False
        Me.tbvc.Location = New System.Drawing.Point(192, 128)
        Me.tbvc.Name = "tbvc"
        Me.tbvc.Size = New System.Drawing.Size(200, 20)
        Me.tbvc.TabIndex = 3
        Me.tbvc.Text = ""
        Me.tbvc.Visible = False
        '
        'rbvc
        '
        Me.rbvc.Location = New System.Drawing.Point(40, 128)
        Me.rbvc.Name = "rbvc"
        Me.rbvc.Size = New System.Drawing.Size(136, 16)
        Me.rbvc.TabIndex = 2
        Me.rbvc.Text = "Verify Caller-ID"
        Me.rbvc.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.tbac)
        Me.GroupBox4.Controls.Add(Me.rbac)
        Me.GroupBox4.Controls.Add(Me.rbsc)
        Me.GroupBox4.Controls.Add(Me.rbnc)
        Me.GroupBox4.Location = New System.Drawing.Point(24, 160)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(368, 104)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Callback Options"
        '
        'tbac
        '
        Me.tbac.Enabled = False
        Me.tbac.Location = New System.Drawing.Point(224, 72)
        Me.tbac.Name = "tbac"
        Me.tbac.Size = New System.Drawing.Size(136, 20)
        Me.tbac.TabIndex = 3
        Me.tbac.Text = ""
        '
        'rbac
        '
        Me.rbac.Location = New System.Drawing.Point(8, 72)
        Me.rbac.Name = "rbac"
        Me.rbac.Size = New System.Drawing.Size(200, 16)
        Me.rbac.TabIndex = 2
        Me.rbac.Text = "Always Callback to:"
        '
        'rbsc
        '
        Me.rbsc.Location = New System.Drawing.Point(8, 48)
        Me.rbsc.Name = "rbsc"
        Me.rbsc.Size = New System.Drawing.Size(248, 16)
        Me.rbsc.TabIndex = 1
        Me.rbsc.Text = "Set by Caller (Routing and remote access)"
        '
        'rbnc
        '
        Me.rbnc.Location = New System.Drawing.Point(8, 24)
        Me.rbnc.Name = "rbnc"
        Me.rbnc.Size = New System.Drawing.Size(200, 16)
        Me.rbnc.TabIndex = 0
        Me.rbnc.Text = "No Callback"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbca)
        Me.GroupBox1.Controls.Add(Me.rbdid)
        Me.GroupBox1.Controls.Add(Me.rbdia)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(368, 96)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Remote Access Permission"
        '
        'rbca
        '
        Me.rbca.Location = New System.Drawing.Point(16, 64)
        Me.rbca.Name = "rbca"
        Me.rbca.Size = New System.Drawing.Size(336, 16)
        Me.rbca.TabIndex = 2
        Me.rbca.Text = "Control access through Remote Access Policy"
        '
        'rbdid
        '
        Me.rbdid.Location = New System.Drawing.Point(16, 40)
        Me.rbdid.Name = "rbdid"
        Me.rbdid.Size = New System.Drawing.Size(200, 16)
        Me.rbdid.TabIndex = 1
        Me.rbdid.Text = "Deny access"
        '
        'rbdia
        '
        Me.rbdia.Location = New System.Drawing.Point(16, 16)
        Me.rbdia.Name = "rbdia"
        Me.rbdia.Size = New System.Drawing.Size(192, 16)
        Me.rbdia.TabIndex = 0
        Me.rbdia.Text = "Allow access"
        '
        'tbtermserv1
        '
        Me.tbtermserv1.Controls.Add(Me.GroupBox5)
        Me.tbtermserv1.Controls.Add(Me.cbrequp)
        Me.tbtermserv1.Controls.Add(Me.Label4)
        Me.tbtermserv1.Controls.Add(Me.Label3)
        Me.tbtermserv1.Controls.Add(Me.Label2)
        Me.tbtermserv1.Controls.Add(Me.cbenrc)
        Me.tbtermserv1.Location = New System.Drawing.Point(4, 40)
        Me.tbtermserv1.Name = "tbtermserv1"
        Me.tbtermserv1.Size = New System.Drawing.Size(432, 348)
        Me.tbtermserv1.TabIndex = 4
        Me.tbtermserv1.Text = "Remote Control"
        Me.tbtermserv1.Visible = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbis)
        Me.GroupBox5.Controls.Add(Me.rbvus)
        Me.GroupBox5.Location = New System.Drawing.Point(72, 192)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(328, 120)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Level of control"
        '
        'rbis
        '
        Me.rbis.Location = New System.Drawing.Point(24, 56)
        Me.rbis.Name = "rbis"
        Me.rbis.Size = New System.Drawing.Size(264, 16)
        Me.rbis.TabIndex = 1
        Me.rbis.Text = "&Interact with the session"
        '
        'rbvus
        '
        Me.rbvus.Location = New System.Drawing.Point(24, 24)
        Me.rbvus.Name = "rbvus"
        Me.rbvus.Size = New System.Drawing.Size(240, 16)
        Me.rbvus.TabIndex = 0
        Me.rbvus.Text = "&View the user's session"
        '
        'cbrequp
        '
        Me.cbrequp.Location = New System.Drawing.Point(72, 152)
        Me.cbrequp.Name = "cbrequp"
        Me.cbrequp.Size = New System.Drawing.Size(208, 16)
        Me.cbrequp.TabIndex = 4
        Me.cbrequp.Text = "&Require user's permission"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(48, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(336, 24)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "To require the user's permission to control or observe the session, select the fo" & _
        "llowing check box:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(32, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(336, 24)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "To remotely control or observe a user's session, select the following check box:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(32, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(368, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Settings to configure Termal Service remote control settings."
        '
        'cbenrc
        '
        Me.cbenrc.Location = New System.Drawing.Point(40, 80)
        Me.cbenrc.Name = "cbenrc"
        Me.cbenrc.Size = New System.Drawing.Size(200, 16)
        Me.cbenrc.TabIndex = 0
        Me.cbenrc.Text = "&Enable remote control"
        '
        'tbTermserv2
        '
        Me.tbTermserv2.Controls.Add(Me.tbtsprof)
        Me.tbTermserv2.Controls.Add(Me.Label7)
        Me.tbTermserv2.Controls.Add(Me.cbtsallow)
        Me.tbTermserv2.Controls.Add(Me.GroupBox6)
        Me.tbTermserv2.Location = New System.Drawing.Point(4, 40)
        Me.tbTermserv2.Name = "tbTermserv2"
        Me.tbTermserv2.Size = New System.Drawing.Size(432, 348)
        Me.tbTermserv2.TabIndex = 5
        Me.tbTermserv2.Text = "Terminal Services Profile"
        Me.tbTermserv2.Visible = False
        '
        'tbtsprof
        '
        Me.tbtsprof.Location = New System.Drawing.Point(48, 56)
        Me.tbtsprof.Name = "tbtsprof"
        Me.tbtsprof.Size = New System.Drawing.Size(344, 20)
        Me.tbtsprof.TabIndex = 11
        Me.tbtsprof.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(48, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(344, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Terminal Servers User Profile"
        '
        'cbtsallow
        '
        Me.cbtsallow.Location = New System.Drawing.Point(40, 296)
        Me.cbtsallow.Name = "cbtsallow"
        Me.cbtsallow.Size = New System.Drawing.Size(232, 16)
        Me.cbtsallow.TabIndex = 9
        Me.cbtsallow.Text = "All&ow logon to terminal server"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.ddbtsdrive)
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Controls.Add(Me.tbtscp)
        Me.GroupBox6.Controls.Add(Me.rbtscn)
        Me.GroupBox6.Controls.Add(Me.tbtslp)
        Me.GroupBox6.Controls.Add(Me.rbtslp)
        Me.GroupBox6.Location = New System.Drawing.Point(40, 128)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(336, 144)
        Me.GroupBox6.TabIndex = 8
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Terminal Services Home Directory"
        '
        'ddbtsdrive
        '
        Me.ddbtsdrive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbtsdrive.Items.AddRange(New Object() {"D:", "E:", "F:", "G:", "H:", "I:", "J:", "K:", "L:", "M:", "N:", "O:", "P:", "Q:", "R:", "S:", "T:", "U:", "V:", "W:", "X:", "Y:", "Z:"})
        Me.ddbtsdrive.Location = New System.Drawing.Point(96, 48)
        Me.ddbtsdrive.MaxLength = 2
        Me.ddbtsdrive.Name = "ddbtsdrive"
        Me.ddbtsdrive.Size = New System.Drawing.Size(56, 21)
        Me.ddbtsdrive.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(48, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "To"
        '
        'tbtscp
        '
        Me.tbtscp.Location = New System.Drawing.Point(96, 80)
        Me.tbtscp.Name = "tbtscp"
        Me.tbtscp.Size = New System.Drawing.Size(216, 20)
        Me.tbtscp.TabIndex = 6
        Me.tbtscp.Text = ""
        '
        'rbtscn
        '
        Me.rbtscn.Location = New System.Drawing.Point(16, 48)
        Me.rbtscn.Name = "rbtscn"
        Me.rbtscn.Size = New System.Drawing.Size(80, 16)
        Me.rbtscn.TabIndex = 5
        Me.rbtscn.Text = "Connect"
        '
        'tbtslp
        '
        Me.tbtslp.Location = New System.Drawing.Point(96, 20)
        Me.tbtslp.Name = "tbtslp"
        Me.tbtslp.Size = New System.Drawing.Size(224, 20)
        Me.tbtslp.TabIndex = 4
        Me.tbtslp.Text = ""
        '
        'rbtslp
        '
        Me.rbtslp.Location = New System.Drawing.Point(16, 24)
        Me.rbtslp.Name = "rbtslp"
        Me.rbtslp.Size = New System.Drawing.Size(80, 16)
        Me.rbtslp.TabIndex = 3
        Me.rbtslp.Text = "&Local Path"
        '
        'TBEnv
        '
        Me.TBEnv.Controls.Add(Me.GroupBox10)
        Me.TBEnv.Controls.Add(Me.GroupBox9)
        Me.TBEnv.Controls.Add(Me.Label12)
        Me.TBEnv.Location = New System.Drawing.Point(4, 40)
        Me.TBEnv.Name = "TBEnv"
        Me.TBEnv.Size = New System.Drawing.Size(432, 348)
        Me.TBEnv.TabIndex = 7
        Me.TBEnv.Text = "Environment"
        Me.TBEnv.Visible = False
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label14)
        Me.GroupBox10.Controls.Add(Me.Label13)
        Me.GroupBox10.Controls.Add(Me.tbStartIn)
        Me.GroupBox10.Controls.Add(Me.tbInitprogram)
        Me.GroupBox10.Controls.Add(Me.cbsp)
        Me.GroupBox10.Location = New System.Drawing.Point(16, 32)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(408, 152)
        Me.GroupBox10.TabIndex = 8
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Starting Program"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(48, 96)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(192, 16)
        Me.Label14.TabIndex = 9
        Me.Label14.Text = "Start &in:"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(48, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(208, 16)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "Program file name:"
        '
        'tbStartIn
        '
        Me.tbStartIn.Location = New System.Drawing.Point(48, 112)
        Me.tbStartIn.Name = "tbStartIn"
        Me.tbStartIn.Size = New System.Drawing.Size(328, 20)
        Me.tbStartIn.TabIndex = 7
        Me.tbStartIn.Text = ""
        '
        'tbInitprogram
        '
        Me.tbInitprogram.Location = New System.Drawing.Point(48, 64)
        Me.tbInitprogram.Name = "tbInitprogram"
        Me.tbInitprogram.Size = New System.Drawing.Size(328, 20)
        Me.tbInitprogram.TabIndex = 6
        Me.tbInitprogram.Text = ""
        '
        'cbsp
        '
        Me.cbsp.Location = New System.Drawing.Point(24, 24)
        Me.cbsp.Name = "cbsp"
        Me.cbsp.Size = New System.Drawing.Size(248, 16)
        Me.cbsp.TabIndex = 1
        Me.cbsp.Text = "&Start the following program at logon"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.cbConnectCD)
        Me.GroupBox9.Controls.Add(Me.cbclientprinters)
        Me.GroupBox9.Controls.Add(Me.cbdefaultclientprinter)
        Me.GroupBox9.Location = New System.Drawing.Point(24, 200)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(368, 128)
        Me.GroupBox9.TabIndex = 5
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Client devices"
        '
        'cbConnectCD
        '
        Me.cbConnectCD.Location = New System.Drawing.Point(24, 32)
        Me.cbConnectCD.Name = "cbConnectCD"
        Me.cbConnectCD.Size = New System.Drawing.Size(296, 16)
        Me.cbConnectCD.TabIndex = 2
        Me.cbConnectCD.Text = "&Connect client drives at logon"
        '
        'cbclientprinters
        '
        Me.cbclientprinters.Location = New System.Drawing.Point(24, 56)
        Me.cbclientprinters.Name = "cbclientprinters"
        Me.cbclientprinters.Size = New System.Drawing.Size(296, 16)
        Me.cbclientprinters.TabIndex = 3
        Me.cbclientprinters.Text = "C&onnect client printers at logon"
        '
        'cbdefaultclientprinter
        '
        Me.cbdefaultclientprinter.Location = New System.Drawing.Point(24, 80)
        Me.cbdefaultclientprinter.Name = "cbdefaultclientprinter"
        Me.cbdefaultclientprinter.Size = New System.Drawing.Size(304, 16)
        Me.cbdefaultclientprinter.TabIndex = 4
        Me.cbdefaultclientprinter.Text = "&Default to main client printer"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(24, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(376, 24)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Configure Terminal Services startup environment."
        '
        'TBSess
        '
        Me.TBSess.Controls.Add(Me.ddbisl)
        Me.TBSess.Controls.Add(Me.ddbasl)
        Me.TBSess.Controls.Add(Me.ddbeds)
        Me.TBSess.Controls.Add(Me.GroupBox8)
        Me.TBSess.Controls.Add(Me.GroupBox7)
        Me.TBSess.Controls.Add(Me.Label11)
        Me.TBSess.Controls.Add(Me.Label10)
        Me.TBSess.Controls.Add(Me.Label9)
        Me.TBSess.Controls.Add(Me.Label8)
        Me.TBSess.Location = New System.Drawing.Point(4, 40)
        Me.TBSess.Name = "TBSess"
        Me.TBSess.Size = New System.Drawing.Size(432, 348)
        Me.TBSess.TabIndex = 8
        Me.TBSess.Text = "Sessions"
        Me.TBSess.Visible = False
        '
        'ddbisl
        '
        Me.ddbisl.Location = New System.Drawing.Point(248, 120)
        Me.ddbisl.Name = "ddbisl"
        Me.ddbisl.Size = New System.Drawing.Size(176, 21)
        Me.ddbisl.TabIndex = 13
        '
        'ddbasl
        '
        Me.ddbasl.Location = New System.Drawing.Point(248, 92)
        Me.ddbasl.Name = "ddbasl"
        Me.ddbasl.Size = New System.Drawing.Size(176, 21)
        Me.ddbasl.TabIndex = 12
        '
        'ddbeds
        '
        Me.ddbeds.Location = New System.Drawing.Point(248, 64)
        Me.ddbeds.Name = "ddbeds"
        Me.ddbeds.Size = New System.Drawing.Size(176, 21)
        Me.ddbeds.TabIndex = 11
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.sdfs)
        Me.GroupBox8.Controls.Add(Me.ses)
        Me.GroupBox8.Location = New System.Drawing.Point(40, 160)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(336, 72)
        Me.GroupBox8.TabIndex = 10
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "When a session limit is reached or connection is broken"
        '
        'sdfs
        '
        Me.sdfs.Location = New System.Drawing.Point(16, 24)
        Me.sdfs.Name = "sdfs"
        Me.sdfs.Size = New System.Drawing.Size(152, 16)
        Me.sdfs.TabIndex = 5
        Me.sdfs.Text = "&Disconnect from session"
        '
        'ses
        '
        Me.ses.Location = New System.Drawing.Point(16, 48)
        Me.ses.Name = "ses"
        Me.ses.Size = New System.Drawing.Size(208, 16)
        Me.ses.TabIndex = 6
        Me.ses.Text = "End &session"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.rbfac)
        Me.GroupBox7.Controls.Add(Me.foc)
        Me.GroupBox7.Location = New System.Drawing.Point(40, 248)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(336, 80)
        Me.GroupBox7.TabIndex = 9
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Allow Reconnection"
        '
        'rbfac
        '
        Me.rbfac.Location = New System.Drawing.Point(16, 24)
        Me.rbfac.Name = "rbfac"
        Me.rbfac.Size = New System.Drawing.Size(272, 16)
        Me.rbfac.TabIndex = 7
        Me.rbfac.Text = "&From any client"
        '
        'foc
        '
        Me.foc.Location = New System.Drawing.Point(16, 40)
        Me.foc.Name = "foc"
        Me.foc.Size = New System.Drawing.Size(288, 24)
        Me.foc.TabIndex = 8
        Me.foc.Text = "From &originating client"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(32, 128)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(232, 16)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "&Idle session limit:"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(32, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(232, 16)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Ac&tive session limit:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(32, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(232, 16)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "&End a disconnected Session"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(24, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(376, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Set Terminal Services timeout and reconnection settings."
        '
        'tpMemberof
        '
        Me.tpMemberof.Controls.Add(Me.bngrRemove)
        Me.tpMemberof.Controls.Add(Me.bngrAdd)
        Me.tpMemberof.Controls.Add(Me.ListView1)
        Me.tpMemberof.Location = New System.Drawing.Point(4, 40)
        Me.tpMemberof.Name = "tpMemberof"
        Me.tpMemberof.Size = New System.Drawing.Size(432, 348)
        Me.tpMemberof.TabIndex = 1
        Me.tpMemberof.Text = "Member of"
        Me.tpMemberof.Visible = False
        '
        'bngrRemove
        '
        Me.bngrRemove.Location = New System.Drawing.Point(96, 232)
        Me.bngrRemove.Name = "bngrRemove"
        Me.bngrRemove.Size = New System.Drawing.Size(64, 24)
        Me.bngrRemove.TabIndex = 6
        Me.bngrRemove.Text = "&Remove"
        '
        'bngrAdd
        '
        Me.bngrAdd.Location = New System.Drawing.Point(16, 232)
        Me.bngrAdd.Name = "bngrAdd"
        Me.bngrAdd.Size = New System.Drawing.Size(64, 24)
        Me.bngrAdd.TabIndex = 5
        Me.bngrAdd.Text = "&Add"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListView1.Location = New System.Drawing.Point(16, 16)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(328, 208)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Groupname"
        Me.ColumnHeader1.Width = 323
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(295, 428)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 24)
        Me.Button2.TabIndex = 18
        Me.Button2.Text = "&Cancel"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(119, 428)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 24)
        Me.Button4.TabIndex = 20
        Me.Button4.Text = "&Refresh"
        Me.Button4.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(215, 428)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 24)
        Me.Button1.TabIndex = 17
        Me.Button1.Text = "&Ok"
        '
        'frmLoUser
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(454, 464)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button3)
        Me.MaximizeBox = False
        Me.Name = "frmLoUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Local User"
        Me.TabControl1.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.tpProfile.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.tpDialin.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.tbtermserv1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.tbTermserv2.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.TBEnv.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.TBSess.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.tpMemberof.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
