Partial Class frmEntryAdd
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
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents s3 As System.Windows.Forms.TextBox
    Friend WithEvents m3 As System.Windows.Forms.TextBox
    Friend WithEvents h3 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents s2 As System.Windows.Forms.TextBox
    Friend WithEvents m2 As System.Windows.Forms.TextBox
    Friend WithEvents h2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents s1 As System.Windows.Forms.TextBox
    Friend WithEvents m1 As System.Windows.Forms.TextBox
    Friend WithEvents h1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tbparm2 As System.Windows.Forms.TextBox
    Friend WithEvents cbServ As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnOK As System.Windows.Forms.Button
    Friend WithEvents cbsat As System.Windows.Forms.CheckBox
    Friend WithEvents cbfri As System.Windows.Forms.CheckBox
    Friend WithEvents cbthu As System.Windows.Forms.CheckBox
    Friend WithEvents cbwed As System.Windows.Forms.CheckBox
    Friend WithEvents cbtue As System.Windows.Forms.CheckBox
    Friend WithEvents cbmon As System.Windows.Forms.CheckBox
    Friend WithEvents cbsun As System.Windows.Forms.CheckBox
    Friend WithEvents tbnode As System.Windows.Forms.TextBox
    Friend WithEvents tbParm1 As System.Windows.Forms.TextBox
    Friend WithEvents cbparm2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbParm1 As System.Windows.Forms.ComboBox
    Friend WithEvents tbWorktoSend As System.Windows.Forms.TextBox
    Friend WithEvents tbEmailtoSend As System.Windows.Forms.TextBox
    Friend WithEvents cbEmail As System.Windows.Forms.CheckBox
    Friend WithEvents cbSend As System.Windows.Forms.CheckBox
    Friend WithEvents cbPopUP As System.Windows.Forms.CheckBox
    Friend WithEvents cbActive As System.Windows.Forms.CheckBox
    Friend WithEvents pingttl As System.Windows.Forms.TextBox
    Friend WithEvents pingtout As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbthresh As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents EvID As System.Windows.Forms.Label
    Friend WithEvents ev1 As System.Windows.Forms.Label
    Friend WithEvents evt As System.Windows.Forms.Label
    Friend WithEvents httplabel As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbapath As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents tbadev As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents tbexec As System.Windows.Forms.TextBox
    Friend WithEvents cbexec As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents bncustom As System.Windows.Forms.Button
    Friend WithEvents lbcustom As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.bncustom = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.httplabel = New System.Windows.Forms.Label
        Me.evt = New System.Windows.Forms.Label
        Me.ev1 = New System.Windows.Forms.Label
        Me.EvID = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbthresh = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.pingtout = New System.Windows.Forms.TextBox
        Me.pingttl = New System.Windows.Forms.TextBox
        Me.cbActive = New System.Windows.Forms.CheckBox
        Me.cbparm2 = New System.Windows.Forms.ComboBox
        Me.cbParm1 = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbsat = New System.Windows.Forms.CheckBox
        Me.cbfri = New System.Windows.Forms.CheckBox
        Me.cbthu = New System.Windows.Forms.CheckBox
        Me.cbwed = New System.Windows.Forms.CheckBox
        Me.cbtue = New System.Windows.Forms.CheckBox
        Me.cbmon = New System.Windows.Forms.CheckBox
        Me.cbsun = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.s3 = New System.Windows.Forms.TextBox
        Me.m3 = New System.Windows.Forms.TextBox
        Me.h3 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.s2 = New System.Windows.Forms.TextBox
        Me.m2 = New System.Windows.Forms.TextBox
        Me.h2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.s1 = New System.Windows.Forms.TextBox
        Me.m1 = New System.Windows.Forms.TextBox
        Me.h1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.tbparm2 = New System.Windows.Forms.TextBox
        Me.tbParm1 = New System.Windows.Forms.TextBox
        Me.cbServ = New System.Windows.Forms.ComboBox
        Me.tbnode = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lbcustom = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.tbWorktoSend = New System.Windows.Forms.TextBox
        Me.tbEmailtoSend = New System.Windows.Forms.TextBox
        Me.cbEmail = New System.Windows.Forms.CheckBox
        Me.cbSend = New System.Windows.Forms.CheckBox
        Me.cbPopUP = New System.Windows.Forms.CheckBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Label13 = New System.Windows.Forms.Label
        Me.cbexec = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Button4 = New System.Windows.Forms.Button
        Me.tbexec = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.tbapath = New System.Windows.Forms.TextBox
        Me.Button5 = New System.Windows.Forms.Button
        Me.tbadev = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.bnHelp = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.bnOK = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(16, 40)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(504, 400)
        Me.TabControl1.TabIndex = 11
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.bncustom)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.httplabel)
        Me.TabPage1.Controls.Add(Me.evt)
        Me.TabPage1.Controls.Add(Me.ev1)
        Me.TabPage1.Controls.Add(Me.EvID)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.tbthresh)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.pingtout)
        Me.TabPage1.Controls.Add(Me.pingttl)
        Me.TabPage1.Controls.Add(Me.cbActive)
        Me.TabPage1.Controls.Add(Me.cbparm2)
        Me.TabPage1.Controls.Add(Me.cbParm1)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.tbparm2)
        Me.TabPage1.Controls.Add(Me.tbParm1)
        Me.TabPage1.Controls.Add(Me.cbServ)
        Me.TabPage1.Controls.Add(Me.tbnode)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.lbcustom)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(496, 374)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        '
        'bncustom
        '
        Me.bncustom.Location = New System.Drawing.Point(384, 144)
        Me.bncustom.Name = "bncustom"
        Me.bncustom.Size = New System.Drawing.Size(80, 24)
        Me.bncustom.TabIndex = 7
        Me.bncustom.Text = "&Select"
        Me.bncustom.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(384, 144)
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 24
        Me.Button3.Text = "&Select File"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(384, 144)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 23
        Me.Button2.Text = "&Browse"
        '
        'httplabel
        '
        Me.httplabel.Location = New System.Drawing.Point(24, 148)
        Me.httplabel.Name = "httplabel"
        Me.httplabel.Size = New System.Drawing.Size(88, 16)
        Me.httplabel.TabIndex = 22
        Me.httplabel.Text = "Web Path/Page"
        Me.httplabel.Visible = False
        '
        'evt
        '
        Me.evt.Location = New System.Drawing.Point(24, 144)
        Me.evt.Name = "evt"
        Me.evt.Size = New System.Drawing.Size(80, 16)
        Me.evt.TabIndex = 21
        Me.evt.Text = "Event Type"
        '
        'ev1
        '
        Me.ev1.Location = New System.Drawing.Point(24, 112)
        Me.ev1.Name = "ev1"
        Me.ev1.Size = New System.Drawing.Size(72, 16)
        Me.ev1.TabIndex = 20
        Me.ev1.Text = "Eventlog"
        '
        'EvID
        '
        Me.EvID.Location = New System.Drawing.Point(24, 176)
        Me.EvID.Name = "EvID"
        Me.EvID.Size = New System.Drawing.Size(64, 16)
        Me.EvID.TabIndex = 19
        Me.EvID.Text = "Event ID"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(304, 152)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(16, 16)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "%"
        Me.Label9.Visible = False
        '
        'tbthresh
        '
        Me.tbthresh.Location = New System.Drawing.Point(256, 152)
        Me.tbthresh.Name = "tbthresh"
        Me.tbthresh.Size = New System.Drawing.Size(40, 20)
        Me.tbthresh.TabIndex = 6
        Me.tbthresh.Text = ""
        Me.tbthresh.Visible = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(152, 152)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 16)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Enter Threshold"
        Me.Label8.Visible = False
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(216, 160)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "TimeOut"
        Me.Label7.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(216, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "TTL"
        Me.Label6.Visible = False
        '
        'pingtout
        '
        Me.pingtout.Location = New System.Drawing.Point(272, 160)
        Me.pingtout.MaxLength = 3
        Me.pingtout.Name = "pingtout"
        Me.pingtout.Size = New System.Drawing.Size(24, 20)
        Me.pingtout.TabIndex = 13
        Me.pingtout.Text = ""
        Me.pingtout.Visible = False
        '
        'pingttl
        '
        Me.pingttl.Location = New System.Drawing.Point(272, 128)
        Me.pingttl.MaxLength = 3
        Me.pingttl.Name = "pingttl"
        Me.pingttl.Size = New System.Drawing.Size(24, 20)
        Me.pingttl.TabIndex = 4
        Me.pingttl.Text = ""
        Me.pingttl.Visible = False
        '
        'cbActive
        '
        Me.cbActive.Location = New System.Drawing.Point(176, 352)
        Me.cbActive.Name = "cbActive"
        Me.cbActive.Size = New System.Drawing.Size(168, 16)
        Me.cbActive.TabIndex = 11
        Me.cbActive.Text = "Make Active"
        '
        'cbparm2
        '
        Me.cbparm2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbparm2.Location = New System.Drawing.Point(112, 144)
        Me.cbparm2.Name = "cbparm2"
        Me.cbparm2.Size = New System.Drawing.Size(248, 21)
        Me.cbparm2.TabIndex = 5
        Me.cbparm2.Visible = False
        '
        'cbParm1
        '
        Me.cbParm1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbParm1.Location = New System.Drawing.Point(112, 112)
        Me.cbParm1.Name = "cbParm1"
        Me.cbParm1.Size = New System.Drawing.Size(248, 21)
        Me.cbParm1.TabIndex = 3
        Me.cbParm1.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbsat)
        Me.GroupBox1.Controls.Add(Me.cbfri)
        Me.GroupBox1.Controls.Add(Me.cbthu)
        Me.GroupBox1.Controls.Add(Me.cbwed)
        Me.GroupBox1.Controls.Add(Me.cbtue)
        Me.GroupBox1.Controls.Add(Me.cbmon)
        Me.GroupBox1.Controls.Add(Me.cbsun)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.s3)
        Me.GroupBox1.Controls.Add(Me.m3)
        Me.GroupBox1.Controls.Add(Me.h3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.s2)
        Me.GroupBox1.Controls.Add(Me.m2)
        Me.GroupBox1.Controls.Add(Me.h2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.s1)
        Me.GroupBox1.Controls.Add(Me.m1)
        Me.GroupBox1.Controls.Add(Me.h1)
        Me.GroupBox1.Location = New System.Drawing.Point(40, 216)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(424, 128)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Scheduling"
        '
        'cbsat
        '
        Me.cbsat.Location = New System.Drawing.Point(256, 96)
        Me.cbsat.Name = "cbsat"
        Me.cbsat.Size = New System.Drawing.Size(96, 16)
        Me.cbsat.TabIndex = 18
        Me.cbsat.Text = "S&aturday"
        '
        'cbfri
        '
        Me.cbfri.Location = New System.Drawing.Point(312, 72)
        Me.cbfri.Name = "cbfri"
        Me.cbfri.Size = New System.Drawing.Size(96, 16)
        Me.cbfri.TabIndex = 17
        Me.cbfri.Text = "&Friday"
        '
        'cbthu
        '
        Me.cbthu.Location = New System.Drawing.Point(312, 48)
        Me.cbthu.Name = "cbthu"
        Me.cbthu.Size = New System.Drawing.Size(96, 16)
        Me.cbthu.TabIndex = 16
        Me.cbthu.Text = "&Thursday"
        '
        'cbwed
        '
        Me.cbwed.Location = New System.Drawing.Point(312, 24)
        Me.cbwed.Name = "cbwed"
        Me.cbwed.Size = New System.Drawing.Size(96, 16)
        Me.cbwed.TabIndex = 15
        Me.cbwed.Text = "&Wednesday"
        '
        'cbtue
        '
        Me.cbtue.Location = New System.Drawing.Point(208, 72)
        Me.cbtue.Name = "cbtue"
        Me.cbtue.Size = New System.Drawing.Size(96, 16)
        Me.cbtue.TabIndex = 14
        Me.cbtue.Text = "T&uesday"
        '
        'cbmon
        '
        Me.cbmon.Location = New System.Drawing.Point(208, 48)
        Me.cbmon.Name = "cbmon"
        Me.cbmon.Size = New System.Drawing.Size(96, 16)
        Me.cbmon.TabIndex = 13
        Me.cbmon.Text = "&Monday"
        '
        'cbsun
        '
        Me.cbsun.Location = New System.Drawing.Point(208, 24)
        Me.cbsun.Name = "cbsun"
        Me.cbsun.Size = New System.Drawing.Size(96, 16)
        Me.cbsun.TabIndex = 12
        Me.cbsun.Text = "&Sunday"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(40, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Interval"
        '
        's3
        '
        Me.s3.Location = New System.Drawing.Point(158, 72)
        Me.s3.MaxLength = 2
        Me.s3.Name = "s3"
        Me.s3.Size = New System.Drawing.Size(24, 20)
        Me.s3.TabIndex = 10
        Me.s3.Text = ""
        '
        'm3
        '
        Me.m3.Location = New System.Drawing.Point(136, 72)
        Me.m3.MaxLength = 2
        Me.m3.Name = "m3"
        Me.m3.Size = New System.Drawing.Size(24, 20)
        Me.m3.TabIndex = 9
        Me.m3.Text = ""
        '
        'h3
        '
        Me.h3.Location = New System.Drawing.Point(114, 72)
        Me.h3.MaxLength = 2
        Me.h3.Name = "h3"
        Me.h3.Size = New System.Drawing.Size(24, 20)
        Me.h3.TabIndex = 8
        Me.h3.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "End Time"
        '
        's2
        '
        Me.s2.Location = New System.Drawing.Point(158, 48)
        Me.s2.MaxLength = 2
        Me.s2.Name = "s2"
        Me.s2.Size = New System.Drawing.Size(24, 20)
        Me.s2.TabIndex = 6
        Me.s2.Text = ""
        '
        'm2
        '
        Me.m2.Location = New System.Drawing.Point(136, 48)
        Me.m2.MaxLength = 2
        Me.m2.Name = "m2"
        Me.m2.Size = New System.Drawing.Size(24, 20)
        Me.m2.TabIndex = 5
        Me.m2.Text = ""
        '
        'h2
        '
        Me.h2.Location = New System.Drawing.Point(114, 48)
        Me.h2.MaxLength = 2
        Me.h2.Name = "h2"
        Me.h2.Size = New System.Drawing.Size(24, 20)
        Me.h2.TabIndex = 4
        Me.h2.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(41, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Start Time"
        '
        's1
        '
        Me.s1.Location = New System.Drawing.Point(158, 24)
        Me.s1.MaxLength = 2
        Me.s1.Name = "s1"
        Me.s1.Size = New System.Drawing.Size(24, 20)
        Me.s1.TabIndex = 2
        Me.s1.Text = ""
        '
        'm1
        '
        Me.m1.Location = New System.Drawing.Point(136, 24)
        Me.m1.MaxLength = 2
        Me.m1.Name = "m1"
        Me.m1.Size = New System.Drawing.Size(24, 20)
        Me.m1.TabIndex = 1
        Me.m1.Text = ""
        '
        'h1
        '
        Me.h1.Location = New System.Drawing.Point(114, 24)
        Me.h1.MaxLength = 2
        Me.h1.Name = "h1"
        Me.h1.Size = New System.Drawing.Size(24, 20)
        Me.h1.TabIndex = 0
        Me.h1.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Service"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(384, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "&Resolve"
        '
        'tbparm2
        '
        Me.tbparm2.Location = New System.Drawing.Point(112, 176)
        Me.tbparm2.Name = "tbparm2"
        Me.tbparm2.Size = New System.Drawing.Size(256, 20)
        Me.tbparm2.TabIndex = 8
        Me.tbparm2.Text = ""
        Me.tbparm2.Visible = False
        '
        'tbParm1
        '
        Me.tbParm1.Location = New System.Drawing.Point(112, 144)
        Me.tbParm1.Name = "tbParm1"
        Me.tbParm1.Size = New System.Drawing.Size(256, 20)
        Me.tbParm1.TabIndex = 5
        Me.tbParm1.Text = ""
        Me.tbParm1.Visible = False
        '
        'cbServ
        '
        Me.cbServ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbServ.Location = New System.Drawing.Point(112, 80)
        Me.cbServ.Name = "cbServ"
        Me.cbServ.Size = New System.Drawing.Size(248, 21)
        Me.cbServ.TabIndex = 2
        '
        'tbnode
        '
        Me.tbnode.Location = New System.Drawing.Point(112, 48)
        Me.tbnode.Name = "tbnode"
        Me.tbnode.Size = New System.Drawing.Size(248, 20)
        Me.tbnode.TabIndex = 1
        Me.tbnode.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 24)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Device or    IP Address"
        '
        'lbcustom
        '
        Me.lbcustom.Location = New System.Drawing.Point(24, 148)
        Me.lbcustom.Name = "lbcustom"
        Me.lbcustom.Size = New System.Drawing.Size(80, 16)
        Me.lbcustom.TabIndex = 12
        Me.lbcustom.Text = "Custom Entry"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.tbWorktoSend)
        Me.TabPage2.Controls.Add(Me.tbEmailtoSend)
        Me.TabPage2.Controls.Add(Me.cbEmail)
        Me.TabPage2.Controls.Add(Me.cbSend)
        Me.TabPage2.Controls.Add(Me.cbPopUP)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(496, 374)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Notification"
        Me.TabPage2.Visible = False
        '
        'tbWorktoSend
        '
        Me.tbWorktoSend.Location = New System.Drawing.Point(56, 128)
        Me.tbWorktoSend.Name = "tbWorktoSend"
        Me.tbWorktoSend.Size = New System.Drawing.Size(336, 20)
        Me.tbWorktoSend.TabIndex = 4
        Me.tbWorktoSend.Text = ""
        '
        'tbEmailtoSend
        '
        Me.tbEmailtoSend.Location = New System.Drawing.Point(56, 200)
        Me.tbEmailtoSend.Name = "tbEmailtoSend"
        Me.tbEmailtoSend.Size = New System.Drawing.Size(344, 20)
        Me.tbEmailtoSend.TabIndex = 3
        Me.tbEmailtoSend.Text = ""
        '
        'cbEmail
        '
        Me.cbEmail.Location = New System.Drawing.Point(16, 168)
        Me.cbEmail.Name = "cbEmail"
        Me.cbEmail.Size = New System.Drawing.Size(384, 16)
        Me.cbEmail.TabIndex = 2
        Me.cbEmail.Text = "Send an Email Message"
        '
        'cbSend
        '
        Me.cbSend.Location = New System.Drawing.Point(16, 104)
        Me.cbSend.Name = "cbSend"
        Me.cbSend.Size = New System.Drawing.Size(384, 16)
        Me.cbSend.TabIndex = 1
        Me.cbSend.Text = "Send a message to a workstation or User"
        '
        'cbPopUP
        '
        Me.cbPopUP.Location = New System.Drawing.Point(16, 56)
        Me.cbPopUP.Name = "cbPopUP"
        Me.cbPopUP.Size = New System.Drawing.Size(376, 16)
        Me.cbPopUP.TabIndex = 0
        Me.cbPopUP.Text = "Pop up a message on this console"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.cbexec)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.Button4)
        Me.TabPage3.Controls.Add(Me.tbexec)
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.TabPage3.Controls.Add(Me.tbapath)
        Me.TabPage3.Controls.Add(Me.Button5)
        Me.TabPage3.Controls.Add(Me.tbadev)
        Me.TabPage3.Controls.Add(Me.Label12)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(496, 374)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Action"
        Me.TabPage3.Visible = False
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(48, 32)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(344, 16)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "Select application options"
        '
        'cbexec
        '
        Me.cbexec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbexec.Location = New System.Drawing.Point(48, 48)
        Me.cbexec.Name = "cbexec"
        Me.cbexec.Size = New System.Drawing.Size(360, 21)
        Me.cbexec.TabIndex = 19
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(48, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(200, 16)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "&Path to executeable"
        Me.Label10.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(344, 120)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 24)
        Me.Button4.TabIndex = 17
        Me.Button4.Text = "&Browse"
        Me.Button4.Visible = False
        '
        'tbexec
        '
        Me.tbexec.Location = New System.Drawing.Point(48, 120)
        Me.tbexec.Name = "tbexec"
        Me.tbexec.Size = New System.Drawing.Size(280, 20)
        Me.tbexec.TabIndex = 16
        Me.tbexec.Text = ""
        Me.tbexec.Visible = False
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(48, 160)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(168, 16)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "&Application"
        Me.Label11.Visible = False
        '
        'tbapath
        '
        Me.tbapath.Location = New System.Drawing.Point(48, 176)
        Me.tbapath.Name = "tbapath"
        Me.tbapath.Size = New System.Drawing.Size(272, 20)
        Me.tbapath.TabIndex = 11
        Me.tbapath.Text = ""
        Me.tbapath.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(344, 176)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(72, 24)
        Me.Button5.TabIndex = 12
        Me.Button5.Text = "B&rowse"
        Me.Button5.Visible = False
        '
        'tbadev
        '
        Me.tbadev.Enabled = False
        Me.tbadev.Location = New System.Drawing.Point(48, 112)
        Me.tbadev.Name = "tbadev"
        Me.tbadev.Size = New System.Drawing.Size(200, 20)
        Me.tbadev.TabIndex = 14
        Me.tbadev.Text = ""
        Me.tbadev.Visible = False
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(48, 96)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(168, 16)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "&Device"
        Me.Label12.Visible = False
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(432, 480)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(72, 24)
        Me.bnHelp.TabIndex = 10
        Me.bnHelp.Text = "&Help"
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(352, 480)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 9
        Me.bnCancel.Text = "Close"
        '
        'bnOK
        '
        Me.bnOK.Location = New System.Drawing.Point(272, 480)
        Me.bnOK.Name = "bnOK"
        Me.bnOK.Size = New System.Drawing.Size(72, 24)
        Me.bnOK.TabIndex = 8
        Me.bnOK.Text = "Ok"
        '
        'frmEntryAdd
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(538, 525)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.bnHelp)
        Me.Controls.Add(Me.bnCancel)
        Me.Controls.Add(Me.bnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmEntryAdd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add/Modify Entry"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
