' Holds the state of the main window: WithEvents references to monitoring components, menu items,
' list views, column headers, timers, dialogs and print objects, plus a few plain flags and
' counters. Because these fields are WithEvents, a handler in this class that names one of them in
' a Handles clause is attached when the field is assigned, and detached when the field is
' reassigned or set to Nothing. Each monitor's events therefore reach the form only while its
' field holds that instance. Several component types appear twice (PingF and PingF2, OpenF and
' OpenF2, SVCS and SVCS2, among others), giving two independent instances whose events are wired
' separately. Importing the Thread and Math types lets their shared members be called without
' qualifying them.
Imports Microsoft.Win32.SafeHandles
Imports System.Threading.Thread
Imports System.Management
Imports System.ComponentModel
Imports System.Math
Imports System.Security.Cryptography
Imports System.Net.Sockets
Imports System.Web
Imports System.Drawing.Printing
Imports System.Net.Mail

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays Nothing until assigned, so its handlers receive nothing until then; assigning a new
    ''' instance moves every Handles-bound handler over from the old one.
    ''' </summary>
    Dim WithEvents PingF2 As DBIcmpS
    Dim WithEvents ps As PortScanTCP
    Dim WithEvents PingF As DBIcmpS
    Dim WithEvents z2 As DiskInfo
    Dim WithEvents z1 As DiskInfo
    Dim WithEvents Lol As W32Lol
    Dim WithEvents d1 As W32Custom
    Dim WithEvents c1 As W32Custom
    Dim WithEvents runselectedEntries_devices As System.Windows.Forms.MenuItem
    Dim WithEvents Lol2 As W32Lol
    Dim WithEvents Listener As dwc1
    Dim WithEvents fm As W32FileModified
    ''' <summary>
    ''' Created by its field initializer, before the constructor body runs. VB runs field
    ''' initializers in the order they are written, and zDoc's initializer reads
    ''' pdoc.DefaultPageSettings. pdoc must therefore stay declared above zDoc; moving it below
    ''' would make that initializer read a field that is still Nothing and throw.
    ''' </summary>
    Dim WithEvents pdoc As New PrintDocument
    Dim WithEvents OpenF As W32OpenFiles
    Dim WithEvents OpenF2 As W32OpenFiles
    Dim WithEvents CpuUtil As W32CpuUtil
    Dim WithEvents CpuUtil2 As W32CpuUtil
    Dim WithEvents tpEvents As System.Windows.Forms.TabPage
    Dim WithEvents enable_Devices As System.Windows.Forms.MenuItem
    Dim WithEvents httpg As W32HTTP
    Dim WithEvents tpLog As System.Windows.Forms.TabPage
    Dim WithEvents httpg2 As W32HTTP
    Dim WithEvents Disable_Devices As System.Windows.Forms.MenuItem
    Dim WithEvents evMenu As System.Windows.Forms.ContextMenu
    Dim WithEvents SVCS As W32Services
    Dim WithEvents SVCS2 As W32Services
    Dim WithEvents Timer_Top As System.Windows.Forms.MenuItem
    Dim WithEvents start_timer As System.Windows.Forms.MenuItem
    Dim WithEvents DWE As DWDeviceList
    Dim WithEvents Stop_Timer As System.Windows.Forms.MenuItem
    Dim WithEvents clearlog_file As System.Windows.Forms.MenuItem
    Dim WithEvents Evnt As W32Eventlogs
    Dim WithEvents setnewtime_Devices As System.Windows.Forms.MenuItem
    Dim WithEvents MyTools As System.Windows.Forms.MenuItem
    Dim WithEvents new_file As System.Windows.Forms.MenuItem
    Dim WithEvents Evnt2 As W32Eventlogs
    Dim WithEvents Toc_Help As System.Windows.Forms.MenuItem
    Dim WithEvents alertmenu As System.Windows.Forms.ContextMenu
    Dim WithEvents Cons As Connections
    Dim WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Dim WithEvents ClearAlerts As System.Windows.Forms.MenuItem
    Dim WithEvents Cons2 As Connections
    Dim WithEvents proc As WProcess
    ''' <summary>
    ''' Friend rather than Dim, so code elsewhere in the same assembly can reach this list view
    ''' directly; the plain Dim fields in this class are private to the form.
    ''' </summary>
    Friend WithEvents lvEvents As System.Windows.Forms.ListView
    Dim WithEvents tpAlerts As System.Windows.Forms.TabPage
    Dim WithEvents ColumnHeader23 As System.Windows.Forms.ColumnHeader
    Dim WithEvents proc2 As WProcess
    Dim WithEvents cDevice As System.Windows.Forms.ColumnHeader
    Dim WithEvents ppreview As System.Windows.Forms.MenuItem
    Dim WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Dim WithEvents cStatus As System.Windows.Forms.ColumnHeader
    Dim WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Dim WithEvents pagesetup As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader22 As System.Windows.Forms.ColumnHeader
    Dim WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Dim WithEvents cDatex As System.Windows.Forms.ColumnHeader
    Dim WithEvents setemail As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Dim WithEvents ctimex As System.Windows.Forms.ColumnHeader
    Dim WithEvents ColumnHeader21 As System.Windows.Forms.ColumnHeader
    Dim WithEvents setpopup As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader20 As System.Windows.Forms.ColumnHeader
    Dim WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Dim WithEvents cSource As System.Windows.Forms.ColumnHeader
    Dim WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers can update controls
    ''' directly without marshalling.
    ''' </summary>
    Dim WithEvents RestartTimer As System.Windows.Forms.Timer
    Dim WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Dim WithEvents cCat As System.Windows.Forms.ColumnHeader
    Dim WithEvents setsend As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Dim WithEvents cEventID As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvAlerts As System.Windows.Forms.ListView
    Dim WithEvents notifym As System.Windows.Forms.MenuItem
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Dim WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Dim WithEvents cTypex As System.Windows.Forms.ColumnHeader
    Dim WithEvents setDesc As System.Windows.Forms.MenuItem
    Dim WithEvents TabControl1 As System.Windows.Forms.TabControl
    Dim WithEvents cUser As System.Windows.Forms.ColumnHeader
    Dim WithEvents Devices_top As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Dim WithEvents ctextx As System.Windows.Forms.ColumnHeader
    Dim WithEvents lvpopup As System.Windows.Forms.ContextMenu
    Dim WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Dim WithEvents ImageList1 As System.Windows.Forms.ImageList
    Dim WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Dim WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Dim WithEvents Timer1 As System.Windows.Forms.Timer
    Dim WithEvents LR As System.Windows.Forms.ColumnHeader
    Dim WithEvents add_devices As System.Windows.Forms.MenuItem
    Dim WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Dim WithEvents Remove_Devices As System.Windows.Forms.MenuItem
    Dim WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Dim WithEvents mgMyTools As System.Windows.Forms.MenuItem
    Dim WithEvents open_file As System.Windows.Forms.MenuItem
    Dim WithEvents Modify_Devices As System.Windows.Forms.MenuItem
    Dim WithEvents about_help As System.Windows.Forms.MenuItem
    Dim WithEvents Panel3 As System.Windows.Forms.StatusBarPanel
    Dim WithEvents Pause_Devices As System.Windows.Forms.MenuItem
    Dim WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Dim WithEvents index_help As System.Windows.Forms.MenuItem
    Dim WithEvents events_view As System.Windows.Forms.MenuItem
    Dim WithEvents Panel2 As System.Windows.Forms.StatusBarPanel
    Dim WithEvents Resume_Devices As System.Windows.Forms.MenuItem
    Dim WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Dim WithEvents alerts_view As System.Windows.Forms.MenuItem
    Dim WithEvents CheckNow_Devices As System.Windows.Forms.MenuItem
    Dim WithEvents view_top As System.Windows.Forms.MenuItem
    Dim WithEvents Save_file As System.Windows.Forms.MenuItem
    Dim WithEvents Panel1 As System.Windows.Forms.StatusBarPanel
    Dim WithEvents exit_file As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Dim WithEvents options_file As System.Windows.Forms.MenuItem
    Dim WithEvents Select_Columns_View As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Dim WithEvents print_file As System.Windows.Forms.MenuItem
    Dim WithEvents All_Columns_View As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Dim WithEvents saveas_file As System.Windows.Forms.MenuItem
    Dim WithEvents file_top As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Dim WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Dim WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
    Dim WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Dim WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Dim WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Dim WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Dim WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Starts as Nothing, not an empty string, until something assigns it.
    ''' </summary>
    Dim DWColumns As String
    ''' <summary>
    ''' Like the other Boolean fields below it, this starts as False.
    ''' </summary>
    Dim Intimer As Boolean
    Dim ShowPopups As Boolean
    Dim AlertSync As Boolean
    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Dim tdis As Integer
    ''' <summary>
    ''' Nothing until an instance is assigned; any use before that fails.
    ''' </summary>
    Dim emSend As EmailSend

    ' The page settings Print and Print Preview give the document: pdoc's own until Page Setup.
    Dim zDoc As PageSettings = pdoc.DefaultPageSettings
    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Dim NumberOfCols As Integer
    ''' <summary>
    ''' Nothing until a thread is created. Code running on that thread must marshal through Invoke
    ''' or BeginInvoke before it touches any control on this form.
    ''' </summary>
    Dim t1 As Threading.Thread
    ''' <summary>
    ''' The container the Windows Forms designer pattern uses for components it creates, such as
    ''' timers and image lists. It is Nothing unless the form assigns it.
    ''' </summary>
    Dim components As System.ComponentModel.IContainer
End Class
