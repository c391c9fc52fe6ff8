<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateGroups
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

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents slow As System.Windows.Forms.TextBox
    Friend WithEvents shigh As System.Windows.Forms.TextBox
    Friend WithEvents fromlist As System.Windows.Forms.ListView
    Friend WithEvents grname As System.Windows.Forms.TextBox
    Friend WithEvents selecttarget As System.Windows.Forms.ComboBox
    Friend WithEvents CreateType As System.Windows.Forms.ComboBox
    Friend WithEvents bnimport As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents rbg As System.Windows.Forms.RadioButton
    Friend WithEvents rbu As System.Windows.Forms.RadioButton
    Friend WithEvents rbs As System.Windows.Forms.RadioButton
    Friend WithEvents rbd As System.Windows.Forms.RadioButton
    Friend WithEvents rdl As System.Windows.Forms.RadioButton
    Friend WithEvents bnadd As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GrComment As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCreateGroups))
        Me.Button1 = New System.Windows.Forms.Button
        Me.fromlist = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.bnimport = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.tv = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.selecttarget = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.Button5 = New System.Windows.Forms.Button
        Me.bnadd = New System.Windows.Forms.Button
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.slow = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.grname = New System.Windows.Forms.TextBox
        Me.shigh = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CreateType = New System.Windows.Forms.ComboBox
        Me.rdl = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbu = New System.Windows.Forms.RadioButton
        Me.rbg = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rbd = New System.Windows.Forms.RadioButton
        Me.rbs = New System.Windows.Forms.RadioButton
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.GrComment = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(472, 480)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "C&reate"
        '
        'fromlist
        '
        Me.fromlist.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.fromlist.FullRowSelect = True
        Me.fromlist.Location = New System.Drawing.Point(32, 136)
        Me.fromlist.Name = "fromlist"
        Me.fromlist.Size = New System.Drawing.Size(296, 96)
        Me.fromlist.TabIndex = 2
        Me.fromlist.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Groupname"
        Me.ColumnHeader1.Width = 266
        '
        'bnimport
        '
        Me.bnimport.Location = New System.Drawing.Point(136, 240)
        Me.bnimport.Name = "bnimport"
        Me.bnimport.Size = New System.Drawing.Size(80, 24)
        Me.bnimport.TabIndex = 7
        Me.bnimport.Text = "Import List"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(560, 480)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(72, 24)
        Me.Button3.TabIndex = 16
        Me.Button3.Text = "&Cancel"
        '
        'tv
        '
        Me.tv.ImageList = Me.ImageList1
        Me.tv.Location = New System.Drawing.Point(24, 48)
        Me.tv.Name = "tv"
        Me.tv.Size = New System.Drawing.Size(256, 120)
        Me.tv.TabIndex = 24
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'selecttarget
        '
        Me.selecttarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.selecttarget.Location = New System.Drawing.Point(24, 24)
        Me.selecttarget.Name = "selecttarget"
        Me.selecttarget.Size = New System.Drawing.Size(256, 21)
        Me.selecttarget.TabIndex = 25
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ListView1)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.bnadd)
        Me.GroupBox3.Controls.Add(Me.ListBox1)
        Me.GroupBox3.Controls.Add(Me.selecttarget)
        Me.GroupBox3.Controls.Add(Me.tv)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 288)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(672, 184)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Where to create these accounts"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView1.Location = New System.Drawing.Point(368, 32)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(288, 136)
        Me.ListView1.TabIndex = 29
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Destination"
        Me.ColumnHeader3.Width = 182
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Scope"
        Me.ColumnHeader4.Width = 101
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(296, 88)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(56, 24)
        Me.Button5.TabIndex = 28
        Me.Button5.Text = "&Remove"
        '
        'bnadd
        '
        Me.bnadd.Location = New System.Drawing.Point(296, 48)
        Me.bnadd.Name = "bnadd"
        Me.bnadd.Size = New System.Drawing.Size(56, 24)
        Me.bnadd.TabIndex = 27
        Me.bnadd.Text = "&Add"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(24, 48)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.ListBox1.Size = New System.Drawing.Size(256, 121)
        Me.ListBox1.TabIndex = 26
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(56, 160)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 16)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "From"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(144, 160)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "To"
        '
        'slow
        '
        Me.slow.Location = New System.Drawing.Point(96, 160)
        Me.slow.Name = "slow"
        Me.slow.Size = New System.Drawing.Size(32, 20)
        Me.slow.TabIndex = 30
        Me.slow.Text = "0"
        Me.slow.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "&Group name"
        '
        'grname
        '
        Me.grname.Location = New System.Drawing.Point(104, 64)
        Me.grname.Name = "grname"
        Me.grname.Size = New System.Drawing.Size(224, 20)
        Me.grname.TabIndex = 27
        Me.grname.Text = ""
        '
        'shigh
        '
        Me.shigh.Location = New System.Drawing.Point(176, 160)
        Me.shigh.Name = "shigh"
        Me.shigh.Size = New System.Drawing.Size(32, 20)
        Me.shigh.TabIndex = 31
        Me.shigh.Text = "1"
        Me.shigh.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(48, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(280, 16)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Use $N in the group name to create sequential groups"
        '
        'CreateType
        '
        Me.CreateType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CreateType.Location = New System.Drawing.Point(32, 24)
        Me.CreateType.Name = "CreateType"
        Me.CreateType.Size = New System.Drawing.Size(224, 21)
        Me.CreateType.TabIndex = 34
        '
        'rdl
        '
        Me.rdl.Checked = True
        Me.rdl.Location = New System.Drawing.Point(24, 24)
        Me.rdl.Name = "rdl"
        Me.rdl.Size = New System.Drawing.Size(192, 16)
        Me.rdl.TabIndex = 35
        Me.rdl.TabStop = True
        Me.rdl.Text = "&Domain Local"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbu)
        Me.GroupBox1.Controls.Add(Me.rbg)
        Me.GroupBox1.Controls.Add(Me.rdl)
        Me.GroupBox1.Location = New System.Drawing.Point(352, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(264, 104)
        Me.GroupBox1.TabIndex = 36
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Group Type"
        '
        'rbu
        '
        Me.rbu.Location = New System.Drawing.Point(24, 72)
        Me.rbu.Name = "rbu"
        Me.rbu.Size = New System.Drawing.Size(192, 16)
        Me.rbu.TabIndex = 37
        Me.rbu.Text = "&Universal"
        '
        'rbg
        '
        Me.rbg.Location = New System.Drawing.Point(24, 48)
        Me.rbg.Name = "rbg"
        Me.rbg.Size = New System.Drawing.Size(192, 16)
        Me.rbg.TabIndex = 36
        Me.rbg.Text = "&Global"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbd)
        Me.GroupBox2.Controls.Add(Me.rbs)
        Me.GroupBox2.Location = New System.Drawing.Point(352, 152)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(272, 112)
        Me.GroupBox2.TabIndex = 37
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Group Scope"
        '
        'rbd
        '
        Me.rbd.Location = New System.Drawing.Point(24, 56)
        Me.rbd.Name = "rbd"
        Me.rbd.Size = New System.Drawing.Size(192, 24)
        Me.rbd.TabIndex = 1
        Me.rbd.Text = "Distribution"
        '
        'rbs
        '
        Me.rbs.Checked = True
        Me.rbs.Location = New System.Drawing.Point(24, 24)
        Me.rbs.Name = "rbs"
        Me.rbs.Size = New System.Drawing.Size(192, 24)
        Me.rbs.TabIndex = 0
        Me.rbs.TabStop = True
        Me.rbs.Text = "Security"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(32, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(192, 16)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Group creation options"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(32, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "&Description"
        '
        'GrComment
        '
        Me.GrComment.Location = New System.Drawing.Point(104, 104)
        Me.GrComment.Name = "GrComment"
        Me.GrComment.Size = New System.Drawing.Size(224, 20)
        Me.GrComment.TabIndex = 39
        Me.GrComment.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 488)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(368, 16)
        Me.Label7.TabIndex = 41
        '
        'frmCreateGroups
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(688, 509)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GrComment)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CreateType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.slow)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.grname)
        Me.Controls.Add(Me.shigh)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.fromlist)
        Me.Controls.Add(Me.bnimport)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateGroups"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Groups"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
