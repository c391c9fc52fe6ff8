Imports System.IO
Imports System.Threading
Imports System.Management
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.ServiceProcess


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader18 = New System.Windows.Forms.ColumnHeader
        Me.LR = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader
        Me.lvpopup = New System.Windows.Forms.ContextMenu
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.file_top = New System.Windows.Forms.MenuItem
        Me.new_file = New System.Windows.Forms.MenuItem
        Me.open_file = New System.Windows.Forms.MenuItem
        Me.Save_file = New System.Windows.Forms.MenuItem
        Me.saveas_file = New System.Windows.Forms.MenuItem
        Me.clearlog_file = New System.Windows.Forms.MenuItem
        Me.options_file = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.pagesetup = New System.Windows.Forms.MenuItem
        Me.ppreview = New System.Windows.Forms.MenuItem
        Me.print_file = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.exit_file = New System.Windows.Forms.MenuItem
        Me.view_top = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.All_Columns_View = New System.Windows.Forms.MenuItem
        Me.Select_Columns_View = New System.Windows.Forms.MenuItem
        Me.alerts_view = New System.Windows.Forms.MenuItem
        Me.events_view = New System.Windows.Forms.MenuItem
        Me.Devices_top = New System.Windows.Forms.MenuItem
        Me.add_devices = New System.Windows.Forms.MenuItem
        Me.Remove_Devices = New System.Windows.Forms.MenuItem
        Me.Modify_Devices = New System.Windows.Forms.MenuItem
        Me.CheckNow_Devices = New System.Windows.Forms.MenuItem
        Me.runselectedEntries_devices = New System.Windows.Forms.MenuItem
        Me.enable_Devices = New System.Windows.Forms.MenuItem
        Me.Disable_Devices = New System.Windows.Forms.MenuItem
        Me.setDesc = New System.Windows.Forms.MenuItem
        Me.setnewtime_Devices = New System.Windows.Forms.MenuItem
        Me.notifym = New System.Windows.Forms.MenuItem
        Me.setemail = New System.Windows.Forms.MenuItem
        Me.setpopup = New System.Windows.Forms.MenuItem
        Me.setsend = New System.Windows.Forms.MenuItem
        Me.MyTools = New System.Windows.Forms.MenuItem
        Me.mgMyTools = New System.Windows.Forms.MenuItem
        Me.Timer_Top = New System.Windows.Forms.MenuItem
        Me.start_timer = New System.Windows.Forms.MenuItem
        Me.Stop_Timer = New System.Windows.Forms.MenuItem
        Me.Pause_Devices = New System.Windows.Forms.MenuItem
        Me.Resume_Devices = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.Toc_Help = New System.Windows.Forms.MenuItem
        Me.index_help = New System.Windows.Forms.MenuItem
        Me.about_help = New System.Windows.Forms.MenuItem
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpLog = New System.Windows.Forms.TabPage
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.tpAlerts = New System.Windows.Forms.TabPage
        Me.lvAlerts = New System.Windows.Forms.ListView
        Me.ColumnHeader19 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader20 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader21 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader22 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader23 = New System.Windows.Forms.ColumnHeader
        Me.alertmenu = New System.Windows.Forms.ContextMenu
        Me.ClearAlerts = New System.Windows.Forms.MenuItem
        Me.tpEvents = New System.Windows.Forms.TabPage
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
        Me.evMenu = New System.Windows.Forms.ContextMenu
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Panel1 = New System.Windows.Forms.StatusBarPanel
        Me.Panel2 = New System.Windows.Forms.StatusBarPanel
        Me.Panel3 = New System.Windows.Forms.StatusBarPanel
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.RestartTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.TabControl1.SuspendLayout()
        Me.tpLog.SuspendLayout()
        Me.tpAlerts.SuspendLayout()
        Me.tpEvents.SuspendLayout()
        CType(Me.Panel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Panel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Panel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader17, Me.ColumnHeader18, Me.LR, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15})
        Me.ListView1.ContextMenu = Me.lvpopup
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(0, 8)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListView1.Size = New System.Drawing.Size(616, 200)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Device"
        Me.ColumnHeader1.Width = 80
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Procedure"
        Me.ColumnHeader2.Width = 80
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Status"
        Me.ColumnHeader3.Width = 80
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Active"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader4.Width = 80
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Param1"
        Me.ColumnHeader5.Width = 80
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "Param2"
        Me.ColumnHeader17.Width = 50
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "Param3"
        Me.ColumnHeader18.Width = 50
        '
        'LR
        '
        Me.LR.Text = "Last Run"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Description"
        Me.ColumnHeader6.Width = 50
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Popup"
        Me.ColumnHeader7.Width = 50
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "SendTo"
        Me.ColumnHeader8.Width = 50
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Email"
        Me.ColumnHeader9.Width = 50
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Action"
        Me.ColumnHeader10.Width = 50
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Interval"
        Me.ColumnHeader11.Width = 50
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Time Left"
        Me.ColumnHeader12.Width = 50
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Start Time"
        Me.ColumnHeader13.Width = 50
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "Stop Time"
        Me.ColumnHeader14.Width = 50
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "Days"
        Me.ColumnHeader15.Width = 50
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.file_top, Me.view_top, Me.Devices_top, Me.Timer_Top, Me.MenuItem12})
        '
        'file_top
        '
        Me.file_top.Index = 0
        Me.file_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.new_file, Me.open_file, Me.Save_file, Me.saveas_file, Me.clearlog_file, Me.options_file, Me.MenuItem1, Me.pagesetup, Me.ppreview, Me.print_file, Me.MenuItem2, Me.exit_file})
        Me.file_top.Text = "&File"
        '
        'new_file
        '
        Me.new_file.Index = 0
        Me.new_file.Text = "&New"
        '
        'open_file
        '
        Me.open_file.Index = 1
        Me.open_file.Text = "&Open"
        '
        'Save_file
        '
        Me.Save_file.Index = 2
        Me.Save_file.Text = "&Save"
        '
        'saveas_file
        '
        Me.saveas_file.Index = 3
        Me.saveas_file.Text = "S&ave As.."
        '
        'clearlog_file
        '
        Me.clearlog_file.Index = 4
        Me.clearlog_file.Text = "&Clear Log"
        '
        'options_file
        '
        Me.options_file.Index = 5
        Me.options_file.Text = "&Options"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 6
        Me.MenuItem1.Text = "-"
        '
        'pagesetup
        '
        Me.pagesetup.Index = 7
        Me.pagesetup.Text = "Pa&ge Setup"
        '
        'ppreview
        '
        Me.ppreview.Index = 8
        Me.ppreview.Text = "P&rint Preview"
        '
        'print_file
        '
        Me.print_file.Index = 9
        Me.print_file.Text = "&Print"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 10
        Me.MenuItem2.Text = "-"
        '
        'exit_file
        '
        Me.exit_file.Index = 11
        Me.exit_file.Text = "E&xit"
        '
        'view_top
        '
        Me.view_top.Index = 1
        Me.view_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.alerts_view, Me.events_view})
        Me.view_top.Text = "&View"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.All_Columns_View, Me.Select_Columns_View})
        Me.MenuItem5.Text = "Columns"
        '
        'All_Columns_View
        '
        Me.All_Columns_View.Index = 0
        Me.All_Columns_View.Text = "All Columns"
        '
        'Select_Columns_View
        '
        Me.Select_Columns_View.Index = 1
        Me.Select_Columns_View.Text = "Select"
        '
        'alerts_view
        '
        Me.alerts_view.Index = 1
        Me.alerts_view.Text = "&Alerts"
        '
        'events_view
        '
        Me.events_view.Index = 2
        Me.events_view.Text = "&Events"
        '
        'Devices_top
        '
        Me.Devices_top.Index = 2
        Me.Devices_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.add_devices, Me.Remove_Devices, Me.Modify_Devices, Me.CheckNow_Devices, Me.runselectedEntries_devices, Me.enable_Devices, Me.Disable_Devices, Me.setDesc, Me.setnewtime_Devices, Me.notifym, Me.MyTools})
        Me.Devices_top.Text = "&Devices"
        '
        'add_devices
        '
        Me.add_devices.Index = 0
        Me.add_devices.Shortcut = System.Windows.Forms.Shortcut.Ins
        Me.add_devices.Text = "&Add"
        '
        'Remove_Devices
        '
        Me.Remove_Devices.Index = 1
        Me.Remove_Devices.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.Remove_Devices.Text = "&Remove"
        '
        'Modify_Devices
        '
        Me.Modify_Devices.Index = 2
        Me.Modify_Devices.Text = "&Modify"
        '
        'CheckNow_Devices
        '
        Me.CheckNow_Devices.Index = 3
        Me.CheckNow_Devices.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.CheckNow_Devices.Text = "&Check Now"
        '
        'runselectedEntries_devices
        '
        Me.runselectedEntries_devices.Index = 4
        Me.runselectedEntries_devices.Text = "&Run Selected Entries"
        '
        'enable_Devices
        '
        Me.enable_Devices.Index = 5
        Me.enable_Devices.Text = "&Enable"
        '
        'Disable_Devices
        '
        Me.Disable_Devices.Index = 6
        Me.Disable_Devices.Text = "&Disable"
        '
        'setDesc
        '
        Me.setDesc.Index = 7
        Me.setDesc.Text = "&Set Description"
        '
        'setnewtime_Devices
        '
        Me.setnewtime_Devices.Index = 8
        Me.setnewtime_Devices.Text = "&Set New Time"
        '
        'notifym
        '
        Me.notifym.Index = 9
        Me.notifym.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.setemail, Me.setpopup, Me.setsend})
        Me.notifym.Text = "&Notification"
        '
        'setemail
        '
        Me.setemail.Index = 0
        Me.setemail.Text = "Set &Email"
        '
        'setpopup
        '
        Me.setpopup.Index = 1
        Me.setpopup.Text = "Set &Popup"
        '
        'setsend
        '
        Me.setsend.Index = 2
        Me.setsend.Text = "Set Send &Message"
        '
        'MyTools
        '
        Me.MyTools.Index = 10
        Me.MyTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mgMyTools})
        Me.MyTools.Text = "&My Tools"
        '
        'mgMyTools
        '
        Me.mgMyTools.Index = 0
        Me.mgMyTools.Text = "&Manage My Tools"
        '
        'Timer_Top
        '
        Me.Timer_Top.Index = 3
        Me.Timer_Top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.start_timer, Me.Stop_Timer, Me.Pause_Devices, Me.Resume_Devices})
        Me.Timer_Top.Text = "&Timer"
        '
        'start_timer
        '
        Me.start_timer.Index = 0
        Me.start_timer.Text = "&Start"
        '
        'Stop_Timer
        '
        Me.Stop_Timer.Index = 1
        Me.Stop_Timer.Text = "S&top"
        '
        'Pause_Devices
        '
        Me.Pause_Devices.Index = 2
        Me.Pause_Devices.Text = "&Pause"
        '
        'Resume_Devices
        '
        Me.Resume_Devices.Index = 3
        Me.Resume_Devices.Text = "&Resume"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 4
        Me.MenuItem12.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Toc_Help, Me.index_help, Me.about_help})
        Me.MenuItem12.Text = "&Help"
        '
        'Toc_Help
        '
        Me.Toc_Help.Index = 0
        Me.Toc_Help.Text = "&Table of Contents"
        '
        'index_help
        '
        Me.index_help.Index = 1
        Me.index_help.Text = "&DEVWatch Help"
        '
        'about_help
        '
        Me.about_help.Index = 2
        Me.about_help.Text = "&About"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpLog)
        Me.TabControl1.Controls.Add(Me.tpAlerts)
        Me.TabControl1.Controls.Add(Me.tpEvents)
        Me.TabControl1.Location = New System.Drawing.Point(16, 232)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(584, 144)
        Me.TabControl1.TabIndex = 1
        '
        'tpLog
        '
        Me.tpLog.Controls.Add(Me.ListBox1)
        Me.tpLog.Location = New System.Drawing.Point(4, 22)
        Me.tpLog.Name = "tpLog"
        Me.tpLog.Size = New System.Drawing.Size(576, 118)
        Me.tpLog.TabIndex = 1
        Me.tpLog.Text = "Logfile"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(8, 8)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(560, 95)
        Me.ListBox1.TabIndex = 0
        '
        'tpAlerts
        '
        Me.tpAlerts.Controls.Add(Me.lvAlerts)
        Me.tpAlerts.Location = New System.Drawing.Point(4, 22)
        Me.tpAlerts.Name = "tpAlerts"
        Me.tpAlerts.Size = New System.Drawing.Size(576, 118)
        Me.tpAlerts.TabIndex = 0
        Me.tpAlerts.Text = "Alerts"
        '
        'lvAlerts
        '
        Me.lvAlerts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader19, Me.ColumnHeader20, Me.ColumnHeader21, Me.ColumnHeader22, Me.ColumnHeader23})
        Me.lvAlerts.ContextMenu = Me.alertmenu
        Me.lvAlerts.FullRowSelect = True
        Me.lvAlerts.Location = New System.Drawing.Point(8, 8)
        Me.lvAlerts.Name = "lvAlerts"
        Me.lvAlerts.Size = New System.Drawing.Size(560, 104)
        Me.lvAlerts.TabIndex = 0
        Me.lvAlerts.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Text = "Date"
        Me.ColumnHeader19.Width = 35
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = "Time"
        Me.ColumnHeader20.Width = 35
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = "AlertType"
        Me.ColumnHeader21.Width = 57
        '
        'ColumnHeader22
        '
        Me.ColumnHeader22.Text = "Device"
        Me.ColumnHeader22.Width = 46
        '
        'ColumnHeader23
        '
        Me.ColumnHeader23.Text = "Text"
        Me.ColumnHeader23.Width = 383
        '
        'alertmenu
        '
        Me.alertmenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ClearAlerts})
        '
        'ClearAlerts
        '
        Me.ClearAlerts.Index = 0
        Me.ClearAlerts.Text = "&Clear Item(s)"
        '
        'tpEvents
        '
        Me.tpEvents.Controls.Add(Me.lvEvents)
        Me.tpEvents.Location = New System.Drawing.Point(4, 22)
        Me.tpEvents.Name = "tpEvents"
        Me.tpEvents.Size = New System.Drawing.Size(576, 118)
        Me.tpEvents.TabIndex = 2
        Me.tpEvents.Text = "Events"
        '
        'lvEvents
        '
        Me.lvEvents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cDevice, Me.cStatus, Me.cDatex, Me.ctimex, Me.cSource, Me.cCat, Me.cEventID, Me.cTypex, Me.cUser, Me.ctextx})
        Me.lvEvents.ContextMenu = Me.evMenu
        Me.lvEvents.FullRowSelect = True
        Me.lvEvents.Location = New System.Drawing.Point(8, 8)
        Me.lvEvents.Name = "lvEvents"
        Me.lvEvents.Size = New System.Drawing.Size(560, 104)
        Me.lvEvents.SmallImageList = Me.ImageList1
        Me.lvEvents.TabIndex = 0
        Me.lvEvents.View = System.Windows.Forms.View.Details
        '
        'cDevice
        '
        Me.cDevice.Text = "Device"
        Me.cDevice.Width = 87
        '
        'cStatus
        '
        Me.cStatus.Text = "Status"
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
        'evMenu
        '
        Me.evMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4})
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 0
        Me.MenuItem4.Text = "&Clear"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 385)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Panel1, Me.Panel2, Me.Panel3})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(616, 16)
        Me.StatusBar1.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Width = 300
        '
        'Panel2
        '
        Me.Panel2.Width = 300
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "LANBrows20.chm"
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Location = New System.Drawing.Point(140, 83)
        Me.PrintPreviewDialog1.MinimumSize = New System.Drawing.Size(375, 250)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.TransparencyKey = System.Drawing.Color.Empty
        Me.PrintPreviewDialog1.Visible = False
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(616, 401)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ListView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DEVWatch"
        Me.TabControl1.ResumeLayout(False)
        Me.tpLog.ResumeLayout(False)
        Me.tpAlerts.ResumeLayout(False)
        Me.tpEvents.ResumeLayout(False)
        CType(Me.Panel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Panel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Panel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Closes this form when File &gt; Exit is chosen.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit_file.Click
        Me.Close()
    End Sub

#Region "ListView population"

    ''' <summary>
    ''' Appends one ListView1 row per entry without clearing the list first, so callers must clear
    ''' it beforehand or rows will be duplicated. Row positions match Entries indexes only when the
    ''' list starts empty.
    ''' </summary>
    Private Sub ShowAllEntries()

        Dim MyEntry As DWGMod.DWEntries
        Dim i As Integer, j As Integer
        Dim sval As ListViewItem
        Dim ssize As Integer
        ' Declared with MaxCols as its upper bound so it can hold every column. It is reused and
        ' shrunk from one entry to the next.
        Dim MyString(MaxCols) As String
        Dim removecols As Integer
        Dim stime As String

        ' Builds one row per entry, so Entries and the list rows match one to one.
        For j = 0 To UBound(Entries)
            MyEntry = Entries(j)
            ' Get the string array to hold aall the text
            ' Note that array is bigger than columns in listview, but size
            ' of array is set to actually visible columns
            MyString(0) = MyEntry.node
            MyString(1) = MyEntry.service
            ' Status is always set to a dash here. Nothing in this method writes a real status.
            MyString(2) = "-"
            If MyEntry.Isactive Then
                MyString(3) = "Y"
                removecols = 0
            Else
                MyString(3) = "N"
                removecols = 1
            End If

            ' Columns 0 to 3 are always shown; each visible optional column takes the next free
            ' slot, in the same order as the ListView columns. If only Param1 and Days are
            ' visible, Param1 lands in 4 and Days in 5. Reordering these blocks would put text
            ' under the wrong headers.
            ssize = 4
            If IsColVisible("PARAM1") Then
                MyString(ssize) = MyEntry.param1
                ssize = ssize + 1
            End If
            If IsColVisible("PARAM2") Then
                MyString(ssize) = MyEntry.param2
                ssize = ssize + 1
            End If
            If IsColVisible("PARAM3") Then
                MyString(ssize) = MyEntry.param3
                ssize = ssize + 1
            End If
            ' The Last Run column is filled from param4.
            If IsColVisible("LAST RUN") Then
                MyString(ssize) = MyEntry.param4
                ssize = ssize + 1
            End If
            If IsColVisible("DESCRIPTION") Then
                MyString(ssize) = MyEntry.Description
                ssize = ssize + 1
            End If
            If IsColVisible("POPUP") Then
                ' The Boolean popup flag is shown as Y or N, the same way Active is.
                If MyEntry.popup Then MyString(ssize) = "Y" Else MyString(ssize) = "N"
                ssize = ssize + 1
            End If
            If IsColVisible("SENDTO") Then
                MyString(ssize) = MyEntry.SendMsgTo
                ssize = ssize + 1
            End If
            If IsColVisible("EMAIL") Then
                MyString(ssize) = MyEntry.mailuser
                ssize = ssize + 1
            End If
            If IsColVisible("ACTION") Then
                MyString(ssize) = MyEntry.action
                ssize = ssize + 1
            End If
            If IsColVisible("INTERVAL") Then
                MyString(ssize) = MyEntry.interval
                ssize = ssize + 1
            End If
            If IsColVisible("TIME LEFT") Then
                ' Left blank here and filled in later by ShowTimeLeft.
                MyString(ssize) = ""
                ssize = ssize + 1
            End If
            If IsColVisible("START TIME") Then
                MyString(ssize) = MyEntry.starttime
                ssize = ssize + 1
            End If
            If IsColVisible("STOP TIME") Then
                MyString(ssize) = MyEntry.endtime
                ssize = ssize + 1
            End If
            If IsColVisible("DAYS") Then
                MyString(ssize) = MyEntry.DaysOfWeek
                ssize = ssize + 1
            End If

            ' Cuts the array to indices 0 to ssize, so the ListViewItem gets one sub-item per slot
            ' rather than MaxCols+1. For example, with only Param1 visible, ssize ends at 5. Later
            ' entries reuse this smaller array. That works because column visibility, and so
            ' ssize, stays the same for every entry in one call.
            ReDim Preserve MyString(ssize)

            sval = New ListViewItem(MyString)
            ' The row keeps its index into Entries so it can be traced back to its entry.
            sval.Tag = j
            ' Picks the row picture from the entry's CurrentlyAlerted flag.
            If Entries(j).CurrentlyAlerted Then
                sval.ImageIndex = AlertIcon()
            Else
                sval.ImageIndex = 0
            End If
            ListView1.Items.Add(sval)
        Next j

    End Sub

    Private Function AlertIcon() As Integer

        ' Alerted rows take a different picture from ImageList1 than the 0 used for normal rows.
        Return 4

    End Function

    ''' <summary>
    ''' Writes Timel into the Time Left cell of the row at position index in ListView1. Its column
    ''' is found by header name through GetColIndex, so the cell stays correct whichever optional
    ''' columns are shown.
    ''' </summary>
    Private Sub ShowTimeLeft(ByVal index As Integer, ByVal Timel As String)
        '  end the list view subitem for timel value

        Dim itindex As Integer

        itindex = GetColIndex("TIME LEFT")
        ' Column 0 is always Device, so a result of 0 is taken to mean there is no visible Time
        ' Left column, and the row is left unchanged.
        If itindex = 0 Then Exit Sub
        ' index must be a valid row in ListView1. It matches an Entries index only when
        ' ShowAllEntries filled an empty list.
        ListView1.Items(index).SubItems(itindex).Text = Timel

    End Sub

#End Region

End Class
