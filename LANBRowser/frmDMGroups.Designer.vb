Partial Class frmDMGroups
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

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tpMembers As System.Windows.Forms.TabPage
    Friend WithEvents tpMemberof As System.Windows.Forms.TabPage
    Friend WithEvents tpObject As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lbsamaccountname As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbprew2kname As System.Windows.Forms.TextBox
    Friend WithEvents ds2 As System.Windows.Forms.RadioButton
    Friend WithEvents ds1 As System.Windows.Forms.RadioButton
    Friend WithEvents ds0 As System.Windows.Forms.RadioButton
    Friend WithEvents gt1 As System.Windows.Forms.RadioButton
    Friend WithEvents gt0 As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbdesc As System.Windows.Forms.TextBox
    Friend WithEvents tbemail As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbnotes As System.Windows.Forms.TextBox
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnApply As System.Windows.Forms.Button
    Friend WithEvents lvmembers As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents bnAddm1 As System.Windows.Forms.Button
    Friend WithEvents bnrm1 As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents bnremmo As System.Windows.Forms.Button
    Friend WithEvents bnaddmo As System.Windows.Forms.Button
    Friend WithEvents lvmemberof As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tpmanagedby As System.Windows.Forms.TabPage
    Friend WithEvents tboffice As System.Windows.Forms.TextBox
    Friend WithEvents mbname As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents tbStreet As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents tbZipcode As System.Windows.Forms.TextBox
    Friend WithEvents tbstate As System.Windows.Forms.TextBox
    Friend WithEvents tbcity As System.Windows.Forms.TextBox
    Friend WithEvents ddbcountry As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents bnChange As System.Windows.Forms.Button
    Friend WithEvents bnView As System.Windows.Forms.Button
    Friend WithEvents bnClear As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbobjectpath As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lbclass As System.Windows.Forms.Label
    Friend WithEvents lbCreated As System.Windows.Forms.Label
    Friend WithEvents lbModified As System.Windows.Forms.Label
    Friend WithEvents lboriginalUSN As System.Windows.Forms.Label
    Friend WithEvents lbCurrentUSN As System.Windows.Forms.Label
    Friend WithEvents lbnobuiltin As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDMGroups))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpGeneral = New System.Windows.Forms.TabPage
        Me.tbnotes = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbemail = New System.Windows.Forms.TextBox
        Me.tbdesc = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbprew2kname = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbsamaccountname = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ds2 = New System.Windows.Forms.RadioButton
        Me.ds1 = New System.Windows.Forms.RadioButton
        Me.ds0 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.gt1 = New System.Windows.Forms.RadioButton
        Me.gt0 = New System.Windows.Forms.RadioButton
        Me.tpMembers = New System.Windows.Forms.TabPage
        Me.bnrm1 = New System.Windows.Forms.Button
        Me.bnAddm1 = New System.Windows.Forms.Button
        Me.lvmembers = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tpMemberof = New System.Windows.Forms.TabPage
        Me.lbnobuiltin = New System.Windows.Forms.Label
        Me.bnremmo = New System.Windows.Forms.Button
        Me.bnaddmo = New System.Windows.Forms.Button
        Me.lvmemberof = New System.Windows.Forms.ListView
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.tpmanagedby = New System.Windows.Forms.TabPage
        Me.bnClear = New System.Windows.Forms.Button
        Me.bnView = New System.Windows.Forms.Button
        Me.bnChange = New System.Windows.Forms.Button
        Me.tbZipcode = New System.Windows.Forms.TextBox
        Me.tbstate = New System.Windows.Forms.TextBox
        Me.tbcity = New System.Windows.Forms.TextBox
        Me.ddbcountry = New System.Windows.Forms.ComboBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.tbStreet = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.tboffice = New System.Windows.Forms.TextBox
        Me.mbname = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.tpObject = New System.Windows.Forms.TabPage
        Me.lbCurrentUSN = New System.Windows.Forms.Label
        Me.lboriginalUSN = New System.Windows.Forms.Label
        Me.lbModified = New System.Windows.Forms.Label
        Me.lbCreated = New System.Windows.Forms.Label
        Me.lbclass = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lbobjectpath = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.bnOk = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.bnApply = New System.Windows.Forms.Button
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.Button1 = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tpMembers.SuspendLayout()
        Me.tpMemberof.SuspendLayout()
        Me.tpmanagedby.SuspendLayout()
        Me.tpObject.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpGeneral)
        Me.TabControl1.Controls.Add(Me.tpMembers)
        Me.TabControl1.Controls.Add(Me.tpMemberof)
        Me.TabControl1.Controls.Add(Me.tpmanagedby)
        Me.TabControl1.Controls.Add(Me.tpObject)
        Me.TabControl1.Location = New System.Drawing.Point(24, 24)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(488, 392)
        Me.TabControl1.TabIndex = 0
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.tbnotes)
        Me.tpGeneral.Controls.Add(Me.Label4)
        Me.tpGeneral.Controls.Add(Me.tbemail)
        Me.tpGeneral.Controls.Add(Me.tbdesc)
        Me.tpGeneral.Controls.Add(Me.Label3)
        Me.tpGeneral.Controls.Add(Me.Label2)
        Me.tpGeneral.Controls.Add(Me.tbprew2kname)
        Me.tpGeneral.Controls.Add(Me.Label1)
        Me.tpGeneral.Controls.Add(Me.lbsamaccountname)
        Me.tpGeneral.Controls.Add(Me.PictureBox1)
        Me.tpGeneral.Controls.Add(Me.GroupBox1)
        Me.tpGeneral.Controls.Add(Me.GroupBox2)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Size = New System.Drawing.Size(480, 366)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Text = "General"
        '
        'tbnotes
        '
        Me.tbnotes.Location = New System.Drawing.Point(16, 312)
        Me.tbnotes.Multiline = True
        Me.tbnotes.Name = "tbnotes"
        Me.tbnotes.Size = New System.Drawing.Size(424, 40)
        Me.tbnotes.TabIndex = 11
        Me.tbnotes.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 288)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "&Notes"
        '
        'tbemail
        '
        Me.tbemail.Location = New System.Drawing.Point(104, 120)
        Me.tbemail.Name = "tbemail"
        Me.tbemail.Size = New System.Drawing.Size(328, 20)
        Me.tbemail.TabIndex = 9
        Me.tbemail.Text = ""
        '
        'tbdesc
        '
        Me.tbdesc.Location = New System.Drawing.Point(104, 92)
        Me.tbdesc.Name = "tbdesc"
        Me.tbdesc.Size = New System.Drawing.Size(328, 20)
        Me.tbdesc.TabIndex = 8
        Me.tbdesc.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(32, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Email"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(32, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "&Description"
        '
        'tbprew2kname
        '
        Me.tbprew2kname.Location = New System.Drawing.Point(192, 64)
        Me.tbprew2kname.Name = "tbprew2kname"
        Me.tbprew2kname.Size = New System.Drawing.Size(240, 20)
        Me.tbprew2kname.TabIndex = 5
        Me.tbprew2kname.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Pre Windows 2000 Name"
        '
        'lbsamaccountname
        '
        Me.lbsamaccountname.Location = New System.Drawing.Point(96, 24)
        Me.lbsamaccountname.Name = "lbsamaccountname"
        Me.lbsamaccountname.Size = New System.Drawing.Size(224, 16)
        Me.lbsamaccountname.TabIndex = 3
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(24, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ds2)
        Me.GroupBox1.Controls.Add(Me.ds1)
        Me.GroupBox1.Controls.Add(Me.ds0)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 112)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Group Scope"
        '
        'ds2
        '
        Me.ds2.Location = New System.Drawing.Point(16, 80)
        Me.ds2.Name = "ds2"
        Me.ds2.Size = New System.Drawing.Size(184, 16)
        Me.ds2.TabIndex = 2
        Me.ds2.Text = "Universal"
        '
        'ds1
        '
        Me.ds1.Location = New System.Drawing.Point(16, 56)
        Me.ds1.Name = "ds1"
        Me.ds1.Size = New System.Drawing.Size(184, 16)
        Me.ds1.TabIndex = 1
        Me.ds1.Text = "Global"
        '
        'ds0
        '
        Me.ds0.Location = New System.Drawing.Point(16, 32)
        Me.ds0.Name = "ds0"
        Me.ds0.Size = New System.Drawing.Size(168, 16)
        Me.ds0.TabIndex = 0
        Me.ds0.Text = "Domain Local"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.gt1)
        Me.GroupBox2.Controls.Add(Me.gt0)
        Me.GroupBox2.Location = New System.Drawing.Point(224, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(208, 112)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupType"
        '
        'gt1
        '
        Me.gt1.Location = New System.Drawing.Point(24, 64)
        Me.gt1.Name = "gt1"
        Me.gt1.Size = New System.Drawing.Size(184, 16)
        Me.gt1.TabIndex = 1
        Me.gt1.Text = "Distribution"
        '
        'gt0
        '
        Me.gt0.Location = New System.Drawing.Point(24, 40)
        Me.gt0.Name = "gt0"
        Me.gt0.Size = New System.Drawing.Size(176, 16)
        Me.gt0.TabIndex = 0
        Me.gt0.Text = "&Security"
        '
        'tpMembers
        '
        Me.tpMembers.Controls.Add(Me.bnrm1)
        Me.tpMembers.Controls.Add(Me.bnAddm1)
        Me.tpMembers.Controls.Add(Me.lvmembers)
        Me.tpMembers.Location = New System.Drawing.Point(4, 22)
        Me.tpMembers.Name = "tpMembers"
        Me.tpMembers.Size = New System.Drawing.Size(480, 366)
        Me.tpMembers.TabIndex = 1
        Me.tpMembers.Text = "Members"
        '
        'bnrm1
        '
        Me.bnrm1.Location = New System.Drawing.Point(136, 312)
        Me.bnrm1.Name = "bnrm1"
        Me.bnrm1.Size = New System.Drawing.Size(80, 24)
        Me.bnrm1.TabIndex = 2
        Me.bnrm1.Text = "&Remove"
        '
        'bnAddm1
        '
        Me.bnAddm1.Location = New System.Drawing.Point(32, 312)
        Me.bnAddm1.Name = "bnAddm1"
        Me.bnAddm1.Size = New System.Drawing.Size(80, 24)
        Me.bnAddm1.TabIndex = 1
        Me.bnAddm1.Text = "&Add"
        '
        'lvmembers
        '
        Me.lvmembers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvmembers.FullRowSelect = True
        Me.lvmembers.Location = New System.Drawing.Point(16, 40)
        Me.lvmembers.Name = "lvmembers"
        Me.lvmembers.Size = New System.Drawing.Size(400, 240)
        Me.lvmembers.SmallImageList = Me.ImageList1
        Me.lvmembers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvmembers.TabIndex = 0
        Me.lvmembers.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Member"
        Me.ColumnHeader1.Width = 136
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Located In"
        Me.ColumnHeader2.Width = 257
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'tpMemberof
        '
        Me.tpMemberof.Controls.Add(Me.lbnobuiltin)
        Me.tpMemberof.Controls.Add(Me.bnremmo)
        Me.tpMemberof.Controls.Add(Me.bnaddmo)
        Me.tpMemberof.Controls.Add(Me.lvmemberof)
        Me.tpMemberof.Location = New System.Drawing.Point(4, 22)
        Me.tpMemberof.Name = "tpMemberof"
        Me.tpMemberof.Size = New System.Drawing.Size(480, 366)
        Me.tpMemberof.TabIndex = 2
        Me.tpMemberof.Text = "Member Of"
        '
        'lbnobuiltin
        '
        Me.lbnobuiltin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbnobuiltin.Location = New System.Drawing.Point(32, 344)
        Me.lbnobuiltin.Name = "lbnobuiltin"
        Me.lbnobuiltin.Size = New System.Drawing.Size(424, 16)
        Me.lbnobuiltin.TabIndex = 6
        Me.lbnobuiltin.Text = "Built in groups can't be added to other groups"
        Me.lbnobuiltin.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbnobuiltin.Visible = False
        '
        'bnremmo
        '
        Me.bnremmo.Location = New System.Drawing.Point(140, 307)
        Me.bnremmo.Name = "bnremmo"
        Me.bnremmo.Size = New System.Drawing.Size(80, 24)
        Me.bnremmo.TabIndex = 5
        Me.bnremmo.Text = "&Remove"
        '
        'bnaddmo
        '
        Me.bnaddmo.Location = New System.Drawing.Point(36, 307)
        Me.bnaddmo.Name = "bnaddmo"
        Me.bnaddmo.Size = New System.Drawing.Size(80, 24)
        Me.bnaddmo.TabIndex = 4
        Me.bnaddmo.Text = "&Add"
        '
        'lvmemberof
        '
        Me.lvmemberof.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lvmemberof.FullRowSelect = True
        Me.lvmemberof.Location = New System.Drawing.Point(16, 40)
        Me.lvmemberof.Name = "lvmemberof"
        Me.lvmemberof.Size = New System.Drawing.Size(400, 240)
        Me.lvmemberof.SmallImageList = Me.ImageList1
        Me.lvmemberof.TabIndex = 3
        Me.lvmemberof.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Member"
        Me.ColumnHeader5.Width = 136
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Located In"
        Me.ColumnHeader6.Width = 259
        '
        'tpmanagedby
        '
        Me.tpmanagedby.Controls.Add(Me.bnClear)
        Me.tpmanagedby.Controls.Add(Me.bnView)
        Me.tpmanagedby.Controls.Add(Me.bnChange)
        Me.tpmanagedby.Controls.Add(Me.tbZipcode)
        Me.tpmanagedby.Controls.Add(Me.tbstate)
        Me.tpmanagedby.Controls.Add(Me.tbcity)
        Me.tpmanagedby.Controls.Add(Me.ddbcountry)
        Me.tpmanagedby.Controls.Add(Me.Label28)
        Me.tpmanagedby.Controls.Add(Me.Label29)
        Me.tpmanagedby.Controls.Add(Me.Label30)
        Me.tpmanagedby.Controls.Add(Me.Label31)
        Me.tpmanagedby.Controls.Add(Me.tbStreet)
        Me.tpmanagedby.Controls.Add(Me.Label33)
        Me.tpmanagedby.Controls.Add(Me.tboffice)
        Me.tpmanagedby.Controls.Add(Me.mbname)
        Me.tpmanagedby.Controls.Add(Me.Label15)
        Me.tpmanagedby.Controls.Add(Me.Label23)
        Me.tpmanagedby.Location = New System.Drawing.Point(4, 22)
        Me.tpmanagedby.Name = "tpmanagedby"
        Me.tpmanagedby.Size = New System.Drawing.Size(480, 366)
        Me.tpmanagedby.TabIndex = 5
        Me.tpmanagedby.Text = "Managed By"
        '
        'bnClear
        '
        Me.bnClear.Location = New System.Drawing.Point(312, 56)
        Me.bnClear.Name = "bnClear"
        Me.bnClear.Size = New System.Drawing.Size(104, 24)
        Me.bnClear.TabIndex = 75
        Me.bnClear.Text = "&Clear"
        '
        'bnView
        '
        Me.bnView.Location = New System.Drawing.Point(192, 56)
        Me.bnView.Name = "bnView"
        Me.bnView.Size = New System.Drawing.Size(96, 24)
        Me.bnView.TabIndex = 74
        Me.bnView.Text = "&View"
        '
        'bnChange
        '
        Me.bnChange.Location = New System.Drawing.Point(64, 56)
        Me.bnChange.Name = "bnChange"
        Me.bnChange.Size = New System.Drawing.Size(104, 24)
        Me.bnChange.TabIndex = 73
        Me.bnChange.Text = "&Change"
        '
        'tbZipcode
        '
        Me.tbZipcode.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.tbZipcode.Enabled = False
        Me.tbZipcode.Location = New System.Drawing.Point(160, 264)
        Me.tbZipcode.Name = "tbZipcode"
        Me.tbZipcode.Size = New System.Drawing.Size(248, 20)
        Me.tbZipcode.TabIndex = 72
        Me.tbZipcode.Text = ""
        '
        'tbstate
        '
        Me.tbstate.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.tbstate.Enabled = False
        Me.tbstate.Location = New System.Drawing.Point(160, 240)
        Me.tbstate.Name = "tbstate"
        Me.tbstate.Size = New System.Drawing.Size(248, 20)
        Me.tbstate.TabIndex = 71
        Me.tbstate.Text = ""
        '
        'tbcity
        '
        Me.tbcity.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.tbcity.Enabled = False
        Me.tbcity.Location = New System.Drawing.Point(160, 208)
        Me.tbcity.Name = "tbcity"
        Me.tbcity.Size = New System.Drawing.Size(248, 20)
        Me.tbcity.TabIndex = 70
        Me.tbcity.Text = ""
        '
        'ddbcountry
        '
        Me.ddbcountry.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.ddbcountry.Enabled = False
        Me.ddbcountry.Location = New System.Drawing.Point(160, 296)
        Me.ddbcountry.Name = "ddbcountry"
        Me.ddbcountry.Size = New System.Drawing.Size(248, 21)
        Me.ddbcountry.TabIndex = 69
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(32, 296)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(80, 16)
        Me.Label28.TabIndex = 68
        Me.Label28.Text = "Country"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(32, 264)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(88, 16)
        Me.Label29.TabIndex = 67
        Me.Label29.Text = "Zip/Postal Code"
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(32, 240)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(96, 16)
        Me.Label30.TabIndex = 66
        Me.Label30.Text = "State/Province"
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(32, 208)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(56, 16)
        Me.Label31.TabIndex = 65
        Me.Label31.Text = "City"
        '
        'tbStreet
        '
        Me.tbStreet.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.tbStreet.Enabled = False
        Me.tbStreet.Location = New System.Drawing.Point(160, 136)
        Me.tbStreet.Multiline = True
        Me.tbStreet.Name = "tbStreet"
        Me.tbStreet.Size = New System.Drawing.Size(248, 56)
        Me.tbStreet.TabIndex = 64
        Me.tbStreet.Text = ""
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(32, 136)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(56, 16)
        Me.Label33.TabIndex = 63
        Me.Label33.Text = "Street"
        '
        'tboffice
        '
        Me.tboffice.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.tboffice.Enabled = False
        Me.tboffice.Location = New System.Drawing.Point(160, 104)
        Me.tboffice.Name = "tboffice"
        Me.tboffice.Size = New System.Drawing.Size(248, 20)
        Me.tboffice.TabIndex = 59
        Me.tboffice.Text = ""
        '
        'mbname
        '
        Me.mbname.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.mbname.Enabled = False
        Me.mbname.Location = New System.Drawing.Point(160, 24)
        Me.mbname.Name = "mbname"
        Me.mbname.Size = New System.Drawing.Size(248, 20)
        Me.mbname.TabIndex = 54
        Me.mbname.Text = ""
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(32, 104)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 16)
        Me.Label15.TabIndex = 48
        Me.Label15.Text = "Office"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(24, 24)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(104, 16)
        Me.Label23.TabIndex = 45
        Me.Label23.Text = "Name"
        '
        'tpObject
        '
        Me.tpObject.Controls.Add(Me.lbCurrentUSN)
        Me.tpObject.Controls.Add(Me.lboriginalUSN)
        Me.tpObject.Controls.Add(Me.lbModified)
        Me.tpObject.Controls.Add(Me.lbCreated)
        Me.tpObject.Controls.Add(Me.lbclass)
        Me.tpObject.Controls.Add(Me.Label10)
        Me.tpObject.Controls.Add(Me.Label9)
        Me.tpObject.Controls.Add(Me.Label8)
        Me.tpObject.Controls.Add(Me.Label7)
        Me.tpObject.Controls.Add(Me.Label5)
        Me.tpObject.Controls.Add(Me.lbobjectpath)
        Me.tpObject.Controls.Add(Me.Label6)
        Me.tpObject.Location = New System.Drawing.Point(4, 22)
        Me.tpObject.Name = "tpObject"
        Me.tpObject.Size = New System.Drawing.Size(480, 366)
        Me.tpObject.TabIndex = 3
        Me.tpObject.Text = "Object"
        '
        'lbCurrentUSN
        '
        Me.lbCurrentUSN.Location = New System.Drawing.Point(96, 248)
        Me.lbCurrentUSN.Name = "lbCurrentUSN"
        Me.lbCurrentUSN.Size = New System.Drawing.Size(176, 16)
        Me.lbCurrentUSN.TabIndex = 12
        '
        'lboriginalUSN
        '
        Me.lboriginalUSN.Location = New System.Drawing.Point(96, 214)
        Me.lboriginalUSN.Name = "lboriginalUSN"
        Me.lboriginalUSN.Size = New System.Drawing.Size(176, 16)
        Me.lboriginalUSN.TabIndex = 11
        '
        'lbModified
        '
        Me.lbModified.Location = New System.Drawing.Point(96, 180)
        Me.lbModified.Name = "lbModified"
        Me.lbModified.Size = New System.Drawing.Size(176, 16)
        Me.lbModified.TabIndex = 10
        '
        'lbCreated
        '
        Me.lbCreated.Location = New System.Drawing.Point(96, 146)
        Me.lbCreated.Name = "lbCreated"
        Me.lbCreated.Size = New System.Drawing.Size(176, 16)
        Me.lbCreated.TabIndex = 9
        '
        'lbclass
        '
        Me.lbclass.Location = New System.Drawing.Point(96, 112)
        Me.lbclass.Name = "lbclass"
        Me.lbclass.Size = New System.Drawing.Size(176, 16)
        Me.lbclass.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 248)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 16)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "Current USN:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 216)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Original USN:"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 176)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Modified:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 144)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Created"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Class:"
        '
        'lbobjectpath
        '
        Me.lbobjectpath.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.lbobjectpath.Location = New System.Drawing.Point(96, 64)
        Me.lbobjectpath.Name = "lbobjectpath"
        Me.lbobjectpath.Size = New System.Drawing.Size(344, 20)
        Me.lbobjectpath.TabIndex = 2
        Me.lbobjectpath.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 16)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Object Path:"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(208, 432)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(88, 24)
        Me.bnOk.TabIndex = 1
        Me.bnOk.Text = "&Ok"
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(304, 432)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(88, 24)
        Me.bnCancel.TabIndex = 2
        Me.bnCancel.Text = "&Cancel"
        '
        'bnApply
        '
        Me.bnApply.Location = New System.Drawing.Point(400, 432)
        Me.bnApply.Name = "bnApply"
        Me.bnApply.Size = New System.Drawing.Size(88, 24)
        Me.bnApply.TabIndex = 3
        Me.bnApply.Text = "&Apply"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Member"
        Me.ColumnHeader3.Width = 136
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Located In"
        Me.ColumnHeader4.Width = 298
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(104, 432)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "&Refresh"
        Me.Button1.Visible = False
        '
        'frmDMGroups
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(522, 469)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.bnApply)
        Me.Controls.Add(Me.bnCancel)
        Me.Controls.Add(Me.bnOk)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmDMGroups"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Group Properties"
        Me.TabControl1.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.tpMembers.ResumeLayout(False)
        Me.tpMemberof.ResumeLayout(False)
        Me.tpmanagedby.ResumeLayout(False)
        Me.tpObject.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
