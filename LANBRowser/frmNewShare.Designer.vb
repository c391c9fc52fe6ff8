Partial Class frmNewShare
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
    Friend WithEvents tbname As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbpath As System.Windows.Forms.TextBox
    Friend WithEvents bbrowse As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbcomment As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbmax As System.Windows.Forms.RadioButton
    Friend WithEvents rballow As System.Windows.Forms.RadioButton
    Friend WithEvents nusers As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbname = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbpath = New System.Windows.Forms.TextBox
        Me.bbrowse = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbcomment = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbmax = New System.Windows.Forms.RadioButton
        Me.rballow = New System.Windows.Forms.RadioButton
        Me.nusers = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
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
        'tbname
        '
        Me.tbname.Location = New System.Drawing.Point(104, 8)
        Me.tbname.Name = "tbname"
        Me.tbname.Size = New System.Drawing.Size(272, 20)
        Me.tbname.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.Text = "Folder:"
        '
        'tbpath
        '
        Me.tbpath.Location = New System.Drawing.Point(104, 36)
        Me.tbpath.Name = "tbpath"
        Me.tbpath.Size = New System.Drawing.Size(192, 20)
        Me.tbpath.Text = ""
        '
        'bbrowse
        '
        Me.bbrowse.Location = New System.Drawing.Point(301, 35)
        Me.bbrowse.Name = "bbrowse"
        Me.bbrowse.Size = New System.Drawing.Size(75, 23)
        Me.bbrowse.Text = "Browse..."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.Text = "Comment:"
        '
        'tbcomment
        '
        Me.tbcomment.Location = New System.Drawing.Point(104, 64)
        Me.tbcomment.Name = "tbcomment"
        Me.tbcomment.Size = New System.Drawing.Size(272, 20)
        Me.tbcomment.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(8, 92)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(368, 72)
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
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(220, 174)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(301, 174)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.Text = "Cancel"
        '
        'frmNewShare
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(384, 205)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.tbname, Me.Label2, Me.tbpath, Me.bbrowse, Me.Label3, Me.tbcomment, Me.GroupBox1, Me.Button1, Me.Button2})
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbmax, Me.rballow, Me.nusers, Me.Label4})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmNewShare"
        Me.Text = "New Share"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
