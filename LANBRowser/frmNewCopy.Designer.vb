Partial Class frmNewCopy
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
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents bnEdit As System.Windows.Forms.Button
    Friend WithEvents bnRemove As System.Windows.Forms.Button
    Friend WithEvents bnFav As System.Windows.Forms.Button
    Friend WithEvents bnrbrowse As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents bn_add As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lvfilestocopy As System.Windows.Forms.ListView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lbremotedevs As System.Windows.Forms.ListBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents bnUpdate As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lv2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents rdandd As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents credirectoryyes As System.Windows.Forms.MenuItem
    Friend WithEvents credirectoryno As System.Windows.Forms.MenuItem
    Friend WithEvents nchangepath As System.Windows.Forms.MenuItem
    Friend WithEvents nsettoexe As System.Windows.Forms.MenuItem
    Friend WithEvents nremove As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.bn_add = New System.Windows.Forms.Button
        Me.lvfilestocopy = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.lbremotedevs = New System.Windows.Forms.ListBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.bnUpdate = New System.Windows.Forms.Button
        Me.bnrbrowse = New System.Windows.Forms.Button
        Me.bnEdit = New System.Windows.Forms.Button
        Me.bnRemove = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.rdandd = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.credirectoryyes = New System.Windows.Forms.MenuItem
        Me.credirectoryno = New System.Windows.Forms.MenuItem
        Me.nchangepath = New System.Windows.Forms.MenuItem
        Me.nsettoexe = New System.Windows.Forms.MenuItem
        Me.nremove = New System.Windows.Forms.MenuItem
        Me.lv2 = New System.Windows.Forms.ListView
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.bnFav = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(24, 24)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(720, 504)
        Me.TabControl1.TabIndex = 9
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.bn_add)
        Me.TabPage1.Controls.Add(Me.lvfilestocopy)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(712, 478)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Files to copy"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(616, 24)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Click the add button to select files and directories from this computer to copy t" & _
        "o remote computers."
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(520, 424)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 27
        Me.Button1.Text = "&Remove"
        '
        'bn_add
        '
        Me.bn_add.Location = New System.Drawing.Point(416, 424)
        Me.bn_add.Name = "bn_add"
        Me.bn_add.Size = New System.Drawing.Size(80, 24)
        Me.bn_add.TabIndex = 26
        Me.bn_add.Text = "&Add"
        '
        'lvfilestocopy
        '
        Me.lvfilestocopy.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvfilestocopy.Location = New System.Drawing.Point(24, 48)
        Me.lvfilestocopy.Name = "lvfilestocopy"
        Me.lvfilestocopy.Size = New System.Drawing.Size(616, 360)
        Me.lvfilestocopy.TabIndex = 25
        Me.lvfilestocopy.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Files to copy"
        Me.ColumnHeader3.Width = 611
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button4)
        Me.TabPage3.Controls.Add(Me.Button3)
        Me.TabPage3.Controls.Add(Me.ListBox1)
        Me.TabPage3.Controls.Add(Me.lbremotedevs)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(712, 478)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Devices to copy to"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(312, 208)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 24)
        Me.Button4.TabIndex = 32
        Me.Button4.Text = "< &Remove"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(312, 136)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(72, 24)
        Me.Button3.TabIndex = 31
        Me.Button3.Text = "&Add >"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(40, 24)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(248, 420)
        Me.ListBox1.Sorted = True
        Me.ListBox1.TabIndex = 30
        '
        'lbremotedevs
        '
        Me.lbremotedevs.Location = New System.Drawing.Point(400, 24)
        Me.lbremotedevs.Name = "lbremotedevs"
        Me.lbremotedevs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbremotedevs.Size = New System.Drawing.Size(264, 420)
        Me.lbremotedevs.Sorted = True
        Me.lbremotedevs.TabIndex = 29
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Button5)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.bnUpdate)
        Me.TabPage2.Controls.Add(Me.bnrbrowse)
        Me.TabPage2.Controls.Add(Me.bnEdit)
        Me.TabPage2.Controls.Add(Me.bnRemove)
        Me.TabPage2.Controls.Add(Me.ListView1)
        Me.TabPage2.Controls.Add(Me.lv2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(712, 478)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Remote Devices and Directories"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(568, 168)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(96, 23)
        Me.Button5.TabIndex = 11
        Me.Button5.Text = "&Load"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(568, 208)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 23)
        Me.Button2.TabIndex = 10
        Me.Button2.Text = "&Save as"
        '
        'bnUpdate
        '
        Me.bnUpdate.Location = New System.Drawing.Point(568, 328)
        Me.bnUpdate.Name = "bnUpdate"
        Me.bnUpdate.Size = New System.Drawing.Size(96, 24)
        Me.bnUpdate.TabIndex = 9
        Me.bnUpdate.Text = "&Update list"
        '
        'bnrbrowse
        '
        Me.bnrbrowse.Location = New System.Drawing.Point(568, 128)
        Me.bnrbrowse.Name = "bnrbrowse"
        Me.bnrbrowse.Size = New System.Drawing.Size(96, 24)
        Me.bnrbrowse.TabIndex = 7
        Me.bnrbrowse.Text = "&Browse"
        '
        'bnEdit
        '
        Me.bnEdit.Location = New System.Drawing.Point(568, 88)
        Me.bnEdit.Name = "bnEdit"
        Me.bnEdit.Size = New System.Drawing.Size(96, 24)
        Me.bnEdit.TabIndex = 6
        Me.bnEdit.Text = "&Change Path"
        '
        'bnRemove
        '
        Me.bnRemove.Location = New System.Drawing.Point(568, 48)
        Me.bnRemove.Name = "bnRemove"
        Me.bnRemove.Size = New System.Drawing.Size(96, 24)
        Me.bnRemove.TabIndex = 5
        Me.bnRemove.Text = "R&emove"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.ListView1.ContextMenu = Me.rdandd
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(24, 24)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(520, 400)
        Me.ListView1.TabIndex = 3
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Source"
        Me.ColumnHeader1.Width = 80
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Remote"
        Me.ColumnHeader2.Width = 66
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Remote Filename"
        Me.ColumnHeader4.Width = 97
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Replace"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Create directory"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 97
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Execute after copy"
        Me.ColumnHeader7.Width = 110
        '
        'rdandd
        '
        Me.rdandd.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem4, Me.nchangepath, Me.nsettoexe, Me.nremove})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3})
        Me.MenuItem1.Text = "&Replace"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "&Yes"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "&no"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.credirectoryyes, Me.credirectoryno})
        Me.MenuItem4.Text = "Create &Directory"
        '
        'credirectoryyes
        '
        Me.credirectoryyes.Index = 0
        Me.credirectoryyes.Text = "&Yes"
        '
        'credirectoryno
        '
        Me.credirectoryno.Index = 1
        Me.credirectoryno.Text = "&No"
        '
        'nchangepath
        '
        Me.nchangepath.Index = 2
        Me.nchangepath.Text = "&Change Path"
        '
        'nsettoexe
        '
        Me.nsettoexe.Index = 3
        Me.nsettoexe.Text = "&Set execute after copy"
        '
        'nremove
        '
        Me.nremove.Index = 4
        Me.nremove.Text = "Remo&ve"
        '
        'lv2
        '
        Me.lv2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13})
        Me.lv2.FullRowSelect = True
        Me.lv2.Location = New System.Drawing.Point(40, 24)
        Me.lv2.Name = "lv2"
        Me.lv2.Size = New System.Drawing.Size(496, 400)
        Me.lv2.TabIndex = 3
        Me.lv2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Source Device"
        Me.ColumnHeader8.Width = 140
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Remote Device"
        Me.ColumnHeader9.Width = 412
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "xxx"
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "yyy"
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "zzz"
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "exec"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(600, 552)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(88, 24)
        Me.Button6.TabIndex = 10
        Me.Button6.Text = "&Help"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(496, 552)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(88, 24)
        Me.Button7.TabIndex = 11
        Me.Button7.Text = "&Cancel"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(392, 552)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(88, 24)
        Me.Button8.TabIndex = 12
        Me.Button8.Text = "&Ok"
        '
        'bnFav
        '
        Me.bnFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnFav.ForeColor = System.Drawing.Color.Blue
        Me.bnFav.Location = New System.Drawing.Point(704, 560)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 165
        Me.bnFav.Text = "F"
        '
        'frmNewCopy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(778, 594)
        Me.ControlBox = False
        Me.Controls.Add(Me.bnFav)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(784, 616)
        Me.MinimizeBox = False
        Me.Name = "frmNewCopy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Copy files to remote computers"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
