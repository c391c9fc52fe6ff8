Partial Class FileQuery1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FileQuery1))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.coDevice = New System.Windows.Forms.ColumnHeader()
        Me.coType = New System.Windows.Forms.ColumnHeader()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ddbDevices = New System.Windows.Forms.ComboBox()
        Me.AllCount = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bAdd = New System.Windows.Forms.Button()
        Me.tbQueryString = New System.Windows.Forms.TextBox()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.CosDevice = New System.Windows.Forms.ColumnHeader()
        Me.cosType = New System.Windows.Forms.ColumnHeader()
        Me.ddbDomains = New System.Windows.Forms.ComboBox()
        Me.bnHelp = New System.Windows.Forms.Button()
        Me.bnCancel = New System.Windows.Forms.Button()
        Me.bnOk = New System.Windows.Forms.Button()
        Me.bRemoveAll = New System.Windows.Forms.Button()
        Me.bAddAll = New System.Windows.Forms.Button()
        Me.bRemove = New System.Windows.Forms.Button()
        Me.bnBrowse = New System.Windows.Forms.Button()
        Me.cbFileSec = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbreccount = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.rbrecall = New System.Windows.Forms.RadioButton()
        Me.rbreconly = New System.Windows.Forms.RadioButton()
        Me.bnFav = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpgeneral = New System.Windows.Forms.TabPage()
        Me.tpAdvanced = New System.Windows.Forms.TabPage()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.rbor = New System.Windows.Forms.RadioButton()
        Me.rband = New System.Windows.Forms.RadioButton()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.WhereData = New System.Windows.Forms.TextBox()
        Me.Whereopts = New System.Windows.Forms.ComboBox()
        Me.Where1 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout
        Me.tpgeneral.SuspendLayout
        Me.tpAdvanced.SuspendLayout
        Me.SuspendLayout
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(152, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(248, 16)
        Me.Label6.TabIndex = 88
        Me.Label6.Text = "Enter The Share Path Name (i.e... C$)"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.coDevice, Me.coType})
        Me.ListView1.FullRowSelect = true
        Me.ListView1.Location = New System.Drawing.Point(24, 80)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(200, 184)
        Me.ListView1.TabIndex = 84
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
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(56, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 83
        Me.Label5.Text = "Device Types"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(56, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 17)
        Me.Label4.TabIndex = 82
        Me.Label4.Text = "Domains and Workgroups"
        '
        'ddbDevices
        '
        Me.ddbDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDevices.Location = New System.Drawing.Point(224, 32)
        Me.ddbDevices.Name = "ddbDevices"
        Me.ddbDevices.Size = New System.Drawing.Size(232, 21)
        Me.ddbDevices.TabIndex = 81
        '
        'AllCount
        '
        Me.AllCount.Location = New System.Drawing.Point(40, 288)
        Me.AllCount.Name = "AllCount"
        Me.AllCount.Size = New System.Drawing.Size(120, 16)
        Me.AllCount.TabIndex = 87
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(48, 480)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 16)
        Me.ProgressBar1.TabIndex = 86
        Me.ProgressBar1.Visible = false
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(376, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 67
        Me.Label2.Text = "Selected Devices"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 66
        Me.Label1.Text = "Available Devices"
        '
        'bAdd
        '
        Me.bAdd.Location = New System.Drawing.Point(264, 80)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(80, 24)
        Me.bAdd.TabIndex = 62
        Me.bAdd.Text = "&Add"
        '
        'tbQueryString
        '
        Me.tbQueryString.Location = New System.Drawing.Point(64, 32)
        Me.tbQueryString.Name = "tbQueryString"
        Me.tbQueryString.Size = New System.Drawing.Size(328, 20)
        Me.tbQueryString.TabIndex = 89
        Me.tbQueryString.Text = ""
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CosDevice, Me.cosType})
        Me.ListView2.FullRowSelect = true
        Me.ListView2.Location = New System.Drawing.Point(376, 80)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(232, 184)
        Me.ListView2.TabIndex = 85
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
        'ddbDomains
        '
        Me.ddbDomains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDomains.Location = New System.Drawing.Point(224, 8)
        Me.ddbDomains.Name = "ddbDomains"
        Me.ddbDomains.Size = New System.Drawing.Size(232, 21)
        Me.ddbDomains.TabIndex = 80
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(504, 512)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(64, 24)
        Me.bnHelp.TabIndex = 78
        Me.bnHelp.Text = "&Help"
        '
        'bnCancel
        '
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(424, 512)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 77
        Me.bnCancel.Text = "&Cancel"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(344, 512)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(72, 24)
        Me.bnOk.TabIndex = 76
        Me.bnOk.Text = "&Ok"
        '
        'bRemoveAll
        '
        Me.bRemoveAll.Location = New System.Drawing.Point(264, 176)
        Me.bRemoveAll.Name = "bRemoveAll"
        Me.bRemoveAll.Size = New System.Drawing.Size(80, 24)
        Me.bRemoveAll.TabIndex = 65
        Me.bRemoveAll.Text = "Remo&ve All"
        '
        'bAddAll
        '
        Me.bAddAll.Location = New System.Drawing.Point(264, 144)
        Me.bAddAll.Name = "bAddAll"
        Me.bAddAll.Size = New System.Drawing.Size(80, 24)
        Me.bAddAll.TabIndex = 64
        Me.bAddAll.Text = "A&dd All"
        '
        'bRemove
        '
        Me.bRemove.Location = New System.Drawing.Point(264, 112)
        Me.bRemove.Name = "bRemove"
        Me.bRemove.Size = New System.Drawing.Size(80, 24)
        Me.bRemove.TabIndex = 63
        Me.bRemove.Text = "R&emove"
        '
        'bnBrowse
        '
        Me.bnBrowse.Location = New System.Drawing.Point(416, 32)
        Me.bnBrowse.Name = "bnBrowse"
        Me.bnBrowse.Size = New System.Drawing.Size(80, 24)
        Me.bnBrowse.TabIndex = 92
        Me.bnBrowse.Text = "&Browse"
        '
        'cbFileSec
        '
        Me.cbFileSec.Location = New System.Drawing.Point(72, 64)
        Me.cbFileSec.Name = "cbFileSec"
        Me.cbFileSec.Size = New System.Drawing.Size(184, 16)
        Me.cbFileSec.TabIndex = 93
        Me.cbFileSec.Text = "Include &File Security"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(240, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 96
        Me.Label3.Text = "subdirectories"
        '
        'tbreccount
        '
        Me.tbreccount.Location = New System.Drawing.Point(168, 112)
        Me.tbreccount.MaxLength = 4
        Me.tbreccount.Name = "tbreccount"
        Me.tbreccount.Size = New System.Drawing.Size(64, 20)
        Me.tbreccount.TabIndex = 97
        Me.tbreccount.Text = ""
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(368, 80)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 24)
        Me.Button1.TabIndex = 98
        Me.Button1.Text = "E&xclusions"
        '
        'rbrecall
        '
        Me.rbrecall.Location = New System.Drawing.Point(72, 88)
        Me.rbrecall.Name = "rbrecall"
        Me.rbrecall.Size = New System.Drawing.Size(208, 16)
        Me.rbrecall.TabIndex = 99
        Me.rbrecall.Text = "&Recurse all subdirectories"
        '
        'rbreconly
        '
        Me.rbreconly.Location = New System.Drawing.Point(72, 112)
        Me.rbreconly.Name = "rbreconly"
        Me.rbreconly.Size = New System.Drawing.Size(96, 16)
        Me.rbreconly.TabIndex = 100
        Me.rbreconly.Text = "&Recurse Only"
        '
        'bnFav
        '
        Me.bnFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnFav.ForeColor = System.Drawing.Color.Blue
        Me.bnFav.Location = New System.Drawing.Point(592, 520)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 133
        Me.bnFav.Text = "F"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpgeneral)
        Me.TabControl1.Controls.Add(Me.tpAdvanced)
        Me.TabControl1.Location = New System.Drawing.Point(16, 288)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(592, 184)
        Me.TabControl1.TabIndex = 134
        '
        'tpgeneral
        '
        Me.tpgeneral.Controls.Add(Me.Button1)
        Me.tpgeneral.Controls.Add(Me.rbrecall)
        Me.tpgeneral.Controls.Add(Me.rbreconly)
        Me.tpgeneral.Controls.Add(Me.Label6)
        Me.tpgeneral.Controls.Add(Me.tbQueryString)
        Me.tpgeneral.Controls.Add(Me.bnBrowse)
        Me.tpgeneral.Controls.Add(Me.cbFileSec)
        Me.tpgeneral.Controls.Add(Me.Label3)
        Me.tpgeneral.Controls.Add(Me.tbreccount)
        Me.tpgeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpgeneral.Name = "tpgeneral"
        Me.tpgeneral.Size = New System.Drawing.Size(584, 158)
        Me.tpgeneral.TabIndex = 0
        Me.tpgeneral.Text = "General"
        '
        'tpAdvanced
        '
        Me.tpAdvanced.Controls.Add(Me.Button2)
        Me.tpAdvanced.Controls.Add(Me.TextBox2)
        Me.tpAdvanced.Controls.Add(Me.rbor)
        Me.tpAdvanced.Controls.Add(Me.rband)
        Me.tpAdvanced.Controls.Add(Me.Button5)
        Me.tpAdvanced.Controls.Add(Me.WhereData)
        Me.tpAdvanced.Controls.Add(Me.Whereopts)
        Me.tpAdvanced.Controls.Add(Me.Where1)
        Me.tpAdvanced.Controls.Add(Me.Label7)
        Me.tpAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.tpAdvanced.Name = "tpAdvanced"
        Me.tpAdvanced.Size = New System.Drawing.Size(584, 158)
        Me.tpAdvanced.TabIndex = 1
        Me.tpAdvanced.Text = "Advanced"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(460, 43)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 24)
        Me.Button2.TabIndex = 34
        Me.Button2.Text = "C&lear"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(28, 75)
        Me.TextBox2.Multiline = true
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(472, 72)
        Me.TextBox2.TabIndex = 33
        Me.TextBox2.Text = ""
        '
        'rbor
        '
        Me.rbor.Location = New System.Drawing.Point(292, 51)
        Me.rbor.Name = "rbor"
        Me.rbor.Size = New System.Drawing.Size(80, 16)
        Me.rbor.TabIndex = 32
        Me.rbor.Text = "O&r"
        Me.rbor.Visible = false
        '
        'rband
        '
        Me.rband.Location = New System.Drawing.Point(204, 51)
        Me.rband.Name = "rband"
        Me.rband.Size = New System.Drawing.Size(56, 16)
        Me.rband.TabIndex = 31
        Me.rband.Text = "An&d"
        Me.rband.Visible = false
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(460, 11)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(64, 24)
        Me.Button5.TabIndex = 30
        Me.Button5.Text = "&Add"
        '
        'WhereData
        '
        Me.WhereData.Location = New System.Drawing.Point(340, 11)
        Me.WhereData.Name = "WhereData"
        Me.WhereData.Size = New System.Drawing.Size(112, 20)
        Me.WhereData.TabIndex = 29
        Me.WhereData.Text = ""
        '
        'Whereopts
        '
        Me.Whereopts.Location = New System.Drawing.Point(212, 11)
        Me.Whereopts.Name = "Whereopts"
        Me.Whereopts.Size = New System.Drawing.Size(120, 21)
        Me.Whereopts.TabIndex = 28
        '
        'Where1
        '
        Me.Where1.Location = New System.Drawing.Point(60, 11)
        Me.Where1.Name = "Where1"
        Me.Where1.Size = New System.Drawing.Size(144, 21)
        Me.Where1.TabIndex = 27
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "&Where"
        '
        'FileQuery1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 565)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.bnFav)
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
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MaximizeBox = false
        Me.Name = "FileQuery1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "-"
        Me.TabControl1.ResumeLayout(false)
        Me.tpgeneral.ResumeLayout(false)
        Me.tpAdvanced.ResumeLayout(false)
        Me.ResumeLayout(false)

    End Sub

#End Region

    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents coDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents coType As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ddbDevices As System.Windows.Forms.ComboBox
    Friend WithEvents AllCount As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bAdd As System.Windows.Forms.Button
    Friend WithEvents tbQueryString As System.Windows.Forms.TextBox
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents CosDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents cosType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ddbDomains As System.Windows.Forms.ComboBox
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents bRemoveAll As System.Windows.Forms.Button
    Friend WithEvents bAddAll As System.Windows.Forms.Button
    Friend WithEvents bRemove As System.Windows.Forms.Button
    Friend WithEvents bnBrowse As System.Windows.Forms.Button
    Friend WithEvents cbFileSec As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbreccount As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents rbrecall As System.Windows.Forms.RadioButton
    Friend WithEvents rbreconly As System.Windows.Forms.RadioButton
    Friend WithEvents bnFav As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpgeneral As System.Windows.Forms.TabPage
    Friend WithEvents tpAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents rbor As System.Windows.Forms.RadioButton
    Friend WithEvents rband As System.Windows.Forms.RadioButton
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents WhereData As System.Windows.Forms.TextBox
    Friend WithEvents Whereopts As System.Windows.Forms.ComboBox
    Friend WithEvents Where1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
