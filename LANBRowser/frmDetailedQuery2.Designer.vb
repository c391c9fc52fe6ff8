<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetailedQuery2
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
    Friend WithEvents coType As System.Windows.Forms.ColumnHeader
    Friend WithEvents coDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents CosDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents cosType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ddbDevices As System.Windows.Forms.ComboBox
    Friend WithEvents AllCount As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ddbDomains As System.Windows.Forms.ComboBox
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bRemoveAll As System.Windows.Forms.Button
    Friend WithEvents bAddAll As System.Windows.Forms.Button
    Friend WithEvents bRemove As System.Windows.Forms.Button
    Friend WithEvents bAdd As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbQueryString As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpg As System.Windows.Forms.TabPage
    Friend WithEvents tpa As System.Windows.Forms.TabPage
    Friend WithEvents bnFav As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents rbor As System.Windows.Forms.RadioButton
    Friend WithEvents rband As System.Windows.Forms.RadioButton
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents WhereData As System.Windows.Forms.TextBox
    Friend WithEvents Whereopts As System.Windows.Forms.ComboBox
    Friend WithEvents Where1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDetailedQuery2))
        Me.coType = New System.Windows.Forms.ColumnHeader
        Me.coDevice = New System.Windows.Forms.ColumnHeader
        Me.CosDevice = New System.Windows.Forms.ColumnHeader
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.cosType = New System.Windows.Forms.ColumnHeader
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ddbDevices = New System.Windows.Forms.ComboBox
        Me.AllCount = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ddbDomains = New System.Windows.Forms.ComboBox
        Me.bnHelp = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.bnOk = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.bRemoveAll = New System.Windows.Forms.Button
        Me.bAddAll = New System.Windows.Forms.Button
        Me.bRemove = New System.Windows.Forms.Button
        Me.bAdd = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbQueryString = New System.Windows.Forms.TextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpg = New System.Windows.Forms.TabPage
        Me.tpa = New System.Windows.Forms.TabPage
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.rbor = New System.Windows.Forms.RadioButton
        Me.rband = New System.Windows.Forms.RadioButton
        Me.Button5 = New System.Windows.Forms.Button
        Me.WhereData = New System.Windows.Forms.TextBox
        Me.Whereopts = New System.Windows.Forms.ComboBox
        Me.Where1 = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.bnFav = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tpg.SuspendLayout()
        Me.tpa.SuspendLayout()
        Me.SuspendLayout()
        '
        'coType
        '
        Me.coType.Text = "Type"
        Me.coType.Width = 74
        '
        'coDevice
        '
        Me.coDevice.Text = "Device"
        Me.coDevice.Width = 121
        '
        'CosDevice
        '
        Me.CosDevice.Text = "Device"
        Me.CosDevice.Width = 138
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CosDevice, Me.cosType})
        Me.ListView2.FullRowSelect = True
        Me.ListView2.Location = New System.Drawing.Point(332, 80)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(216, 184)
        Me.ListView2.TabIndex = 57
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'cosType
        '
        Me.cosType.Text = "Type"
        Me.cosType.Width = 73
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.coDevice, Me.coType})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(20, 80)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(200, 184)
        Me.ListView1.TabIndex = 56
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(28, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "Device Types"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(28, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 16)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "Domains and Workgroups"
        '
        'ddbDevices
        '
        Me.ddbDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDevices.Location = New System.Drawing.Point(196, 32)
        Me.ddbDevices.Name = "ddbDevices"
        Me.ddbDevices.Size = New System.Drawing.Size(232, 21)
        Me.ddbDevices.TabIndex = 53
        '
        'AllCount
        '
        Me.AllCount.Location = New System.Drawing.Point(24, 272)
        Me.AllCount.Name = "AllCount"
        Me.AllCount.Size = New System.Drawing.Size(120, 16)
        Me.AllCount.TabIndex = 59
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(40, 552)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 16)
        Me.ProgressBar1.TabIndex = 58
        Me.ProgressBar1.Visible = False
        '
        'ddbDomains
        '
        Me.ddbDomains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDomains.Location = New System.Drawing.Point(196, 8)
        Me.ddbDomains.Name = "ddbDomains"
        Me.ddbDomains.Size = New System.Drawing.Size(232, 21)
        Me.ddbDomains.TabIndex = 52
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(472, 520)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(64, 24)
        Me.bnHelp.TabIndex = 50
        Me.bnHelp.Text = "&Help"
        '
        'bnCancel
        '
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(392, 520)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 49
        Me.bnCancel.Text = "&Cancel"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(312, 520)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(72, 24)
        Me.bnOk.TabIndex = 48
        Me.bnOk.Text = "&Ok"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(-48, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "&Where"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(332, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Selected Devices"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Available Devices"
        '
        'bRemoveAll
        '
        Me.bRemoveAll.Location = New System.Drawing.Point(240, 200)
        Me.bRemoveAll.Name = "bRemoveAll"
        Me.bRemoveAll.Size = New System.Drawing.Size(80, 24)
        Me.bRemoveAll.TabIndex = 37
        Me.bRemoveAll.Text = "Remo&ve All"
        '
        'bAddAll
        '
        Me.bAddAll.Location = New System.Drawing.Point(240, 168)
        Me.bAddAll.Name = "bAddAll"
        Me.bAddAll.Size = New System.Drawing.Size(80, 24)
        Me.bAddAll.TabIndex = 36
        Me.bAddAll.Text = "A&dd All"
        '
        'bRemove
        '
        Me.bRemove.Location = New System.Drawing.Point(240, 136)
        Me.bRemove.Name = "bRemove"
        Me.bRemove.Size = New System.Drawing.Size(80, 24)
        Me.bRemove.TabIndex = 35
        Me.bRemove.Text = "R&emove"
        '
        'bAdd
        '
        Me.bAdd.Location = New System.Drawing.Point(240, 104)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(80, 24)
        Me.bAdd.TabIndex = 34
        Me.bAdd.Text = "&Add"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(120, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(248, 16)
        Me.Label6.TabIndex = 60
        Me.Label6.Text = "Enter Part of All of the hotfix name to search for"
        '
        'tbQueryString
        '
        Me.tbQueryString.Location = New System.Drawing.Point(64, 64)
        Me.tbQueryString.Name = "tbQueryString"
        Me.tbQueryString.Size = New System.Drawing.Size(376, 20)
        Me.tbQueryString.TabIndex = 61
        Me.tbQueryString.Text = ""
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpg)
        Me.TabControl1.Controls.Add(Me.tpa)
        Me.TabControl1.Location = New System.Drawing.Point(16, 296)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(536, 216)
        Me.TabControl1.TabIndex = 62
        '
        'tpg
        '
        Me.tpg.Controls.Add(Me.tbQueryString)
        Me.tpg.Controls.Add(Me.Label6)
        Me.tpg.Location = New System.Drawing.Point(4, 22)
        Me.tpg.Name = "tpg"
        Me.tpg.Size = New System.Drawing.Size(528, 190)
        Me.tpg.TabIndex = 0
        Me.tpg.Text = "Required parameters"
        '
        'tpa
        '
        Me.tpa.Controls.Add(Me.Button1)
        Me.tpa.Controls.Add(Me.TextBox2)
        Me.tpa.Controls.Add(Me.rbor)
        Me.tpa.Controls.Add(Me.rband)
        Me.tpa.Controls.Add(Me.Button5)
        Me.tpa.Controls.Add(Me.WhereData)
        Me.tpa.Controls.Add(Me.Whereopts)
        Me.tpa.Controls.Add(Me.Where1)
        Me.tpa.Controls.Add(Me.Label7)
        Me.tpa.Controls.Add(Me.Label3)
        Me.tpa.Location = New System.Drawing.Point(4, 22)
        Me.tpa.Name = "tpa"
        Me.tpa.Size = New System.Drawing.Size(528, 190)
        Me.tpa.TabIndex = 1
        Me.tpa.Text = "Advanced"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(456, 59)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(64, 24)
        Me.Button1.TabIndex = 50
        Me.Button1.Text = "C&lear"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(24, 91)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(472, 72)
        Me.TextBox2.TabIndex = 49
        Me.TextBox2.Text = ""
        '
        'rbor
        '
        Me.rbor.Location = New System.Drawing.Point(288, 67)
        Me.rbor.Name = "rbor"
        Me.rbor.Size = New System.Drawing.Size(80, 16)
        Me.rbor.TabIndex = 48
        Me.rbor.Text = "O&r"
        Me.rbor.Visible = False
        '
        'rband
        '
        Me.rband.Location = New System.Drawing.Point(200, 67)
        Me.rband.Name = "rband"
        Me.rband.Size = New System.Drawing.Size(56, 16)
        Me.rband.TabIndex = 47
        Me.rband.Text = "An&d"
        Me.rband.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(456, 27)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(64, 24)
        Me.Button5.TabIndex = 46
        Me.Button5.Text = "&Add"
        '
        'WhereData
        '
        Me.WhereData.Location = New System.Drawing.Point(336, 27)
        Me.WhereData.Name = "WhereData"
        Me.WhereData.Size = New System.Drawing.Size(112, 20)
        Me.WhereData.TabIndex = 44
        Me.WhereData.Text = ""
        '
        'Whereopts
        '
        Me.Whereopts.Location = New System.Drawing.Point(208, 27)
        Me.Whereopts.Name = "Whereopts"
        Me.Whereopts.Size = New System.Drawing.Size(120, 21)
        Me.Whereopts.TabIndex = 43
        '
        'Where1
        '
        Me.Where1.Location = New System.Drawing.Point(56, 27)
        Me.Where1.Name = "Where1"
        Me.Where1.Size = New System.Drawing.Size(144, 21)
        Me.Where1.TabIndex = 42
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 27)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "&Where"
        '
        'bnFav
        '
        Me.bnFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnFav.ForeColor = System.Drawing.Color.Blue
        Me.bnFav.Location = New System.Drawing.Point(536, 544)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 133
        Me.bnFav.Text = "F"
        '
        'frmDetailedQuery2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(576, 590)
        Me.Controls.Add(Me.bnFav)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ddbDevices)
        Me.Controls.Add(Me.AllCount)
        Me.Controls.Add(Me.ProgressBar1)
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
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmDetailedQuery2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "-"
        Me.TabControl1.ResumeLayout(False)
        Me.tpg.ResumeLayout(False)
        Me.tpa.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
