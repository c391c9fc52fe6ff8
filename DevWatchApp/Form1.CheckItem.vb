Imports System.IO
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the check of the entry shown on ListView1 row "row" (its Tag is the index into
    ''' DWMain.Entries). Each procedure is run through its checker field, so the result reaches the
    ''' field's handler, which sets the row's status and icon and calls ProcessEntryFail or
    ''' ProcessEntrySuccess. The checker runs on the calling thread, so the row shows the result
    ''' when CheckItem returns.
    ''' </summary>
    Private Sub CheckItem(ByVal row As Integer)
        Dim idx As Integer = Val(ListView1.Items(row).Tag)
        Dim dw As DWGMod.DWEntries = DWMain.Entries(idx)
        Dim Impersonated As Boolean = False
        Try
            ' Remote checks run in the security context of the settings when one is set.
            Impersonated = ImpersonAte()
            Select Case dw.service.ToUpper
                Case "PING"
                    PingF = New DBIcmpS
                    DBIcmpS.pHip = dw.node
                    DBIcmpS.pttl = Val(dw.param1)
                    DBIcmpS.ptout = Val(dw.param2)
                    DBIcmpS.Taskid = idx
                    DBIcmpS.DWE = dw
                    PingF.Pingit()
                Case "PORTSCANTCP"
                    ps = New PortScanTCP
                    ps.HostName = dw.node
                    ps.Portnumber = Val(dw.param1)
                    ps.DWID = idx
                    ps.DWE = dw
                    ps.DoPortScan()
                Case "HTTPGET"
                    httpg = New W32HTTP
                    httpg.hServer = dw.node
                    httpg.hUrl = dw.param1
                    httpg.hIDNum = idx
                    httpg.dWe = dw
                    httpg.httpGetPageT()
                Case "FILE MODIFIED"
                    fm = New W32FileModified
                    fm.Devname = dw.node
                    fm.Filename = dw.param1
                    fm.DWID = idx
                    fm.DWX = dw
                    ' The time seen before (set at load or by the last check); empty on the first check.
                    fm.ModDate = dw.CurrentStatus
                    fm.CheckFileMod()
                Case "CUSTOM ENTRY"
                    d1 = New W32Custom(dw.node, idx, dw.param1, dw)
                    d1.Doit()
                Case "DISKMONITOR"
                    z1 = New DiskInfo
                    z1.DServ = dw.node
                    z1.DDrive = dw.param1
                    z1.DPcnt = Val(dw.param2)
                    z1.DId = idx
                    z1.DW = dw
                    z1.GetDRSpaceEV2()
                Case "CPU UTILIZATION"
                    CpuUtil = New W32CpuUtil(dw.node, idx, dw)
                    CpuUtil.WMIUtil()
                Case "SERVICEMONITOR"
                    SVCS = New W32Services
                    Proc_ServiceStatus(dw.node, dw.param1, idx, dw)
                Case "PROCESSMONITOR"
                    proc = New WProcess
                    proc.CHeckProc(dw.node, dw.param1, idx, dw)
                Case "LOGGED ON LOCALLY"
                    Lol = New W32Lol
                    Lol.DEv = dw.node
                    Lol.DwTagid = idx
                    Lol.dwx = dw
                    Lol.GetUl2()
                Case "OPEN FILES"
                    OpenF = New W32OpenFiles
                    OpenF.GetOpenFiles(dw.node, "", "", idx, dw)
                Case "CONNECTIONS"
                    Cons = New Connections
                    Cons.Process(dw.node, dw, idx)
                Case "EVENTLOGS", "EVENT ID", "EVENT SOURCE"
                    ' param1 is the log, param2 the entry type, param3 the event ID or source;
                    ' param4 holds the time of the last read, so only newer records are reported.
                    Evnt = New W32Eventlogs
                    Evnt.DW = dw
                    Select Case dw.service.ToUpper
                        Case "EVENTLOGS"
                            Evnt.TDevice = dw.node
                            Evnt.TEventlogType = dw.param1
                            Evnt.TEventtype = dw.param2
                            Evnt.TEventDate = dw.param4
                            Evnt.Tid = idx
                            Evnt.TEventid = ""
                            Evnt.ReadLogsT()
                        Case "EVENT ID"
                            Evnt.ReadLogs(dw.node, dw.param1, dw.param2, dw.param4, idx, dw.param3)
                        Case "EVENT SOURCE"
                            Evnt.ReadLogsSource(dw.node, dw.param1, dw.param2, dw.param4, idx, dw.param3)
                    End Select
                    DWMain.Entries(idx).param4 = Date.Now.ToString
                Case "SAVED LIST"
                    CheckSavedList(row, idx, dw)
            End Select
        Catch ex As Exception
            UpdateStatus(idx, "Error: " & ex.Message)
            ListView1.Items(row).ImageIndex = AlertIcon()
            Zaddtolog("Error checking " & dw.node & " " & dw.service & ": " & ex.Message)
        Finally
            If Impersonated Then UnImpersonate()
        End Try
    End Sub

    ''' <summary>
    ''' A SAVED LIST entry names a saved entry list (param1, a full path): each active entry of it
    ''' is checked through the second checker set (PingF2, httpg2, ...; PORTSCANTCP and FILE
    ''' MODIFIED have only ps and fm), with the SAVED LIST entry's number, so the handlers show
    ''' each result on its row and raise or clear that entry's alert. The row then shows how many
    ''' of them failed, as the service gives it.
    ''' </summary>
    Private Sub CheckSavedList(ByVal row As Integer, ByVal idx As Integer, ByVal dw As DWGMod.DWEntries)
        Dim SavedList() As DWGMod.DWEntries
        Dim r As String = DWE.LoadEntryList(dw.param1, SavedList)
        If r <> "Ok" Then
            UpdateStatus(idx, r)
            Zaddtolog(r)
            Exit Sub
        End If
        Dim j, failed As Integer
        For j = 0 To SavedList.Length - 1
            Dim sl As DWGMod.DWEntries = SavedList(j)
            If Not sl.Isactive OrElse sl.service.ToUpper = "SAVED LIST" Then Continue For
            ' ProcessEntryFail flags the SAVED LIST entry when this one fails.
            DWMain.Entries(idx).CurrentlyAlerted = False
            Try
                Select Case sl.service.ToUpper
                    Case "PING"
                        PingF2 = New DBIcmpS
                        DBIcmpS.pHip = sl.node
                        DBIcmpS.pttl = Val(sl.param1)
                        DBIcmpS.ptout = Val(sl.param2)
                        DBIcmpS.Taskid = idx
                        DBIcmpS.DWE = sl
                        PingF2.Pingit()
                    Case "PORTSCANTCP"
                        ps = New PortScanTCP
                        ps.HostName = sl.node
                        ps.Portnumber = Val(sl.param1)
                        ps.DWID = idx
                        ps.DWE = sl
                        ps.DoPortScan()
                    Case "HTTPGET"
                        httpg2 = New W32HTTP
                        httpg2.hServer = sl.node
                        httpg2.hUrl = sl.param1
                        httpg2.hIDNum = idx
                        httpg2.dWe = sl
                        httpg2.httpGetPageT()
                    Case "FILE MODIFIED"
                        fm = New W32FileModified
                        fm.Devname = sl.node
                        fm.Filename = sl.param1
                        fm.DWID = idx
                        fm.DWX = sl
                        fm.ModDate = sl.CurrentStatus
                        fm.CheckFileMod()
                    Case "CUSTOM ENTRY"
                        c1 = New W32Custom(sl.node, idx, sl.param1, sl)
                        c1.Doit()
                    Case "DISKMONITOR"
                        z2 = New DiskInfo
                        z2.DServ = sl.node
                        z2.DDrive = sl.param1
                        z2.DPcnt = Val(sl.param2)
                        z2.DId = idx
                        z2.DW = sl
                        z2.GetDRSpaceEV2()
                    Case "CPU UTILIZATION"
                        CpuUtil2 = New W32CpuUtil(sl.node, idx, sl)
                        CpuUtil2.WMIUtil()
                    Case "SERVICEMONITOR"
                        SVCS2 = New W32Services
                        Proc_ServiceStatusB(sl.node, sl.param1, idx, sl)
                    Case "PROCESSMONITOR"
                        proc2 = New WProcess
                        proc2.CHeckProc(sl.node, sl.param1, idx, sl)
                    Case "LOGGED ON LOCALLY"
                        Lol2 = New W32Lol
                        Lol2.DEv = sl.node
                        Lol2.DwTagid = idx
                        Lol2.dwx = sl
                        Lol2.GetUl2()
                    Case "OPEN FILES"
                        OpenF2 = New W32OpenFiles
                        OpenF2.GetOpenFiles(sl.node, "", "", idx, sl)
                    Case "CONNECTIONS"
                        Cons2 = New Connections
                        Cons2.Process(sl.node, sl, idx)
                    Case "EVENTLOGS", "EVENT ID", "EVENT SOURCE"
                        Evnt2 = New W32Eventlogs
                        Evnt2.DW = sl
                        Select Case sl.service.ToUpper
                            Case "EVENTLOGS"
                                Evnt2.TDevice = sl.node
                                Evnt2.TEventlogType = sl.param1
                                Evnt2.TEventtype = sl.param2
                                Evnt2.TEventDate = sl.param4
                                Evnt2.Tid = idx
                                Evnt2.TEventid = ""
                                Evnt2.ReadLogsT()
                            Case "EVENT ID"
                                Evnt2.ReadLogs(sl.node, sl.param1, sl.param2, sl.param4, idx, sl.param3)
                            Case "EVENT SOURCE"
                                Evnt2.ReadLogsSource(sl.node, sl.param1, sl.param2, sl.param4, idx, sl.param3)
                        End Select
                End Select
            Catch ex As Exception
                Zaddtolog("Error checking " & sl.node & " " & sl.service & ": " & ex.Message)
            End Try
            If DWMain.Entries(idx).CurrentlyAlerted Then failed += 1
        Next
        DWMain.Entries(idx).CurrentStatus = failed & " of " & SavedList.Length & " failed"
        DWMain.Entries(idx).CurrentlyAlerted = failed > 0
        UpdateStatus(idx, DWMain.Entries(idx).CurrentStatus)
        If failed > 0 Then ListView1.Items(row).ImageIndex = AlertIcon() Else ListView1.Items(row).ImageIndex = NormalIcon()
    End Sub

    ''' <summary>
    ''' Starts the server that answers LANBrowser on 127.0.0.1:13000 (dwc1, its commands are
    ''' handled in listener_receivedData). t1 starts it; the server keeps its own thread.
    ''' </summary>
    Private Sub StartListener()
        Listener = New dwc1
        t1 = New Thread(AddressOf Listener.Serv_Load)
        t1.IsBackground = True
        t1.Start()
    End Sub

    ''' <summary>
    ''' Arms RestartTimer on the form's thread (the listener raises ReStartThread on its own
    ''' thread, which has no message loop for the timer).
    ''' </summary>
    Private Sub ArmRestartTimer()
        RestartTimer.Interval = 1009
        RestartTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes ListView1 as text columns (header line first) to a temporary file for the print
    ''' preview and returns its name, or "" when it fails.
    ''' </summary>
    Private Function ConvertToFileh2() As String
        Dim tmp As String = DWGMod.GetTempFileName
        Dim i, c As Integer
        Try
            NumberOfCols = ListView1.Columns.Count
            Dim w(NumberOfCols - 1) As Integer
            For c = 0 To NumberOfCols - 1
                w(c) = ListView1.Columns(c).Text.Length
                For i = 0 To ListView1.Items.Count - 1
                    If c < ListView1.Items(i).SubItems.Count Then
                        w(c) = Math.Max(w(c), ListView1.Items(i).SubItems(c).Text.Length)
                    End If
                Next
                w(c) = Math.Min(w(c), 40) + 1
            Next
            Dim zFile As New StreamWriter(tmp)
            Dim line As String = String.Empty
            For c = 0 To NumberOfCols - 1
                line &= ListView1.Columns(c).Text.PadRight(w(c))
            Next
            zFile.WriteLine(line)
            For i = 0 To ListView1.Items.Count - 1
                line = String.Empty
                For c = 0 To NumberOfCols - 1
                    Dim s As String = String.Empty
                    If c < ListView1.Items(i).SubItems.Count Then s = ListView1.Items(i).SubItems(c).Text
                    If s.Length >= w(c) Then s = Mid(s, 1, w(c) - 1)
                    line &= s.PadRight(w(c))
                Next
                zFile.WriteLine(line)
            Next
            zFile.Close()
            Return tmp
        Catch ex As Exception
            MsgBox("Error spooling print job.  Try saving the out put first")
            Return ""
        End Try
    End Function

    Private Sub pagesetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pagesetup.Click
        PageSetupDialog1.Document = pdoc
        PageSetupDialog1.PageSettings = pdoc.DefaultPageSettings
        ' zDoc is what Print Preview applies to the document it builds.
        If PageSetupDialog1.ShowDialog(Me) = DialogResult.OK Then
            zDoc = PageSetupDialog1.PageSettings
        End If
    End Sub

    Private Sub setDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setDesc.Click
        If ListView1.SelectedIndices.Count = 0 Then Exit Sub
        Dim newdata As String = InputBox("Enter the description", "Set Description", "")
        If newdata Is Nothing OrElse newdata.Length = 0 Then Exit Sub
        Dim rows(ListView1.SelectedIndices.Count - 1) As Integer
        ListView1.SelectedIndices.CopyTo(rows, 0)
        For Each i As Integer In rows
            Dim EntryID As Integer = Val(ListView1.Items(i).Tag)
            DWMain.Entries(EntryID).Description = newdata
            ShowEntry(i, DWMain.Entries(EntryID), False)
        Next
    End Sub

    Private Sub setemail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setemail.Click
        SetNewTemp("MAIL")
    End Sub

    Private Sub setpopup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setpopup.Click
        SetNewTemp("POPUP")
    End Sub

    Private Sub setsend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setsend.Click
        SetNewTemp("SEND")
    End Sub
End Class
