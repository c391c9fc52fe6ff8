Partial Class FileQuery2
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
    Friend WithEvents tbreccount As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents coType As System.Windows.Forms.ColumnHeader
    Friend WithEvents bnBrowse As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents coDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents CosDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label6 As System.Windows.Forms.Label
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
    Friend WithEvents cosType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ddbDomains As System.Windows.Forms.ComboBox
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents bRemoveAll As System.Windows.Forms.Button
    Friend WithEvents bAddAll As System.Windows.Forms.Button
    Friend WithEvents bRemove As System.Windows.Forms.Button
    Friend WithEvents rbrecall As System.Windows.Forms.RadioButton
    Friend WithEvents bnFav As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpgeneral As System.Windows.Forms.TabPage
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents rbor As System.Windows.Forms.RadioButton
    Friend WithEvents rband As System.Windows.Forms.RadioButton
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents WhereData As System.Windows.Forms.TextBox
    Friend WithEvents Whereopts As System.Windows.Forms.ComboBox
    Friend WithEvents Where1 As System.Windows.Forms.ComboBox
    Friend WithEvents tbAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents rbreconly As System.Windows.Forms.RadioButton
    Friend WithEvents Button2 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FileQuery2))
        Me.Button1 = New System.Windows.Forms.Button
        Me.tbreccount = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.coType = New System.Windows.Forms.ColumnHeader
        Me.bnBrowse = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.coDevice = New System.Windows.Forms.ColumnHeader
        Me.CosDevice = New System.Windows.Forms.ColumnHeader
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ddbDevices = New System.Windows.Forms.ComboBox
        Me.AllCount = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.bAdd = New System.Windows.Forms.Button
        Me.tbQueryString = New System.Windows.Forms.TextBox
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.cosType = New System.Windows.Forms.ColumnHeader
        Me.ddbDomains = New System.Windows.Forms.ComboBox
        Me.bnHelp = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.bnOk = New System.Windows.Forms.Button
        Me.bRemoveAll = New System.Windows.Forms.Button
        Me.bAddAll = New System.Windows.Forms.Button
        Me.bRemove = New System.Windows.Forms.Button
        Me.rbrecall = New System.Windows.Forms.RadioButton
        Me.rbreconly = New System.Windows.Forms.RadioButton
        Me.bnFav = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpgeneral = New System.Windows.Forms.TabPage
        Me.tbAdvanced = New System.Windows.Forms.TabPage
        Me.Button2 = New System.Windows.Forms.Button
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.rbor = New System.Windows.Forms.RadioButton
        Me.rband = New System.Windows.Forms.RadioButton
        Me.Button5 = New System.Windows.Forms.Button
        Me.WhereData = New System.Windows.Forms.TextBox
        Me.Whereopts = New System.Windows.Forms.ComboBox
        Me.Where1 = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.tpgeneral.SuspendLayout()
        Me.tbAdvanced.SuspendLayout()
        Me.SuspendLayout()

        Me.Button1.Location = New System.Drawing.Point(336, 56)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 24)
        Me.Button1.TabIndex = 126
        Me.Button1.Text = "E&xclusions"

        Me.tbreccount.Location = New System.Drawing.Point(208, 96)
        Me.tbreccount.MaxLength = 4
        Me.tbreccount.Name = "tbreccount"
        Me.tbreccount.Size = New System.Drawing.Size(64, 20)
        Me.tbreccount.TabIndex = 125
        Me.tbreccount.Text = ""

        Me.Label3.Location = New System.Drawing.Point(280, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 124
        Me.Label3.Text = "subdirectories"

        Me.coType.Text = "Type"
        Me.coType.Width = 74

        Me.bnBrowse.Location = New System.Drawing.Point(384, 24)
        Me.bnBrowse.Name = "bnBrowse"
        Me.bnBrowse.Size = New System.Drawing.Size(80, 24)
        Me.bnBrowse.TabIndex = 120
        Me.bnBrowse.Text = "&Browse"

        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.coDevice, Me.coType})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(8, 96)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(200, 184)
        Me.ListView1.TabIndex = 112
        Me.ListView1.View = System.Windows.Forms.View.Details

        Me.coDevice.Text = "Device"
        Me.coDevice.Width = 121

        Me.CosDevice.Text = "Device"
        Me.CosDevice.Width = 138

        Me.Label6.Location = New System.Drawing.Point(56, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(248, 16)
        Me.Label6.TabIndex = 116
        Me.Label6.Text = "Enter The Share Path Name (i.e... \\DEVICE\C$)"

        Me.Label5.Location = New System.Drawing.Point(16, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 111
        Me.Label5.Text = "Device Types"

        Me.Label4.Location = New System.Drawing.Point(16, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 17)
        Me.Label4.TabIndex = 110
        Me.Label4.Text = "Domains and Workgroups"

        Me.ddbDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDevices.Location = New System.Drawing.Point(184, 48)
        Me.ddbDevices.Name = "ddbDevices"
        Me.ddbDevices.Size = New System.Drawing.Size(232, 21)
        Me.ddbDevices.TabIndex = 109

        Me.AllCount.Location = New System.Drawing.Point(8, 288)
        Me.AllCount.Name = "AllCount"
        Me.AllCount.Size = New System.Drawing.Size(120, 16)
        Me.AllCount.TabIndex = 115

        Me.ProgressBar1.Location = New System.Drawing.Point(32, 504)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 16)
        Me.ProgressBar1.TabIndex = 114
        Me.ProgressBar1.Visible = False

        Me.Label2.Location = New System.Drawing.Point(320, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 104
        Me.Label2.Text = "Selected Devices"

        Me.Label1.Location = New System.Drawing.Point(8, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 103
        Me.Label1.Text = "Available Devices"

        Me.bAdd.Location = New System.Drawing.Point(224, 120)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(80, 24)
        Me.bAdd.TabIndex = 99
        Me.bAdd.Text = "&Add"

        Me.tbQueryString.Location = New System.Drawing.Point(48, 24)
        Me.tbQueryString.Name = "tbQueryString"
        Me.tbQueryString.Size = New System.Drawing.Size(328, 20)
        Me.tbQueryString.TabIndex = 117
        Me.tbQueryString.Text = ""

        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CosDevice, Me.cosType})
        Me.ListView2.FullRowSelect = True
        Me.ListView2.Location = New System.Drawing.Point(320, 96)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(216, 184)
        Me.ListView2.TabIndex = 113
        Me.ListView2.View = System.Windows.Forms.View.Details

        Me.cosType.Text = "Type"
        Me.cosType.Width = 73

        Me.ddbDomains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDomains.Location = New System.Drawing.Point(184, 24)
        Me.ddbDomains.Name = "ddbDomains"
        Me.ddbDomains.Size = New System.Drawing.Size(232, 21)
        Me.ddbDomains.TabIndex = 108

        Me.bnHelp.Location = New System.Drawing.Point(448, 528)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(64, 24)
        Me.bnHelp.TabIndex = 107
        Me.bnHelp.Text = "&Help"

        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(360, 528)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 106
        Me.bnCancel.Text = "&Cancel"

        Me.bnOk.Location = New System.Drawing.Point(272, 528)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(72, 24)
        Me.bnOk.TabIndex = 105
        Me.bnOk.Text = "&Ok"

        Me.bRemoveAll.Location = New System.Drawing.Point(224, 216)
        Me.bRemoveAll.Name = "bRemoveAll"
        Me.bRemoveAll.Size = New System.Drawing.Size(80, 24)
        Me.bRemoveAll.TabIndex = 102
        Me.bRemoveAll.Text = "Remo&ve All"

        Me.bAddAll.Location = New System.Drawing.Point(224, 184)
        Me.bAddAll.Name = "bAddAll"
        Me.bAddAll.Size = New System.Drawing.Size(80, 24)
        Me.bAddAll.TabIndex = 101
        Me.bAddAll.Text = "A&dd All"

        Me.bRemove.Location = New System.Drawing.Point(224, 152)
        Me.bRemove.Name = "bRemove"
        Me.bRemove.Size = New System.Drawing.Size(80, 24)
        Me.bRemove.TabIndex = 100
        Me.bRemove.Text = "R&emove"

        Me.rbrecall.Location = New System.Drawing.Point(80, 72)
        Me.rbrecall.Name = "rbrecall"
        Me.rbrecall.Size = New System.Drawing.Size(176, 16)
        Me.rbrecall.TabIndex = 127
        Me.rbrecall.Text = "Recurse All Directories"

        Me.rbreconly.Location = New System.Drawing.Point(80, 96)
        Me.rbreconly.Name = "rbreconly"
        Me.rbreconly.Size = New System.Drawing.Size(104, 16)
        Me.rbreconly.TabIndex = 128
        Me.rbreconly.Text = "Recurse &Only "

        Me.bnFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnFav.ForeColor = System.Drawing.Color.Blue
        Me.bnFav.Location = New System.Drawing.Point(520, 528)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 133
        Me.bnFav.Text = "F"

        Me.TabControl1.Controls.Add(Me.tpgeneral)
        Me.TabControl1.Controls.Add(Me.tbAdvanced)
        Me.TabControl1.Location = New System.Drawing.Point(16, 312)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(520, 184)
        Me.TabControl1.TabIndex = 134

        Me.tpgeneral.Controls.Add(Me.rbrecall)
        Me.tpgeneral.Controls.Add(Me.Label3)
        Me.tpgeneral.Controls.Add(Me.rbreconly)
        Me.tpgeneral.Controls.Add(Me.tbreccount)
        Me.tpgeneral.Controls.Add(Me.Button1)
        Me.tpgeneral.Controls.Add(Me.bnBrowse)
        Me.tpgeneral.Controls.Add(Me.Label6)
        Me.tpgeneral.Controls.Add(Me.tbQueryString)
        Me.tpgeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpgeneral.Name = "tpgeneral"
        Me.tpgeneral.Size = New System.Drawing.Size(512, 158)
        Me.tpgeneral.TabIndex = 0
        Me.tpgeneral.Text = "General"

        Me.tbAdvanced.Controls.Add(Me.Button2)
        Me.tbAdvanced.Controls.Add(Me.TextBox2)
        Me.tbAdvanced.Controls.Add(Me.rbor)
        Me.tbAdvanced.Controls.Add(Me.rband)
        Me.tbAdvanced.Controls.Add(Me.Button5)
        Me.tbAdvanced.Controls.Add(Me.WhereData)
        Me.tbAdvanced.Controls.Add(Me.Whereopts)
        Me.tbAdvanced.Controls.Add(Me.Where1)
        Me.tbAdvanced.Controls.Add(Me.Label7)
        Me.tbAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.tbAdvanced.Name = "tbAdvanced"
        Me.tbAdvanced.Size = New System.Drawing.Size(512, 158)
        Me.tbAdvanced.TabIndex = 1
        Me.tbAdvanced.Text = "Advanced"

        Me.Button2.Location = New System.Drawing.Point(448, 39)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 24)
        Me.Button2.TabIndex = 43
        Me.Button2.Text = "C&lear"

        Me.TextBox2.Location = New System.Drawing.Point(16, 71)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(472, 72)
        Me.TextBox2.TabIndex = 42
        Me.TextBox2.Text = ""

        Me.rbor.Location = New System.Drawing.Point(280, 47)
        Me.rbor.Name = "rbor"
        Me.rbor.Size = New System.Drawing.Size(80, 16)
        Me.rbor.TabIndex = 41
        Me.rbor.Text = "O&r"
        Me.rbor.Visible = False

        Me.rband.Location = New System.Drawing.Point(192, 47)
        Me.rband.Name = "rband"
        Me.rband.Size = New System.Drawing.Size(56, 16)
        Me.rband.TabIndex = 40
        Me.rband.Text = "An&d"
        Me.rband.Visible = False

        Me.Button5.Location = New System.Drawing.Point(448, 7)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(64, 24)
        Me.Button5.TabIndex = 39
        Me.Button5.Text = "&Add"

        Me.WhereData.Location = New System.Drawing.Point(328, 7)
        Me.WhereData.Name = "WhereData"
        Me.WhereData.Size = New System.Drawing.Size(112, 20)
        Me.WhereData.TabIndex = 38
        Me.WhereData.Text = ""

        Me.Whereopts.Location = New System.Drawing.Point(200, 7)
        Me.Whereopts.Name = "Whereopts"
        Me.Whereopts.Size = New System.Drawing.Size(120, 21)
        Me.Whereopts.TabIndex = 37

        Me.Where1.Location = New System.Drawing.Point(48, 7)
        Me.Where1.Name = "Where1"
        Me.Where1.Size = New System.Drawing.Size(144, 21)
        Me.Where1.TabIndex = 36

        Me.Label7.Location = New System.Drawing.Point(8, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "&Where"

        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(552, 565)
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
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FileQuery2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Properties"
        Me.TabControl1.ResumeLayout(False)
        Me.tpgeneral.ResumeLayout(False)
        Me.tbAdvanced.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
