Partial Class ReportFormC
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

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents File_top As System.Windows.Forms.MenuItem
    Friend WithEvents Exit_file As System.Windows.Forms.MenuItem
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents view_top As System.Windows.Forms.MenuItem
    Friend WithEvents rerun_view As System.Windows.Forms.MenuItem
    Friend WithEvents actions_top As System.Windows.Forms.MenuItem
    Friend WithEvents toolsmenu As System.Windows.Forms.ContextMenu
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents source_tools As System.Windows.Forms.MenuItem
    Friend WithEvents propsource As System.Windows.Forms.MenuItem
    Friend WithEvents explore_source As System.Windows.Forms.MenuItem
    Friend WithEvents remote_action As System.Windows.Forms.MenuItem
    Friend WithEvents props_remote As System.Windows.Forms.MenuItem
    Friend WithEvents explore_remote As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents updateSource As System.Windows.Forms.MenuItem
    Friend WithEvents updatedest As System.Windows.Forms.MenuItem
    Friend WithEvents deleteremote As System.Windows.Forms.MenuItem
    Friend WithEvents deletesource As System.Windows.Forms.MenuItem
    Friend WithEvents help_top As System.Windows.Forms.MenuItem
    Friend WithEvents index_help As System.Windows.Forms.MenuItem
    Friend WithEvents about_help As System.Windows.Forms.MenuItem
    Friend WithEvents aboutLB As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ReportFormC))
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.toolsmenu = New System.Windows.Forms.ContextMenu
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.File_top = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.Exit_file = New System.Windows.Forms.MenuItem
        Me.view_top = New System.Windows.Forms.MenuItem
        Me.rerun_view = New System.Windows.Forms.MenuItem
        Me.actions_top = New System.Windows.Forms.MenuItem
        Me.source_tools = New System.Windows.Forms.MenuItem
        Me.propsource = New System.Windows.Forms.MenuItem
        Me.explore_source = New System.Windows.Forms.MenuItem
        Me.updateSource = New System.Windows.Forms.MenuItem
        Me.deletesource = New System.Windows.Forms.MenuItem
        Me.remote_action = New System.Windows.Forms.MenuItem
        Me.props_remote = New System.Windows.Forms.MenuItem
        Me.explore_remote = New System.Windows.Forms.MenuItem
        Me.updatedest = New System.Windows.Forms.MenuItem
        Me.deleteremote = New System.Windows.Forms.MenuItem
        Me.help_top = New System.Windows.Forms.MenuItem
        Me.index_help = New System.Windows.Forms.MenuItem
        Me.about_help = New System.Windows.Forms.MenuItem
        Me.aboutLB = New System.Windows.Forms.MenuItem
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.ContextMenu = Me.toolsmenu
        Me.ListView1.Location = New System.Drawing.Point(8, 48)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(760, 504)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.File_top, Me.view_top, Me.actions_top, Me.help_top})
        '
        'File_top
        '
        Me.File_top.Index = 0
        Me.File_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.Exit_file})
        Me.File_top.Text = "&File"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "&Save Results"
        '
        'Exit_file
        '
        Me.Exit_file.Index = 1
        Me.Exit_file.Text = "E&xit"
        '
        'view_top
        '
        Me.view_top.Index = 1
        Me.view_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.rerun_view})
        Me.view_top.Text = "&View"
        '
        'rerun_view
        '
        Me.rerun_view.Index = 0
        Me.rerun_view.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.rerun_view.Text = "&Rerun report"
        '
        'actions_top
        '
        Me.actions_top.Index = 2
        Me.actions_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.source_tools, Me.remote_action})
        Me.actions_top.Text = "Actions"
        '
        'source_tools
        '
        Me.source_tools.Index = 0
        Me.source_tools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.propsource, Me.explore_source, Me.updateSource, Me.deletesource})
        Me.source_tools.Text = "&Source"
        '
        'propsource
        '
        Me.propsource.Index = 0
        Me.propsource.Text = "&Properties"
        '
        'explore_source
        '
        Me.explore_source.Index = 1
        Me.explore_source.Text = "&Explore"
        '
        'updateSource
        '
        Me.updateSource.Index = 2
        Me.updateSource.Text = "&Update From Destination"
        '
        'deletesource
        '
        Me.deletesource.Index = 3
        Me.deletesource.Text = "&Delete"
        '
        'remote_action
        '
        Me.remote_action.Index = 1
        Me.remote_action.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.props_remote, Me.explore_remote, Me.updatedest, Me.deleteremote})
        Me.remote_action.Text = "&Remote"
        '
        'props_remote
        '
        Me.props_remote.Index = 0
        Me.props_remote.Text = "P&roperties"
        '
        'explore_remote
        '
        Me.explore_remote.Index = 1
        Me.explore_remote.Text = "E&xplore"
        '
        'updatedest
        '
        Me.updatedest.Index = 2
        Me.updatedest.Text = "&Update from source"
        '
        'deleteremote
        '
        Me.deleteremote.Index = 3
        Me.deleteremote.Text = "&Delete"
        '
        'help_top
        '
        Me.help_top.Index = 3
        Me.help_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.index_help, Me.about_help, Me.aboutLB})
        Me.help_top.Text = "&Help"
        '
        'index_help
        '
        Me.index_help.Index = 0
        Me.index_help.Text = "&Index"
        '
        'about_help
        '
        Me.about_help.Index = 1
        Me.about_help.Text = "Help on &Reports"
        '
        'aboutLB
        '
        Me.aboutLB.Index = 2
        Me.aboutLB.Text = "&About LANBrowser"
        '
        'ListView2
        '
        Me.ListView2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView2.Location = New System.Drawing.Point(8, 16)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(752, 512)
        Me.ListView2.TabIndex = 1
        Me.ListView2.View = System.Windows.Forms.View.Details
        Me.ListView2.Visible = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 591)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(784, 22)
        Me.StatusBar1.TabIndex = 2
        Me.StatusBar1.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Text = "Status:"
        Me.StatusBarPanel1.Width = 384
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel2.Text = "Total:"
        Me.StatusBarPanel2.Width = 384
        '
        'ReportFormC
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 613)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.ListView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "ReportFormC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Comparison report"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
