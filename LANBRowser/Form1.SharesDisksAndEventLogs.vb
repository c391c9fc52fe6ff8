' Fills and trims the device list in ListView1, builds its context menu, and starts per-device
' tools (Explorer, Event Viewer, trace route, processes) as well as background share, disk and
' event-log tasks. The selection code puts device names into GLobals.GlobalCollection while
' holding the GlobalInUse flag. A worker thread copies them into a local queue, registers a task
' number, clears the collection and drops the flag. It then writes tab-separated rows to that
' task's log file, checking after each device whether the task is terminating. dsk_DiskData and
' Evl_SendEventLog get rows raised by DiskInfo and evl, filter them through the task's search
' parameters and append them to the same per-task log file.
Imports System
Imports System.Threading
Imports System.Diagnostics
Imports System.Net
Imports Microsoft.Win32
Imports System.IO
Imports ADODB
Imports System.Management
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives the "Found ..." status text posted while devices are being discovered.
    ''' </summary>
    Private WithEvents ccl As CancelClass
    ''' <summary>
    ''' Assigned a new DiskInfo by each DiskInfoThread1 run; being WithEvents, the assignment hooks
    ''' its DiskData event to dsk_DiskData.
    ''' </summary>
    Private WithEvents dsk As DiskInfo

    ''' <summary>
    ''' Adds one discovered device as a row with columns name, type, cleaned-up name, v, IP address
    ''' and raw path. Type matching here is case-sensitive, unlike AutoLoadDevList.
    ''' </summary>
    Private Sub ADDevAdd_NewDevList(ByVal D As String, ByVal T As String, ByVal O As String, ByVal v As String) Handles ADDevAdd.NewDevList

        If InStr(O, "LDAP://") = 1 Then
            O = Mid(O, 8, O.Length)
        End If

        ' An unresolvable name leaves the IP column empty. Only the first address is
        ' kept.
        Dim hostip As String = ""
        Try
            hostip = Dns.GetHostByName(D).AddressList(0).ToString()
        Catch ex As Exception
        End Try
        Dim dev_s() As String = New String() {D, T, GLobals.FixName(O), v, hostip, O}
        Dim itmy As New ListViewItem(dev_s)
        Dim k As Integer
        Dim zstat As String


        ' A type not listed here leaves the item's ImageIndex unset.
        Select Case T
            Case "PrimaryDC", "DC"
                itmy.ImageIndex = 0
            Case "BackupDC"
                itmy.ImageIndex = 1
            Case "Server"
                itmy.ImageIndex = 2
            Case "Workstation"
                itmy.ImageIndex = 3
            Case "WINDOWS9X"
                itmy.ImageIndex = 4
            Case "NON-WINDOWS", "NON WINDOWS"
                itmy.ImageIndex = 5
        End Select

        k = ListView1.Items.Count

        ListView1.Items.Add(itmy)
        zstat = "Found " + D
        ccl.AddTxtToThread2(zstat)
        ' Lets the list repaint and the UI respond while discovery keeps raising events.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Reading logview.Handle throws if the log form has been closed and disposed, or was never
    ''' created. The Catch then builds and shows a new one.
    ''' </summary>
    Private Sub log_view_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles log_view.Click
        Dim hwnd As IntPtr
        Try
            hwnd = logview.Handle

            If logview.Visible = False Then
                logview.Show()
                logview.BringToFront()
            Else
                If logview.WindowState = FormWindowState.Minimized Then
                    logview.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception
            logview = New frLog
            logview.Show()
        End Try


    End Sub

    ''' <summary>
    ''' DetailedQuery is set before the selections are gathered and the task list is shown, so those
    ''' calls see the "Shares" query type.
    ''' </summary>
    Private Sub OpenShares()
        GLobals.DetailedQuery = "Shares"
        Me.GetGlobalSelections("SHARE INFORMATION")

        Me.ShowTaskList(GLobals.DetailedQuery)
        Me.Shareinfo_Ent()
    End Sub


    Private Sub shares_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles shares_tools.Click

    End Sub


    Private Sub Users_Tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Users_Tools.Click

    End Sub

    ''' <summary>
    ''' Indices are copied first because each removal shifts the positions of later items and
    ''' changes the selection. Walking backwards removes higher positions first: with 2 and 5
    ''' selected, 5 goes before 2, so 2 still points at the right row.
    ''' </summary>
    Private Sub RemoveDevice()
        Dim j As Integer
        Dim inx() As Integer

        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ReDim inx(ListView1.SelectedIndices.Count - 1)

        For j = 0 To ListView1.SelectedIndices.Count - 1
            inx(j) = ListView1.SelectedItems.Item(j).Index
        Next

        For j = UBound(inx) To 0 Step -1

            ListView1.Items(inx(j)).Remove()

        Next

    End Sub


    Private Sub Tools_Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tools_Remove.Click
        RemoveDevice()
    End Sub


    ''' <summary>
    ''' Create-users and create-groups entries are shown only when the matching permission check
    ''' passes.
    ''' </summary>
    Private Sub tpopup_Srv_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpopup_Srv.Popup
        Dim s As String
        Dim j As Integer
        Dim k As Integer

        If Haspermissions(GLobals.ChangePerms.createUsers) = False Then
            createUsers_Tools.Visible = False
        Else
            createUsers_Tools.Visible = True
        End If

        If Haspermissions(GLobals.ChangePerms.createGroups) = False Then
            createGroups_tools.Visible = False
        Else
            createGroups_tools.Visible = True
        End If


        ' With nothing selected the popup is rebuilt from clones of Tools_Top. Every entry outside
        ' the listed names (compared upper-cased, with their & mnemonics) is disabled on Tools_Top
        ' before cloning, so the clones inherit the disabled state.
        If ListView1.SelectedItems.Count = 0 Then

            Dim NewMenu As MenuItem
            tpopup_Srv.MenuItems.Clear()

            For k = 0 To Tools_Top.MenuItems.Count - 1
                NewMenu = New MenuItem
                s = Tools_Top.MenuItems.Item(k).Text.ToUpper
                Select Case s
                    Case "&PING", "MAP NETWORK DRIVE", "DISCONNECT NETWORK DRIVE", "&INSERT A DEVICE", "CREATE &USERS", "CREATE &GROUPS"
                    Case Else
                        Tools_Top.MenuItems.Item(k).Enabled = False
                End Select
                NewMenu = Tools_Top.MenuItems.Item(k).CloneMenu
                tpopup_Srv.MenuItems.Add(NewMenu)
            Next

        Else

            ' A selection re-enables every Tools_Top entry that an earlier no-selection popup
            ' disabled.
            For k = 0 To Tools_Top.MenuItems.Count - 1
                Tools_Top.MenuItems.Item(k).Enabled = True
            Next


        End If
    End Sub
    ''' <summary>
    ''' Loads a tab-separated device list file into ListView1. An empty file name does nothing.
    ''' </summary>
    Private Sub AutoLoadDevList(ByVal Fname As String)
        Dim myOpenFileDialog As New OpenFileDialog()
        Dim Inbuffer As String

        Inbuffer = Fname
        Select Case Inbuffer
            Case ""
                Exit Sub
            Case Else
            'Create an instance of StreamReader to read from a file.
        End Select
        Dim sr As StreamReader
        Dim line As String

        Try

            ' A trial open detects an unreadable file, logs the reason and returns before any row
            ' is added.
            Dim mystr As New StreamReader(Inbuffer)
            mystr.Close()
        Catch exc As Exception
            GLobals.ZAddtolog("Unable to open input file " & exc.Message)
            Exit Sub
        End Try

        sr = New StreamReader(Inbuffer)
        Try
            Dim key_s() As String
            Dim k As Integer

            Do
                line = sr.ReadLine()
                ' VB treats Nothing as equal to "", so the loop ends at end of file and also at
                ' the first blank line.
                If line = "" Then
                    Exit Do
                End If
                Dim itms() As String
                ' Short rows are padded to seven columns. A line with exactly five fields gets "-"
                ' as column 5 and "current user" as column 6.
                itms = line.Split(Chr(9))
                If itms.Length < 6 Then
                    ReDim Preserve itms(5)
                    itms(5) = "-"
                End If
                If itms.Length < 7 Then
                    ReDim Preserve itms(6)
                    itms(6) = "current user"
                End If

                If InStr(itms(5).ToUpper, "LDAP://") > 0 Then
                    itms(5) = Mid(itms(5), 8, itms(5).Length)
                End If
                key_s = New String() {itms(0), itms(1), itms(2), itms(3), itms(4), itms(5), itms(6)}
                Dim itm As New ListViewItem(key_s)
                k = ListView1.Items.Count
                ' Type matching is case-insensitive and also accepts the Windows 2000 server and
                ' professional names.
                Select Case itms(1).ToUpper
                    Case "PRIMARYDC", "DC"
                        itm.ImageIndex = 0
                    Case "BACKUPDC"
                        itm.ImageIndex = 1
                    Case "SERVER", "WINDOWS 2000 SERVER"
                        itm.ImageIndex = 2
                    Case "WORKSTATION", "WINDOWS 2000 PROFESSIONAL"
                        itm.ImageIndex = 3
                    Case "WINDOWS9X"
                        itm.ImageIndex = 4
                    Case "NON-WINDOWS", "NON WINDOWS"
                        itm.ImageIndex = 5
                End Select


                ListView1.Items.Add(itm)
            Loop Until line Is Nothing

        Catch exc As Exception
            MsgBox("Error reading input file " & Inbuffer & ". Reason " & exc.Message)

        Finally


            ' The reader is closed even when a read or add fails.
            sr.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Always asks for query details. On OK, the task list is shown, authentication is switched off
    ''' and the timer started before ProcessThread1 runs.
    ''' </summary>
    Private Sub doprocessesEnt()
        GLobals.DetailedQuery = "Processes"
        Dim Result As DialogResult
        Dim frm As New frmDetailedQuery
        Result = frm.ShowDialog(Me)
        If Result = DialogResult.OK Then
            Dim nt As System.Threading.Thread
            ShowTaskList(GLobals.DetailedQuery)
            nt = New System.Threading.Thread(AddressOf ProcessThread1)
            WMIGlobals.UseAuthentication = False
            Me.StartTimerIfNeeded()
            nt.Start()
        End If
    End Sub

    ''' <summary>
    ''' With exactly one device selected, LaunchProcesses runs on its own thread for that device
    ''' name. Otherwise this follows the same dialog and thread path as doprocessesEnt.
    ''' </summary>
    Private Sub doprocesses()
        Dim s As String
        Dim lc As LaunchProcesses
        Dim nt As System.Threading.Thread

        If ListView1.SelectedItems.Count = 1 Then
            s = ListView1.SelectedItems(0).Text
            lc = New LaunchProcesses(s)
            nt = New System.Threading.Thread(AddressOf lc.Startit)
            nt.Start()
        Else
            GLobals.DetailedQuery = "Processes"
            Dim Result As DialogResult
            Dim frm As New frmDetailedQuery
            Result = frm.ShowDialog(Me)
            If Result = DialogResult.OK Then
                ShowTaskList(GLobals.DetailedQuery)
                nt = New System.Threading.Thread(AddressOf ProcessThread1)
                WMIGlobals.UseAuthentication = False
                Me.StartTimerIfNeeded()
                nt.Start()
            End If
        End If
    End Sub


    Private Sub process_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles process_tools.Click
        Me.doprocesses()
    End Sub


    Private Sub TraceRoute_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TraceRoute_tools.Click
        Dim x As String


        If Me.ListView1.SelectedIndices.Count = 0 Then
            Exit Sub
        End If
        ' Column 4 holds the IP address found during discovery, so trace route uses it instead of
        ' the name. Only the first selected row counts.
        x = Me.ListView1.SelectedItems.Item(0).SubItems(4).Text
        ' The target is passed through the shared GLobals.TraceRouteVar, set before the form is
        ' created and shown.
        GLobals.TraceRouteVar = x
        Dim frm2 As New frmTraceRt()
        frm2.Show()
    End Sub

    ''' <summary>
    ''' Opens one Explorer window per selected device on its UNC root, for example "\\PC1".
    ''' </summary>
    Private Sub ExploreIT()
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim SymName As String
            Dim CName As String
            Dim setupInfo As ProcessStartInfo

            SymName = "Explorer.exe"
            CName = "\\" + ListView1.Items(i).Text

            setupInfo = New ProcessStartInfo(SymName)
            setupInfo.WindowStyle = ProcessWindowStyle.Normal
            setupInfo.Arguments = CName
            ' Now start the process.
            Process.Start(setupInfo)
        Next
    End Sub
    Private Sub explore_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles explore_tools.Click
        ExploreIT()
    End Sub

    ''' <summary>
    ''' Registers a task with GLobals and returns its number, which then keys the log file, status,
    ''' search parameters and task info. Timer1 is switched on when GLobals.starttimer asks for it.
    ''' </summary>
    Private Function AddtoTaskListLocal(ByVal taskname As String, ByVal reptype As String) As Integer
        AddtoTaskListLocal = GLobals.AddtoTaskList(taskname, reptype, "NORMAL")
        If GLobals.starttimer = True Then
            Timer1.Enabled = True
        End If
    End Function

    ''' <summary>
    ''' Starts one Event Viewer per selected device, passing the "\\name" form as its argument.
    ''' </summary>
    Private Sub Tools_Eventlogs()
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim SymName As String
            Dim CName As String
            Dim setupInfo As ProcessStartInfo

            SymName = "eventvwr"
            CName = "\\" + ListView1.Items(i).Text

            setupInfo = New ProcessStartInfo(SymName)
            setupInfo.WindowStyle = ProcessWindowStyle.Normal
            setupInfo.Arguments = CName


            ' Now start the process.
            Process.Start(setupInfo)
        Next

    End Sub

    ''' <summary>
    ''' Always goes through the query dialog, even when a single device is selected, unlike
    ''' doeventlogs.
    ''' </summary>
    Private Sub doeventlogE()
        GLobals.DetailedQuery = "Eventlog"
        Dim Result As DialogResult
        Dim frm As New frmDetailedQuery3
        Result = frm.ShowDialog(Me)
        If Result = DialogResult.OK Then
            Dim nt As System.Threading.Thread
            ShowTaskList(GLobals.DetailedQuery)
            Me.StartTimerIfNeeded()
            nt = New System.Threading.Thread(AddressOf EventlogThread)
            nt.Start()
        End If
    End Sub
    Private Sub doeventlogs()
        Dim result As DialogResult
        GLobals.DetailedQuery = "Eventlog"

        ' One selection opens Event Viewer on that machine. Otherwise a query dialog drives a
        ' background task.
        If ListView1.SelectedItems.Count = 1 Then
            Me.Tools_Eventlogs()
        Else
            Dim frm As New frmDetailedQuery3
            result = frm.ShowDialog(Me)

            If result = DialogResult.OK Then
                ShowTaskList(GLobals.DetailedQuery)
                Me.StartTimerIfNeeded()
                Dim nt As New System.Threading.Thread(AddressOf EventlogThread)
                nt.Start()
            End If
        End If
    End Sub

    Private Sub events_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles events_tools.Click
        Me.doeventlogs()

    End Sub

    ''' <summary>
    ''' Shared handler for DiskInfo rows. The nine fields are dropped when the task has search
    ''' parameters and the row fails them; otherwise they are appended as one tab-separated line to
    ''' the task's log file.
    ''' </summary>
    Private Shared Sub dsk_DiskData(ByVal Device As String, ByVal DiskName As String, ByVal dLAbel As String, ByVal DiskType As String, ByVal filesystem As String, ByVal TotalSize As String, ByVal freespace As String, ByVal PcntFree As String, ByVal PcntUsed As String, ByVal tasknumber As Integer) Handles dsk.DiskData
        Dim Search As SearchParameters
        Dim sr As IO.StreamWriter

        Try
            Dim itms() As String = New String() {Device, DiskName, dLAbel, DiskType, filesystem, TotalSize, freespace, PcntFree, PcntUsed}
            Dim j As Integer
            Dim Outbuff As String


            If GetTaskSearchParms(tasknumber, Search) = True Then
                If SearchOk(Search, itms) = False Then
                    Exit Sub
                End If
            End If
            Dim logfile As Object
            logfile = GetTaskLogFile(tasknumber)
            Dim fs As IO.FileStream

            Try
                ' If opening in Append mode throws, the file is opened with Create instead, which
                ' truncates it.
                fs = New IO.FileStream(logfile, IO.FileMode.Append)
            Catch ex As Exception

                fs = New IO.FileStream(logfile, IO.FileMode.Create)
            End Try


            sr = New IO.StreamWriter(fs)
            Outbuff = itms(0)

            For j = 1 To itms.Length - 1
                Outbuff = Outbuff + Chr(9) + itms(j)
            Next
            sr.WriteLine(Outbuff)

            sr.Close()
            ' Devices reported with a leading "ERROR" are also copied to the application log
            ' together with the disk name.
            If InStr(Device, "ERROR") = 1 Then
                ZAddtolog(Device & " " & DiskName)

            End If

        Catch ex As Exception
            ' Any failure, including file opening, is logged here with the device and disk rather
            ' than passed back to DiskInfo.
            ZAddtolog("DiskData: Error " & ex.Message & " Data=" & Device & ":" & DiskName)
        End Try


    End Sub
    ''' <summary>
    ''' Handles one event-log record from evl and appends it to the task's log file as an
    ''' eleven-field tab-separated line, unless the task's search parameters reject it.
    ''' </summary>
    Private Sub Evl_SendEventLog(ByVal Device As String, ByVal Eventlogtype As String, ByVal Status As String, ByVal zdate As String, ByVal ztime As String, ByVal zsource As String, ByVal Cat As String, ByVal EventID As String, ByVal comp As String, ByVal zUser As String, ByVal ztext As String, ByVal tasknumber As Integer) Handles evl.SendEventLog

        Dim ztextrpl As String
        ' Tabs and CR/LF inside the message become spaces, so each record stays a single line with
        ' the expected number of columns.
        ztextrpl = ztext.Replace(Chr(9), " ")
        ztextrpl = ztextrpl.Replace(Chr(13) & Chr(10), " ")
        Dim itms() As String
        Dim j As Integer
        Dim sr As IO.StreamWriter
        Dim Outbuff As String
        Dim Search As SearchParameters
        Dim zzCat As String

        ' A "(0)" category is shown as "None", and an empty user as "N/A".
        If Cat = "(0)" Then
            zzCat = "None"
        Else
            zzCat = Cat
        End If

        Dim zlzuser As String
        If Len(zUser) = 0 Then
            zlzuser = "N/A"
        Else
            zlzuser = zUser
        End If

        itms = New String() {Device, Eventlogtype, Status, zdate, ztime, zsource, zzCat, EventID.ToString, comp, zlzuser, ztextrpl}

        If GetTaskSearchParms(tasknumber, Search) = True Then
            If SearchOk(Search, itms) = False Then
                Exit Sub
            End If
        End If
        Dim logfile As Object
        logfile = GetTaskLogFile(tasknumber)
        Dim fs As IO.FileStream

        ' Unlike dsk_DiskData there is no outer Try, so an exception from the Create fallback
        ' reaches the code that raised the event.
        Try
            fs = New IO.FileStream(logfile, IO.FileMode.Append)
        Catch ex As Exception

            fs = New IO.FileStream(logfile, IO.FileMode.Create)
        End Try

        sr = New IO.StreamWriter(fs)
        Outbuff = itms(0)

        For j = 1 To itms.Length - 1
            Outbuff = Outbuff + Chr(9) + itms(j)
        Next

        ' WriteLine adds its own line end after the explicit CR/LF, so each record is followed by
        ' an empty line.
        sr.WriteLine(Outbuff & Chr(13) & Chr(10))
        sr.Close()
    End Sub


    ''' <summary>
    ''' Wraps the ACL text for a share path: an empty result becomes "No NTFS Permissions", and "X"
    ''' becomes "NTFS Permissions:X".
    ''' </summary>
    Private Function GetNTFSPerms(ByVal Devname As String, ByVal Path As String) As String
        Dim Perms As New W32NTFSPerms()

        GetNTFSPerms = Perms.GetACLINFOF(Devname, Path)
        Perms = Nothing

        If GetNTFSPerms.Length = 0 Then
            GetNTFSPerms = "No NTFS Permissions"
        Else
            GetNTFSPerms = "NTFS Permissions:" & GetNTFSPerms
        End If

    End Function

    ''' <summary>
    ''' Worker thread for share information. It snapshots the selected devices, registers a task and
    ''' writes a refresh file with the device list and search. Then, for each device, it writes one
    ''' row per share: device, share name, path, type, comment, share security and NTFS permissions.
    ''' A device with no shares gets an ERROR row holding the text of the last error. Share rows are
    ''' written only when the task has search parameters and the row passes them. A terminating
    ''' status stops the loop after the current share, but the task still ends as finished.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub ShareInfoThread1()

        Dim tlist As New Queue()
        Dim curdev As String
        Dim quitting As Boolean = False
        Dim alldevs As String = ""
        Dim homedev As String
        ' Sized from GlobalCollection before it is copied, so the collection must not change until
        ' it is cleared below.
        Dim shareinfo_s(GlobalCollection.Count - 1) As String
        Dim ii As Integer = 0
        Dim j As Integer
        Dim tasknumber As Integer

        For Each homedev In GLobals.GlobalCollection
            tlist.Enqueue(homedev.ToString)
            shareinfo_s(ii) = homedev


            ' The task label keeps adding names while it is under 50 characters, so it can end up
            ' one name longer: 48 characters plus "SERVER01 " gives 57.
            If Len(alldevs) < 50 Then
                alldevs = alldevs & homedev.ToString & " "
            End If

            ii = ii + 1
        Next

        tasknumber = AddtoTaskListLocal("Share Information(" & alldevs & "..", "SHARE INFORMATION")

        GLobals.GlobalCollection.Clear()
        Dim Search As SearchParameters = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(tasknumber, Search)

        ' Dropping the flag only after the collection is cleared lets the next selection fill it
        ' without mixing in this task's devices.
        GlobalInUse = False
        If GLobals.Debugging Then
            GLobals.ZAddtolog("task " & tasknumber & " started.")
        End If
        Dim logfile As Object = GetTaskLogFile(tasknumber)
        Dim fs As IO.FileStream

        Try
            fs = New IO.FileStream(logfile, IO.FileMode.Append)
        Catch ex As Exception

            fs = New IO.FileStream(logfile, IO.FileMode.Create)
        End Try


        Dim sr As IO.StreamWriter = New IO.StreamWriter(fs)
        Dim shares As New W32Shares()

        Dim perrs As Integer
        Dim s As String
        Dim thedevice As String
        Dim shareNum As Integer

        GLobals.CreateRefreshFile(tasknumber, "SHAREINFO", shareinfo_s, Search)
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.running)

        For Each curdev In tlist
            Dim Shr As String
            Dim devname As String
            Dim s_s() As String
            Dim devname1 As String
            Dim sharename As String
            Dim jx As Integer
            Dim lastelement As Integer
            Dim itms() As String


            Shr = curdev
            GLobals.AddTaskinfo(tasknumber, "Running for " & Shr)
            thedevice = curdev
            shareNum = shares.GetMShares(thedevice, tasknumber)
            If shareNum = 0 Then

                s = thedevice & Chr(9) & "ERROR " & Chr(9) & ErrText(shares.GetLastErrorLong)
                sr.WriteLine(s)
                GoTo nextitm

            End If


            For j = 0 To shareNum - 1
                ' An empty device name is reported as "Local".
                If thedevice = "" Then
                    devname = "Local"
                Else
                    devname = thedevice
                End If

                sharename = shares.GetShareName(j)
                s_s = New String() {devname, shares.GetShareName(j), shares.Getsharepath(j), shares.GetShareType(j), shares.GetShareCOMMENT(j), shares.GetShareSecurity(thedevice, sharename), ""}
                itms = s_s
                itms(6) = GetNTFSPerms(thedevice, itms(1))
                If GetTaskSearchParms(tasknumber, Search) = True Then
                    If SearchOk(Search, itms) = True Then
                        Dim OutBuff As String
                        OutBuff = itms(0)
                        lastelement = itms.Length - 1
                        For jx = 1 To lastelement
                            OutBuff = OutBuff + Chr(9) + itms(jx)
                        Next
                        sr.WriteLine(OutBuff)
                    End If
                End If

                If GLobals.GetTaskStatus(tasknumber) = GLobals.TaskStatuses.terminating Then
                    ' Setting quitting makes the outer device loop stop as well, not only the
                    ' share loop.
                    quitting = True
                    Exit For
                End If
            Next

nextitm:
            If quitting = True Then
                Exit For
            End If

            GLobals.AddTaskinfo(tasknumber, "Finished " & Shr)

            If GLobals.GetTaskStatus(tasknumber) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If

        Next
        sr.Close()
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then
            GLobals.ZAddtolog("task " & tasknumber & " finished.")
        End If
    End Sub

    ''' <summary>
    ''' Worker thread for disk information. It uses the same snapshot, task and refresh-file steps
    ''' as ShareInfoThread1, but here the refresh file and running status are set before GlobalInUse
    ''' is released. No rows are written here: DiskInfo raises DiskData, and dsk_DiskData writes the
    ''' rows. Each device tries GetDrSpaceEV first and falls back to GetDrivesWMI with empty extra
    ''' arguments when the result is not 1. Exceptions for a device are swallowed and the next
    ''' device is tried.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub DiskInfoThread1()
        Dim tlist As New Queue()
        Dim curdev As String
        Dim alldevs As String = ""
        Dim homedev As String
        Dim jj As Integer = 0
        Dim tasknumber As Integer
        Dim diskinfo_s(GlobalCollection.Count - 1) As String
        For Each homedev In GLobals.GlobalCollection
            tlist.Enqueue(homedev.ToString)
            diskinfo_s(jj) = homedev
            jj = jj + 1


            If Len(alldevs) < 50 Then
                alldevs = alldevs & homedev.ToString & " "
            End If

        Next

        tasknumber = AddtoTaskListLocal("Disk Information(" & alldevs & "..", "DISK INFORMATION")

        GLobals.GlobalCollection.Clear()
        Dim Search As SearchParameters = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(tasknumber, Search)

        GLobals.CreateRefreshFile(tasknumber, "DISK INFORMATION", diskinfo_s, Search)

        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.running)
        diskinfo_s = Nothing
        GlobalInUse = False
        If GLobals.Debugging Then
            GLobals.ZAddtolog("task " & tasknumber & " started.")
        End If


        dsk = New DiskInfo

        Dim thedevice As String
        For Each homedev In tlist
            thedevice = homedev
            GLobals.AddTaskinfo(tasknumber, "Starting for " & thedevice)

            ' String literals are interned, so every disk task locks the same object and disk
            ' queries from concurrent tasks run one at a time.
            SyncLock "DiskInfo"
                Try

                    If dsk.GetDrSpaceEV(thedevice, tasknumber) <> 1 Then
                        dsk.GetDrivesWMI(thedevice, tasknumber, "", "")
                    End If

                Catch ex As Exception


                End Try
            End SyncLock
            GLobals.AddTaskinfo(tasknumber, "Finished " & thedevice)
            If GLobals.GetTaskStatus(tasknumber) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If

        Next

        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then
            GLobals.ZAddtolog("task " & tasknumber & " finished.")
        End If
    End Sub
    ''' <summary>
    ''' Returns the type column of the first selected row, or Nothing when no row is selected.
    ''' </summary>
    Private Function GetDeviceType() As String
        Dim i As Integer
        Dim tp As String

        i = ListView1.SelectedIndices.Count
        If i = 0 Then
            Exit Function
        End If

        i = ListView1.SelectedIndices.Item(0)
        tp = ListView1.Items(i).SubItems(1).Text
        GetDeviceType = tp
    End Function


    ''' <summary>
    ''' Waits, showing GlInUse, until no other task holds the shared collection. It then claims the
    ''' flag and queues the selected devices, using column 2 (the cleaned-up directory name) when
    ''' DoingDomains is True and the device name otherwise.
    ''' </summary>
    Private Sub GetGlobalSelectionsDevTx(ByVal DoingDomains As Boolean)
        Dim i As Integer
        Dim frmm As GlInUse


        If GlobalInUse = True Then
            frmm = New GlInUse
            frmm.Show()
        End If

        ' The busy wait pumps messages so the UI stays responsive and the worker thread can clear
        ' the flag.
        While GlobalInUse = True
            Application.DoEvents()
        End While

        ' frmm is Nothing when no wait was needed, and the Catch absorbs the resulting exception.
        Try
            If frmm.Visible = True Then
                frmm.Close()
            End If
        Catch ex As Exception

        End Try
        GlobalInUse = True
        For Each i In ListView1.SelectedIndices

            If DoingDomains = True Then
                GlobalCollection.Enqueue(ListView1.Items(i).SubItems(2).Text)
            Else
                GlobalCollection.Enqueue(ListView1.Items(i).Text)
            End If
        Next

        ' The query type is recorded in SearchStuff, which the worker later copies into the task's
        ' search parameters.
        SearchStuff.QueryType = DetailedQuery
        GlobalInUse = False

    End Sub


End Class
