Partial Class fInsertDev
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

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents enable_devices As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents remove_devices As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents include_checked As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents modify_devices As System.Windows.Forms.MenuItem
    Friend WithEvents noauto As System.Windows.Forms.MenuItem
    Friend WithEvents resolveIP As System.Windows.Forms.MenuItem
    Friend WithEvents help_top As System.Windows.Forms.MenuItem
    Friend WithEvents about_include As System.Windows.Forms.MenuItem
    Friend WithEvents Index_help As System.Windows.Forms.MenuItem
    Friend WithEvents cm As System.Windows.Forms.ContextMenu
    Friend WithEvents add_devices As System.Windows.Forms.MenuItem
    Friend WithEvents disable_devices As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents autoload_devices As System.Windows.Forms.MenuItem
    Friend WithEvents autoasspecified As System.Windows.Forms.MenuItem
    Friend WithEvents always_autoload As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents Groupchange As System.Windows.Forms.MenuItem
    Friend WithEvents changedomain As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fInsertDev))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.cm = New System.Windows.Forms.ContextMenu()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.add_devices = New System.Windows.Forms.MenuItem()
        Me.modify_devices = New System.Windows.Forms.MenuItem()
        Me.remove_devices = New System.Windows.Forms.MenuItem()
        Me.enable_devices = New System.Windows.Forms.MenuItem()
        Me.disable_devices = New System.Windows.Forms.MenuItem()
        Me.include_checked = New System.Windows.Forms.MenuItem()
        Me.resolveIP = New System.Windows.Forms.MenuItem()
        Me.autoload_devices = New System.Windows.Forms.MenuItem()
        Me.noauto = New System.Windows.Forms.MenuItem()
        Me.autoasspecified = New System.Windows.Forms.MenuItem()
        Me.always_autoload = New System.Windows.Forms.MenuItem()
        Me.Groupchange = New System.Windows.Forms.MenuItem()
        Me.changedomain = New System.Windows.Forms.MenuItem()
        Me.help_top = New System.Windows.Forms.MenuItem()
        Me.Index_help = New System.Windows.Forms.MenuItem()
        Me.about_include = New System.Windows.Forms.MenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader6})
        Me.ListView1.ContextMenu = Me.cm
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(8, 8)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(776, 360)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 10
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Device"
        Me.ColumnHeader1.Width = 121
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 68
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Domain"
        Me.ColumnHeader3.Width = 135
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Version"
        Me.ColumnHeader4.Width = 94
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "IP Address"
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Group"
        Me.ColumnHeader7.Width = 101
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Auto Load"
        Me.ColumnHeader8.Width = 72
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Enabled"
        Me.ColumnHeader6.Width = 79
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem3, Me.help_top})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem10, Me.MenuItem2})
        Me.MenuItem1.Text = "&File"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        Me.MenuItem6.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.MenuItem6.Text = "&Import"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 1
        Me.MenuItem10.Text = "&Save changes"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.MenuItem2.Text = "E&xit"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.add_devices, Me.modify_devices, Me.remove_devices, Me.enable_devices, Me.disable_devices, Me.include_checked, Me.autoload_devices, Me.resolveIP, Me.Groupchange, Me.changedomain})
        Me.MenuItem3.Text = "&Devices"
        '
        'add_devices
        '
        Me.add_devices.Index = 0
        Me.add_devices.Shortcut = System.Windows.Forms.Shortcut.Ins
        Me.add_devices.Text = "&Add"
        '
        'modify_devices
        '
        Me.modify_devices.Index = 1
        Me.modify_devices.Text = "&Modify"
        '
        'remove_devices
        '
        Me.remove_devices.Index = 2
        Me.remove_devices.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.remove_devices.Text = "&Remove"
        '
        'enable_devices
        '
        Me.enable_devices.Index = 3
        Me.enable_devices.Text = "&Enable"
        '
        'disable_devices
        '
        Me.disable_devices.Index = 4
        Me.disable_devices.Text = "&Disable"
        '
        'include_checked
        '
        Me.include_checked.Index = 5
        Me.include_checked.Text = "&Add checked devices"
        '
        'resolveIP
        '
        Me.resolveIP.Index = 7
        Me.resolveIP.Text = "&Resolve IP Address"
        '
        'autoload_devices
        '
        Me.autoload_devices.Index = 6
        Me.autoload_devices.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.noauto, Me.autoasspecified, Me.always_autoload})
        Me.autoload_devices.Text = "&Set to autoload"
        '
        'noauto
        '
        Me.noauto.Index = 0
        Me.noauto.Text = "&No"
        '
        'autoasspecified
        '
        Me.autoasspecified.Index = 1
        Me.autoasspecified.Text = "&As specified"
        '
        'always_autoload
        '
        Me.always_autoload.Index = 2
        Me.always_autoload.Text = "A&lways"
        '
        'Groupchange
        '
        Me.Groupchange.Index = 8
        Me.Groupchange.Text = "&Change Group"
        '
        'changedomain
        '
        Me.changedomain.Index = 9
        Me.changedomain.Text = "Change D&omain"
        '
        'help_top
        '
        Me.help_top.Index = 2
        Me.help_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Index_help, Me.about_include})
        Me.help_top.Text = "&Help"
        '
        'Index_help
        '
        Me.Index_help.Index = 0
        Me.Index_help.Text = "&Index"
        '
        'about_include
        '
        Me.about_include.Index = 1
        Me.about_include.Text = "&About the include list"
        '
        'fInsertDev
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 374)
        Me.Controls.Add(Me.ListView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "fInsertDev"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Devices"
        Me.ResumeLayout(False)

    End Sub

End Class
