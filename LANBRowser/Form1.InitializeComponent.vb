Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Security.Permissions
Imports System.DirectoryServices
Imports System.ServiceProcess
Imports System.Management
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Device = New System.Windows.Forms.ColumnHeader
        Me.DeviceType = New System.Windows.Forms.ColumnHeader
        Me.DomainWk = New System.Windows.Forms.ColumnHeader
        Me.dVersion = New System.Windows.Forms.ColumnHeader
        Me.IPAddress = New System.Windows.Forms.ColumnHeader
        Me.adspath = New System.Windows.Forms.ColumnHeader
        Me.tpopup_Srv = New System.Windows.Forms.ContextMenu
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Tools_Top = New System.Windows.Forms.MenuItem
        Me.sysinfo_tools = New System.Windows.Forms.MenuItem
        Me.connections_tools = New System.Windows.Forms.MenuItem
        Me.CpuUtil_Tools = New System.Windows.Forms.MenuItem
        Me.diskinfo_tools = New System.Windows.Forms.MenuItem
        Me.events_tools = New System.Windows.Forms.MenuItem
        Me.explore_tools = New System.Windows.Forms.MenuItem
        Me.hotfix_tools = New System.Windows.Forms.MenuItem
        Me.IIS_tools = New System.Windows.Forms.MenuItem
        Me.installedApps_tools = New System.Windows.Forms.MenuItem
        Me.loggedonLocally_tools = New System.Windows.Forms.MenuItem
        Me.networkinfo_tools = New System.Windows.Forms.MenuItem
        Me.openfiles_tools = New System.Windows.Forms.MenuItem
        Me.process_tools = New System.Windows.Forms.MenuItem
        Me.remotetime_tools = New System.Windows.Forms.MenuItem
        Me.runCommand = New System.Windows.Forms.MenuItem
        Me.schedjobs_tools = New System.Windows.Forms.MenuItem
        Me.Services_tools = New System.Windows.Forms.MenuItem
        Me.InstServ_Tools = New System.Windows.Forms.MenuItem
        Me.ShowServ_tools = New System.Windows.Forms.MenuItem
        Me.shares_tools = New System.Windows.Forms.MenuItem
        Me.mnNewshare = New System.Windows.Forms.MenuItem
        Me.disShares = New System.Windows.Forms.MenuItem
        Me.sendmsg_tools = New System.Windows.Forms.MenuItem
        Me.sysuptime_tools = New System.Windows.Forms.MenuItem
        Me.TerminalServ_tools = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.Users_Tools = New System.Windows.Forms.MenuItem
        Me.detailed_user_tools = New System.Windows.Forms.MenuItem
        Me.Simple_users_tools = New System.Windows.Forms.MenuItem
        Me.Groups_tools = New System.Windows.Forms.MenuItem
        Me.createUsers_Tools = New System.Windows.Forms.MenuItem
        Me.createGroups_tools = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.InsertDevice_tools = New System.Windows.Forms.MenuItem
        Me.Tools_Remove = New System.Windows.Forms.MenuItem
        Me.manedit_tools = New System.Windows.Forms.MenuItem
        Me.Shutdown_tools = New System.Windows.Forms.MenuItem
        Me.SendToDW_tools = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.ping_tools = New System.Windows.Forms.MenuItem
        Me.TraceRoute_tools = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.MyTools_Main = New System.Windows.Forms.MenuItem
        Me.MgMytools = New System.Windows.Forms.MenuItem
        Me.connectas_tools = New System.Windows.Forms.MenuItem
        Me.View_Top = New System.Windows.Forms.MenuItem
        Me.newDomains = New System.Windows.Forms.MenuItem
        Me.refresh_view = New System.Windows.Forms.MenuItem
        Me.log_view = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.tasklist_view = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.File_top = New System.Windows.Forms.MenuItem
        Me.newWindow_File = New System.Windows.Forms.MenuItem
        Me.load_file = New System.Windows.Forms.MenuItem
        Me.save_file = New System.Windows.Forms.MenuItem
        Me.saveselect_File = New System.Windows.Forms.MenuItem
        Me.autoload_save = New System.Windows.Forms.MenuItem
        Me.Verify_file = New System.Windows.Forms.MenuItem
        Me.pagesetup_file = New System.Windows.Forms.MenuItem
        Me.ppreview = New System.Windows.Forms.MenuItem
        Me.Print_file = New System.Windows.Forms.MenuItem
        Me.settings_file = New System.Windows.Forms.MenuItem
        Me.exit_file = New System.Windows.Forms.MenuItem
        Me.Start_Here = New System.Windows.Forms.MenuItem
        Me.Registry_top = New System.Windows.Forms.MenuItem
        Me.searchReg_registry = New System.Windows.Forms.MenuItem
        Me.Enterprise_top = New System.Windows.Forms.MenuItem
        Me.Users_Enterprise = New System.Windows.Forms.MenuItem
        Me.DomUsers_Users_ent = New System.Windows.Forms.MenuItem
        Me.specificProperties_domuser_users_ent = New System.Windows.Forms.MenuItem
        Me.Allprops_domusers_ent = New System.Windows.Forms.MenuItem
        Me.LocUsers_Users_Ent = New System.Windows.Forms.MenuItem
        Me.Groups_Enterprise = New System.Windows.Forms.MenuItem
        Me.domGroups_Groups_Ent = New System.Windows.Forms.MenuItem
        Me.LocGroups_Groups_Ent = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.Hardware_Enterprise = New System.Windows.Forms.MenuItem
        Me.searchbyou_computer_ent = New System.Windows.Forms.MenuItem
        Me.Computer_searchbyComp_ent = New System.Windows.Forms.MenuItem
        Me.Connections_Enterprise = New System.Windows.Forms.MenuItem
        Me.Compliance_Top = New System.Windows.Forms.MenuItem
        Me.mnCPu_util_Ent = New System.Windows.Forms.MenuItem
        Me.DiskInfo_Enterprise = New System.Windows.Forms.MenuItem
        Me.Eventlogs_enterprise = New System.Windows.Forms.MenuItem
        Me.InstalledApps_ent = New System.Windows.Forms.MenuItem
        Me.allprog_installedapps_ent = New System.Windows.Forms.MenuItem
        Me.searchfor_instapp_ent = New System.Windows.Forms.MenuItem
        Me.hotfixes_ent = New System.Windows.Forms.MenuItem
        Me.searchfor_hotfix_ent = New System.Windows.Forms.MenuItem
        Me.Display_hotfix_ent = New System.Windows.Forms.MenuItem
        Me.iisinfo_ent = New System.Windows.Forms.MenuItem
        Me.LoggedOnLocally_Ent = New System.Windows.Forms.MenuItem
        Me.Netinfo_Enterprise = New System.Windows.Forms.MenuItem
        Me.Openfiles_enterprise = New System.Windows.Forms.MenuItem
        Me.Processes_ent = New System.Windows.Forms.MenuItem
        Me.RemoteTime_ent = New System.Windows.Forms.MenuItem
        Me.ScheduledJobs_Ent = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.Services_Ent = New System.Windows.Forms.MenuItem
        Me.Shares_enterprise = New System.Windows.Forms.MenuItem
        Me.sysuptime_ent = New System.Windows.Forms.MenuItem
        Me.Shutdown_ent = New System.Windows.Forms.MenuItem
        Me.term_serv_ent = New System.Windows.Forms.MenuItem
        Me.Bydomain_termserv_ent = New System.Windows.Forms.MenuItem
        Me.termserv_bydev_ent = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.Enclusions_Ent = New System.Windows.Forms.MenuItem
        Me.Favorites_top = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.Qedit = New System.Windows.Forms.MenuItem
        Me.user_qedit = New System.Windows.Forms.MenuItem
        Me.Group_Qedit = New System.Windows.Forms.MenuItem
        Me.resetpwd_qedit = New System.Windows.Forms.MenuItem
        Me.enable_qedit = New System.Windows.Forms.MenuItem
        Me.lockacct_qedit = New System.Windows.Forms.MenuItem
        Me.unlockqedit = New System.Windows.Forms.MenuItem
        Me.files_top = New System.Windows.Forms.MenuItem
        Me.ntfsperms_fileserv = New System.Windows.Forms.MenuItem
        Me.fileprop_fileserv = New System.Windows.Forms.MenuItem
        Me.filecont_fileserv = New System.Windows.Forms.MenuItem
        Me.filecomp_fileserv = New System.Windows.Forms.MenuItem
        Me.copyfiles_fileserv = New System.Windows.Forms.MenuItem
        Me.devwatch_top = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.launchdevwatch_devwatch = New System.Windows.Forms.MenuItem
        Me.serv_settings_devwatch = New System.Windows.Forms.MenuItem
        Me.stop_service_settings_devwatch = New System.Windows.Forms.MenuItem
        Me.start_service_settings_devwatch = New System.Windows.Forms.MenuItem
        Me.viewentries_devwatch = New System.Windows.Forms.MenuItem
        Me.alarms_devwatch = New System.Windows.Forms.MenuItem
        Me.events_devwatch = New System.Windows.Forms.MenuItem
        Me.Log_devwatch = New System.Windows.Forms.MenuItem
        Me.Help_Top = New System.Windows.Forms.MenuItem
        Me.index_help = New System.Windows.Forms.MenuItem
        Me.TOC_Help = New System.Windows.Forms.MenuItem
        Me.LicenseInfo_help = New System.Windows.Forms.MenuItem
        Me.checkupdates_help = New System.Windows.Forms.MenuItem
        Me.about_help = New System.Windows.Forms.MenuItem
        Me.LocUsers_Ent = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbPrint = New System.Windows.Forms.ToolBarButton
        Me.tbExit = New System.Windows.Forms.ToolBarButton
        Me.tbRefresh = New System.Windows.Forms.ToolBarButton
        Me.tbsave = New System.Windows.Forms.ToolBarButton
        Me.tbsavesel = New System.Windows.Forms.ToolBarButton
        Me.tbsaveAuto = New System.Windows.Forms.ToolBarButton
        Me.tbSearch = New System.Windows.Forms.ToolBarButton
        Me.tbServices = New System.Windows.Forms.ToolBarButton
        Me.tbdrive = New System.Windows.Forms.ToolBarButton
        Me.tbShares = New System.Windows.Forms.ToolBarButton
        Me.tbConnections = New System.Windows.Forms.ToolBarButton
        Me.tbLocalUsers = New System.Windows.Forms.ToolBarButton
        Me.tbDomainUsers = New System.Windows.Forms.ToolBarButton
        Me.tbLocalGroups = New System.Windows.Forms.ToolBarButton
        Me.tbDomaingroups = New System.Windows.Forms.ToolBarButton
        Me.tbEventlogs = New System.Windows.Forms.ToolBarButton
        Me.tbopf = New System.Windows.Forms.ToolBarButton
        Me.tbproc = New System.Windows.Forms.ToolBarButton
        Me.tbinst = New System.Windows.Forms.ToolBarButton
        Me.Netinfo = New System.Windows.Forms.ToolBarButton
        Me.Compinfo = New System.Windows.Forms.ToolBarButton
        Me.Termserv = New System.Windows.Forms.ToolBarButton
        Me.tbSched = New System.Windows.Forms.ToolBarButton
        Me.tbExplore = New System.Windows.Forms.ToolBarButton
        Me.InsertDev = New System.Windows.Forms.ToolBarButton
        Me.remdev = New System.Windows.Forms.ToolBarButton
        Me.NTFSPerms = New System.Windows.Forms.ToolBarButton
        Me.fileprop = New System.Windows.Forms.ToolBarButton
        Me.filecont = New System.Windows.Forms.ToolBarButton
        Me.filecomp = New System.Windows.Forms.ToolBarButton
        Me.ficopy = New System.Windows.Forms.ToolBarButton
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Status = New System.Windows.Forms.StatusBarPanel
        Me.JobCount = New System.Windows.Forms.StatusBarPanel
        Me.JobStatus = New System.Windows.Forms.StatusBarPanel
        Me.UserInfo = New System.Windows.Forms.StatusBarPanel
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.subnetmenu = New System.Windows.Forms.ContextMenu
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.mt = New System.Windows.Forms.ContextMenu
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.Status, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.JobCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.JobStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Device, Me.DeviceType, Me.DomainWk, Me.dVersion, Me.IPAddress, Me.adspath})
        Me.ListView1.ContextMenu = Me.tpopup_Srv
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(8, 48)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(768, 368)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Device
        '
        Me.Device.Text = "Device"
        Me.Device.Width = 120
        '
        'DeviceType
        '
        Me.DeviceType.Text = "Type"
        Me.DeviceType.Width = 110
        '
        'DomainWk
        '
        Me.DomainWk.Text = "Domain"
        Me.DomainWk.Width = 120
        '
        'dVersion
        '
        Me.dVersion.Text = "Version"
        '
        'IPAddress
        '
        Me.IPAddress.Text = "IP Address"
        Me.IPAddress.Width = 120
        '
        'adspath
        '
        Me.adspath.Text = "Location"
        Me.adspath.Width = 229
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Tools_Top
        '
        Me.Tools_Top.Index = 5
        Me.Tools_Top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.sysinfo_tools, Me.connections_tools, Me.CpuUtil_Tools, Me.diskinfo_tools, Me.events_tools, Me.explore_tools, Me.hotfix_tools, Me.IIS_tools, Me.installedApps_tools, Me.loggedonLocally_tools, Me.networkinfo_tools, Me.openfiles_tools, Me.process_tools, Me.remotetime_tools, Me.runCommand, Me.schedjobs_tools, Me.Services_tools, Me.shares_tools, Me.sendmsg_tools, Me.sysuptime_tools, Me.TerminalServ_tools, Me.MenuItem13, Me.Users_Tools, Me.Groups_tools, Me.createUsers_Tools, Me.createGroups_tools, Me.MenuItem14, Me.InsertDevice_tools, Me.Tools_Remove, Me.manedit_tools, Me.Shutdown_tools, Me.SendToDW_tools, Me.MenuItem12, Me.ping_tools, Me.TraceRoute_tools, Me.MenuItem11, Me.MenuItem22, Me.MenuItem23, Me.MyTools_Main, Me.connectas_tools})
        Me.Tools_Top.Text = "&Tools"
        '
        'sysinfo_tools
        '
        Me.sysinfo_tools.Index = 0
        Me.sysinfo_tools.Text = "Comp&uter Information"
        '
        'connections_tools
        '
        Me.connections_tools.Index = 1
        Me.connections_tools.Text = "&Connections"
        '
        'CpuUtil_Tools
        '
        Me.CpuUtil_Tools.Index = 2
        Me.CpuUtil_Tools.Text = "Cpu Utili&zation"
        '
        'diskinfo_tools
        '
        Me.diskinfo_tools.Index = 3
        Me.diskinfo_tools.Text = "&Disk Information"
        '
        'events_tools
        '
        Me.events_tools.Index = 4
        Me.events_tools.Text = "EventLogs"
        '
        'explore_tools
        '
        Me.explore_tools.Index = 5
        Me.explore_tools.Text = "E&xplore"
        '
        'hotfix_tools
        '
        Me.hotfix_tools.Index = 6
        Me.hotfix_tools.Text = "&Hotfixes"
        '
        'IIS_tools
        '
        Me.IIS_tools.Index = 7
        Me.IIS_tools.Text = "&IIS Information"
        '
        'installedApps_tools
        '
        Me.installedApps_tools.Index = 8
        Me.installedApps_tools.Text = "I&nstalled programs"
        '
        'loggedonLocally_tools
        '
        Me.loggedonLocally_tools.Index = 9
        Me.loggedonLocally_tools.Text = "Logged On Locally"
        '
        'networkinfo_tools
        '
        Me.networkinfo_tools.Index = 10
        Me.networkinfo_tools.Text = "Network Information"
        '
        'openfiles_tools
        '
        Me.openfiles_tools.Index = 11
        Me.openfiles_tools.Text = "&Open Files"
        '
        'process_tools
        '
        Me.process_tools.Index = 12
        Me.process_tools.Text = "Proc&esses"
        '
        'remotetime_tools
        '
        Me.remotetime_tools.Index = 13
        Me.remotetime_tools.Text = "Remote &Time"
        '
        'runCommand
        '
        Me.runCommand.Index = 14
        Me.runCommand.Text = "&Run a command "
        '
        'schedjobs_tools
        '
        Me.schedjobs_tools.Index = 15
        Me.schedjobs_tools.Text = "Scheduled Jobs"
        '
        'Services_tools
        '
        Me.Services_tools.Index = 16
        Me.Services_tools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.InstServ_Tools, Me.ShowServ_tools})
        Me.Services_tools.Text = "&Services"
        '
        'InstServ_Tools
        '
        Me.InstServ_Tools.Index = 0
        Me.InstServ_Tools.Text = "&Install Service"
        '
        'ShowServ_tools
        '
        Me.ShowServ_tools.Index = 1
        Me.ShowServ_tools.Text = "Show Ser&vices"
        '
        'shares_tools
        '
        Me.shares_tools.Index = 17
        Me.shares_tools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnNewshare, Me.disShares})
        Me.shares_tools.Text = "S&hares"
        '
        'mnNewshare
        '
        Me.mnNewshare.Index = 0
        Me.mnNewshare.Text = "&New Share"
        '
        'disShares
        '
        Me.disShares.Index = 1
        Me.disShares.Text = "&Display Shares"
        '
        'sendmsg_tools
        '
        Me.sendmsg_tools.Index = 18
        Me.sendmsg_tools.Text = "Send &message"
        '
        'sysuptime_tools
        '
        Me.sysuptime_tools.Index = 19
        Me.sysuptime_tools.Text = "System Up Time"
        '
        'TerminalServ_tools
        '
        Me.TerminalServ_tools.Index = 20
        Me.TerminalServ_tools.Text = "&Terminal Services Connections"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 21
        Me.MenuItem13.Text = "-"
        '
        'Users_Tools
        '
        Me.Users_Tools.Index = 22
        Me.Users_Tools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.detailed_user_tools, Me.Simple_users_tools})
        Me.Users_Tools.Text = "&Users"
        '
        'detailed_user_tools
        '
        Me.detailed_user_tools.Index = 0
        Me.detailed_user_tools.Text = "&Detailed"
        '
        'Simple_users_tools
        '
        Me.Simple_users_tools.Index = 1
        Me.Simple_users_tools.Text = "&Non detailed"
        '
        'Groups_tools
        '
        Me.Groups_tools.Index = 23
        Me.Groups_tools.Text = "Groups"
        '
        'createUsers_Tools
        '
        Me.createUsers_Tools.Index = 24
        Me.createUsers_Tools.Text = "Create &Users"
        '
        'createGroups_tools
        '
        Me.createGroups_tools.Index = 25
        Me.createGroups_tools.Text = "Create &Groups"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 26
        Me.MenuItem14.Text = "-"
        '
        'InsertDevice_tools
        '
        Me.InsertDevice_tools.Index = 27
        Me.InsertDevice_tools.Shortcut = System.Windows.Forms.Shortcut.Ins
        Me.InsertDevice_tools.Text = "&Insert a Device"
        '
        'Tools_Remove
        '
        Me.Tools_Remove.Index = 28
        Me.Tools_Remove.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.Tools_Remove.Text = "&Remove"
        '
        'manedit_tools
        '
        Me.manedit_tools.Index = 29
        Me.manedit_tools.Text = "&Manually edit entry"
        '
        'Shutdown_tools
        '
        Me.Shutdown_tools.Index = 30
        Me.Shutdown_tools.Text = "&Shutdown/Restart"
        '
        'SendToDW_tools
        '
        Me.SendToDW_tools.Index = 31
        Me.SendToDW_tools.Text = "Send To Dev&Watch"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 32
        Me.MenuItem12.Text = "-"
        '
        'ping_tools
        '
        Me.ping_tools.Index = 33
        Me.ping_tools.Text = "&Ping"
        '
        'TraceRoute_tools
        '
        Me.TraceRoute_tools.Index = 34
        Me.TraceRoute_tools.Text = "&Trace Route"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 35
        Me.MenuItem11.Text = "-"
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 36
        Me.MenuItem22.Text = "Map Network Drive"
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 37
        Me.MenuItem23.Text = "Disconnect Network Drive"
        '
        'MyTools_Main
        '
        Me.MyTools_Main.Index = 38
        Me.MyTools_Main.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MgMytools})
        Me.MyTools_Main.Text = "&MyTools"
        '
        'MgMytools
        '
        Me.MgMytools.Index = 0
        Me.MgMytools.Text = "&Manage My tools"
        '
        'connectas_tools
        '
        Me.connectas_tools.Index = 39
        Me.connectas_tools.Text = "Connect &as"
        '
        'View_Top
        '
        Me.View_Top.Index = 3
        Me.View_Top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.newDomains, Me.refresh_view, Me.log_view, Me.MenuItem16, Me.tasklist_view, Me.MenuItem1, Me.MenuItem2})
        Me.View_Top.Text = "&View"
        '
        'newDomains
        '
        Me.newDomains.Index = 0
        Me.newDomains.Text = "Domains"
        '
        'refresh_view
        '
        Me.refresh_view.Index = 1
        Me.refresh_view.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.refresh_view.Text = "&Refresh"
        '
        'log_view
        '
        Me.log_view.Index = 2
        Me.log_view.Text = "&System log"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 3
        Me.MenuItem16.Text = "&Change log"
        '
        'tasklist_view
        '
        Me.tasklist_view.Index = 4
        Me.tasklist_view.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.tasklist_view.Text = "&Task List"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        Me.MenuItem1.Text = "-"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 6
        Me.MenuItem2.Text = "By Subnets"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.File_top, Me.Start_Here, Me.Registry_top, Me.View_Top, Me.Enterprise_top, Me.Tools_Top, Me.Favorites_top, Me.Qedit, Me.files_top, Me.devwatch_top, Me.Help_Top})
        '
        'File_top
        '
        Me.File_top.Index = 0
        Me.File_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.newWindow_File, Me.load_file, Me.save_file, Me.saveselect_File, Me.autoload_save, Me.Verify_file, Me.pagesetup_file, Me.ppreview, Me.Print_file, Me.settings_file, Me.exit_file})
        Me.File_top.Text = "&File"
        '
        'newWindow_File
        '
        Me.newWindow_File.Index = 0
        Me.newWindow_File.Text = "&Run LANBrowser as.."
        Me.newWindow_File.Visible = False
        '
        'load_file
        '
        Me.load_file.Index = 1
        Me.load_file.Text = "&Load"
        '
        'save_file
        '
        Me.save_file.Index = 2
        Me.save_file.Text = "&Save"
        '
        'saveselect_File
        '
        Me.saveselect_File.Index = 3
        Me.saveselect_File.Text = "Sa&ve selected"
        '
        'autoload_save
        '
        Me.autoload_save.Index = 4
        Me.autoload_save.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.autoload_save.Text = "Save as A&utoLoad"
        '
        'Verify_file
        '
        Me.Verify_file.Index = 5
        Me.Verify_file.Text = "&Verify Devices"
        '
        'pagesetup_file
        '
        Me.pagesetup_file.Index = 6
        Me.pagesetup_file.Text = "Pa&ge Setup"
        '
        'ppreview
        '
        Me.ppreview.Index = 7
        Me.ppreview.Text = "Print Previe&w"
        '
        'Print_file
        '
        Me.Print_file.Index = 8
        Me.Print_file.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.Print_file.Text = "&Print"
        '
        'settings_file
        '
        Me.settings_file.Index = 9
        Me.settings_file.Text = "Se&ttings"
        '
        'exit_file
        '
        Me.exit_file.Index = 10
        Me.exit_file.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.exit_file.Text = "E&xit"
        '
        'Start_Here
        '
        Me.Start_Here.Index = 1
        Me.Start_Here.Text = "&Start Here"
        '
        'Registry_top
        '
        Me.Registry_top.Index = 2
        Me.Registry_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.searchReg_registry})
        Me.Registry_top.Text = "&Registry"
        '
        'searchReg_registry
        '
        Me.searchReg_registry.Index = 0
        Me.searchReg_registry.Text = "&Search"
        '
        'Enterprise_top
        '
        Me.Enterprise_top.Index = 4
        Me.Enterprise_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Users_Enterprise, Me.Groups_Enterprise, Me.MenuItem5, Me.Hardware_Enterprise, Me.Connections_Enterprise, Me.Compliance_Top, Me.mnCPu_util_Ent, Me.DiskInfo_Enterprise, Me.Eventlogs_enterprise, Me.InstalledApps_ent, Me.hotfixes_ent, Me.iisinfo_ent, Me.LoggedOnLocally_Ent, Me.Netinfo_Enterprise, Me.Openfiles_enterprise, Me.Processes_ent, Me.RemoteTime_ent, Me.ScheduledJobs_Ent, Me.Services_Ent, Me.Shares_enterprise, Me.sysuptime_ent, Me.Shutdown_ent, Me.term_serv_ent, Me.MenuItem4, Me.MenuItem9, Me.Enclusions_Ent})
        Me.Enterprise_top.Text = "&Enterprise"
        '
        'Users_Enterprise
        '
        Me.Users_Enterprise.Index = 0
        Me.Users_Enterprise.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DomUsers_Users_ent, Me.LocUsers_Users_Ent})
        Me.Users_Enterprise.Text = "&Users"
        '
        'DomUsers_Users_ent
        '
        Me.DomUsers_Users_ent.Index = 0
        Me.DomUsers_Users_ent.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Allprops_domusers_ent, Me.specificProperties_domuser_users_ent})
        Me.DomUsers_Users_ent.Text = "&Domain Users"
        '
        'specificProperties_domuser_users_ent
        '
        Me.specificProperties_domuser_users_ent.Index = 1
        Me.specificProperties_domuser_users_ent.Text = "Specific User Properties"
        '
        'Allprops_domusers_ent
        '
        Me.Allprops_domusers_ent.Index = 0
        Me.Allprops_domusers_ent.Text = "&All properties"
        '
        'LocUsers_Users_Ent
        '
        Me.LocUsers_Users_Ent.Index = 1
        Me.LocUsers_Users_Ent.Text = "&Local Users"
        '
        'Groups_Enterprise
        '
        Me.Groups_Enterprise.Index = 1
        Me.Groups_Enterprise.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.domGroups_Groups_Ent, Me.LocGroups_Groups_Ent})
        Me.Groups_Enterprise.Text = "&Groups"
        '
        'domGroups_Groups_Ent
        '
        Me.domGroups_Groups_Ent.Index = 0
        Me.domGroups_Groups_Ent.Text = "Domain Groups"
        '
        'LocGroups_Groups_Ent
        '
        Me.LocGroups_Groups_Ent.Index = 1
        Me.LocGroups_Groups_Ent.Text = "&Local Groups"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "-"
        '
        'Hardware_Enterprise
        '
        Me.Hardware_Enterprise.Index = 3
        Me.Hardware_Enterprise.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.searchbyou_computer_ent, Me.Computer_searchbyComp_ent})
        Me.Hardware_Enterprise.Text = "&Computer Information"
        '
        'searchbyou_computer_ent
        '
        Me.searchbyou_computer_ent.Index = 0
        Me.searchbyou_computer_ent.Text = "&Select by OU"
        '
        'Computer_searchbyComp_ent
        '
        Me.Computer_searchbyComp_ent.Index = 1
        Me.Computer_searchbyComp_ent.Text = "S&elect by Computer"
        '
        'Connections_Enterprise
        '
        Me.Connections_Enterprise.Index = 4
        Me.Connections_Enterprise.Text = "&Connections"
        '
        'Compliance_Top
        '
        Me.Compliance_Top.Index = 5
        Me.Compliance_Top.Text = "&Compliance"
        '
        'mnCPu_util_Ent
        '
        Me.mnCPu_util_Ent.Index = 6
        Me.mnCPu_util_Ent.Text = "CP&U Utilization"
        '
        'DiskInfo_Enterprise
        '
        Me.DiskInfo_Enterprise.Index = 7
        Me.DiskInfo_Enterprise.Text = "&Disk Information"
        '
        'Eventlogs_enterprise
        '
        Me.Eventlogs_enterprise.Index = 8
        Me.Eventlogs_enterprise.Text = "&Eventlogs"
        '
        'InstalledApps_ent
        '
        Me.InstalledApps_ent.Index = 9
        Me.InstalledApps_ent.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.allprog_installedapps_ent, Me.searchfor_instapp_ent})
        Me.InstalledApps_ent.Text = "&Installed Programs"
        '
        'allprog_installedapps_ent
        '
        Me.allprog_installedapps_ent.Index = 0
        Me.allprog_installedapps_ent.Text = "&All programs"
        '
        'searchfor_instapp_ent
        '
        Me.searchfor_instapp_ent.Index = 1
        Me.searchfor_instapp_ent.Text = "&Search For"
        '
        'hotfixes_ent
        '
        Me.hotfixes_ent.Index = 10
        Me.hotfixes_ent.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.searchfor_hotfix_ent, Me.Display_hotfix_ent})
        Me.hotfixes_ent.Text = "Hotfixes"
        '
        'searchfor_hotfix_ent
        '
        Me.searchfor_hotfix_ent.Index = 0
        Me.searchfor_hotfix_ent.Text = "Search for"
        '
        'Display_hotfix_ent
        '
        Me.Display_hotfix_ent.Index = 1
        Me.Display_hotfix_ent.Text = "&Display"
        '
        'iisinfo_ent
        '
        Me.iisinfo_ent.Index = 11
        Me.iisinfo_ent.Text = "&IIS Information"
        '
        'LoggedOnLocally_Ent
        '
        Me.LoggedOnLocally_Ent.Index = 12
        Me.LoggedOnLocally_Ent.Text = "Logged On Locally"
        '
        'Netinfo_Enterprise
        '
        Me.Netinfo_Enterprise.Index = 13
        Me.Netinfo_Enterprise.Text = "&Network Information"
        '
        'Openfiles_enterprise
        '
        Me.Openfiles_enterprise.Index = 14
        Me.Openfiles_enterprise.Text = "&Open Files"
        '
        'Processes_ent
        '
        Me.Processes_ent.Index = 15
        Me.Processes_ent.Text = "&Processes"
        '
        'RemoteTime_ent
        '
        Me.RemoteTime_ent.Index = 16
        Me.RemoteTime_ent.Text = "&Remote Time"
        '
        'ScheduledJobs_Ent
        '
        Me.ScheduledJobs_Ent.Index = 17
        Me.ScheduledJobs_Ent.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem7, Me.MenuItem8})
        Me.ScheduledJobs_Ent.Text = "&Scheduled Jobs"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 0
        Me.MenuItem7.Text = "&Display Jobs"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 1
        Me.MenuItem8.Text = "&Schedule Jobs"
        '
        'Services_Ent
        '
        Me.Services_Ent.Index = 18
        Me.Services_Ent.Text = "Ser&vices"
        '
        'Shares_enterprise
        '
        Me.Shares_enterprise.Index = 19
        Me.Shares_enterprise.Text = "&Share Information"
        '
        'sysuptime_ent
        '
        Me.sysuptime_ent.Index = 20
        Me.sysuptime_ent.Text = "System Up Time"
        '
        'Shutdown_ent
        '
        Me.Shutdown_ent.Index = 21
        Me.Shutdown_ent.Text = "S&hutdown/Restart"
        '
        'term_serv_ent
        '
        Me.term_serv_ent.Index = 22
        Me.term_serv_ent.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Bydomain_termserv_ent, Me.termserv_bydev_ent})
        Me.term_serv_ent.Text = "&Terminal Services Connections"
        '
        'Bydomain_termserv_ent
        '
        Me.Bydomain_termserv_ent.Index = 0
        Me.Bydomain_termserv_ent.Text = "By &Domain"
        '
        'termserv_bydev_ent
        '
        Me.termserv_bydev_ent.Index = 1
        Me.termserv_bydev_ent.Text = "By De&vice"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 23
        Me.MenuItem4.Text = "&WMI"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 24
        Me.MenuItem9.Text = "-"
        '
        'Enclusions_Ent
        '
        Me.Enclusions_Ent.Index = 25
        Me.Enclusions_Ent.Text = "E&xclusions"
        '
        'Favorites_top
        '
        Me.Favorites_top.Index = 6
        Me.Favorites_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6})
        Me.Favorites_top.Text = "F&avorites"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        Me.MenuItem6.Text = "&View Favorites"
        '
        'Qedit
        '
        Me.Qedit.Index = 7
        Me.Qedit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.user_qedit, Me.Group_Qedit, Me.resetpwd_qedit, Me.enable_qedit, Me.lockacct_qedit, Me.unlockqedit})
        Me.Qedit.Text = "Quick Change"
        '
        'user_qedit
        '
        Me.user_qedit.Index = 0
        Me.user_qedit.Text = "&User Properties"
        '
        'Group_Qedit
        '
        Me.Group_Qedit.Index = 1
        Me.Group_Qedit.Text = "&Group Properties"
        '
        'resetpwd_qedit
        '
        Me.resetpwd_qedit.Index = 2
        Me.resetpwd_qedit.Text = "&Reset User Password"
        '
        'enable_qedit
        '
        Me.enable_qedit.Index = 3
        Me.enable_qedit.Text = "&Enable Account"
        '
        'lockacct_qedit
        '
        Me.lockacct_qedit.Index = 4
        Me.lockacct_qedit.Text = "&Disable Account"
        '
        'unlockqedit
        '
        Me.unlockqedit.Index = 5
        Me.unlockqedit.Text = "&Unlock Account"
        '
        'files_top
        '
        Me.files_top.Index = 8
        Me.files_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ntfsperms_fileserv, Me.fileprop_fileserv, Me.filecont_fileserv, Me.filecomp_fileserv, Me.copyfiles_fileserv})
        Me.files_top.Text = "File Functions"
        '
        'ntfsperms_fileserv
        '
        Me.ntfsperms_fileserv.Index = 0
        Me.ntfsperms_fileserv.Text = "NTFS Permissions"
        '
        'fileprop_fileserv
        '
        Me.fileprop_fileserv.Index = 1
        Me.fileprop_fileserv.Text = "File Properties"
        '
        'filecont_fileserv
        '
        Me.filecont_fileserv.Index = 2
        Me.filecont_fileserv.Text = "File Contents"
        '
        'filecomp_fileserv
        '
        Me.filecomp_fileserv.Index = 3
        Me.filecomp_fileserv.Text = "File Comparison"
        '
        'copyfiles_fileserv
        '
        Me.copyfiles_fileserv.Index = 4
        Me.copyfiles_fileserv.Text = "Copy Files to devices"
        '
        'devwatch_top
        '
        Me.devwatch_top.Index = 9
        Me.devwatch_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem10, Me.launchdevwatch_devwatch, Me.serv_settings_devwatch})
        Me.devwatch_top.Text = "&Devwatch"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 0
        Me.MenuItem10.Text = "&Spawn Current Device List"
        '
        'launchdevwatch_devwatch
        '
        Me.launchdevwatch_devwatch.Index = 1
        Me.launchdevwatch_devwatch.Text = "Launch DevWatch"
        '
        'serv_settings_devwatch
        '
        Me.serv_settings_devwatch.Index = 2
        Me.serv_settings_devwatch.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.stop_service_settings_devwatch, Me.start_service_settings_devwatch, Me.viewentries_devwatch, Me.alarms_devwatch, Me.events_devwatch, Me.Log_devwatch})
        Me.serv_settings_devwatch.Text = "&Service Options"
        '
        'stop_service_settings_devwatch
        '
        Me.stop_service_settings_devwatch.Index = 0
        Me.stop_service_settings_devwatch.Text = "&Stop"
        '
        'start_service_settings_devwatch
        '
        Me.start_service_settings_devwatch.Index = 1
        Me.start_service_settings_devwatch.Text = "S&tart"
        '
        'viewentries_devwatch
        '
        Me.viewentries_devwatch.Index = 2
        Me.viewentries_devwatch.Text = "&View Entries"
        '
        'alarms_devwatch
        '
        Me.alarms_devwatch.Index = 3
        Me.alarms_devwatch.Text = "Alarms"
        '
        'events_devwatch
        '
        Me.events_devwatch.Index = 4
        Me.events_devwatch.Text = "&Events"
        '
        'Log_devwatch
        '
        Me.Log_devwatch.Index = 5
        Me.Log_devwatch.Text = "&Log"
        '
        'Help_Top
        '
        Me.Help_Top.Index = 10
        Me.Help_Top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.index_help, Me.TOC_Help, Me.LicenseInfo_help, Me.checkupdates_help, Me.about_help})
        Me.Help_Top.Text = "&Help"
        '
        'index_help
        '
        Me.index_help.Index = 0
        Me.index_help.Text = "&Index"
        '
        'TOC_Help
        '
        Me.TOC_Help.Index = 1
        Me.TOC_Help.Text = "&Table of Contents"
        '
        'LicenseInfo_help
        '
        Me.LicenseInfo_help.Index = 2
        Me.LicenseInfo_help.Text = "&License Information"
        '
        'checkupdates_help
        '
        Me.checkupdates_help.Index = 3
        Me.checkupdates_help.Text = "&Check for Updates"
        '
        'about_help
        '
        Me.about_help.Index = 4
        Me.about_help.Text = "&About"
        '
        'LocUsers_Ent
        '
        Me.LocUsers_Ent.Index = -1
        Me.LocUsers_Ent.Text = "&Local Users"
        '
        'ToolBar1
        '
        Me.ToolBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbPrint, Me.tbExit, Me.tbRefresh, Me.tbsave, Me.tbsavesel, Me.tbsaveAuto, Me.tbSearch, Me.tbServices, Me.tbdrive, Me.tbShares, Me.tbConnections, Me.tbLocalUsers, Me.tbDomainUsers, Me.tbLocalGroups, Me.tbDomaingroups, Me.tbEventlogs, Me.tbopf, Me.tbproc, Me.tbinst, Me.Netinfo, Me.Compinfo, Me.Termserv, Me.tbSched, Me.tbExplore, Me.InsertDev, Me.remdev, Me.NTFSPerms, Me.fileprop, Me.filecont, Me.filecomp, Me.ficopy})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(16, 16)
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.HelpProvider1.SetShowHelp(Me.ToolBar1, True)
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(792, 28)
        Me.ToolBar1.TabIndex = 1
        '
        'tbPrint
        '
        Me.tbPrint.ImageIndex = 7
        Me.tbPrint.Text = "Print"
        Me.tbPrint.ToolTipText = "Print current display"
        '
        'tbExit
        '
        Me.tbExit.ImageIndex = 8
        Me.tbExit.Text = "Exit"
        Me.tbExit.ToolTipText = "Exit tihs program"
        '
        'tbRefresh
        '
        Me.tbRefresh.ImageIndex = 9
        Me.tbRefresh.Text = "Refresh"
        Me.tbRefresh.ToolTipText = "Refresh device list"
        '
        'tbsave
        '
        Me.tbsave.ImageIndex = 36
        Me.tbsave.Text = "Save List"
        Me.tbsave.ToolTipText = "Save current list"
        '
        'tbsavesel
        '
        Me.tbsavesel.ImageIndex = 37
        Me.tbsavesel.Text = "Save Selected"
        Me.tbsavesel.ToolTipText = "Save selected devices to a file"
        '
        'tbsaveAuto
        '
        Me.tbsaveAuto.ImageIndex = 35
        Me.tbsaveAuto.Text = "Save to Autoload"
        Me.tbsaveAuto.ToolTipText = "Save this list to autoload"
        '
        'tbSearch
        '
        Me.tbSearch.ImageIndex = 10
        Me.tbSearch.Text = "Search"
        Me.tbSearch.ToolTipText = "Search for devices"
        '
        'tbServices
        '
        Me.tbServices.ImageIndex = 11
        Me.tbServices.Text = "Services"
        Me.tbServices.ToolTipText = "Display services"
        '
        'tbdrive
        '
        Me.tbdrive.ImageIndex = 34
        Me.tbdrive.Text = "Disk Information"
        Me.tbdrive.ToolTipText = "Display Disk Space"
        '
        'tbShares
        '
        Me.tbShares.ImageIndex = 12
        Me.tbShares.Text = "Shares"
        Me.tbShares.ToolTipText = "Display shares"
        '
        'tbConnections
        '
        Me.tbConnections.ImageIndex = 13
        Me.tbConnections.Text = "Connections"
        Me.tbConnections.ToolTipText = "Display connections"
        '
        'tbLocalUsers
        '
        Me.tbLocalUsers.ImageIndex = 14
        Me.tbLocalUsers.Text = "Local users"
        Me.tbLocalUsers.ToolTipText = "Local users"
        '
        'tbDomainUsers
        '
        Me.tbDomainUsers.ImageIndex = 15
        Me.tbDomainUsers.Text = "Domain users"
        Me.tbDomainUsers.ToolTipText = "Domain users"
        '
        'tbLocalGroups
        '
        Me.tbLocalGroups.ImageIndex = 16
        Me.tbLocalGroups.Text = "Local Groups"
        Me.tbLocalGroups.ToolTipText = "Display local groups"
        '
        'tbDomaingroups
        '
        Me.tbDomaingroups.ImageIndex = 17
        Me.tbDomaingroups.Text = "Domain Groups"
        Me.tbDomaingroups.ToolTipText = "Display domain groups"
        '
        'tbEventlogs
        '
        Me.tbEventlogs.ImageIndex = 18
        Me.tbEventlogs.Text = "Eventlogs"
        Me.tbEventlogs.ToolTipText = "Search Eventlogs"
        '
        'tbopf
        '
        Me.tbopf.ImageIndex = 19
        Me.tbopf.Text = "Open Files"
        Me.tbopf.ToolTipText = "Search for open Files"
        '
        'tbproc
        '
        Me.tbproc.ImageIndex = 20
        Me.tbproc.Text = "Processes"
        Me.tbproc.ToolTipText = "Processes"
        '
        'tbinst
        '
        Me.tbinst.ImageIndex = 21
        Me.tbinst.Text = "Installed programs"
        Me.tbinst.ToolTipText = "Search for installed programs"
        '
        'Netinfo
        '
        Me.Netinfo.ImageIndex = 22
        Me.Netinfo.Text = "Network information"
        Me.Netinfo.ToolTipText = "Network information"
        '
        'Compinfo
        '
        Me.Compinfo.ImageIndex = 23
        Me.Compinfo.Text = "Computer information"
        Me.Compinfo.ToolTipText = "Computer information"
        '
        'Termserv
        '
        Me.Termserv.ImageIndex = 24
        Me.Termserv.Text = "Terminal Services"
        Me.Termserv.ToolTipText = "Terminal Services information"
        '
        'tbSched
        '
        Me.tbSched.ImageIndex = 25
        Me.tbSched.Text = "Scheduled jobs"
        Me.tbSched.ToolTipText = "Scheduled jobs"
        '
        'tbExplore
        '
        Me.tbExplore.ImageIndex = 26
        Me.tbExplore.Text = "Explore"
        Me.tbExplore.ToolTipText = "Explore"
        '
        'InsertDev
        '
        Me.InsertDev.ImageIndex = 27
        Me.InsertDev.Text = "Insert Device"
        Me.InsertDev.ToolTipText = "Insert a device"
        '
        'remdev
        '
        Me.remdev.ImageIndex = 28
        Me.remdev.Text = "Remove Device"
        Me.remdev.ToolTipText = "Remove device from this list"
        '
        'NTFSPerms
        '
        Me.NTFSPerms.ImageIndex = 29
        Me.NTFSPerms.Text = "NTFS Permissions"
        Me.NTFSPerms.ToolTipText = "Search NTFS Permissions"
        '
        'fileprop
        '
        Me.fileprop.ImageIndex = 30
        Me.fileprop.Text = "File properties"
        Me.fileprop.ToolTipText = "Searc for file properties"
        '
        'filecont
        '
        Me.filecont.ImageIndex = 31
        Me.filecont.Text = "File contents"
        Me.filecont.ToolTipText = "Search file for contents"
        '
        'filecomp
        '
        Me.filecomp.ImageIndex = 32
        Me.filecomp.Text = "File compare"
        Me.filecomp.ToolTipText = "Compare files on different devices"
        '
        'ficopy
        '
        Me.ficopy.ImageIndex = 33
        Me.ficopy.Text = "File copy"
        Me.ficopy.ToolTipText = "Copy files to different devices"
        '
        'StatusBar1
        '
        Me.StatusBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusBar1.Location = New System.Drawing.Point(0, 559)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Status, Me.JobCount, Me.JobStatus, Me.UserInfo})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(792, 24)
        Me.StatusBar1.TabIndex = 2
        '
        'Status
        '
        Me.Status.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.Status.Width = 194
        '
        'JobCount
        '
        Me.JobCount.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.JobCount.Text = "0"
        Me.JobCount.Width = 194
        '
        'JobStatus
        '
        Me.JobStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.JobStatus.Width = 194
        '
        'UserInfo
        '
        Me.UserInfo.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.UserInfo.Width = 194
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Title = "Open Device List"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Title = "Save Device list"
        '
        'ListView2
        '
        Me.ListView2.ContextMenu = Me.subnetmenu
        Me.ListView2.LabelWrap = False
        Me.ListView2.LargeImageList = Me.ImageList1
        Me.ListView2.Location = New System.Drawing.Point(8, 48)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(720, 368)
        Me.ListView2.SmallImageList = Me.ImageList1
        Me.ListView2.TabIndex = 3
        Me.ListView2.Visible = False
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = ""
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Location = New System.Drawing.Point(231, 17)
        Me.PrintPreviewDialog1.MinimumSize = New System.Drawing.Size(375, 250)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.TransparencyKey = System.Drawing.Color.Empty
        Me.PrintPreviewDialog1.Visible = False
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 583)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.ListView2)
        Me.HelpProvider1.SetHelpKeyword(Me, "")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LANBrowser"
        CType(Me.Status, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.JobCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.JobStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
