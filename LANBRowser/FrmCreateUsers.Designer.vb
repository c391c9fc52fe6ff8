Partial Class FrmCreateUsers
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
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents fucpl As System.Windows.Forms.CheckBox
    Friend WithEvents fucp As System.Windows.Forms.CheckBox
    Friend WithEvents fad As System.Windows.Forms.CheckBox
    Friend WithEvents fpne As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents creselect As System.Windows.Forms.ComboBox
    Friend WithEvents bnimport As System.Windows.Forms.Button
    Friend WithEvents rbcs As System.Windows.Forms.RadioButton
    Friend WithEvents rbts As System.Windows.Forms.RadioButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents slow As System.Windows.Forms.TextBox
    Friend WithEvents shigh As System.Windows.Forms.TextBox
    Friend WithEvents setpass As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmCreateUsers))
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.slow = New System.Windows.Forms.TextBox
        Me.shigh = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.fucpl = New System.Windows.Forms.CheckBox
        Me.fucp = New System.Windows.Forms.CheckBox
        Me.fad = New System.Windows.Forms.CheckBox
        Me.fpne = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.setpass = New System.Windows.Forms.TextBox
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.tv = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.bnimport = New System.Windows.Forms.Button
        Me.rbcs = New System.Windows.Forms.RadioButton
        Me.rbts = New System.Windows.Forms.RadioButton
        Me.creselect = New System.Windows.Forms.ComboBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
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
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(104, 88)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(136, 20)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Text = ""
        Me.TextBox1.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(248, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "From"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(248, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "To"
        Me.Label2.Visible = False
        '
        'slow
        '
        Me.slow.Location = New System.Drawing.Point(296, 88)
        Me.slow.Name = "slow"
        Me.slow.Size = New System.Drawing.Size(32, 20)
        Me.slow.TabIndex = 5
        Me.slow.Text = "0"
        Me.slow.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.slow.Visible = False
        '
        'shigh
        '
        Me.shigh.Location = New System.Drawing.Point(296, 112)
        Me.shigh.Name = "shigh"
        Me.shigh.Size = New System.Drawing.Size(32, 20)
        Me.shigh.TabIndex = 6
        Me.shigh.Text = "3"
        Me.shigh.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.shigh.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(56, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(176, 16)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Use $N to create sequential users"
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "&User name"
        Me.Label4.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(560, 480)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(72, 24)
        Me.Button3.TabIndex = 16
        Me.Button3.Text = "&Cancel"
        '
        'fucpl
        '
        Me.fucpl.Location = New System.Drawing.Point(24, 24)
        Me.fucpl.Name = "fucpl"
        Me.fucpl.Size = New System.Drawing.Size(248, 24)
        Me.fucpl.TabIndex = 19
        Me.fucpl.Text = "&User must change password at next login"
        '
        'fucp
        '
        Me.fucp.Location = New System.Drawing.Point(24, 48)
        Me.fucp.Name = "fucp"
        Me.fucp.Size = New System.Drawing.Size(240, 24)
        Me.fucp.TabIndex = 20
        Me.fucp.Text = "User can't change password"
        '
        'fad
        '
        Me.fad.Location = New System.Drawing.Point(24, 96)
        Me.fad.Name = "fad"
        Me.fad.Size = New System.Drawing.Size(240, 24)
        Me.fad.TabIndex = 22
        Me.fad.Text = "&Account is disabled"
        '
        'fpne
        '
        Me.fpne.Location = New System.Drawing.Point(24, 72)
        Me.fpne.Name = "fpne"
        Me.fpne.Size = New System.Drawing.Size(248, 24)
        Me.fpne.TabIndex = 21
        Me.fpne.Text = "&Password never expires"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.fpne)
        Me.GroupBox1.Controls.Add(Me.fad)
        Me.GroupBox1.Controls.Add(Me.fucp)
        Me.GroupBox1.Controls.Add(Me.fucpl)
        Me.GroupBox1.Location = New System.Drawing.Point(368, 136)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 144)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Account Options"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.setpass)
        Me.GroupBox2.Controls.Add(Me.RadioButton3)
        Me.GroupBox2.Controls.Add(Me.RadioButton4)
        Me.GroupBox2.Location = New System.Drawing.Point(368, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(304, 120)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Password Options"
        '
        'setpass
        '
        Me.setpass.Enabled = False
        Me.setpass.Location = New System.Drawing.Point(88, 80)
        Me.setpass.Name = "setpass"
        Me.setpass.Size = New System.Drawing.Size(144, 20)
        Me.setpass.TabIndex = 14
        Me.setpass.Text = ""
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(48, 56)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(192, 16)
        Me.RadioButton3.TabIndex = 13
        Me.RadioButton3.Text = "&Set a specific password"
        '
        'RadioButton4
        '
        Me.RadioButton4.Checked = True
        Me.RadioButton4.Location = New System.Drawing.Point(48, 32)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(192, 16)
        Me.RadioButton4.TabIndex = 12
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "&Set password to username"
        '
        'tv
        '
        Me.tv.ImageList = Me.ImageList1
        Me.tv.Location = New System.Drawing.Point(24, 48)
        Me.tv.Name = "tv"
        Me.tv.Size = New System.Drawing.Size(232, 120)
        Me.tv.TabIndex = 24
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(24, 24)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(232, 21)
        Me.ComboBox1.TabIndex = 25
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ListView1)
        Me.GroupBox3.Controls.Add(Me.ListBox2)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Controls.Add(Me.ListBox1)
        Me.GroupBox3.Controls.Add(Me.ComboBox1)
        Me.GroupBox3.Controls.Add(Me.tv)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 288)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(664, 184)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Where to create these accounts"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.Location = New System.Drawing.Point(360, 32)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(280, 136)
        Me.ListView1.TabIndex = 30
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Location"
        Me.ColumnHeader1.Width = 193
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 82
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(368, 32)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.ScrollAlwaysVisible = True
        Me.ListBox2.Size = New System.Drawing.Size(272, 134)
        Me.ListBox2.TabIndex = 29
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(280, 88)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(64, 24)
        Me.Button5.TabIndex = 28
        Me.Button5.Text = "&Remove"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(280, 48)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 27
        Me.Button4.Text = "&Add"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(24, 48)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(232, 121)
        Me.ListBox1.TabIndex = 26
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView2.Location = New System.Drawing.Point(24, 128)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(288, 112)
        Me.ListView2.TabIndex = 20
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Username"
        Me.ColumnHeader3.Width = 132
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Full Name"
        Me.ColumnHeader4.Width = 152
        '
        'bnimport
        '
        Me.bnimport.Location = New System.Drawing.Point(40, 248)
        Me.bnimport.Name = "bnimport"
        Me.bnimport.Size = New System.Drawing.Size(80, 24)
        Me.bnimport.TabIndex = 21
        Me.bnimport.Text = "Import List"
        '
        'rbcs
        '
        Me.rbcs.Location = New System.Drawing.Point(144, 264)
        Me.rbcs.Name = "rbcs"
        Me.rbcs.Size = New System.Drawing.Size(144, 16)
        Me.rbcs.TabIndex = 22
        Me.rbcs.Text = "&Comma separated"
        '
        'rbts
        '
        Me.rbts.Checked = True
        Me.rbts.Location = New System.Drawing.Point(144, 248)
        Me.rbts.Name = "rbts"
        Me.rbts.Size = New System.Drawing.Size(144, 16)
        Me.rbts.TabIndex = 23
        Me.rbts.TabStop = True
        Me.rbts.Text = "&Tab separated"
        '
        'creselect
        '
        Me.creselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.creselect.Location = New System.Drawing.Point(56, 48)
        Me.creselect.Name = "creselect"
        Me.creselect.Size = New System.Drawing.Size(216, 21)
        Me.creselect.TabIndex = 29
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 488)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(312, 16)
        Me.Label5.TabIndex = 30
        '
        'FrmCreateUsers
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(688, 509)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.creselect)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.slow)
        Me.Controls.Add(Me.shigh)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.rbts)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.bnimport)
        Me.Controls.Add(Me.rbcs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "FrmCreateUsers"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Users"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
