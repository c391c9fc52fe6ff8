Partial Class frmScheduleTask
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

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
    Friend WithEvents fqtab1 As System.Windows.Forms.TabPage
    Friend WithEvents bnFav As System.Windows.Forms.Button
    Friend WithEvents tbcmd As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbnonin As System.Windows.Forms.CheckBox
    Friend WithEvents CBRUNPER As System.Windows.Forms.CheckBox
    Friend WithEvents CBfIRST As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbsec As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbhour As System.Windows.Forms.TextBox
    Friend WithEvents tbmin As System.Windows.Forms.TextBox
    Friend WithEvents cbsun As System.Windows.Forms.CheckBox
    Friend WithEvents cbsat As System.Windows.Forms.CheckBox
    Friend WithEvents cbfri As System.Windows.Forms.CheckBox
    Friend WithEvents cbthu As System.Windows.Forms.CheckBox
    Friend WithEvents cbwed As System.Windows.Forms.CheckBox
    Friend WithEvents cbtue As System.Windows.Forms.CheckBox
    Friend WithEvents cbmon As System.Windows.Forms.CheckBox
    Friend WithEvents lbdayspicked As System.Windows.Forms.ListBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ddbdays As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label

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
        Me.fqtab1 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.lbdayspicked = New System.Windows.Forms.ListBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.ddbdays = New System.Windows.Forms.ComboBox
        Me.cbsun = New System.Windows.Forms.CheckBox
        Me.cbsat = New System.Windows.Forms.CheckBox
        Me.cbfri = New System.Windows.Forms.CheckBox
        Me.cbthu = New System.Windows.Forms.CheckBox
        Me.cbwed = New System.Windows.Forms.CheckBox
        Me.cbtue = New System.Windows.Forms.CheckBox
        Me.cbmon = New System.Windows.Forms.CheckBox
        Me.tbsec = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbhour = New System.Windows.Forms.TextBox
        Me.tbmin = New System.Windows.Forms.TextBox
        Me.tbcmd = New System.Windows.Forms.TextBox
        Me.CBfIRST = New System.Windows.Forms.CheckBox
        Me.CBRUNPER = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cbnonin = New System.Windows.Forms.CheckBox
        Me.bnFav = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.fqtab1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bAdd
        '
        Me.bAdd.Location = New System.Drawing.Point(232, 80)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(80, 24)
        Me.bAdd.TabIndex = 2
        Me.bAdd.Text = "&Add"
        '
        'bRemove
        '
        Me.bRemove.Location = New System.Drawing.Point(232, 112)
        Me.bRemove.Name = "bRemove"
        Me.bRemove.Size = New System.Drawing.Size(80, 24)
        Me.bRemove.TabIndex = 3
        Me.bRemove.Text = "R&emove"
        '
        'bAddAll
        '
        Me.bAddAll.Location = New System.Drawing.Point(232, 144)
        Me.bAddAll.Name = "bAddAll"
        Me.bAddAll.Size = New System.Drawing.Size(80, 24)
        Me.bAddAll.TabIndex = 4
        Me.bAddAll.Text = "A&dd All"
        '
        'bRemoveAll
        '
        Me.bRemoveAll.Location = New System.Drawing.Point(232, 176)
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
        Me.bnOk.Location = New System.Drawing.Point(296, 544)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(72, 24)
        Me.bnOk.TabIndex = 16
        Me.bnOk.Text = "&Ok"
        '
        'bnCancel
        '
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(376, 544)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 17
        Me.bnCancel.Text = "&Cancel"
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(456, 544)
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
        Me.ListView1.Size = New System.Drawing.Size(200, 120)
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
        Me.ListView2.Size = New System.Drawing.Size(216, 120)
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
        Me.ProgressBar1.Location = New System.Drawing.Point(32, 520)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 16)
        Me.ProgressBar1.TabIndex = 26
        Me.ProgressBar1.Visible = False
        '
        'AllCount
        '
        Me.AllCount.Location = New System.Drawing.Point(16, 208)
        Me.AllCount.Name = "AllCount"
        Me.AllCount.Size = New System.Drawing.Size(120, 16)
        Me.AllCount.TabIndex = 27
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.fqtab1)
        Me.TabControl1.Location = New System.Drawing.Point(16, 232)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(544, 280)
        Me.TabControl1.TabIndex = 34
        '
        'fqtab1
        '
        Me.fqtab1.Controls.Add(Me.GroupBox1)
        Me.fqtab1.Location = New System.Drawing.Point(4, 22)
        Me.fqtab1.Name = "fqtab1"
        Me.fqtab1.Size = New System.Drawing.Size(536, 254)
        Me.fqtab1.TabIndex = 0
        Me.fqtab1.Text = "Parameters"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.lbdayspicked)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.ddbdays)
        Me.GroupBox1.Controls.Add(Me.cbsun)
        Me.GroupBox1.Controls.Add(Me.cbsat)
        Me.GroupBox1.Controls.Add(Me.cbfri)
        Me.GroupBox1.Controls.Add(Me.cbthu)
        Me.GroupBox1.Controls.Add(Me.cbwed)
        Me.GroupBox1.Controls.Add(Me.cbtue)
        Me.GroupBox1.Controls.Add(Me.cbmon)
        Me.GroupBox1.Controls.Add(Me.tbsec)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.tbhour)
        Me.GroupBox1.Controls.Add(Me.tbmin)
        Me.GroupBox1.Controls.Add(Me.tbcmd)
        Me.GroupBox1.Controls.Add(Me.CBfIRST)
        Me.GroupBox1.Controls.Add(Me.CBRUNPER)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.cbnonin)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(520, 232)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Command and Parameters"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 112)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(152, 16)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Days Of The Week"
        '
        'lbdayspicked
        '
        Me.lbdayspicked.Location = New System.Drawing.Point(424, 136)
        Me.lbdayspicked.Name = "lbdayspicked"
        Me.lbdayspicked.Size = New System.Drawing.Size(24, 82)
        Me.lbdayspicked.Sorted = True
        Me.lbdayspicked.TabIndex = 28
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(392, 152)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(16, 16)
        Me.Button3.TabIndex = 27
        Me.Button3.Text = "<"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(392, 136)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(16, 16)
        Me.Button2.TabIndex = 26
        Me.Button2.Text = ">"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(320, 112)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 16)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "Days of the month"
        '
        'ddbdays
        '
        Me.ddbdays.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbdays.Location = New System.Drawing.Point(344, 144)
        Me.ddbdays.MaxLength = 2
        Me.ddbdays.Name = "ddbdays"
        Me.ddbdays.Size = New System.Drawing.Size(40, 21)
        Me.ddbdays.Sorted = True
        Me.ddbdays.TabIndex = 24
        '
        'cbsun
        '
        Me.cbsun.Location = New System.Drawing.Point(88, 152)
        Me.cbsun.Name = "cbsun"
        Me.cbsun.Size = New System.Drawing.Size(72, 16)
        Me.cbsun.TabIndex = 23
        Me.cbsun.Text = "S&unday"
        '
        'cbsat
        '
        Me.cbsat.Location = New System.Drawing.Point(88, 136)
        Me.cbsat.Name = "cbsat"
        Me.cbsat.Size = New System.Drawing.Size(72, 16)
        Me.cbsat.TabIndex = 22
        Me.cbsat.Text = "S&aturday"
        '
        'cbfri
        '
        Me.cbfri.Location = New System.Drawing.Point(16, 200)
        Me.cbfri.Name = "cbfri"
        Me.cbfri.Size = New System.Drawing.Size(72, 16)
        Me.cbfri.TabIndex = 21
        Me.cbfri.Text = "&Friday"
        '
        'cbthu
        '
        Me.cbthu.Location = New System.Drawing.Point(16, 184)
        Me.cbthu.Name = "cbthu"
        Me.cbthu.Size = New System.Drawing.Size(72, 16)
        Me.cbthu.TabIndex = 20
        Me.cbthu.Text = "&Thursday"
        '
        'cbwed
        '
        Me.cbwed.Location = New System.Drawing.Point(16, 168)
        Me.cbwed.Name = "cbwed"
        Me.cbwed.Size = New System.Drawing.Size(88, 16)
        Me.cbwed.TabIndex = 19
        Me.cbwed.Text = "Wednesday"
        '
        'cbtue
        '
        Me.cbtue.Location = New System.Drawing.Point(16, 152)
        Me.cbtue.Name = "cbtue"
        Me.cbtue.Size = New System.Drawing.Size(72, 16)
        Me.cbtue.TabIndex = 18
        Me.cbtue.Text = "Tuesday"
        '
        'cbmon
        '
        Me.cbmon.Location = New System.Drawing.Point(16, 136)
        Me.cbmon.Name = "cbmon"
        Me.cbmon.Size = New System.Drawing.Size(72, 16)
        Me.cbmon.TabIndex = 17
        Me.cbmon.Text = "Monday"
        '
        'tbsec
        '
        Me.tbsec.Location = New System.Drawing.Point(240, 144)
        Me.tbsec.MaxLength = 2
        Me.tbsec.Name = "tbsec"
        Me.tbsec.Size = New System.Drawing.Size(20, 20)
        Me.tbsec.TabIndex = 12
        Me.tbsec.Text = "00"
        Me.tbsec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(200, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Start Time"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbhour
        '
        Me.tbhour.Location = New System.Drawing.Point(192, 144)
        Me.tbhour.MaxLength = 2
        Me.tbhour.Name = "tbhour"
        Me.tbhour.Size = New System.Drawing.Size(20, 20)
        Me.tbhour.TabIndex = 10
        Me.tbhour.Text = "00"
        Me.tbhour.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbmin
        '
        Me.tbmin.Location = New System.Drawing.Point(216, 144)
        Me.tbmin.MaxLength = 2
        Me.tbmin.Name = "tbmin"
        Me.tbmin.Size = New System.Drawing.Size(20, 20)
        Me.tbmin.TabIndex = 11
        Me.tbmin.Text = "00"
        Me.tbmin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbcmd
        '
        Me.tbcmd.Location = New System.Drawing.Point(16, 40)
        Me.tbcmd.Name = "tbcmd"
        Me.tbcmd.Size = New System.Drawing.Size(472, 20)
        Me.tbcmd.TabIndex = 0
        Me.tbcmd.Text = ""
        '
        'CBfIRST
        '
        Me.CBfIRST.Location = New System.Drawing.Point(288, 72)
        Me.CBfIRST.Name = "CBfIRST"
        Me.CBfIRST.Size = New System.Drawing.Size(192, 16)
        Me.CBfIRST.TabIndex = 4
        Me.CBfIRST.Text = "RUN AT &FIRST OCCURANCE"
        '
        'CBRUNPER
        '
        Me.CBRUNPER.Location = New System.Drawing.Point(152, 72)
        Me.CBRUNPER.Name = "CBRUNPER"
        Me.CBRUNPER.Size = New System.Drawing.Size(192, 16)
        Me.CBRUNPER.TabIndex = 3
        Me.CBRUNPER.Text = "RUN &PERIODICALLY"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(240, 16)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Command to execute"
        '
        'cbnonin
        '
        Me.cbnonin.Location = New System.Drawing.Point(16, 72)
        Me.cbnonin.Name = "cbnonin"
        Me.cbnonin.Size = New System.Drawing.Size(184, 16)
        Me.cbnonin.TabIndex = 2
        Me.cbnonin.Text = "NON-INTERACTIVE"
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
        'frmScheduleTask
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
        Me.Name = "frmScheduleTask"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Devices and Domains"
        Me.TabControl1.ResumeLayout(False)
        Me.fqtab1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
