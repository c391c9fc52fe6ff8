Partial Class FileQuery3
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
    Friend WithEvents CosDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents bnBrowse As System.Windows.Forms.Button
    Friend WithEvents cosType As System.Windows.Forms.ColumnHeader
    Friend WithEvents coDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents coType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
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
    Friend WithEvents ddbDomains As System.Windows.Forms.ComboBox
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents bRemoveAll As System.Windows.Forms.Button
    Friend WithEvents bAddAll As System.Windows.Forms.Button
    Friend WithEvents bRemove As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents slf As System.Windows.Forms.ListBox
    Friend WithEvents sfAdd As System.Windows.Forms.Button
    Friend WithEvents sfDel As System.Windows.Forms.Button
    Friend WithEvents rbrecall As System.Windows.Forms.RadioButton
    Friend WithEvents rbreconly As System.Windows.Forms.RadioButton
    Friend WithEvents bnFav As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tpAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents cbStopAtFirst As System.Windows.Forms.CheckBox
    Friend WithEvents cbSensitive As System.Windows.Forms.CheckBox
    Friend WithEvents tbSearchfor As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FileQuery3))
        Me.Button1 = New System.Windows.Forms.Button
        Me.tbreccount = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CosDevice = New System.Windows.Forms.ColumnHeader
        Me.bnBrowse = New System.Windows.Forms.Button
        Me.cosType = New System.Windows.Forms.ColumnHeader
        Me.coDevice = New System.Windows.Forms.ColumnHeader
        Me.coType = New System.Windows.Forms.ColumnHeader
        Me.ListView1 = New System.Windows.Forms.ListView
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
        Me.ddbDomains = New System.Windows.Forms.ComboBox
        Me.bnHelp = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.bnOk = New System.Windows.Forms.Button
        Me.bRemoveAll = New System.Windows.Forms.Button
        Me.bAddAll = New System.Windows.Forms.Button
        Me.bRemove = New System.Windows.Forms.Button
        Me.slf = New System.Windows.Forms.ListBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.sfAdd = New System.Windows.Forms.Button
        Me.sfDel = New System.Windows.Forms.Button
        Me.rbrecall = New System.Windows.Forms.RadioButton
        Me.rbreconly = New System.Windows.Forms.RadioButton
        Me.bnFav = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpGeneral = New System.Windows.Forms.TabPage
        Me.tbSearchfor = New System.Windows.Forms.TextBox
        Me.tpAdvanced = New System.Windows.Forms.TabPage
        Me.cbSensitive = New System.Windows.Forms.CheckBox
        Me.cbStopAtFirst = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.tpAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(424, 56)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 154
        Me.Button1.Text = "E&xclusions"
        '
        'tbreccount
        '
        Me.tbreccount.Location = New System.Drawing.Point(176, 80)
        Me.tbreccount.MaxLength = 4
        Me.tbreccount.Name = "tbreccount"
        Me.tbreccount.Size = New System.Drawing.Size(64, 20)
        Me.tbreccount.TabIndex = 153
        Me.tbreccount.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(248, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 152
        Me.Label3.Text = "subdirectories"
        '
        'CosDevice
        '
        Me.CosDevice.Text = "Device"
        Me.CosDevice.Width = 138
        '
        'bnBrowse
        '
        Me.bnBrowse.Location = New System.Drawing.Point(424, 24)
        Me.bnBrowse.Name = "bnBrowse"
        Me.bnBrowse.Size = New System.Drawing.Size(80, 24)
        Me.bnBrowse.TabIndex = 148
        Me.bnBrowse.Text = "&Browse"
        '
        'cosType
        '
        Me.cosType.Text = "Type"
        Me.cosType.Width = 73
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
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.coDevice, Me.coType})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(16, 88)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(200, 160)
        Me.ListView1.TabIndex = 140
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(120, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(312, 16)
        Me.Label6.TabIndex = 144
        Me.Label6.Text = "Enter The relative Share Path Name (i.e... C$\*.*)"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 139
        Me.Label5.Text = "Device Types"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 17)
        Me.Label4.TabIndex = 138
        Me.Label4.Text = "Domains and Workgroups"
        '
        'ddbDevices
        '
        Me.ddbDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDevices.Location = New System.Drawing.Point(192, 40)
        Me.ddbDevices.Name = "ddbDevices"
        Me.ddbDevices.Size = New System.Drawing.Size(232, 21)
        Me.ddbDevices.TabIndex = 137
        '
        'AllCount
        '
        Me.AllCount.Location = New System.Drawing.Point(16, 256)
        Me.AllCount.Name = "AllCount"
        Me.AllCount.Size = New System.Drawing.Size(120, 16)
        Me.AllCount.TabIndex = 143
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(16, 536)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 16)
        Me.ProgressBar1.TabIndex = 142
        Me.ProgressBar1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(328, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 132
        Me.Label2.Text = "Selected Devices"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 131
        Me.Label1.Text = "Available Devices"
        '
        'bAdd
        '
        Me.bAdd.Location = New System.Drawing.Point(232, 112)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(80, 24)
        Me.bAdd.TabIndex = 127
        Me.bAdd.Text = "&Add"
        '
        'tbQueryString
        '
        Me.tbQueryString.Location = New System.Drawing.Point(56, 24)
        Me.tbQueryString.Name = "tbQueryString"
        Me.tbQueryString.Size = New System.Drawing.Size(352, 20)
        Me.tbQueryString.TabIndex = 145
        Me.tbQueryString.Text = ""
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CosDevice, Me.cosType})
        Me.ListView2.FullRowSelect = True
        Me.ListView2.Location = New System.Drawing.Point(328, 88)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(216, 160)
        Me.ListView2.TabIndex = 141
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'ddbDomains
        '
        Me.ddbDomains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDomains.Location = New System.Drawing.Point(192, 16)
        Me.ddbDomains.Name = "ddbDomains"
        Me.ddbDomains.Size = New System.Drawing.Size(232, 21)
        Me.ddbDomains.TabIndex = 136
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(432, 512)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(72, 24)
        Me.bnHelp.TabIndex = 135
        Me.bnHelp.Text = "&Help"
        '
        'bnCancel
        '
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(352, 512)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 134
        Me.bnCancel.Text = "&Cancel"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(272, 512)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(72, 24)
        Me.bnOk.TabIndex = 133
        Me.bnOk.Text = "&Ok"
        '
        'bRemoveAll
        '
        Me.bRemoveAll.Location = New System.Drawing.Point(232, 208)
        Me.bRemoveAll.Name = "bRemoveAll"
        Me.bRemoveAll.Size = New System.Drawing.Size(80, 24)
        Me.bRemoveAll.TabIndex = 130
        Me.bRemoveAll.Text = "Remo&ve All"
        '
        'bAddAll
        '
        Me.bAddAll.Location = New System.Drawing.Point(232, 176)
        Me.bAddAll.Name = "bAddAll"
        Me.bAddAll.Size = New System.Drawing.Size(80, 24)
        Me.bAddAll.TabIndex = 129
        Me.bAddAll.Text = "A&dd All"
        '
        'bRemove
        '
        Me.bRemove.Location = New System.Drawing.Point(232, 144)
        Me.bRemove.Name = "bRemove"
        Me.bRemove.Size = New System.Drawing.Size(80, 24)
        Me.bRemove.TabIndex = 128
        Me.bRemove.Text = "R&emove"
        '
        'slf
        '
        Me.slf.Location = New System.Drawing.Point(88, 144)
        Me.slf.Name = "slf"
        Me.slf.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.slf.Size = New System.Drawing.Size(296, 43)
        Me.slf.TabIndex = 155
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 156
        Me.Label7.Text = "Search For"
        '
        'sfAdd
        '
        Me.sfAdd.Enabled = False
        Me.sfAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sfAdd.Location = New System.Drawing.Point(424, 112)
        Me.sfAdd.Name = "sfAdd"
        Me.sfAdd.Size = New System.Drawing.Size(80, 24)
        Me.sfAdd.TabIndex = 158
        Me.sfAdd.Text = "&Add"
        '
        'sfDel
        '
        Me.sfDel.Location = New System.Drawing.Point(424, 144)
        Me.sfDel.Name = "sfDel"
        Me.sfDel.Size = New System.Drawing.Size(80, 24)
        Me.sfDel.TabIndex = 159
        Me.sfDel.Text = "Clea&r"
        '
        'rbrecall
        '
        Me.rbrecall.Location = New System.Drawing.Point(56, 56)
        Me.rbrecall.Name = "rbrecall"
        Me.rbrecall.Size = New System.Drawing.Size(160, 16)
        Me.rbrecall.TabIndex = 160
        Me.rbrecall.Text = "Recurse All Directories"
        '
        'rbreconly
        '
        Me.rbreconly.Location = New System.Drawing.Point(56, 80)
        Me.rbreconly.Name = "rbreconly"
        Me.rbreconly.Size = New System.Drawing.Size(96, 16)
        Me.rbreconly.TabIndex = 161
        Me.rbreconly.Text = "Recurse only"
        '
        'bnFav
        '
        Me.bnFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnFav.ForeColor = System.Drawing.Color.Blue
        Me.bnFav.Location = New System.Drawing.Point(520, 528)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 164
        Me.bnFav.Text = "F"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpGeneral)
        Me.TabControl1.Controls.Add(Me.tpAdvanced)
        Me.TabControl1.Location = New System.Drawing.Point(8, 272)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(528, 232)
        Me.TabControl1.TabIndex = 165
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.tbSearchfor)
        Me.tpGeneral.Controls.Add(Me.slf)
        Me.tpGeneral.Controls.Add(Me.sfAdd)
        Me.tpGeneral.Controls.Add(Me.Label7)
        Me.tpGeneral.Controls.Add(Me.sfDel)
        Me.tpGeneral.Controls.Add(Me.rbreconly)
        Me.tpGeneral.Controls.Add(Me.rbrecall)
        Me.tpGeneral.Controls.Add(Me.Label3)
        Me.tpGeneral.Controls.Add(Me.tbreccount)
        Me.tpGeneral.Controls.Add(Me.tbQueryString)
        Me.tpGeneral.Controls.Add(Me.Label6)
        Me.tpGeneral.Controls.Add(Me.bnBrowse)
        Me.tpGeneral.Controls.Add(Me.Button1)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Size = New System.Drawing.Size(520, 206)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Text = "General"
        '
        'tbSearchfor
        '
        Me.tbSearchfor.Location = New System.Drawing.Point(88, 112)
        Me.tbSearchfor.Name = "tbSearchfor"
        Me.tbSearchfor.Size = New System.Drawing.Size(288, 20)
        Me.tbSearchfor.TabIndex = 164
        Me.tbSearchfor.Text = ""
        '
        'tpAdvanced
        '
        Me.tpAdvanced.Controls.Add(Me.cbSensitive)
        Me.tpAdvanced.Controls.Add(Me.cbStopAtFirst)
        Me.tpAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.tpAdvanced.Name = "tpAdvanced"
        Me.tpAdvanced.Size = New System.Drawing.Size(520, 206)
        Me.tpAdvanced.TabIndex = 1
        Me.tpAdvanced.Text = "Advanced"
        '
        'cbSensitive
        '
        Me.cbSensitive.Location = New System.Drawing.Point(40, 72)
        Me.cbSensitive.Name = "cbSensitive"
        Me.cbSensitive.Size = New System.Drawing.Size(152, 16)
        Me.cbSensitive.TabIndex = 165
        Me.cbSensitive.Text = "Match Case"
        '
        'cbStopAtFirst
        '
        Me.cbStopAtFirst.Location = New System.Drawing.Point(40, 96)
        Me.cbStopAtFirst.Name = "cbStopAtFirst"
        Me.cbStopAtFirst.Size = New System.Drawing.Size(176, 16)
        Me.cbStopAtFirst.TabIndex = 164
        Me.cbStopAtFirst.Text = "Stop After First Occurrance"
        '
        'FileQuery3
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(560, 570)
        Me.ControlBox = False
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
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FileQuery3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Content Searching"
        Me.TabControl1.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.tpAdvanced.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
