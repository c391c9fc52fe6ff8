Partial Class WMIQuery1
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

    Friend WithEvents coType As System.Windows.Forms.ColumnHeader
    Friend WithEvents CosDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents cosType As System.Windows.Forms.ColumnHeader
    Friend WithEvents coDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents domaindetails As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ddbDevices As System.Windows.Forms.ComboBox
    Friend WithEvents AllCount As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bAdd As System.Windows.Forms.Button
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ddbDomains As System.Windows.Forms.ComboBox
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents bRemoveAll As System.Windows.Forms.Button
    Friend WithEvents bAddAll As System.Windows.Forms.Button
    Friend WithEvents bRemove As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents bnSelAll As System.Windows.Forms.Button
    Friend WithEvents bnUnSelAll As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbMain As System.Windows.Forms.TabPage
    Friend WithEvents tbSpecific As System.Windows.Forms.TabPage
    Friend WithEvents Where1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents rband As System.Windows.Forms.RadioButton
    Friend WithEvents rbor As System.Windows.Forms.RadioButton
    Friend WithEvents WhereOpts As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents WhereData As System.Windows.Forms.TextBox
    Friend WithEvents bnFav As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.coType = New System.Windows.Forms.ColumnHeader
        Me.CosDevice = New System.Windows.Forms.ColumnHeader
        Me.cosType = New System.Windows.Forms.ColumnHeader
        Me.coDevice = New System.Windows.Forms.ColumnHeader
        Me.domaindetails = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ddbDevices = New System.Windows.Forms.ComboBox
        Me.AllCount = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.bAdd = New System.Windows.Forms.Button
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.ddbDomains = New System.Windows.Forms.ComboBox
        Me.bnHelp = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.bnOk = New System.Windows.Forms.Button
        Me.bRemoveAll = New System.Windows.Forms.Button
        Me.bAddAll = New System.Windows.Forms.Button
        Me.bRemove = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.bnSelAll = New System.Windows.Forms.Button
        Me.bnUnSelAll = New System.Windows.Forms.Button
        Me.bnFav = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbMain = New System.Windows.Forms.TabPage
        Me.tbSpecific = New System.Windows.Forms.TabPage
        Me.Button3 = New System.Windows.Forms.Button
        Me.rbor = New System.Windows.Forms.RadioButton
        Me.rband = New System.Windows.Forms.RadioButton
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.WhereData = New System.Windows.Forms.TextBox
        Me.WhereOpts = New System.Windows.Forms.ComboBox
        Me.Where1 = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.tbMain.SuspendLayout()
        Me.tbSpecific.SuspendLayout()
        Me.SuspendLayout()
        '
        'coType
        '
        Me.coType.Text = "Type"
        Me.coType.Width = 74
        '
        'CosDevice
        '
        Me.CosDevice.Text = "Device"
        Me.CosDevice.Width = 145
        '
        'cosType
        '
        Me.cosType.Text = "Type"
        Me.cosType.Width = 73
        '
        'coDevice
        '
        Me.coDevice.Text = "Device"
        Me.coDevice.Width = 140
        '
        'domaindetails
        '
        Me.domaindetails.Location = New System.Drawing.Point(440, 8)
        Me.domaindetails.Name = "domaindetails"
        Me.domaindetails.Size = New System.Drawing.Size(72, 24)
        Me.domaindetails.TabIndex = 120
        Me.domaindetails.Text = "&Detailed Search"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.coDevice, Me.coType})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(8, 80)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(232, 120)
        Me.ListView1.TabIndex = 114
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 113
        Me.Label5.Text = "Device Types"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 17)
        Me.Label4.TabIndex = 112
        Me.Label4.Text = "Domains and Workgroups"
        '
        'ddbDevices
        '
        Me.ddbDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDevices.Location = New System.Drawing.Point(184, 32)
        Me.ddbDevices.Name = "ddbDevices"
        Me.ddbDevices.Size = New System.Drawing.Size(232, 21)
        Me.ddbDevices.TabIndex = 111
        '
        'AllCount
        '
        Me.AllCount.Location = New System.Drawing.Point(8, 208)
        Me.AllCount.Name = "AllCount"
        Me.AllCount.Size = New System.Drawing.Size(120, 16)
        Me.AllCount.TabIndex = 117
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(56, 472)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 16)
        Me.ProgressBar1.TabIndex = 116
        Me.ProgressBar1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(360, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 106
        Me.Label2.Text = "Selected Devices"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 105
        Me.Label1.Text = "Available Devices"
        '
        'bAdd
        '
        Me.bAdd.Location = New System.Drawing.Point(256, 80)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(80, 24)
        Me.bAdd.TabIndex = 101
        Me.bAdd.Text = "&Add"
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CosDevice, Me.cosType})
        Me.ListView2.FullRowSelect = True
        Me.ListView2.Location = New System.Drawing.Point(352, 80)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(248, 120)
        Me.ListView2.TabIndex = 115
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'ddbDomains
        '
        Me.ddbDomains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDomains.Location = New System.Drawing.Point(184, 8)
        Me.ddbDomains.Name = "ddbDomains"
        Me.ddbDomains.Size = New System.Drawing.Size(232, 21)
        Me.ddbDomains.TabIndex = 110
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(528, 432)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(64, 24)
        Me.bnHelp.TabIndex = 109
        Me.bnHelp.Text = "&Help"
        '
        'bnCancel
        '
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(448, 432)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 108
        Me.bnCancel.Text = "&Cancel"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(368, 432)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(72, 24)
        Me.bnOk.TabIndex = 107
        Me.bnOk.Text = "&Ok"
        '
        'bRemoveAll
        '
        Me.bRemoveAll.Location = New System.Drawing.Point(256, 176)
        Me.bRemoveAll.Name = "bRemoveAll"
        Me.bRemoveAll.Size = New System.Drawing.Size(80, 24)
        Me.bRemoveAll.TabIndex = 104
        Me.bRemoveAll.Text = "Remo&ve All"
        '
        'bAddAll
        '
        Me.bAddAll.Location = New System.Drawing.Point(256, 144)
        Me.bAddAll.Name = "bAddAll"
        Me.bAddAll.Size = New System.Drawing.Size(80, 24)
        Me.bAddAll.TabIndex = 103
        Me.bAddAll.Text = "A&dd All"
        '
        'bRemove
        '
        Me.bRemove.Location = New System.Drawing.Point(256, 112)
        Me.bRemove.Name = "bRemove"
        Me.bRemove.Size = New System.Drawing.Size(80, 24)
        Me.bRemove.TabIndex = 102
        Me.bRemove.Text = "R&emove"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(176, 16)
        Me.Label3.TabIndex = 123
        Me.Label3.Text = "Available WMI Classes"
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(256, 32)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.ListBox2.Size = New System.Drawing.Size(224, 95)
        Me.ListBox2.TabIndex = 124
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.DropDownWidth = 270
        Me.ComboBox1.Location = New System.Drawing.Point(16, 32)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(232, 21)
        Me.ComboBox1.Sorted = True
        Me.ComboBox1.TabIndex = 125
        '
        'bnSelAll
        '
        Me.bnSelAll.Location = New System.Drawing.Point(488, 24)
        Me.bnSelAll.Name = "bnSelAll"
        Me.bnSelAll.Size = New System.Drawing.Size(80, 24)
        Me.bnSelAll.TabIndex = 126
        Me.bnSelAll.Text = "&Select All"
        '
        'bnUnSelAll
        '
        Me.bnUnSelAll.Location = New System.Drawing.Point(488, 56)
        Me.bnUnSelAll.Name = "bnUnSelAll"
        Me.bnUnSelAll.Size = New System.Drawing.Size(80, 24)
        Me.bnUnSelAll.TabIndex = 127
        Me.bnUnSelAll.Text = "UnSelect All"
        '
        'bnFav
        '
        Me.bnFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnFav.ForeColor = System.Drawing.Color.Blue
        Me.bnFav.Location = New System.Drawing.Point(584, 472)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 132
        Me.bnFav.Text = "F"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tbMain)
        Me.TabControl1.Controls.Add(Me.tbSpecific)
        Me.TabControl1.Location = New System.Drawing.Point(8, 208)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(592, 200)
        Me.TabControl1.TabIndex = 133
        '
        'tbMain
        '
        Me.tbMain.Controls.Add(Me.ListBox2)
        Me.tbMain.Controls.Add(Me.ComboBox1)
        Me.tbMain.Controls.Add(Me.bnSelAll)
        Me.tbMain.Controls.Add(Me.Label3)
        Me.tbMain.Controls.Add(Me.bnUnSelAll)
        Me.tbMain.Location = New System.Drawing.Point(4, 22)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.Size = New System.Drawing.Size(584, 174)
        Me.tbMain.TabIndex = 0
        Me.tbMain.Text = "General"
        '
        'tbSpecific
        '
        Me.tbSpecific.Controls.Add(Me.Button3)
        Me.tbSpecific.Controls.Add(Me.rbor)
        Me.tbSpecific.Controls.Add(Me.rband)
        Me.tbSpecific.Controls.Add(Me.TextBox2)
        Me.tbSpecific.Controls.Add(Me.Button2)
        Me.tbSpecific.Controls.Add(Me.WhereData)
        Me.tbSpecific.Controls.Add(Me.WhereOpts)
        Me.tbSpecific.Controls.Add(Me.Where1)
        Me.tbSpecific.Controls.Add(Me.Label6)
        Me.tbSpecific.Location = New System.Drawing.Point(4, 22)
        Me.tbSpecific.Name = "tbSpecific"
        Me.tbSpecific.Size = New System.Drawing.Size(584, 174)
        Me.tbSpecific.TabIndex = 1
        Me.tbSpecific.Text = "Advanced"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(488, 48)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(64, 24)
        Me.Button3.TabIndex = 140
        Me.Button3.Text = "C&lear"
        '
        'rbor
        '
        Me.rbor.Location = New System.Drawing.Point(280, 56)
        Me.rbor.Name = "rbor"
        Me.rbor.Size = New System.Drawing.Size(48, 16)
        Me.rbor.TabIndex = 139
        Me.rbor.Text = "O&r"
        Me.rbor.Visible = False
        '
        'rband
        '
        Me.rband.Location = New System.Drawing.Point(200, 56)
        Me.rband.Name = "rband"
        Me.rband.Size = New System.Drawing.Size(48, 16)
        Me.rband.TabIndex = 138
        Me.rband.Text = "A&nd"
        Me.rband.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(40, 80)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(480, 64)
        Me.TextBox2.TabIndex = 137
        Me.TextBox2.Text = ""
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(488, 18)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 24)
        Me.Button2.TabIndex = 136
        Me.Button2.Text = "Ad&d"
        '
        'WhereData
        '
        Me.WhereData.Location = New System.Drawing.Point(336, 21)
        Me.WhereData.Name = "WhereData"
        Me.WhereData.Size = New System.Drawing.Size(136, 20)
        Me.WhereData.TabIndex = 135
        Me.WhereData.Text = ""
        '
        'WhereOpts
        '
        Me.WhereOpts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WhereOpts.Location = New System.Drawing.Point(200, 21)
        Me.WhereOpts.Name = "WhereOpts"
        Me.WhereOpts.Size = New System.Drawing.Size(128, 21)
        Me.WhereOpts.TabIndex = 134
        '
        'Where1
        '
        Me.Where1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Where1.Location = New System.Drawing.Point(72, 21)
        Me.Where1.Name = "Where1"
        Me.Where1.Size = New System.Drawing.Size(120, 21)
        Me.Where1.TabIndex = 133
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 132
        Me.Label6.Text = "Where"
        '
        'WMIQuery1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 501)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.bnFav)
        Me.Controls.Add(Me.domaindetails)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ddbDevices)
        Me.Controls.Add(Me.AllCount)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bAdd)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.ddbDomains)
        Me.Controls.Add(Me.bnHelp)
        Me.Controls.Add(Me.bnCancel)
        Me.Controls.Add(Me.bnOk)
        Me.Controls.Add(Me.bRemoveAll)
        Me.Controls.Add(Me.bAddAll)
        Me.Controls.Add(Me.bRemove)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "WMIQuery1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Query WMI"
        Me.TabControl1.ResumeLayout(False)
        Me.tbMain.ResumeLayout(False)
        Me.tbSpecific.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
