Partial Class frmQueryAD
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
    'It can be modified using the Windows Form Designer.  Do not modify it
    'using the code editor.

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents AllCount As System.Windows.Forms.Label
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents fqtab1 As System.Windows.Forms.TabPage
    Friend WithEvents fqtab2 As System.Windows.Forms.TabPage
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents bnFav As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents rbor As System.Windows.Forms.RadioButton
    Friend WithEvents rband As System.Windows.Forms.RadioButton
    Friend WithEvents WhereData As System.Windows.Forms.TextBox
    Friend WithEvents Where1 As System.Windows.Forms.ComboBox
    Friend WithEvents Whereopts As System.Windows.Forms.ComboBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents bnSelAll As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents bnUnSelAll As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmQueryAD))
        Me.Label1 = New System.Windows.Forms.Label
        Me.bnOk = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.bnHelp = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.AllCount = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.fqtab1 = New System.Windows.Forms.TabPage
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.bnSelAll = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.bnUnSelAll = New System.Windows.Forms.Button
        Me.fqtab2 = New System.Windows.Forms.TabPage
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.rbor = New System.Windows.Forms.RadioButton
        Me.rband = New System.Windows.Forms.RadioButton
        Me.Button5 = New System.Windows.Forms.Button
        Me.ListBox3 = New System.Windows.Forms.ListBox
        Me.WhereData = New System.Windows.Forms.TextBox
        Me.Whereopts = New System.Windows.Forms.ComboBox
        Me.Where1 = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.bnFav = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.TabControl1.SuspendLayout()
        Me.fqtab1.SuspendLayout()
        Me.fqtab2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(56, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Select source  domains"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(312, 448)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(72, 24)
        Me.bnOk.TabIndex = 16
        Me.bnOk.Text = "&Ok"
        '
        'bnCancel
        '
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(392, 448)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 17
        Me.bnCancel.Text = "&Cancel"
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(472, 448)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(64, 24)
        Me.bnHelp.TabIndex = 18
        Me.bnHelp.Text = "&Help"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(40, 480)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 16)
        Me.ProgressBar1.TabIndex = 26
        Me.ProgressBar1.Visible = False
        '
        'AllCount
        '
        Me.AllCount.Location = New System.Drawing.Point(48, 208)
        Me.AllCount.Name = "AllCount"
        Me.AllCount.Size = New System.Drawing.Size(120, 16)
        Me.AllCount.TabIndex = 27
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.fqtab1)
        Me.TabControl1.Controls.Add(Me.fqtab2)
        Me.TabControl1.Location = New System.Drawing.Point(16, 232)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(584, 208)
        Me.TabControl1.TabIndex = 34
        '
        'fqtab1
        '
        Me.fqtab1.Controls.Add(Me.ListBox2)
        Me.fqtab1.Controls.Add(Me.ComboBox1)
        Me.fqtab1.Controls.Add(Me.bnSelAll)
        Me.fqtab1.Controls.Add(Me.Label5)
        Me.fqtab1.Controls.Add(Me.bnUnSelAll)
        Me.fqtab1.Location = New System.Drawing.Point(4, 22)
        Me.fqtab1.Name = "fqtab1"
        Me.fqtab1.Size = New System.Drawing.Size(576, 182)
        Me.fqtab1.TabIndex = 0
        Me.fqtab1.Text = "Parameters"
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(256, 32)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.ListBox2.Size = New System.Drawing.Size(224, 95)
        Me.ListBox2.TabIndex = 129
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(16, 32)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(232, 21)
        Me.ComboBox1.Sorted = True
        Me.ComboBox1.TabIndex = 130
        '
        'bnSelAll
        '
        Me.bnSelAll.Location = New System.Drawing.Point(488, 24)
        Me.bnSelAll.Name = "bnSelAll"
        Me.bnSelAll.Size = New System.Drawing.Size(80, 24)
        Me.bnSelAll.TabIndex = 131
        Me.bnSelAll.Text = "&Select All"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(176, 16)
        Me.Label5.TabIndex = 128
        Me.Label5.Text = "Available Classes"
        '
        'bnUnSelAll
        '
        Me.bnUnSelAll.Location = New System.Drawing.Point(488, 56)
        Me.bnUnSelAll.Name = "bnUnSelAll"
        Me.bnUnSelAll.Size = New System.Drawing.Size(80, 24)
        Me.bnUnSelAll.TabIndex = 132
        Me.bnUnSelAll.Text = "UnSelect All"
        '
        'fqtab2
        '
        Me.fqtab2.Controls.Add(Me.Button1)
        Me.fqtab2.Controls.Add(Me.TextBox2)
        Me.fqtab2.Controls.Add(Me.rbor)
        Me.fqtab2.Controls.Add(Me.rband)
        Me.fqtab2.Controls.Add(Me.Button5)
        Me.fqtab2.Controls.Add(Me.ListBox3)
        Me.fqtab2.Controls.Add(Me.WhereData)
        Me.fqtab2.Controls.Add(Me.Whereopts)
        Me.fqtab2.Controls.Add(Me.Where1)
        Me.fqtab2.Controls.Add(Me.Label3)
        Me.fqtab2.Location = New System.Drawing.Point(4, 22)
        Me.fqtab2.Name = "fqtab2"
        Me.fqtab2.Size = New System.Drawing.Size(576, 182)
        Me.fqtab2.TabIndex = 1
        Me.fqtab2.Text = "Advanced"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(456, 56)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(64, 24)
        Me.Button1.TabIndex = 25
        Me.Button1.Text = "C&lear"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(24, 88)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(472, 72)
        Me.TextBox2.TabIndex = 24
        Me.TextBox2.Text = ""
        '
        'rbor
        '
        Me.rbor.Location = New System.Drawing.Point(288, 64)
        Me.rbor.Name = "rbor"
        Me.rbor.Size = New System.Drawing.Size(80, 16)
        Me.rbor.TabIndex = 23
        Me.rbor.Text = "O&r"
        Me.rbor.Visible = False
        '
        'rband
        '
        Me.rband.Location = New System.Drawing.Point(200, 64)
        Me.rband.Name = "rband"
        Me.rband.Size = New System.Drawing.Size(56, 16)
        Me.rband.TabIndex = 22
        Me.rband.Text = "An&d"
        Me.rband.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(456, 24)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(64, 24)
        Me.Button5.TabIndex = 21
        Me.Button5.Text = "&Add"
        '
        'ListBox3
        '
        Me.ListBox3.Location = New System.Drawing.Point(32, 144)
        Me.ListBox3.Name = "ListBox3"
        Me.ListBox3.Size = New System.Drawing.Size(464, 17)
        Me.ListBox3.TabIndex = 20
        '
        'WhereData
        '
        Me.WhereData.Location = New System.Drawing.Point(336, 24)
        Me.WhereData.Name = "WhereData"
        Me.WhereData.Size = New System.Drawing.Size(112, 20)
        Me.WhereData.TabIndex = 19
        Me.WhereData.Text = ""
        '
        'Whereopts
        '
        Me.Whereopts.Location = New System.Drawing.Point(208, 24)
        Me.Whereopts.Name = "Whereopts"
        Me.Whereopts.Size = New System.Drawing.Size(120, 21)
        Me.Whereopts.TabIndex = 18
        '
        'Where1
        '
        Me.Where1.Location = New System.Drawing.Point(56, 24)
        Me.Where1.Name = "Where1"
        Me.Where1.Size = New System.Drawing.Size(144, 21)
        Me.Where1.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "&Where"
        '
        'bnFav
        '
        Me.bnFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnFav.ForeColor = System.Drawing.Color.Blue
        Me.bnFav.Location = New System.Drawing.Point(544, 472)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 133
        Me.bnFav.Text = "F"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListView1.Location = New System.Drawing.Point(48, 40)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(472, 144)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 135
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Domain name"
        Me.ColumnHeader1.Width = 466
        '
        'frmQueryAD
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 506)
        Me.ControlBox = False
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.bnFav)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.AllCount)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.bnHelp)
        Me.Controls.Add(Me.bnCancel)
        Me.Controls.Add(Me.bnOk)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmQueryAD"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Search Active Directory"
        Me.TabControl1.ResumeLayout(False)
        Me.fqtab1.ResumeLayout(False)
        Me.fqtab2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
