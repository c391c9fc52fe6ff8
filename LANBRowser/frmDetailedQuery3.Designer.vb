Partial Class frmDetailedQuery3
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


    Friend WithEvents ddbevlog As System.Windows.Forms.CheckedListBox
    Friend WithEvents cbaudf As System.Windows.Forms.CheckBox
    Friend WithEvents cbauds As System.Windows.Forms.CheckBox
    Friend WithEvents cberror As System.Windows.Forms.CheckBox
    Friend WithEvents cbwarning As System.Windows.Forms.CheckBox
    Friend WithEvents cbinfo As System.Windows.Forms.CheckBox
    Friend WithEvents AllCount As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents CosDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents cosType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents coDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents coType As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ddbDevices As System.Windows.Forms.ComboBox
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
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents bnAdd As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tpAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents bnClear As System.Windows.Forms.Button
    Friend WithEvents bnFav As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents rbor As System.Windows.Forms.RadioButton
    Friend WithEvents rband As System.Windows.Forms.RadioButton
    Friend WithEvents Wheredata As System.Windows.Forms.TextBox
    Friend WithEvents Where1 As System.Windows.Forms.ComboBox
    Friend WithEvents Whereopts As System.Windows.Forms.ComboBox
    Friend WithEvents cbdaysback As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDetailedQuery3))
        Me.ddbevlog = New System.Windows.Forms.CheckedListBox()
        Me.cbaudf = New System.Windows.Forms.CheckBox()
        Me.cbauds = New System.Windows.Forms.CheckBox()
        Me.cberror = New System.Windows.Forms.CheckBox()
        Me.cbwarning = New System.Windows.Forms.CheckBox()
        Me.cbinfo = New System.Windows.Forms.CheckBox()
        Me.AllCount = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.CosDevice = New System.Windows.Forms.ColumnHeader()
        Me.cosType = New System.Windows.Forms.ColumnHeader()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.coDevice = New System.Windows.Forms.ColumnHeader()
        Me.coType = New System.Windows.Forms.ColumnHeader()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ddbDevices = New System.Windows.Forms.ComboBox()
        Me.ddbDomains = New System.Windows.Forms.ComboBox()
        Me.bnHelp = New System.Windows.Forms.Button()
        Me.bnCancel = New System.Windows.Forms.Button()
        Me.bnOk = New System.Windows.Forms.Button()
        Me.rbor = New System.Windows.Forms.RadioButton()
        Me.rband = New System.Windows.Forms.RadioButton()
        Me.bnAdd = New System.Windows.Forms.Button()
        Me.Wheredata = New System.Windows.Forms.TextBox()
        Me.Where1 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Whereopts = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bRemoveAll = New System.Windows.Forms.Button()
        Me.bAddAll = New System.Windows.Forms.Button()
        Me.bRemove = New System.Windows.Forms.Button()
        Me.bAdd = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpGeneral = New System.Windows.Forms.TabPage()
        Me.tpAdvanced = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbdaysback = New System.Windows.Forms.ComboBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.bnClear = New System.Windows.Forms.Button()
        Me.bnFav = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.tpAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'ddbevlog
        '
        Me.ddbevlog.Location = New System.Drawing.Point(80, 24)
        Me.ddbevlog.Name = "ddbevlog"
        Me.ddbevlog.Size = New System.Drawing.Size(240, 124)
        Me.ddbevlog.TabIndex = 65
        Me.ddbevlog.Visible = False
        '
        'cbaudf
        '
        Me.cbaudf.Location = New System.Drawing.Point(384, 128)
        Me.cbaudf.Name = "cbaudf"
        Me.cbaudf.Size = New System.Drawing.Size(88, 16)
        Me.cbaudf.TabIndex = 64
        Me.cbaudf.Text = "Audit &Failure"
        Me.cbaudf.Visible = False
        '
        'cbauds
        '
        Me.cbauds.Location = New System.Drawing.Point(384, 104)
        Me.cbauds.Name = "cbauds"
        Me.cbauds.Size = New System.Drawing.Size(104, 16)
        Me.cbauds.TabIndex = 63
        Me.cbauds.Text = "Audit &Success"
        Me.cbauds.Visible = False
        '
        'cberror
        '
        Me.cberror.Location = New System.Drawing.Point(384, 80)
        Me.cberror.Name = "cberror"
        Me.cberror.Size = New System.Drawing.Size(88, 16)
        Me.cberror.TabIndex = 62
        Me.cberror.Text = "Error"
        Me.cberror.Visible = False
        '
        'cbwarning
        '
        Me.cbwarning.Location = New System.Drawing.Point(384, 56)
        Me.cbwarning.Name = "cbwarning"
        Me.cbwarning.Size = New System.Drawing.Size(88, 16)
        Me.cbwarning.TabIndex = 61
        Me.cbwarning.Text = "War&ning"
        Me.cbwarning.Visible = False
        '
        'cbinfo
        '
        Me.cbinfo.Location = New System.Drawing.Point(384, 32)
        Me.cbinfo.Name = "cbinfo"
        Me.cbinfo.Size = New System.Drawing.Size(88, 16)
        Me.cbinfo.TabIndex = 60
        Me.cbinfo.Text = "&Information"
        Me.cbinfo.Visible = False
        '
        'AllCount
        '
        Me.AllCount.Location = New System.Drawing.Point(16, 240)
        Me.AllCount.Name = "AllCount"
        Me.AllCount.Size = New System.Drawing.Size(120, 16)
        Me.AllCount.TabIndex = 59
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(40, 528)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(476, 16)
        Me.ProgressBar1.TabIndex = 58
        Me.ProgressBar1.Visible = False
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CosDevice, Me.cosType})
        Me.ListView2.FullRowSelect = True
        Me.ListView2.Location = New System.Drawing.Point(324, 90)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(236, 142)
        Me.ListView2.TabIndex = 57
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
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.coDevice, Me.coType})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(12, 90)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(200, 142)
        Me.ListView1.TabIndex = 56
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
        Me.Label5.Location = New System.Drawing.Point(20, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "Device Types"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(20, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 16)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "Domains and Workgroups"
        '
        'ddbDevices
        '
        Me.ddbDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDevices.Location = New System.Drawing.Point(184, 42)
        Me.ddbDevices.Name = "ddbDevices"
        Me.ddbDevices.Size = New System.Drawing.Size(240, 21)
        Me.ddbDevices.TabIndex = 53
        '
        'ddbDomains
        '
        Me.ddbDomains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddbDomains.Location = New System.Drawing.Point(184, 18)
        Me.ddbDomains.Name = "ddbDomains"
        Me.ddbDomains.Size = New System.Drawing.Size(240, 21)
        Me.ddbDomains.TabIndex = 52
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(472, 496)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(64, 24)
        Me.bnHelp.TabIndex = 50
        Me.bnHelp.Text = "&Help"
        '
        'bnCancel
        '
        Me.bnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bnCancel.Location = New System.Drawing.Point(392, 496)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(72, 24)
        Me.bnCancel.TabIndex = 49
        Me.bnCancel.Text = "&Cancel"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(312, 496)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(72, 24)
        Me.bnOk.TabIndex = 48
        Me.bnOk.Text = "&Ok"
        '
        'rbor
        '
        Me.rbor.Location = New System.Drawing.Point(288, 56)
        Me.rbor.Name = "rbor"
        Me.rbor.Size = New System.Drawing.Size(80, 16)
        Me.rbor.TabIndex = 47
        Me.rbor.Text = "O&r"
        Me.rbor.Visible = False
        '
        'rband
        '
        Me.rband.Location = New System.Drawing.Point(216, 56)
        Me.rband.Name = "rband"
        Me.rband.Size = New System.Drawing.Size(56, 16)
        Me.rband.TabIndex = 46
        Me.rband.Text = "An&d"
        Me.rband.Visible = False
        '
        'bnAdd
        '
        Me.bnAdd.Location = New System.Drawing.Point(440, 16)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(64, 24)
        Me.bnAdd.TabIndex = 45
        Me.bnAdd.Text = "&Add"
        '
        'Wheredata
        '
        Me.Wheredata.Location = New System.Drawing.Point(320, 16)
        Me.Wheredata.Name = "Wheredata"
        Me.Wheredata.Size = New System.Drawing.Size(112, 20)
        Me.Wheredata.TabIndex = 43
        Me.Wheredata.Text = ""
        '
        'Where1
        '
        Me.Where1.Location = New System.Drawing.Point(72, 16)
        Me.Where1.Name = "Where1"
        Me.Where1.Size = New System.Drawing.Size(128, 21)
        Me.Where1.TabIndex = 41
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(17, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "&Where"
        '
        'Whereopts
        '
        Me.Whereopts.Location = New System.Drawing.Point(200, 16)
        Me.Whereopts.Name = "Whereopts"
        Me.Whereopts.Size = New System.Drawing.Size(120, 21)
        Me.Whereopts.TabIndex = 42
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(324, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Selected Devices"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Available Devices"
        '
        'bRemoveAll
        '
        Me.bRemoveAll.Location = New System.Drawing.Point(228, 186)
        Me.bRemoveAll.Name = "bRemoveAll"
        Me.bRemoveAll.Size = New System.Drawing.Size(80, 24)
        Me.bRemoveAll.TabIndex = 37
        Me.bRemoveAll.Text = "Remo&ve All"
        '
        'bAddAll
        '
        Me.bAddAll.Location = New System.Drawing.Point(228, 154)
        Me.bAddAll.Name = "bAddAll"
        Me.bAddAll.Size = New System.Drawing.Size(80, 24)
        Me.bAddAll.TabIndex = 36
        Me.bAddAll.Text = "A&dd All"
        '
        'bRemove
        '
        Me.bRemove.Location = New System.Drawing.Point(228, 122)
        Me.bRemove.Name = "bRemove"
        Me.bRemove.Size = New System.Drawing.Size(80, 24)
        Me.bRemove.TabIndex = 35
        Me.bRemove.Text = "R&emove"
        '
        'bAdd
        '
        Me.bAdd.Location = New System.Drawing.Point(228, 90)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(80, 24)
        Me.bAdd.TabIndex = 34
        Me.bAdd.Text = "&Add"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpGeneral)
        Me.TabControl1.Controls.Add(Me.tpAdvanced)
        Me.TabControl1.Location = New System.Drawing.Point(16, 264)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(544, 216)
        Me.TabControl1.TabIndex = 68
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.ddbevlog)
        Me.tpGeneral.Controls.Add(Me.cbinfo)
        Me.tpGeneral.Controls.Add(Me.cbwarning)
        Me.tpGeneral.Controls.Add(Me.cbaudf)
        Me.tpGeneral.Controls.Add(Me.cbauds)
        Me.tpGeneral.Controls.Add(Me.cberror)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Size = New System.Drawing.Size(536, 190)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Text = "Required Parameters"
        '
        'tpAdvanced
        '
        Me.tpAdvanced.Controls.Add(Me.Label6)
        Me.tpAdvanced.Controls.Add(Me.cbdaysback)
        Me.tpAdvanced.Controls.Add(Me.TextBox2)
        Me.tpAdvanced.Controls.Add(Me.bnClear)
        Me.tpAdvanced.Controls.Add(Me.rband)
        Me.tpAdvanced.Controls.Add(Me.rbor)
        Me.tpAdvanced.Controls.Add(Me.bnAdd)
        Me.tpAdvanced.Controls.Add(Me.Whereopts)
        Me.tpAdvanced.Controls.Add(Me.Label3)
        Me.tpAdvanced.Controls.Add(Me.Where1)
        Me.tpAdvanced.Controls.Add(Me.Wheredata)
        Me.tpAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.tpAdvanced.Name = "tpAdvanced"
        Me.tpAdvanced.Size = New System.Drawing.Size(536, 190)
        Me.tpAdvanced.TabIndex = 1
        Me.tpAdvanced.Text = "Advanced"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(72, 160)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 16)
        Me.Label6.TabIndex = 51
        Me.Label6.Text = "Days to search back"
        '
        'cbdaysback
        '
        Me.cbdaysback.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbdaysback.Location = New System.Drawing.Point(192, 160)
        Me.cbdaysback.Name = "cbdaysback"
        Me.cbdaysback.Size = New System.Drawing.Size(184, 21)
        Me.cbdaysback.TabIndex = 50
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(24, 88)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(488, 56)
        Me.TextBox2.TabIndex = 49
        Me.TextBox2.Text = ""
        '
        'bnClear
        '
        Me.bnClear.Location = New System.Drawing.Point(440, 48)
        Me.bnClear.Name = "bnClear"
        Me.bnClear.Size = New System.Drawing.Size(64, 24)
        Me.bnClear.TabIndex = 48
        Me.bnClear.Text = "&Clear"
        '
        'bnFav
        '
        Me.bnFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnFav.ForeColor = System.Drawing.Color.Blue
        Me.bnFav.Location = New System.Drawing.Point(536, 528)
        Me.bnFav.Name = "bnFav"
        Me.bnFav.Size = New System.Drawing.Size(24, 24)
        Me.bnFav.TabIndex = 133
        Me.bnFav.Text = "F"
        '
        'frmDetailedQuery3
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(576, 565)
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
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmDetailedQuery3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "-"
        Me.TabControl1.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.tpAdvanced.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
