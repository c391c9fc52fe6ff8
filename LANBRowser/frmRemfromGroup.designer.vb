Partial Class frmRemfromGroup
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lvUsersAndGroups As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents bnrem2 As System.Windows.Forms.Button
    Friend WithEvents bnadd As System.Windows.Forms.Button
    Friend WithEvents bnok As System.Windows.Forms.Button
    Friend WithEvents bncancel As System.Windows.Forms.Button
    Friend WithEvents bnhelp As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents cbdomains As System.Windows.Forms.ComboBox
	Friend WithEvents lvgroups As System.Windows.Forms.ListView
	Friend WithEvents ListView2 As System.Windows.Forms.ListView
	Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView3 As System.Windows.Forms.ListView
	Friend WithEvents sgroups As System.Windows.Forms.TextBox
    Friend WithEvents bncheck As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRemfromGroup))
        Me.lvUsersAndGroups = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lvgroups = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.bnrem2 = New System.Windows.Forms.Button
        Me.bnadd = New System.Windows.Forms.Button
        Me.bnok = New System.Windows.Forms.Button
        Me.bncancel = New System.Windows.Forms.Button
        Me.bnhelp = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.cbdomains = New System.Windows.Forms.ComboBox
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ListView3 = New System.Windows.Forms.ListView
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.sgroups = New System.Windows.Forms.TextBox
        Me.bncheck = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'lvUsersAndGroups
        '
        Me.lvUsersAndGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvUsersAndGroups.FullRowSelect = True
        Me.lvUsersAndGroups.Location = New System.Drawing.Point(32, 48)
        Me.lvUsersAndGroups.Name = "lvUsersAndGroups"
        Me.lvUsersAndGroups.Size = New System.Drawing.Size(400, 136)
        Me.lvUsersAndGroups.SmallImageList = Me.ImageList1
        Me.lvUsersAndGroups.TabIndex = 0
        Me.lvUsersAndGroups.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Users and Groups"
        Me.ColumnHeader1.Width = 363
        '
        'lvgroups
        '
        Me.lvgroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvgroups.FullRowSelect = True
        Me.lvgroups.Location = New System.Drawing.Point(40, 320)
        Me.lvgroups.Name = "lvgroups"
        Me.lvgroups.Size = New System.Drawing.Size(352, 136)
        Me.lvgroups.SmallImageList = Me.ImageList1
        Me.lvgroups.TabIndex = 2
        Me.lvgroups.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Device Name"
        Me.ColumnHeader3.Width = 167
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Local Group Name"
        Me.ColumnHeader4.Width = 177
        '
        'bnrem2
        '
        Me.bnrem2.Location = New System.Drawing.Point(408, 376)
        Me.bnrem2.Name = "bnrem2"
        Me.bnrem2.Size = New System.Drawing.Size(64, 24)
        Me.bnrem2.TabIndex = 3
        Me.bnrem2.Text = "R&emove"
        '
        'bnadd
        '
        Me.bnadd.Location = New System.Drawing.Point(160, 200)
        Me.bnadd.Name = "bnadd"
        Me.bnadd.Size = New System.Drawing.Size(64, 24)
        Me.bnadd.TabIndex = 4
        Me.bnadd.Text = "&Add"
        '
        'bnok
        '
        Me.bnok.Location = New System.Drawing.Point(136, 488)
        Me.bnok.Name = "bnok"
        Me.bnok.Size = New System.Drawing.Size(64, 24)
        Me.bnok.TabIndex = 6
        Me.bnok.Text = "&Ok"
        '
        'bncancel
        '
        Me.bncancel.Location = New System.Drawing.Point(216, 488)
        Me.bncancel.Name = "bncancel"
        Me.bncancel.Size = New System.Drawing.Size(64, 24)
        Me.bncancel.TabIndex = 7
        Me.bncancel.Text = "&Cancel"
        '
        'bnhelp
        '
        Me.bnhelp.Location = New System.Drawing.Point(296, 488)
        Me.bnhelp.Name = "bnhelp"
        Me.bnhelp.Size = New System.Drawing.Size(64, 24)
        Me.bnhelp.TabIndex = 8
        Me.bnhelp.Text = "&Help"
        '
        'cbdomains
        '
        Me.cbdomains.Location = New System.Drawing.Point(120, 16)
        Me.cbdomains.Name = "cbdomains"
        Me.cbdomains.Size = New System.Drawing.Size(232, 21)
        Me.cbdomains.TabIndex = 9
        Me.cbdomains.Text = "ComboBox1"
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5})
        Me.ListView2.Location = New System.Drawing.Point(64, 240)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.TabIndex = 10
        Me.ListView2.View = System.Windows.Forms.View.Details
        Me.ListView2.Visible = False
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Width = 117
        '
        'ListView3
        '
        Me.ListView3.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6})
        Me.ListView3.Location = New System.Drawing.Point(32, 240)
        Me.ListView3.Name = "ListView3"
        Me.ListView3.TabIndex = 11
        Me.ListView3.View = System.Windows.Forms.View.Details
        Me.ListView3.Visible = False
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Width = 117
        '
        'sgroups
        '
        Me.sgroups.Location = New System.Drawing.Point(32, 248)
        Me.sgroups.Multiline = True
        Me.sgroups.Name = "sgroups"
        Me.sgroups.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.sgroups.Size = New System.Drawing.Size(408, 48)
        Me.sgroups.TabIndex = 12
        Me.sgroups.Text = ""
        '
        'bncheck
        '
        Me.bncheck.Location = New System.Drawing.Point(248, 200)
        Me.bncheck.Name = "bncheck"
        Me.bncheck.Size = New System.Drawing.Size(64, 24)
        Me.bncheck.TabIndex = 13
        Me.bncheck.Text = "C&heck"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 304)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(232, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Groups to be modified:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 232)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(232, 16)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Users and groups to be added to be removed:"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmRemfromGroup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(490, 533)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bncheck)
        Me.Controls.Add(Me.sgroups)
        Me.Controls.Add(Me.cbdomains)
        Me.Controls.Add(Me.bnhelp)
        Me.Controls.Add(Me.bncancel)
        Me.Controls.Add(Me.bnok)
        Me.Controls.Add(Me.bnadd)
        Me.Controls.Add(Me.bnrem2)
        Me.Controls.Add(Me.lvgroups)
        Me.Controls.Add(Me.lvUsersAndGroups)
        Me.Controls.Add(Me.ListView3)
        Me.Controls.Add(Me.ListView2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmRemfromGroup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remove from local Groups"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
