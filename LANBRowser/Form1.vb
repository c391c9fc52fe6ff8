' Declares the fields of the application's main Windows Forms window: WithEvents references to its
' menus, context menus, toolbar and buttons, two list views and their column headers, status bar
' panels, file dialogs, timers, help and printing components, and several instances of
' program-defined classes, followed by private fields for form state and child windows. Because
' every control and component field is WithEvents, any Sub of Form1 with a Handles clause naming
' one of them is wired to that object's events. Option Strict Off here lets code in this file use
' late binding and implicit narrowing conversions, and Option Explicit On still requires every
' variable to be declared.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Net

Partial Public Class Form1
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend makes each of these fields reachable from any code in the same assembly, not just
    ''' from Form1. WithEvents means a handler declared with a Handles clause on one of these fields
    ''' is attached to whatever object the field currently holds; assigning a new object moves the
    ''' handlers to it, and setting the field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents lockacct_qedit As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The type is a class from this program rather than a framework control, so WithEvents lets
    ''' Form1 bind Handles clauses to whatever events that class raises.
    ''' </summary>
    Friend WithEvents cmdrun As clsRunCmd
    ''' <summary>
    ''' A PrintDocument draws its pages in its PrintPage event, so both real printing and the
    ''' preview dialog declared below end up running the same handler on this object.
    ''' </summary>
    Friend WithEvents hdoc As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' A ToolBar raises one ButtonClick event for all of its buttons and passes the pressed
    ''' ToolBarButton in the event arguments; ToolBarButton itself has no Click event, so handlers
    ''' compare that argument against the tb… and other button fields below.
    ''' </summary>
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    ''' <summary>
    ''' Column headers are standalone objects; the column order on screen follows the order they are
    ''' added to a ListView's Columns collection, not the order of these declarations, and they only
    ''' show in Details view.
    ''' </summary>
    Friend WithEvents Device As System.Windows.Forms.ColumnHeader
    Friend WithEvents DeviceType As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents Tools_Remove As System.Windows.Forms.MenuItem
    Friend WithEvents DomainWk As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' A StatusBarPanel is drawn only when its StatusBar has ShowPanels set to True; otherwise the
    ''' bar shows only its own Text.
    ''' </summary>
    Friend WithEvents Status As System.Windows.Forms.StatusBarPanel
    Friend WithEvents IPAddress As System.Windows.Forms.ColumnHeader
    Friend WithEvents dVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents MCOPY As W32FileCopy
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents File_top As System.Windows.Forms.MenuItem
    Friend WithEvents Start_Here As System.Windows.Forms.MenuItem
    Friend WithEvents View_Top As System.Windows.Forms.MenuItem
    Friend WithEvents Enterprise_top As System.Windows.Forms.MenuItem
    Friend WithEvents Tools_Top As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' OpenFileDialog and SaveFileDialog report the chosen path in FileName, which only holds a
    ''' user choice when ShowDialog returns DialogResult.OK.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' A MainMenu appears on the window only once it is assigned to the form's Menu property; the
    ''' …_top fields are its top-level entries.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' A ContextMenu is shown either by assigning it to a control's ContextMenu property or by
    ''' calling its Show method with a control and a point.
    ''' </summary>
    Friend WithEvents tpopup_Srv As System.Windows.Forms.ContextMenu
    Friend WithEvents JobCount As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Two list views are kept; which one a routine fills is decided by the code that uses them, so
    ''' the column headers are not tied to either by declaration.
    ''' </summary>
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents events_tools As System.Windows.Forms.MenuItem
    Friend WithEvents connections_tools As System.Windows.Forms.MenuItem
    Friend WithEvents resetpwd_qedit As System.Windows.Forms.MenuItem
    Friend WithEvents enable_qedit As System.Windows.Forms.MenuItem
    Friend WithEvents Group_Qedit As System.Windows.Forms.MenuItem
    Friend WithEvents unlockqedit As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Generically numbered menu items carry no meaning in their names; a MenuItem whose Text is a
    ''' single hyphen renders as a separator line, so check an item's Text before removing or
    ''' reusing it.
    ''' </summary>
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents ping_tools As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents TraceRoute_tools As System.Windows.Forms.MenuItem
    Friend WithEvents Users_Tools As System.Windows.Forms.MenuItem
    Friend WithEvents Services_tools As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents diskinfo_tools As System.Windows.Forms.MenuItem
    Friend WithEvents shares_tools As System.Windows.Forms.MenuItem
    Friend WithEvents Help_Top As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A HelpProvider attaches help to individual controls through calls such as SetHelpString and
    ''' SetHelpNavigator, and shows it when the user presses F1 on that control.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents index_help As System.Windows.Forms.MenuItem
    Friend WithEvents process_tools As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Toolbar buttons and list view items refer to images in an ImageList by index, so inserting
    ''' or reordering images shifts which picture every such index shows.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents explore_tools As System.Windows.Forms.MenuItem
    Friend WithEvents sysinfo_tools As System.Windows.Forms.MenuItem
    Friend WithEvents detailed_user_tools As System.Windows.Forms.MenuItem
    Friend WithEvents Simple_users_tools As System.Windows.Forms.MenuItem
    Friend WithEvents loggedonLocally_tools As System.Windows.Forms.MenuItem
    Friend WithEvents InsertDevice_tools As System.Windows.Forms.MenuItem
    Friend WithEvents networkinfo_tools As System.Windows.Forms.MenuItem
    Friend WithEvents LicenseInfo_help As System.Windows.Forms.MenuItem
    Friend WithEvents Shutdown_tools As System.Windows.Forms.MenuItem
    Friend WithEvents load_file As System.Windows.Forms.MenuItem
    Friend WithEvents Groups_tools As System.Windows.Forms.MenuItem
    Friend WithEvents save_file As System.Windows.Forms.MenuItem
    Friend WithEvents schedjobs_tools As System.Windows.Forms.MenuItem
    Friend WithEvents Print_file As System.Windows.Forms.MenuItem
    Friend WithEvents refresh_view As System.Windows.Forms.MenuItem
    Friend WithEvents ntfsperms_fileserv As System.Windows.Forms.MenuItem
    Friend WithEvents fileprop_fileserv As System.Windows.Forms.MenuItem
    Friend WithEvents filecont_fileserv As System.Windows.Forms.MenuItem
    Friend WithEvents filecomp_fileserv As System.Windows.Forms.MenuItem
    Friend WithEvents copyfiles_fileserv As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread through the message loop, so its handler
    ''' may touch controls directly; Tick only fires while Enabled is True.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents about_help As System.Windows.Forms.MenuItem
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents settings_file As System.Windows.Forms.MenuItem
    Friend WithEvents exit_file As System.Windows.Forms.MenuItem
    Friend WithEvents adspath As System.Windows.Forms.ColumnHeader
    Friend WithEvents newWindow_File As System.Windows.Forms.MenuItem
    Friend WithEvents log_view As System.Windows.Forms.MenuItem
    Friend WithEvents tasklist_view As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Each toolbar button field is compared by reference inside the ToolBar's ButtonClick handler,
    ''' so replacing one of these objects at run time would stop that comparison from matching the
    ''' button on screen.
    ''' </summary>
    Friend WithEvents tbPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSearch As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbServices As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbShares As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbConnections As System.Windows.Forms.ToolBarButton
    Friend WithEvents Users_Enterprise As System.Windows.Forms.MenuItem
    Friend WithEvents Groups_Enterprise As System.Windows.Forms.MenuItem
    Friend WithEvents Connections_Enterprise As System.Windows.Forms.MenuItem
    Friend WithEvents Eventlogs_enterprise As System.Windows.Forms.MenuItem
    Friend WithEvents DiskInfo_Enterprise As System.Windows.Forms.MenuItem
    Friend WithEvents Shares_enterprise As System.Windows.Forms.MenuItem
    Friend WithEvents Hardware_Enterprise As System.Windows.Forms.MenuItem
    Friend WithEvents Netinfo_Enterprise As System.Windows.Forms.MenuItem
    Friend WithEvents Openfiles_enterprise As System.Windows.Forms.MenuItem
    Friend WithEvents InstalledApps_ent As System.Windows.Forms.MenuItem
    Friend WithEvents ScheduledJobs_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents Services_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents Processes_ent As System.Windows.Forms.MenuItem
    Friend WithEvents RemoteTime_ent As System.Windows.Forms.MenuItem
    Friend WithEvents hotfixes_ent As System.Windows.Forms.MenuItem
    Friend WithEvents Shutdown_ent As System.Windows.Forms.MenuItem
    Friend WithEvents searchfor_hotfix_ent As System.Windows.Forms.MenuItem
    Friend WithEvents Display_hotfix_ent As System.Windows.Forms.MenuItem
    Friend WithEvents DomUsers_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents LocUsers_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents DomUsers_Users_ent As System.Windows.Forms.MenuItem
    Friend WithEvents LocUsers_Users_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents domGroups_Groups_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents LocGroups_Groups_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents JobStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents LoggedOnLocally_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents tbLocalUsers As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbDomainUsers As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbLocalGroups As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbDomaingroups As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbEventlogs As System.Windows.Forms.ToolBarButton
    Friend WithEvents term_serv_ent As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents createUsers_Tools As System.Windows.Forms.MenuItem
    Friend WithEvents createGroups_tools As System.Windows.Forms.MenuItem
    Friend WithEvents searchbyou_computer_ent As System.Windows.Forms.MenuItem
    Friend WithEvents Computer_searchbyComp_ent As System.Windows.Forms.MenuItem
    Friend WithEvents ShowServ_tools As System.Windows.Forms.MenuItem
    Friend WithEvents InstServ_Tools As System.Windows.Forms.MenuItem
    Friend WithEvents mnNewshare As System.Windows.Forms.MenuItem
    Friend WithEvents disShares As System.Windows.Forms.MenuItem
    Friend WithEvents mnCPu_util_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents CpuUtil_Tools As System.Windows.Forms.MenuItem
    Friend WithEvents Favorites_top As System.Windows.Forms.MenuItem
    Friend WithEvents Registry_top As System.Windows.Forms.MenuItem
    Friend WithEvents searchReg_registry As System.Windows.Forms.MenuItem
    Friend WithEvents saveselect_File As System.Windows.Forms.MenuItem
    Friend WithEvents manedit_tools As System.Windows.Forms.MenuItem
    Friend WithEvents TOC_Help As System.Windows.Forms.MenuItem
    Friend WithEvents UserInfo As System.Windows.Forms.StatusBarPanel
    Friend WithEvents installedApps_tools As System.Windows.Forms.MenuItem
    Friend WithEvents Enclusions_Ent As System.Windows.Forms.MenuItem
    Friend WithEvents SendToDW_tools As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A second context menu; the control that owns it and the items it holds are set wherever it
    ''' is assigned.
    ''' </summary>
    Friend WithEvents subnetmenu As System.Windows.Forms.ContextMenu
    Friend WithEvents launchdevwatch_devwatch As System.Windows.Forms.MenuItem
    Friend WithEvents devwatch_top As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents mt As System.Windows.Forms.ContextMenu
    Friend WithEvents MyTools_Main As System.Windows.Forms.MenuItem
    Friend WithEvents MgMytools As System.Windows.Forms.MenuItem
    Friend WithEvents Bydomain_termserv_ent As System.Windows.Forms.MenuItem
    Friend WithEvents termserv_bydev_ent As System.Windows.Forms.MenuItem
    Friend WithEvents TerminalServ_tools As System.Windows.Forms.MenuItem
    Friend WithEvents Verify_file As System.Windows.Forms.MenuItem
    Friend WithEvents alarms_devwatch As System.Windows.Forms.MenuItem
    Friend WithEvents events_devwatch As System.Windows.Forms.MenuItem
    Friend WithEvents serv_settings_devwatch As System.Windows.Forms.MenuItem
    Friend WithEvents stop_service_settings_devwatch As System.Windows.Forms.MenuItem
    Friend WithEvents start_service_settings_devwatch As System.Windows.Forms.MenuItem
    Friend WithEvents viewentries_devwatch As System.Windows.Forms.MenuItem
    Friend WithEvents Log_devwatch As System.Windows.Forms.MenuItem
    Friend WithEvents newDomains As System.Windows.Forms.MenuItem
    Friend WithEvents openfiles_tools As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Another program-defined class held WithEvents, so events it raises can be handled in Form1
    ''' through Handles clauses on this field.
    ''' </summary>
    Friend WithEvents ADDevAdd As ADDevClass
    Friend WithEvents tbopf As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbproc As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbinst As System.Windows.Forms.ToolBarButton
    Friend WithEvents Netinfo As System.Windows.Forms.ToolBarButton
    Friend WithEvents Compinfo As System.Windows.Forms.ToolBarButton
    Friend WithEvents Allprops_domusers_ent As System.Windows.Forms.MenuItem
    Friend WithEvents specificProperties_domuser_users_ent As System.Windows.Forms.MenuItem
    Friend WithEvents sysuptime_ent As System.Windows.Forms.MenuItem
    Friend WithEvents sysuptime_tools As System.Windows.Forms.MenuItem
    Friend WithEvents Compliance_Top As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A second independent Timer; each Timer has its own Interval and Enabled state, so starting
    ''' or stopping one does not affect the other.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents tbsavesel As System.Windows.Forms.ToolBarButton
    Friend WithEvents Termserv As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbsave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSched As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbsaveAuto As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbExplore As System.Windows.Forms.ToolBarButton
    Friend WithEvents autoload_save As System.Windows.Forms.MenuItem
    Friend WithEvents InsertDev As System.Windows.Forms.ToolBarButton
    Friend WithEvents remdev As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' PrintPreviewDialog renders whatever PrintDocument is set in its Document property by running
    ''' that document's PrintPage handlers, so the preview matches the printed output.
    ''' </summary>
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ppreview As System.Windows.Forms.MenuItem
    Friend WithEvents NTFSPerms As System.Windows.Forms.ToolBarButton
    Friend WithEvents pagesetup_file As System.Windows.Forms.MenuItem
    Friend WithEvents fileprop As System.Windows.Forms.ToolBarButton
    Friend WithEvents filecont As System.Windows.Forms.ToolBarButton
    Friend WithEvents hotfix_tools As System.Windows.Forms.MenuItem
    Friend WithEvents filecomp As System.Windows.Forms.ToolBarButton
    Friend WithEvents remotetime_tools As System.Windows.Forms.MenuItem
    Friend WithEvents searchfor_instapp_ent As System.Windows.Forms.MenuItem
    Friend WithEvents allprog_installedapps_ent As System.Windows.Forms.MenuItem
    Friend WithEvents IIS_tools As System.Windows.Forms.MenuItem
    Friend WithEvents iisinfo_ent As System.Windows.Forms.MenuItem
    Friend WithEvents ficopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbdrive As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents runCommand As System.Windows.Forms.MenuItem
    Friend WithEvents checkupdates_help As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents sendmsg_tools As System.Windows.Forms.MenuItem
    Friend WithEvents Qedit As System.Windows.Forms.MenuItem
    Friend WithEvents user_qedit As System.Windows.Forms.MenuItem
    Friend WithEvents connectas_tools As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Declared WithEvents like the other program-defined instances so Handles clauses in Form1 can
    ''' attach to its events.
    ''' </summary>
    Friend WithEvents NBU As NBUsers
    Friend WithEvents files_top As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Timer Ticks are queued one at a time on the UI thread, but a Tick handler that pumps
    ''' messages, for example with Application.DoEvents, can be entered again by the next Tick.
    ''' These three fields are plain Booleans and an Integer that start as False, False and 0 until
    ''' code assigns them.
    ''' </summary>
    Dim vtimer As Boolean
    Dim intimer As Boolean
    Dim InTimerCount As Integer
    ''' <summary>
    ''' Starts as False like every Boolean field in VB.
    ''' </summary>
    Dim RestartingTask As Boolean
    ''' <summary>
    ''' Child windows are kept in fields so one instance can be reused. A Form that was shown with
    ''' Show and then closed is disposed, so code reusing any of these fields must check for Nothing
    ''' or IsDisposed before calling Show again, or it will throw ObjectDisposedException.
    ''' </summary>
    Dim tasklist As frmTaskList
    ''' <summary>
    ''' Until assigned this String is Nothing, so calling instance members such as Length on it
    ''' would throw a NullReferenceException.
    ''' </summary>
    Dim ComplyfileName As String
    Dim chlogview As frmchLog
    Dim logview As frLog
    Dim frma As frmDWAlarms
    Dim frmev As frmDwEvents
    Dim frmen As frmDWEntries
    Dim frmlog As frmdwLog
    ''' <summary>
    ''' Like the other form fields here, this is Nothing until an instance is created and assigned.
    ''' </summary>
    Dim servInstallResp As frmResponse
    ''' <summary>
    ''' Declared without New, so it stays Nothing until code creates an instance and assigns it.
    ''' </summary>
    Dim LVwColumnsorter As ListViewSorter
    ''' <summary>
    ''' Starts at 0 until assigned; any loop bounded by it runs no iterations before then.
    ''' </summary>
    Dim NumberOfCols As Integer
    ''' <summary>
    ''' A Single holds single-precision floating point, the same type System.Drawing.Font uses for
    ''' its Size.
    ''' </summary>
    Dim FontSize2 As Single
    ''' <summary>
    ''' PageSettings holds margins, paper size and orientation; a PrintDocument uses a PageSettings
    ''' object only when it is assigned to the document's DefaultPageSettings or supplied through
    ''' its QueryPageSettings event.
    ''' </summary>
    Dim zDoc As System.Drawing.Printing.PageSettings
    ''' <summary>
    ''' Starts as False; only code that sets it can make it True.
    ''' </summary>
    Dim Initialized As Boolean
    ''' <summary>
    ''' Components such as a Timer or ImageList that are constructed with this container as an
    ''' argument add themselves to it, so one Dispose call on the container releases them all; it
    ''' remains Nothing until a container is created and assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
End Class
