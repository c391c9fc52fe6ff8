' Builds a report window from a stored report task and shows it in a detailed list view with a
' toolbar, menus and print dialogs laid out by the designer code. GetPassedData reads the task ID
' from ReportTaskId, looks up the task's report type, log file and format, then calls
' MakeTheReport. MakeTheReport picks one report routine by the upper-cased type name, then copies
' ListView1's column header texts into the hidden ListView2. Only after the report is built does
' GetPassedData attach the column sorter to ListView1.
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports System.Management
Imports System.DirectoryServices
Imports System.IO


Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ReportFormB))
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ToolsMenu = New System.Windows.Forms.ContextMenu
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Panel1 = New System.Windows.Forms.StatusBarPanel
        Me.Panel2 = New System.Windows.Forms.StatusBarPanel
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.saveopts_file = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnSelectColumns_View = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.lbRefresh = New System.Windows.Forms.MenuItem
        Me.Actions_Top = New System.Windows.Forms.MenuItem
        Me.mytools_main = New System.Windows.Forms.MenuItem
        Me.mgmytools = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.TB = New System.Windows.Forms.ToolBar
        Me.tbSave = New System.Windows.Forms.ToolBarButton
        Me.tbfuldetail = New System.Windows.Forms.ToolBarButton
        Me.tbdetail = New System.Windows.Forms.ToolBarButton
        Me.tbPageSetup = New System.Windows.Forms.ToolBarButton
        Me.tbprintpreview = New System.Windows.Forms.ToolBarButton
        Me.tbprint = New System.Windows.Forms.ToolBarButton
        Me.tbExit = New System.Windows.Forms.ToolBarButton
        Me.ListView2 = New System.Windows.Forms.ListView
        CType(Me.Panel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Panel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.ContextMenu = Me.ToolsMenu
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(6, 56)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(848, 280)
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
        'StatusBar1
        '
        Me.StatusBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusBar1.Location = New System.Drawing.Point(0, 353)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Panel1, Me.Panel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(856, 24)
        Me.StatusBar1.TabIndex = 1
        Me.StatusBar1.Text = "StatusBar1"
        '
        'Panel1
        '
        Me.Panel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.Panel1.Width = 420
        '
        'Panel2
        '
        Me.Panel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.Panel2.Width = 420
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem7, Me.Actions_Top, Me.MenuItem11})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.saveopts_file, Me.MenuItem4, Me.MenuItem5, Me.MenuItem3, Me.MenuItem6})
        Me.MenuItem1.Text = "&File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "&Save"
        '
        'saveopts_file
        '
        Me.saveopts_file.Index = 1
        Me.saveopts_file.Text = "S&ave Options"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "&Page Setup"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "Print Pre&view"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 4
        Me.MenuItem3.Text = "&Print"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 5
        Me.MenuItem6.Text = "&Close"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnSelectColumns_View, Me.MenuItem9, Me.lbRefresh})
        Me.MenuItem7.Text = "&View"
        '
        'mnSelectColumns_View
        '
        Me.mnSelectColumns_View.Index = 0
        Me.mnSelectColumns_View.Text = "&Select Columns"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 1
        Me.MenuItem9.Text = "&Full Detail"
        '
        'lbRefresh
        '
        Me.lbRefresh.Index = 2
        Me.lbRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.lbRefresh.Text = "&Rerun report"
        '
        'Actions_Top
        '
        Me.Actions_Top.Index = 2
        Me.Actions_Top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mytools_main})
        Me.Actions_Top.Text = "&Actions"
        '
        'mytools_main
        '
        Me.mytools_main.Index = 0
        Me.mytools_main.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mgmytools})
        Me.mytools_main.Text = "&My Tools"
        '
        'mgmytools
        '
        Me.mgmytools.Index = 0
        Me.mgmytools.Text = "&Manage My tools"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 3
        Me.MenuItem11.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem12, Me.MenuItem13, Me.MenuItem8})
        Me.MenuItem11.Text = "&Help"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 0
        Me.MenuItem12.Text = "&Index"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 1
        Me.MenuItem13.Text = "&About"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 2
        Me.MenuItem8.Text = "&Help on Reports"
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Location = New System.Drawing.Point(22, 22)
        Me.PrintPreviewDialog1.MinimumSize = New System.Drawing.Size(375, 250)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.TransparencyKey = System.Drawing.Color.Empty
        Me.PrintPreviewDialog1.Visible = False
        '
        'TB
        '
        Me.TB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbSave, Me.tbfuldetail, Me.tbdetail, Me.tbPageSetup, Me.tbprintpreview, Me.tbprint, Me.tbExit})
        Me.TB.DropDownArrows = True
        Me.TB.Location = New System.Drawing.Point(0, 0)
        Me.TB.Name = "TB"
        Me.TB.ShowToolTips = True
        Me.TB.Size = New System.Drawing.Size(856, 43)
        Me.TB.TabIndex = 1
        Me.TB.Wrappable = False
        '
        'tbSave
        '
        Me.tbSave.Text = "&Save"
        '
        'tbfuldetail
        '
        Me.tbfuldetail.Text = "&Full Detail"
        '
        'tbdetail
        '
        Me.tbdetail.Text = "&Detail"
        '
        'tbPageSetup
        '
        Me.tbPageSetup.Text = "Pa&ge Setup"
        '
        'tbprintpreview
        '
        Me.tbprintpreview.Text = "Print Pre&view"
        '
        'tbprint
        '
        Me.tbprint.Text = "&Print"
        '
        'tbExit
        '
        Me.tbExit.Text = "&Exit"
        '
        'ListView2
        '
        Me.ListView2.Location = New System.Drawing.Point(16, 72)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(472, 136)
        Me.ListView2.SmallImageList = Me.ImageList1
        Me.ListView2.TabIndex = 2
        Me.ListView2.View = System.Windows.Forms.View.Details
        Me.ListView2.Visible = False
        '
        'ReportFormB
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(856, 377)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.TB)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ListView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "ReportFormB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.Panel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Panel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region


    ''' <summary>
    ''' Sets Initialized and fills MyReportID, ReportType, ReportFile and ReportFormat before any
    ''' report routine runs.
    ''' </summary>
    Private Sub GetPassedData()
        'get the ID of the report passed to us
        Initialized = True

        MyReportID = ReportTaskId
        ' ReportType must be set here because MakeTheReport branches on it.
        ReportType = GetReportType(MyReportID)
        ReportFile = GetTaskLogFile(MyReportID)
        ReportFormat = GetTaskFormat(MyReportID)

        'reset the report in use global
        ReportInUse = False

        GC.Collect()

        MakeTheReport()
        'Create an instance of a ListView column sorter and assign it 
        ' to the ListView control.
        LVwColumnsorter = New ListViewColumnSorter()
        ' The sorter is attached only after MakeTheReport has filled ListView1.
        Me.ListView1.ListViewItemSorter = LVwColumnsorter

    End Sub

    Private Sub MakeTheReport()
        Dim x As Integer
        Dim newColumn As ColumnHeader

        ' Matching ignores case because the type is upper-cased first, so "Services" becomes
        ' "SERVICES" and calls ProcessServices0.
        Select Case ReportType.ToUpper
            Case "SEARCH REGISTRY"
                ProcessRegSearch0()
            Case "DISK INFORMATION"
                ProcessDiskInformation0()
            Case "COMPLIANCE"
                docompliancereport1()
            Case "CPU UTILIZATION"
                ProcessCPUUtil0()
            Case "DOMAIN USER PROPERTIES"
                Processdomuprops1()
                ' Only the domain user properties report also builds the user menu after filling
                ' the list.
                CreateUserMenu()
            Case "EVENTLOG"
                ProcessEventlogs0()
            Case "PING UTILITIES"
                Processping0()
            Case "LOCAL USERS"
                ProcessUserLogsL0()
            Case "USERS"
                ProcesssimpleUserlogs0()
            Case "DOMAINUSERS"
                ProcessUserlogs0()
            Case "GROUPINFORMATION"
                ProcessDomGroupLogs0()
            Case "LOCALGROUPS"
                ProcessGroupLogs0()
            Case "CONNECTIONINFORMATION"
                ProcessConnectionslogs0()
            Case "DOMAINCOMPUTERS"
                ProcessDomainComputers0()
            Case "COMPUTERS"
                ProcessDomainComputers00()
            Case "SHARE INFORMATION"
                ProcessShareslogs0()
            Case "SYSTEM UPTIME"
                processuptime0()
            Case "LOGGEDONLOCALLY"
                Processlolinfo0()
            Case "NETWORKINFORMATION"
                Processnetinfo0()
            Case "FILESECURITY"
                Processfilesec0()
            Case "OPENFILES"
                ProcessOpenFiles0()
            Case "INSTALLEDAPPS"
                ProcessInstalledApps0()
            Case "PROGRAM SEARCH"
                ProcessInstalledApps01()
            Case "SERVICES"
                ProcessServices0()
            Case "PROCESSES"
                Processinfo0()
            Case "IIS INFORMATION", "IIS"
                ProcessIIS0()
            Case "SCHEDULEDJOBS"
                ProcessJOBS0()
            Case "REMOTETIME"
                ProcessRtime0()
            Case "DISPLAYHOTFIX"
                DisplayHotFix0()
            Case "TERMINALSERVICES", "TERMINALSERVICESD"
                DisplayTERMSERV0()
            Case "FILEPROPERTIES"
                DisplayFileProp0()
            Case "FILECONTENT"
                DisplayFilecont0()
            Case "SEARCHFORHOTFIX"
                SearchforHotFix0()
            Case "SHUTDOWN"
                Shutdown1()
            ' FILECOPY and WMIQUERY have empty branches: they call no routine and show no message,
            ' but the column copy below still runs.
            Case "FILECOPY"
            Case "FILECOMPARE"
                ShowFileCompare()
            Case "WMIQUERY"
            Case Else
                ' An unknown type shows its upper-cased name in a message box, and the header copy
                ' still runs on whatever columns ListView1 has.
                MsgBox("Makereport: " & ReportType.ToUpper & " not found")
        End Select

        ' Clearing first keeps ListView2 from piling up duplicate headers if this method runs
        ' again.
        ListView2.Columns.Clear()

        ' Only header text is copied, not widths or alignment. If ListView1 has no columns the
        ' loop runs 0 To -1, so its body never executes.
        For x = 0 To ListView1.Columns.Count - 1 Step 1
            'added to list for copy window
            newColumn = New ColumnHeader()
            newColumn.Text = ListView1.Columns.Item(x).Text
            ListView2.Columns.Add(newColumn)
        Next
    End Sub

End Class
