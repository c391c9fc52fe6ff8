Partial Class frSearchCri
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frSearchCri))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.sServers = New System.Windows.Forms.CheckBox
        Me.sWorkstations = New System.Windows.Forms.CheckBox
        Me.sWindows = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.sDefault = New System.Windows.Forms.CheckBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Button2 = New System.Windows.Forms.Button
        Me.cbinclude = New System.Windows.Forms.CheckBox
        Me.cbo = New System.Windows.Forms.CheckBox
        Me.bnhelp = New System.Windows.Forms.Button
        Me.cbnonwin = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Discovered Containers"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(408, 424)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 24)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "&Ok"
        '
        'sServers
        '
        Me.sServers.Location = New System.Drawing.Point(448, 40)
        Me.sServers.Name = "sServers"
        Me.sServers.Size = New System.Drawing.Size(144, 16)
        Me.sServers.TabIndex = 5
        Me.sServers.Text = "Ser&vers"
        '
        'sWorkstations
        '
        Me.sWorkstations.Location = New System.Drawing.Point(448, 64)
        Me.sWorkstations.Name = "sWorkstations"
        Me.sWorkstations.Size = New System.Drawing.Size(144, 16)
        Me.sWorkstations.TabIndex = 6
        Me.sWorkstations.Text = "&Workstations"
        '
        'sWindows
        '
        Me.sWindows.Location = New System.Drawing.Point(448, 88)
        Me.sWindows.Name = "sWindows"
        Me.sWindows.Size = New System.Drawing.Size(144, 16)
        Me.sWindows.TabIndex = 7
        Me.sWindows.Text = "W&indows Devices"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(496, 424)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "&Cancel"
        '
        'TreeView1
        '
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(16, 40)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(408, 144)
        Me.TreeView1.TabIndex = 12
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader4, Me.ColumnHeader3, Me.ColumnHeader5})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.LabelEdit = True
        Me.ListView1.Location = New System.Drawing.Point(16, 240)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(592, 144)
        Me.ListView1.TabIndex = 15
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Container"
        Me.ColumnHeader1.Width = 112
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Info"
        Me.ColumnHeader2.Width = 217
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Servers"
        Me.ColumnHeader4.Width = 99
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Workstations"
        Me.ColumnHeader3.Width = 97
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Windows"
        Me.ColumnHeader5.Width = 64
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(208, 200)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(56, 24)
        Me.Button4.TabIndex = 16
        Me.Button4.Text = "&Add"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(440, 200)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(56, 24)
        Me.Button5.TabIndex = 17
        Me.Button5.Text = "&Remove"
        '
        'sDefault
        '
        Me.sDefault.Location = New System.Drawing.Point(16, 432)
        Me.sDefault.Name = "sDefault"
        Me.sDefault.Size = New System.Drawing.Size(296, 16)
        Me.sDefault.TabIndex = 18
        Me.sDefault.Text = "Save the above settings as the default"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 466)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(682, 16)
        Me.StatusBar1.TabIndex = 19
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(324, 200)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(56, 24)
        Me.Button2.TabIndex = 23
        Me.Button2.Text = "A&dd All"
        '
        'cbinclude
        '
        Me.cbinclude.Location = New System.Drawing.Point(448, 128)
        Me.cbinclude.Name = "cbinclude"
        Me.cbinclude.Size = New System.Drawing.Size(136, 16)
        Me.cbinclude.TabIndex = 24
        Me.cbinclude.Text = "Use the include list"
        '
        'cbo
        '
        Me.cbo.Enabled = False
        Me.cbo.Location = New System.Drawing.Point(472, 144)
        Me.cbo.Name = "cbo"
        Me.cbo.Size = New System.Drawing.Size(168, 16)
        Me.cbo.TabIndex = 25
        Me.cbo.Text = "&Only for selected domains"
        '
        'bnhelp
        '
        Me.bnhelp.Location = New System.Drawing.Point(584, 424)
        Me.bnhelp.Name = "bnhelp"
        Me.bnhelp.Size = New System.Drawing.Size(72, 24)
        Me.bnhelp.TabIndex = 26
        Me.bnhelp.Text = "&Help"
        '
        'cbnonwin
        '
        Me.cbnonwin.Location = New System.Drawing.Point(472, 168)
        Me.cbnonwin.Name = "cbnonwin"
        Me.cbnonwin.Size = New System.Drawing.Size(176, 16)
        Me.cbnonwin.TabIndex = 27
        Me.cbnonwin.Text = "Include N&on Windows devices"
        '
        'frSearchCri
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(682, 482)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbnonwin)
        Me.Controls.Add(Me.bnhelp)
        Me.Controls.Add(Me.cbo)
        Me.Controls.Add(Me.cbinclude)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.sDefault)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.sWindows)
        Me.Controls.Add(Me.sWorkstations)
        Me.Controls.Add(Me.sServers)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frSearchCri"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Search Criteria"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents sServers As System.Windows.Forms.CheckBox
    Friend WithEvents sWorkstations As System.Windows.Forms.CheckBox
    Friend WithEvents sWindows As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents sDefault As System.Windows.Forms.CheckBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents cbinclude As System.Windows.Forms.CheckBox
    Friend WithEvents cbo As System.Windows.Forms.CheckBox
    Friend WithEvents bnhelp As System.Windows.Forms.Button
    Friend WithEvents cbnonwin As System.Windows.Forms.CheckBox
End Class
