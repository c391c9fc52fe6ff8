<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileCompare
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
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbRecurseCount As System.Windows.Forms.TextBox
    Friend WithEvents tbsource As System.Windows.Forms.TextBox
    Friend WithEvents tbsourcedir As System.Windows.Forms.TextBox
    Friend WithEvents ifs As System.Windows.Forms.CheckBox
    Friend WithEvents ifd As System.Windows.Forms.CheckBox
    Friend WithEvents bnEdit As System.Windows.Forms.Button
    Friend WithEvents bnRemove As System.Windows.Forms.Button
    Friend WithEvents bnAdd As System.Windows.Forms.Button
    Friend WithEvents rbrecall As System.Windows.Forms.RadioButton
    Friend WithEvents rbreconly As System.Windows.Forms.RadioButton
    Friend WithEvents bnFav As System.Windows.Forms.Button
    Friend WithEvents bnrbrowse As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.tbsourcedir = New System.Windows.Forms.TextBox
        Me.tbsource = New System.Windows.Forms.TextBox
        Me.ifs = New System.Windows.Forms.CheckBox
        Me.ifd = New System.Windows.Forms.CheckBox
        Me.tbRecurseCount = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.rbreconly = New System.Windows.Forms.RadioButton
        Me.rbrecall = New System.Windows.Forms.RadioButton
        Me.Button9 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.bnrbrowse = New System.Windows.Forms.Button
        Me.bnEdit = New System.Windows.Forms.Button
        Me.bnRemove = New System.Windows.Forms.Button
        Me.bnAdd = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.bnFav = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(24, 24)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(576, 360)
        Me.TabControl1.TabIndex = 9
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.tbsourcedir)
        Me.TabPage1.Controls.Add(Me.tbsource)
        Me.TabPage1.Controls.Add(Me.ifs)
        Me.TabPage1.Controls.Add(Me.ifd)
        Me.TabPage1.Controls.Add(Me.tbRecurseCount)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.rbreconly)
        Me.TabPage1.Controls.Add(Me.rbrecall)
        Me.TabPage1.Controls.Add(Me.Button9)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(568, 334)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Source"
        '
        'tbsourcedir
        '
        Me.tbsourcedir.Location = New System.Drawing.Point(128, 72)
        Me.tbsourcedir.Name = "tbsourcedir"
        Me.tbsourcedir.Size = New System.Drawing.Size(288, 20)
        Me.tbsourcedir.TabIndex = 24
        Me.tbsourcedir.Text = ""
        '
        'tbsource
        '
        Me.tbsource.Location = New System.Drawing.Point(128, 48)
        Me.tbsource.Name = "tbsource"
        Me.tbsource.Size = New System.Drawing.Size(288, 20)
        Me.tbsource.TabIndex = 23
        Me.tbsource.Text = ""
        '
        'ifs
        '
        Me.ifs.Location = New System.Drawing.Point(64, 240)
        Me.ifs.Name = "ifs"
        Me.ifs.Size = New System.Drawing.Size(432, 24)
        Me.ifs.TabIndex = 21
        Me.ifs.Text = "Include file &size"
        '
        'ifd
        '
        Me.ifd.Location = New System.Drawing.Point(64, 208)
        Me.ifd.Name = "ifd"
        Me.ifd.Size = New System.Drawing.Size(432, 24)
        Me.ifd.TabIndex = 20
        Me.ifd.Text = "Include file &date"
        '
        'tbRecurseCount
        '
        Me.tbRecurseCount.Enabled = False
        Me.tbRecurseCount.Location = New System.Drawing.Point(160, 168)
        Me.tbRecurseCount.Name = "tbRecurseCount"
        Me.tbRecurseCount.Size = New System.Drawing.Size(56, 20)
        Me.tbRecurseCount.TabIndex = 19
        Me.tbRecurseCount.Text = ""
        Me.tbRecurseCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(232, 176)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "subdirectories"
        '
        'rbreconly
        '
        Me.rbreconly.Location = New System.Drawing.Point(64, 168)
        Me.rbreconly.Name = "rbreconly"
        Me.rbreconly.TabIndex = 17
        Me.rbreconly.Text = "Recurse &only "
        '
        'rbrecall
        '
        Me.rbrecall.Checked = True
        Me.rbrecall.Location = New System.Drawing.Point(64, 136)
        Me.rbrecall.Name = "rbrecall"
        Me.rbrecall.Size = New System.Drawing.Size(240, 24)
        Me.rbrecall.TabIndex = 16
        Me.rbrecall.TabStop = True
        Me.rbrecall.Text = "Re&curse all subdirectories"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(440, 72)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(72, 24)
        Me.Button9.TabIndex = 14
        Me.Button9.Text = "B&rowse"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Source Directory:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(440, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "&Select"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Souce Device:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.bnrbrowse)
        Me.TabPage2.Controls.Add(Me.bnEdit)
        Me.TabPage2.Controls.Add(Me.bnRemove)
        Me.TabPage2.Controls.Add(Me.bnAdd)
        Me.TabPage2.Controls.Add(Me.ListView1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(568, 334)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Remote Devices and Directories"
        '
        'bnrbrowse
        '
        Me.bnrbrowse.Location = New System.Drawing.Point(464, 168)
        Me.bnrbrowse.Name = "bnrbrowse"
        Me.bnrbrowse.Size = New System.Drawing.Size(88, 23)
        Me.bnrbrowse.TabIndex = 7
        Me.bnrbrowse.Text = "&Browse"
        '
        'bnEdit
        '
        Me.bnEdit.Location = New System.Drawing.Point(464, 128)
        Me.bnEdit.Name = "bnEdit"
        Me.bnEdit.Size = New System.Drawing.Size(88, 23)
        Me.bnEdit.TabIndex = 6
        Me.bnEdit.Text = "&Edit Directory"
        '
        'bnRemove
        '
        Me.bnRemove.Location = New System.Drawing.Point(464, 88)
        Me.bnRemove.Name = "bnRemove"
        Me.bnRemove.Size = New System.Drawing.Size(88, 23)
        Me.bnRemove.TabIndex = 5
        Me.bnRemove.Text = "R&emove"
        '
        'bnAdd
        '
        Me.bnAdd.Location = New System.Drawing.Point(464, 48)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(88, 23)
        Me.bnAdd.TabIndex = 4
        Me.bnAdd.Text = "A&dd"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(48, 32)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(401, 288)
        Me.ListView1.TabIndex = 3
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Computer"
        Me.ColumnHeader1.Width = 140
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Directory"
        Me.ColumnHeader2.Width = 412
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(488, 400)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(88, 24)
        Me.Button6.TabIndex = 10
        Me.Button6.Text = "&Help"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(384, 400)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(88, 24)
        Me.Button7.TabIndex = 11
        Me.Button7.Text = "&Cancel"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(280, 400)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(88, 24)
        Me.Button8.TabIndex = 12
        Me.Button8.Text = "&Ok"
        '
        'bnFav
        '
        Me.bnFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnFav.ForeColor = System.Drawing.Color.Blue
        Me.bnFav.Location = New System.Drawing.Point(592, 408)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 165
        Me.bnFav.Text = "F"
        '
        'frmFileCompare
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(624, 442)
        Me.Controls.Add(Me.bnFav)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmFileCompare"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Compare Directories"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
