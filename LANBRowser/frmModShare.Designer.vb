Partial Class frmModShare
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbshare As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbpath As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbcomment As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbmax As System.Windows.Forms.RadioButton
    Friend WithEvents rballow As System.Windows.Forms.RadioButton
    Friend WithEvents nusers As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lvperms As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents badd As System.Windows.Forms.Button
    Friend WithEvents bremove As System.Windows.Forms.Button
    Friend WithEvents cbfull As System.Windows.Forms.CheckBox
    Friend WithEvents cbchange As System.Windows.Forms.CheckBox
    Friend WithEvents cbread As System.Windows.Forms.CheckBox
    Friend WithEvents cbdeny As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbshare = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lbpath = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbcomment = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbmax = New System.Windows.Forms.RadioButton
        Me.rballow = New System.Windows.Forms.RadioButton
        Me.nusers = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lvperms = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.badd = New System.Windows.Forms.Button
        Me.bremove = New System.Windows.Forms.Button
        Me.cbfull = New System.Windows.Forms.CheckBox
        Me.cbchange = New System.Windows.Forms.CheckBox
        Me.cbread = New System.Windows.Forms.CheckBox
        Me.cbdeny = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.Text = "Share name:"
        '
        'lbshare
        '
        Me.lbshare.Location = New System.Drawing.Point(104, 12)
        Me.lbshare.Name = "lbshare"
        Me.lbshare.Size = New System.Drawing.Size(288, 16)
        Me.lbshare.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.Text = "Folder:"
        '
        'lbpath
        '
        Me.lbpath.Location = New System.Drawing.Point(104, 36)
        Me.lbpath.Name = "lbpath"
        Me.lbpath.Size = New System.Drawing.Size(288, 16)
        Me.lbpath.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.Text = "Comment:"
        '
        'tbcomment
        '
        Me.tbcomment.Location = New System.Drawing.Point(104, 56)
        Me.tbcomment.Name = "tbcomment"
        Me.tbcomment.Size = New System.Drawing.Size(288, 20)
        Me.tbcomment.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(8, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(384, 72)
        Me.GroupBox1.Text = "User limit"
        '
        'rbmax
        '
        Me.rbmax.Location = New System.Drawing.Point(12, 20)
        Me.rbmax.Name = "rbmax"
        Me.rbmax.Size = New System.Drawing.Size(200, 20)
        Me.rbmax.Text = "Maximum allowed"
        Me.rbmax.Checked = True
        '
        'rballow
        '
        Me.rballow.Location = New System.Drawing.Point(12, 44)
        Me.rballow.Name = "rballow"
        Me.rballow.Size = New System.Drawing.Size(96, 20)
        Me.rballow.Text = "Allow"
        '
        'nusers
        '
        Me.nusers.Location = New System.Drawing.Point(112, 44)
        Me.nusers.Name = "nusers"
        Me.nusers.Size = New System.Drawing.Size(64, 20)
        Me.nusers.Maximum = New Decimal(New Integer() {16777216, 0, 0, 0})
        Me.nusers.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nusers.Value = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nusers.Enabled = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(184, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 16)
        Me.Label4.Text = "users"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(8, 164)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(384, 248)
        Me.GroupBox2.Text = "Permissions"
        '
        'lvperms
        '
        Me.lvperms.Location = New System.Drawing.Point(12, 20)
        Me.lvperms.Name = "lvperms"
        Me.lvperms.Size = New System.Drawing.Size(360, 148)
        Me.lvperms.FullRowSelect = True
        Me.lvperms.HideSelection = False
        Me.lvperms.MultiSelect = False
        Me.lvperms.View = System.Windows.Forms.View.Details
        Me.lvperms.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Account"
        Me.ColumnHeader1.Width = 170
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 50
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Full"
        Me.ColumnHeader3.Width = 45
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Change"
        Me.ColumnHeader4.Width = 55
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Read"
        Me.ColumnHeader5.Width = 45
        '
        'badd
        '
        Me.badd.Location = New System.Drawing.Point(216, 174)
        Me.badd.Name = "badd"
        Me.badd.Size = New System.Drawing.Size(75, 23)
        Me.badd.Text = "Add..."
        '
        'bremove
        '
        Me.bremove.Location = New System.Drawing.Point(297, 174)
        Me.bremove.Name = "bremove"
        Me.bremove.Size = New System.Drawing.Size(75, 23)
        Me.bremove.Text = "Remove"
        Me.bremove.Enabled = False
        '
        'cbfull
        '
        Me.cbfull.Location = New System.Drawing.Point(12, 204)
        Me.cbfull.Name = "cbfull"
        Me.cbfull.Size = New System.Drawing.Size(96, 20)
        Me.cbfull.Text = "Full Control"
        Me.cbfull.Enabled = False
        '
        'cbchange
        '
        Me.cbchange.Location = New System.Drawing.Point(112, 204)
        Me.cbchange.Name = "cbchange"
        Me.cbchange.Size = New System.Drawing.Size(80, 20)
        Me.cbchange.Text = "Change"
        Me.cbchange.Enabled = False
        '
        'cbread
        '
        Me.cbread.Location = New System.Drawing.Point(196, 204)
        Me.cbread.Name = "cbread"
        Me.cbread.Size = New System.Drawing.Size(64, 20)
        Me.cbread.Text = "Read"
        Me.cbread.Enabled = False
        '
        'cbdeny
        '
        Me.cbdeny.Location = New System.Drawing.Point(12, 176)
        Me.cbdeny.Name = "cbdeny"
        Me.cbdeny.Size = New System.Drawing.Size(96, 20)
        Me.cbdeny.Text = "Deny"
        Me.cbdeny.Enabled = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(236, 422)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(317, 422)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.Text = "Cancel"
        '
        'frmModShare
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(400, 453)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.lbshare, Me.Label2, Me.lbpath, Me.Label3, Me.tbcomment, Me.GroupBox1, Me.GroupBox2, Me.Button1, Me.Button2})
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbmax, Me.rballow, Me.nusers, Me.Label4})
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvperms, Me.badd, Me.bremove, Me.cbfull, Me.cbchange, Me.cbread, Me.cbdeny})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmModShare"
        Me.Text = "Share Properties"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
