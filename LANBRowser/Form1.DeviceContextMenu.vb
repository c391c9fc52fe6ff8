' Builds the device list's right-click menu, loads the device list from a tab-separated file, and
' starts background queries against the selected machines. When the popup opens, tpopup_Srv_Build
' picks menu entries from the first selected row's device type and wires each entry to a Tools
' handler. Handlers such as DoDiskInfo gather targets into GlobalCollection, either from the
' selection or through frmDetailedQuery, then an *_Ent method starts a worker thread. Access to
' GlobalCollection is serialized by the shared GlobalInUse flag, which callers poll with DoEvents.
' Events from ADDevAdd feed status text to ccl and start nested directory searches.
Option Explicit On 
Imports System.Security.Principal
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ActiveDs
Imports System.ServiceProcess
Imports System.Management
Imports System.Threading
Imports Microsoft.Win32


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the right-click menu, as it opens, from the device type in column 1 of the first
    ''' selected row. Other selected rows do not affect which entries appear.
    ''' </summary>
    Private Sub tpopup_Srv_Build(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpopup_Srv.Popup

        Dim nselected As Integer
        nselected = ListView1.SelectedIndices.Count
        ' With no row selected, tpopup_Srv_Popup gives the menu its entries.
        If nselected = 0 Then Exit Sub
        Dim nsel As Integer
        ' Only the first selected index is read, so with a mixed selection the menu matches
        ' whichever row comes first in SelectedIndices.
        nsel = ListView1.SelectedIndices(0)

        Dim devName As String
        Dim devType As String
        ' Column 1 holds the device type that picks the menu layout; column 3 is read into
        ' devName, whose only use is the empty Val check below.
        devType = ListView1.Items(nsel).SubItems(1).Text
        devName = ListView1.Items(nsel).SubItems(3).Text

        ' The popup is rebuilt on every opening, so clearing first keeps entries from the last
        ' opening from piling up.
        Tpopup_Srv.MenuItems.Clear()

        Dim i As Integer
        ' Every top-level Tools entry is re-enabled before each build, so no disabled state
        ' carries over from an earlier opening.
        For i = 0 To Tools_Top.MenuItems.Count - 1
            Tools_Top.MenuItems(i).Enabled = True
        Next

        ' Types are matched as exact strings, so a row whose type fits no Case gets no per-type
        ' entries, only the My Tools submenu added after the Select.
        Select Case devType
            Case "PrimaryDC", "DC", "PDC", "BDC", "BackupDC"
                If Val(devName) < 5 Then 'smal NT3.51 apparently are on domain controller list too
                End If
                ' Plain entries are new items that copy the Tools caption and share its click
                ' handler, so the Tools menu keeps its own items.
                Tpopup_Srv.MenuItems.Add(connections_tools.Text, AddressOf connections_tools_Click)
                Tpopup_Srv.MenuItems.Add(CpuUtil_Tools.Text, AddressOf CpuUtil_Tools_Click)
                Tpopup_Srv.MenuItems.Add(connectas_tools.Text, AddressOf connectas_tools_Click)
                Tpopup_Srv.MenuItems.Add(diskinfo_tools.Text, AddressOf diskinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(events_tools.Text, AddressOf events_tools_Click)
                Tpopup_Srv.MenuItems.Add(explore_tools.Text, AddressOf explore_tools_Click)
                ' Entries with submenus are added as clones, so the originals stay in the Tools
                ' menu with their child items.
                Tpopup_Srv.MenuItems.Add(Users_Tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(Groups_tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(hotfix_tools.Text, AddressOf hotfix_tools_Click)
                Tpopup_Srv.MenuItems.Add(installedApps_tools.Text, AddressOf installedApps_tools_Click)
                Tpopup_Srv.MenuItems.Add(IIS_tools.Text, AddressOf IIS_tools_Click)
                Tpopup_Srv.MenuItems.Add(loggedonLocally_tools.Text, AddressOf loggedonLocally_tools_Click)
                Tpopup_Srv.MenuItems.Add(networkinfo_tools.Text, AddressOf networkinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(openfiles_tools.Text, AddressOf openfiles_tools_Click)
                Tpopup_Srv.MenuItems.Add(ping_tools.Text, AddressOf ping_tools_Click)
                Tpopup_Srv.MenuItems.Add(process_tools.Text, AddressOf process_tools_Click)
                Tpopup_Srv.MenuItems.Add(Tools_Remove.Text, AddressOf Tools_Remove_Click)
                Tpopup_Srv.MenuItems.Add(schedjobs_tools.Text, AddressOf schedjobs_tools_Click)
                Tpopup_Srv.MenuItems.Add(runCommand.Text, AddressOf runCommand_Click)
                Tpopup_Srv.MenuItems.Add(remotetime_tools.Text, AddressOf remotetime_tools_Click)
                Tpopup_Srv.MenuItems.Add(Services_tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(shares_tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(Shutdown_tools.Text, AddressOf Shutdown_tools_Click)
                Tpopup_Srv.MenuItems.Add(sendmsg_tools.Text, AddressOf sendmsg_tools_Click)
                Tpopup_Srv.MenuItems.Add(sysuptime_tools.Text, AddressOf sysuptime_tools_Click)
                Tpopup_Srv.MenuItems.Add(sysinfo_tools.Text, AddressOf sysinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(TerminalServ_tools.Text, AddressOf TerminalServ_tools_Click)
                Tpopup_Srv.MenuItems.Add(TraceRoute_tools.Text, AddressOf TraceRoute_tools_Click)
                Tpopup_Srv.MenuItems.Add(SendToDW_tools.Text, AddressOf SendToDW_tools_Click)
            Case "Workstation", "Windows 2000 Professional"
                ' Only the workstation layout enables the original Users and Groups items, and the
                ' clones below are made after this, so they copy the enabled state.
                Users_Tools.Enabled = True
                Groups_tools.Enabled = True
                Tpopup_Srv.MenuItems.Add(connections_tools.Text, AddressOf connections_tools_Click)
                Tpopup_Srv.MenuItems.Add(CpuUtil_Tools.Text, AddressOf CpuUtil_Tools_Click)
                Tpopup_Srv.MenuItems.Add(connectas_tools.Text, AddressOf connectas_tools_Click)
                Tpopup_Srv.MenuItems.Add(diskinfo_tools.Text, AddressOf diskinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(events_tools.Text, AddressOf events_tools_Click)
                Tpopup_Srv.MenuItems.Add(explore_tools.Text, AddressOf explore_tools_Click)
                Tpopup_Srv.MenuItems.Add(Groups_tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(hotfix_tools.Text, AddressOf hotfix_tools_Click)
                Tpopup_Srv.MenuItems.Add(Users_Tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(installedApps_tools.Text, AddressOf installedApps_tools_Click)
                Tpopup_Srv.MenuItems.Add(IIS_tools.Text, AddressOf IIS_tools_Click)
                Tpopup_Srv.MenuItems.Add(loggedonLocally_tools.Text, AddressOf loggedonLocally_tools_Click)
                Tpopup_Srv.MenuItems.Add(networkinfo_tools.Text, AddressOf networkinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(openfiles_tools.Text, AddressOf openfiles_tools_Click)
                Tpopup_Srv.MenuItems.Add(ping_tools.Text, AddressOf ping_tools_Click)
                Tpopup_Srv.MenuItems.Add(process_tools.Text, AddressOf process_tools_Click)
                Tpopup_Srv.MenuItems.Add(remotetime_tools.Text, AddressOf remotetime_tools_Click)
                Tpopup_Srv.MenuItems.Add(Tools_Remove.Text, AddressOf Tools_Remove_Click)
                Tpopup_Srv.MenuItems.Add(runCommand.Text, AddressOf runCommand_Click)
                Tpopup_Srv.MenuItems.Add(schedjobs_tools.Text, AddressOf schedjobs_tools_Click)
                Tpopup_Srv.MenuItems.Add(Services_tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(shares_tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(sendmsg_tools.Text, AddressOf sendmsg_tools_Click)
                Tpopup_Srv.MenuItems.Add(Shutdown_tools.Text, AddressOf Shutdown_tools_Click)
                Tpopup_Srv.MenuItems.Add(sysinfo_tools.Text, AddressOf sysinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(sysuptime_tools.Text, AddressOf sysuptime_tools_Click)
                Tpopup_Srv.MenuItems.Add(TraceRoute_tools.Text, AddressOf TraceRoute_tools_Click)
                Tpopup_Srv.MenuItems.Add(TerminalServ_tools.Text, AddressOf TerminalServ_tools_Click)
                Tpopup_Srv.MenuItems.Add(SendToDW_tools.Text, AddressOf SendToDW_tools_Click)
            Case "Server", "Windows 2000 Server"
                Tpopup_Srv.MenuItems.Add(ping_tools.Text, AddressOf ping_tools_Click)
                Tpopup_Srv.MenuItems.Add(TraceRoute_tools.Text, AddressOf TraceRoute_tools_Click)
                Tpopup_Srv.MenuItems.Add(Users_Tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(Groups_tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(connectas_tools.Text, AddressOf connectas_tools_Click)
                Tpopup_Srv.MenuItems.Add(diskinfo_tools.Text, AddressOf diskinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(Tools_Remove.Text, AddressOf Tools_Remove_Click)
                Tpopup_Srv.MenuItems.Add(events_tools.Text, AddressOf events_tools_Click)
                Tpopup_Srv.MenuItems.Add(connections_tools.Text, AddressOf connections_tools_Click)
                Tpopup_Srv.MenuItems.Add(explore_tools.Text, AddressOf explore_tools_Click)
                Tpopup_Srv.MenuItems.Add(hotfix_tools.Text, AddressOf hotfix_tools_Click)
                Tpopup_Srv.MenuItems.Add(installedApps_tools.Text, AddressOf installedApps_tools_Click)
                Tpopup_Srv.MenuItems.Add(IIS_tools.Text, AddressOf IIS_tools_Click)
                Tpopup_Srv.MenuItems.Add(loggedonLocally_tools.Text, AddressOf loggedonLocally_tools_Click)
                Tpopup_Srv.MenuItems.Add(networkinfo_tools.Text, AddressOf networkinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(openfiles_tools.Text, AddressOf openfiles_tools_Click)
                Tpopup_Srv.MenuItems.Add(process_tools.Text, AddressOf process_tools_Click)
                Tpopup_Srv.MenuItems.Add(remotetime_tools.Text, AddressOf remotetime_tools_Click)
                Tpopup_Srv.MenuItems.Add(runCommand.Text, AddressOf runCommand_Click)
                Tpopup_Srv.MenuItems.Add(Services_tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(shares_tools.CloneMenu)
                Tpopup_Srv.MenuItems.Add(sendmsg_tools.Text, AddressOf sendmsg_tools_Click)
                Tpopup_Srv.MenuItems.Add(Shutdown_tools.Text, AddressOf Shutdown_tools_Click)
                Tpopup_Srv.MenuItems.Add(sysinfo_tools.Text, AddressOf sysinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(sysuptime_tools.Text, AddressOf sysuptime_tools_Click)
                Tpopup_Srv.MenuItems.Add(TerminalServ_tools.Text, AddressOf TerminalServ_tools_Click)
                Tpopup_Srv.MenuItems.Add(schedjobs_tools.Text, AddressOf schedjobs_tools_Click)
                Tpopup_Srv.MenuItems.Add(CpuUtil_Tools.Text, AddressOf CpuUtil_Tools_Click)
                Tpopup_Srv.MenuItems.Add(SendToDW_tools.Text, AddressOf SendToDW_tools_Click)

            ' Windows 9x and non-Windows rows get a reduced set of entries.
            Case "WINDOWS9X"
                Tpopup_Srv.MenuItems.Add(ping_tools.Text, AddressOf ping_tools_Click)
                Tpopup_Srv.MenuItems.Add(TraceRoute_tools.Text, AddressOf TraceRoute_tools_Click)
                Tpopup_Srv.MenuItems.Add(diskinfo_tools.Text, AddressOf diskinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(Tools_Remove.Text, AddressOf Tools_Remove_Click)
                Tpopup_Srv.MenuItems.Add(explore_tools.Text, AddressOf explore_tools_Click)
                Tpopup_Srv.MenuItems.Add(process_tools.Text, AddressOf process_tools_Click)
                Tpopup_Srv.MenuItems.Add(sysinfo_tools.Text, AddressOf sysinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(networkinfo_tools.Text, AddressOf networkinfo_tools_Click)
                Tpopup_Srv.MenuItems.Add(SendToDW_tools.Text, AddressOf SendToDW_tools_Click)

            Case "NON Windows"
                Tpopup_Srv.MenuItems.Add(ping_tools.Text, AddressOf ping_tools_Click)
                Tpopup_Srv.MenuItems.Add(TraceRoute_tools.Text, AddressOf TraceRoute_tools_Click)
                Tpopup_Srv.MenuItems.Add(Tools_Remove.Text, AddressOf Tools_Remove_Click)
                Tpopup_Srv.MenuItems.Add(explore_tools.Text, AddressOf explore_tools_Click)
                Tpopup_Srv.MenuItems.Add(SendToDW_tools.Text, AddressOf SendToDW_tools_Click)

        End Select
        ' GetToolsList runs before MyTools_Main is cloned, so the clone copies the state the menu
        ' has after that call.
        GetToolsList()
        Tpopup_Srv.MenuItems.Add(MyTools_Main.CloneMenu)

    End Sub

    Private Sub File_top_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles File_top.Click

    End Sub

    Private Sub ping_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ping_tools.Click
        ' The ping form is shown modelessly, and its StartPing event is routed to frmp_StartPing
        ' on this form.
        Dim frmp As New frmPing
        AddHandler frmp.StartPing, AddressOf frmp_StartPing
        frmp.Show()
        StartTimerIfNeeded()
    End Sub


    Private Sub portscan_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Netinfo_ENT()
        ' Each *_Ent method follows one pattern: clear WMIGlobals.UseAuthentication, start the
        ' timer, then start one new thread for its worker. The flag is set before Start, so it is
        ' already false when the worker begins.
        Dim thread1 As New System.Threading.Thread(AddressOf NetworkinfoThread1)
        WMIGlobals.UseAuthentication = False
        StartTimerIfNeeded()
        thread1.Start()
    End Sub
    Private Sub Connections_ENT()
        Dim thread1 As New System.Threading.Thread(AddressOf ConnectioninfoThread1)
        WMIGlobals.UseAuthentication = False
        StartTimerIfNeeded()
        thread1.Start()
    End Sub

    Private Sub LocalUsers_Ent()
        Dim thread1 As New System.Threading.Thread(AddressOf LocalUserInfoThread1)
        WMIGlobals.UseAuthentication = False
        thread1.Start()
        StartTimerIfNeeded()
        ' This pause runs on the calling thread, so the form does not respond for one second after
        ' the worker starts.
        System.Threading.Thread.Sleep(1000)
    End Sub

    Private Sub DomainComputers_Ent()
        Dim thread1 As New System.Threading.Thread(AddressOf DomainComputersInfoThread1)
        WMIGlobals.UseAuthentication = False
        thread1.Start()
        StartTimerIfNeeded()
        System.Threading.Thread.Sleep(1000)
    End Sub

    Private Sub DomainUsers_Ent()
        Dim thread1 As New System.Threading.Thread(AddressOf DomainUserInfoThread1)
        WMIGlobals.UseAuthentication = False
        thread1.Start()
        StartTimerIfNeeded()
        System.Threading.Thread.Sleep(1000)
    End Sub



    Private Sub IISinfo_Ent2()
        Dim thread1 As New System.Threading.Thread(AddressOf IISInfoThread1)
        WMIGlobals.UseAuthentication = False
        StartTimerIfNeeded()
        thread1.Start()
    End Sub
    Private Sub Shareinfo_Ent()
        Dim thread1 As New System.Threading.Thread(AddressOf ShareInfoThread1)
        WMIGlobals.UseAuthentication = False
        StartTimerIfNeeded()
        thread1.Start()
    End Sub


    Private Sub OpenFile_Ent()
        Dim thread1 As New System.Threading.Thread(AddressOf OpenfileThread1)
        WMIGlobals.UseAuthentication = False
        StartTimerIfNeeded()
        thread1.Start()
    End Sub


    Private Sub Diskinfo_Ent()
        Dim thread1 As New System.Threading.Thread(AddressOf DiskInfoThread1)
        WMIGlobals.UseAuthentication = False
        StartTimerIfNeeded()
        thread1.Start()
    End Sub


    Private Sub DoDiskInfoE()
        ' DetailedQuery is set before the dialog opens and is later passed to ShowTaskList as the
        ' task name.
        DetailedQuery = "DISK INFORMATION"

        Dim frmDetailedQuery1 As New frmDetailedQuery
        ' The query starts only on OK; any other dialog result leaves nothing running.
        Select Case frmDetailedQuery1.ShowDialog(Me)
            Case DialogResult.OK
                ShowTaskList(DetailedQuery)
                Diskinfo_Ent()
        End Select
    End Sub
    Private Sub DoDiskInfo()
        ' With exactly one selected row the dialog is skipped and that row becomes the target.
        ' With none, or several, the user picks targets in frmDetailedQuery.
        If ListView1.SelectedItems.Count = 1 Then
            DetailedQuery = "DISK INFORMATION"
            GetGlobalSelections("DISK INFORMATION")
            ShowTaskList(DetailedQuery)
            Diskinfo_Ent()
        Else
            DetailedQuery = "DISK INFORMATION"
            Dim frmDetailedQuery1 As New frmDetailedQuery
            Select Case frmDetailedQuery1.ShowDialog(Me)
                Case DialogResult.OK
                    ShowTaskList(DetailedQuery)
                    Diskinfo_Ent()
            End Select
        End If
    End Sub
    Private Sub diskinfo_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles diskinfo_tools.Click
        DoDiskInfo()
    End Sub

    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        ' Spins until no other caller holds GlobalCollection, pumping messages so the UI stays
        ' live while it waits; other handlers can run during this loop.
        While GlobalInUse : Application.DoEvents() : End While
        GlobalInUse = True

        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            ' Domain controller rows are queued by column 2 rather than by name.
            If ListView1.Items(i).SubItems(1).Text = "DC" Or ListView1.Items(i).SubItems(1).Text = "PrimaryDC" Or ListView1.Items(i).SubItems(1).Text = "BackupDC" Or ListView1.Items(i).SubItems(1).Text = "PDC" Or ListView1.Items(i).SubItems(1).Text = "BDC" Then
                GlobalCollection.Enqueue(ListView1.Items(i).SubItems(2).Text) 'this is DC ip
            Else
                ' Other rows are queued as a UNC-style name, e.g. a row named PC01 becomes \\PC01.
                GlobalCollection.Enqueue("\\" & ListView1.Items(i).Text) ' Workstation, server, nonwin..
            End If
        Next
        ' QueryType records which routine the queued targets belong to.
        SearchStuff.QueryType = TheRoutine

    End Sub


    Private Sub GetGlobalSelections(ByVal TheRoutine As String)
        Try
            ' Same wait on GlobalInUse as in GetGlobalSelectionsDev, but here column 0 is queued
            ' unchanged, without the UNC prefix.
            While GlobalInUse : Application.DoEvents() : End While
            GlobalInUse = True
            Dim i As Integer
            For Each i In ListView1.SelectedIndices
                GlobalCollection.Enqueue(ListView1.Items(i).Text)
            Next
            SearchStuff.QueryType = TheRoutine
        Catch ex As Exception

        End Try
        ' The flag is cleared outside the Try, so it is reset even after an error, and the next
        ' caller's wait loop can end.
        GlobalInUse = False
    End Sub



    Private Sub load_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles load_file.Click
        ' Each line of the file becomes one row of up to six tab-separated columns, replacing the
        ' whole current list.
        Dim dlg As New OpenFileDialog
        dlg.InitialDirectory = DefDir
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            ListView1.Items.Clear()
            Dim fname As String
            fname = dlg.FileName
            Dim input As String
            Dim sr As New System.IO.StreamReader(fname)
            Try
                Do
                    input = sr.ReadLine
                    ' In VB, Nothing compares equal to an empty string, so both end of file and
                    ' the first blank line end the read; later lines are ignored.
                    If input = "" Then Exit Do
                    Dim it() As String = input.Split(vbTab)
                    ' A line with any field count other than six is resized to seven slots, and
                    ' column 5 is forced to "-". For example, a line with three fields gets slots
                    ' 3 and 4 as Nothing, and a line with eight fields loses its last one.
                    If it.Length <> 6 Then
                        ReDim Preserve it(6)
                        it(5) = "-"
                    End If
                    If InStr(it(5).ToUpper(), "LDAP://") > 0 Then
                        it(5) = Mid(it(5), 8, it(5).Length())
                    End If
                    ' Only fields 0 through 5 go into the row; the extra slot from the resize is
                    ' never shown.
                    Dim v() As String = {it(0), it(1), it(2), it(3), it(4), it(5)}
                    Dim Listitem As New ListViewItem(v)
                    Dim ind As Integer = Me.ListView1.Items.Count
                    ' The type is upper-cased, so any casing matches. Types not listed, including
                    ' PDC and BDC, get no image assigned.
                    Select Case UCase(it(1))
                        Case "PRIMARYDC", "DC"
                            Listitem.ImageIndex = 0 ' "DC"
                        Case "BACKUPDC"
                            Listitem.ImageIndex = 1 ' "BACKUPDC"
                        Case "SERVER", "WINDOWS 2000 SERVER"
                            Listitem.ImageIndex = 2 '"SERVER"
                        Case "WORKSTATION", "WINDOWS 2000 PROFESSIONAL"
                            Listitem.ImageIndex = 3
                        Case "WINDOWS9X"
                            Listitem.ImageIndex = 4
                        Case "NON-WINDOWS", "NON WINDOWS"
                            Listitem.ImageIndex = 5
                    End Select
                    Me.ListView1.Items.Add(Listitem)
                Loop Until input Is Nothing
            Catch ex As Exception
                ' On a read error the rows added before it stay in the list.
                MsgBox("Error reading input file " & fname & ". Reason " & ex.Message)
            Finally
                ' The reader is closed on both normal exit and error, which releases the file.
                sr.Close()
            End Try
        End If

    End Sub

    Private Sub OpenServices()
        If ListView1.SelectedIndices.Count = 0 Then
        Else

            ' The first selected row's name goes into ServiceDeviceName before frmServices opens.
            ServiceDeviceName = ListView1.SelectedItems(0).Text
            Dim frmServices1 As New frmServices
            ' The dialog result is not acted on; closing the form is all this waits for.
            Select Case frmServices1.ShowDialog(Me)
                Case DialogResult.OK
            End Select
        End If
    End Sub


    Private Sub Services_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Services_tools.Click


    End Sub
    Private Sub ADDEVADD_DEVError(ByVal s As String) Handles ADDevAdd.DEVError
        Try
            ' The dialog is closed before the message is shown. If closing throws, the catch skips
            ' the message too.
            ccl.SendCloseToDLG()
            MsgBox(s)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub ADDEVADD_Caninfo(ByVal s As String) Handles ADDevAdd.CanInfo

        ' Status text from the directory search is forwarded to ccl as it arrives.
        ccl.AddTxtToThread1(s)

    End Sub


    Private Sub ADDEVADD_RecurseOU(ByVal Sou As String, ByVal s As Boolean, ByVal w As Boolean, ByVal WI As Boolean, ByVal IncludeSubs As Boolean) Handles ADDevAdd.NewDevList2
        Dim c1 As String
        c1 = Sou
        c1 = c1.Replace("LDAP://", "")
        ccl.AddTxtToThread1("Searching " & c1)
        Application.DoEvents()
        ' The search is passed the original path with its prefix. It calls back into ADDevAdd,
        ' which raised this event, so each NewDevList2 starts a nested search before the call that
        ' raised it continues.
        Call ADDevAdd.GetDirectoryDevs(Sou, s, w, WI, IncludeSubs)
    End Sub

End Class
