Partial Class DwEvents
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

    Friend WithEvents lvEvents As System.Windows.Forms.ListView
    Friend WithEvents cDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents cStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents cDatex As System.Windows.Forms.ColumnHeader
    Friend WithEvents ctimex As System.Windows.Forms.ColumnHeader
    Friend WithEvents cSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents cCat As System.Windows.Forms.ColumnHeader
    Friend WithEvents cEventID As System.Windows.Forms.ColumnHeader
    Friend WithEvents cTypex As System.Windows.Forms.ColumnHeader
    Friend WithEvents cUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents ctextx As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Help_Top As System.Windows.Forms.MenuItem
    Friend WithEvents events_help As System.Windows.Forms.MenuItem
    Friend WithEvents dweventmenu As System.Windows.Forms.ContextMenu
    Friend WithEvents clearall As System.Windows.Forms.MenuItem
    Friend WithEvents clearselect As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DwEvents))
        Me.lvEvents = New System.Windows.Forms.ListView
        Me.cDevice = New System.Windows.Forms.ColumnHeader
        Me.cStatus = New System.Windows.Forms.ColumnHeader
        Me.cDatex = New System.Windows.Forms.ColumnHeader
        Me.ctimex = New System.Windows.Forms.ColumnHeader
        Me.cSource = New System.Windows.Forms.ColumnHeader
        Me.cCat = New System.Windows.Forms.ColumnHeader
        Me.cEventID = New System.Windows.Forms.ColumnHeader
        Me.cTypex = New System.Windows.Forms.ColumnHeader
        Me.cUser = New System.Windows.Forms.ColumnHeader
        Me.ctextx = New System.Windows.Forms.ColumnHeader
        Me.dweventmenu = New System.Windows.Forms.ContextMenu
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.clearall = New System.Windows.Forms.MenuItem
        Me.clearselect = New System.Windows.Forms.MenuItem
        Me.Help_Top = New System.Windows.Forms.MenuItem
        Me.events_help = New System.Windows.Forms.MenuItem
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvEvents
        '
        Me.lvEvents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cDevice, Me.cStatus, Me.cDatex, Me.ctimex, Me.cSource, Me.cCat, Me.cEventID, Me.cTypex, Me.cUser, Me.ctextx})
        Me.lvEvents.ContextMenu = Me.dweventmenu
        Me.lvEvents.FullRowSelect = True
        Me.lvEvents.Location = New System.Drawing.Point(0, 24)
        Me.lvEvents.Name = "lvEvents"
        Me.lvEvents.Size = New System.Drawing.Size(664, 208)
        Me.lvEvents.SmallImageList = Me.ImageList1
        Me.lvEvents.TabIndex = 1
        Me.lvEvents.View = System.Windows.Forms.View.Details
        '
        'cDevice
        '
        Me.cDevice.Text = "Device"
        Me.cDevice.Width = 90
        '
        'cStatus
        '
        Me.cStatus.Text = "Status"
        Me.cStatus.Width = 89
        '
        'cDatex
        '
        Me.cDatex.Text = "Date"
        '
        'ctimex
        '
        Me.ctimex.Text = "Time"
        '
        'cSource
        '
        Me.cSource.Text = "Source"
        '
        'cCat
        '
        Me.cCat.Text = "Catagory"
        '
        'cEventID
        '
        Me.cEventID.Text = "EventID"
        '
        'cTypex
        '
        Me.cTypex.Text = "Computer"
        '
        'cUser
        '
        Me.cUser.Text = "User"
        '
        'ctextx
        '
        Me.ctextx.Text = "Text"
        Me.ctextx.Width = 316
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem4, Me.Help_Top})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3})
        Me.MenuItem1.Text = "&File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "&Save"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "&Close"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.clearall, Me.clearselect})
        Me.MenuItem4.Text = "&Entries"
        '
        'clearall
        '
        Me.clearall.Index = 0
        Me.clearall.Text = "&Clear All"
        '
        'clearselect
        '
        Me.clearselect.Index = 1
        Me.clearselect.Text = "Clear &selected"
        '
        'Help_Top
        '
        Me.Help_Top.Index = 2
        Me.Help_Top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.events_help})
        Me.Help_Top.Text = "&Help"
        '
        'events_help
        '
        Me.events_help.Index = 0
        Me.events_help.Text = "&About Events"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 245)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(664, 24)
        Me.StatusBar1.TabIndex = 2
        '
        'DwEvents
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(664, 269)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.lvEvents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "DwEvents"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Eventlog Events"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
