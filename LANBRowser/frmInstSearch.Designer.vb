Partial Public Class frmInstSearch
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ddbDomains As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ddbDevices As System.Windows.Forms.ComboBox
    Friend WithEvents bAdd As System.Windows.Forms.Button
    Friend WithEvents bRemove As System.Windows.Forms.Button
    Friend WithEvents bAddAll As System.Windows.Forms.Button
    Friend WithEvents bRemoveAll As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents coDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents coType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents CosDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents cosType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents AllCount As System.Windows.Forms.Label
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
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
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tbQueryString As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bAdd = New System.Windows.Forms.Button
        Me.bRemove = New System.Windows.Forms.Button
        Me.bAddAll = New System.Windows.Forms.Button
        Me.bRemoveAll = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.bnOk = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.bnHelp = New System.Windows.Forms.Button
        Me.ddbDomains = New System.Windows.Forms.ComboBox
        Me.ddbDevices = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.coDevice = New System.Windows.Forms.ColumnHeader
        Me.coType = New System.Windows.Forms.ColumnHeader
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.CosDevice = New System.Windows.Forms.ColumnHeader
        Me.cosType = New System.Windows.Forms.ColumnHeader
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.AllCount = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.tbQueryString = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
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
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.fqtab2.SuspendLayout()
        Me.SuspendLayout()
        '
        'bAdd
        '
        Me.bAdd.Location = New System.Drawing.Point(232, 112)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(80, 24)
        Me.bAdd.TabIndex = 2
        Me.bAdd.Text = "&Add"
        '
        'bRemove
        '
        Me.bRemove.Location = New System.Drawing.Point(232, 144)
        Me.bRemove.Name = "bRemove"
        Me.bRemove.Size = New System.Drawing.Size(80, 24)
        Me.bRemove.TabIndex = 3
        Me.bRemove.Text = "R&emove"
        '
        'bAddAll
        '
        Me.bAddAll.Location = New System.Drawing.Point(232, 176)
        Me.bAddAll.Name = "bAddAll"
        Me.bAddAll.Size = New System.Drawing.Size(80, 24)
        Me.bAddAll.TabIndex = 4
        Me.bAddAll.Text = "A&dd All"
        '
        'bRemoveAll
        '
        Me.bRemoveAll.Location = New System.Drawing.Point(232, 208)
        Me.bRemoveAll.Name = "bRemoveAll"
        Me.bRemoveAll.Size = New System.Drawing.Size(80, 24)
        Me.bRemoveAll.TabIndex = 5
        Me.bRemoveAll.Text = "Remo&ve All"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Available Devices"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(328, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Selected Devices"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(304, 512)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(72, 24)
        Me.bnOk.TabIndex = 16
        Me.bnOk.Text = "&Ok"
        '
        'bnCancel
        '
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(384, 512)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 17
        Me.bnCancel.Text = "&Cancel"
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(464, 512)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(64, 24)
        Me.bnHelp.TabIndex = 18
        Me.bnHelp.Text = "&Help"
        '
        'ddbDomains
        '
        Me.ddbDomains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDomains.Location = New System.Drawing.Point(192, 8)
        Me.ddbDomains.Name = "ddbDomains"
        Me.ddbDomains.Size = New System.Drawing.Size(232, 21)
        Me.ddbDomains.TabIndex = 20
        '
        'ddbDevices
        '
        Me.ddbDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDevices.Location = New System.Drawing.Point(192, 32)
        Me.ddbDevices.Name = "ddbDevices"
        Me.ddbDevices.Size = New System.Drawing.Size(232, 21)
        Me.ddbDevices.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 16)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Domains and Workgroups"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Device Types"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.coDevice, Me.coType})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(16, 80)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(200, 184)
        Me.ListView1.TabIndex = 24
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'coDevice
        '
        Me.coDevice.Text = "Device"
        Me.coDevice.Width = 121
        '
        'coType
        '
        Me.coType.Text = "Type"
        Me.coType.Width = 74
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CosDevice, Me.cosType})
        Me.ListView2.FullRowSelect = True
        Me.ListView2.Location = New System.Drawing.Point(328, 80)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(216, 184)
        Me.ListView2.TabIndex = 25
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'CosDevice
        '
        Me.CosDevice.Text = "Device"
        Me.CosDevice.Width = 138
        '
        'cosType
        '
        Me.cosType.Text = "Type"
        Me.cosType.Width = 73
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(32, 544)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 16)
        Me.ProgressBar1.TabIndex = 26
        Me.ProgressBar1.Visible = False
        '
        'AllCount
        '
        Me.AllCount.Location = New System.Drawing.Point(16, 272)
        Me.AllCount.Name = "AllCount"
        Me.AllCount.Size = New System.Drawing.Size(120, 16)
        Me.AllCount.TabIndex = 27
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.fqtab2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 296)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(544, 208)
        Me.TabControl1.TabIndex = 34
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.tbQueryString)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(536, 182)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "Required Parameters"
        '
        'tbQueryString
        '
        Me.tbQueryString.Location = New System.Drawing.Point(80, 72)
        Me.tbQueryString.Name = "tbQueryString"
        Me.tbQueryString.Size = New System.Drawing.Size(376, 20)
        Me.tbQueryString.TabIndex = 63
        Me.tbQueryString.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(136, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(320, 16)
        Me.Label6.TabIndex = 62
        Me.Label6.Text = "Enter Part of or All of the program name to search for"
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
        Me.fqtab2.Size = New System.Drawing.Size(536, 182)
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
        Me.bnFav.Location = New System.Drawing.Point(536, 536)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 133
        Me.bnFav.Text = "F"
        '
        'frmInstSearch
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(570, 570)
        Me.ControlBox = False
        Me.Controls.Add(Me.bnFav)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.AllCount)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ddbDevices)
        Me.Controls.Add(Me.ddbDomains)
        Me.Controls.Add(Me.bnHelp)
        Me.Controls.Add(Me.bnCancel)
        Me.Controls.Add(Me.bnOk)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bRemoveAll)
        Me.Controls.Add(Me.bAddAll)
        Me.Controls.Add(Me.bRemove)
        Me.Controls.Add(Me.bAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmInstSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Devices and Domains"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.fqtab2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
