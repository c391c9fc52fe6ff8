Imports System.IO
Imports System.ServiceProcess

''' <summary>
''' The DevWatch service: loads DWMain.ini, counts every entry down once a second, runs its check
''' through the checker classes, raises and clears alerts, and answers LANBrowser's clients on dwc1. It
''' follows DevWatchApp's Form1 (Timer1_Tick, CheckItem, ProcessEntryFail/Success and
''' listener_receivedData) without any window: alerts and events are kept in lists and files,
''' popups go to popupfile.
''' </summary>
Public Class DevWatchService

    Dim WithEvents Listener As dwc1
    Dim WithEvents DWE As DWDeviceList
    Dim WithEvents PingF As DBIcmpS
    Dim WithEvents ps As PortScanTCP
    Dim WithEvents httpg As W32HTTP
    Dim WithEvents fm As W32FileModified
    Dim WithEvents c1 As W32Custom
    Dim WithEvents z1 As DiskInfo
    Dim WithEvents CpuUtil As W32CpuUtil
    Dim WithEvents SVCS As W32Services
    Dim WithEvents proc As WProcess
    Dim WithEvents Lol As W32Lol
    Dim WithEvents OpenF As W32OpenFiles
    Dim WithEvents Cons As Connections
    Dim WithEvents Evnt As W32Eventlogs
    Dim WithEvents Timer1 As System.Timers.Timer
    Dim WithEvents RestartTimer As System.Timers.Timer

    ''' <summary>
    ''' The listener thread and the timer thread both work on Entries, Alerts and EventRows; each
    ''' takes this lock for the whole of its work.
    ''' </summary>
    Private EntryLock As New Object
    Private Intimer As Boolean = False
    ''' <summary>
    ''' Set by OnStop, so no listener is started again after it.
    ''' </summary>
    Private Stopping As Boolean = False
    Private running As Boolean = False
    ''' <summary>
    ''' Alert rows as in Form1's lvAlerts: date, time, service, node, message, and the tag as 6th.
    ''' </summary>
    Private Alerts As New ArrayList
    ''' <summary>
    ''' Event rows as in Form1's lvEvents: device, type, date, time, source, category, id,
    ''' computer, user, text.
    ''' </summary>
    Private EventRows As New ArrayList

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        DWGlobals.ThisMachine = System.Environment.MachineName
        GetRegistrySettings()
        GetMailRegSettings()
        Zaddtolog("DEVWatch service starting")
        DWE = New DWDeviceList
        DWE.LoadEntries(True)
        StartTimer()
        StartListener()
    End Sub

    Protected Overrides Sub OnStop()
        Stopping = True
        Timer1.Enabled = False
        Listener.KillThread()
        SyncLock EntryLock
            DWE.SaveEntries()
        End SyncLock
        Zaddtolog("DEVWatch service stopped")
    End Sub

    Private Sub StartListener()
        Listener = New dwc1
        Listener.Serv_Load()
    End Sub

    Private Sub listener_rst() Handles Listener.ReStartThread
        ' Raised on the listener thread as it ends; the new one starts from RestartTimer, once the
        ' old thread has let go of the port.
        Zaddtolog("Restarting Server Thread")
        Listener.KillThread()
        RestartTimer = New System.Timers.Timer(1009)
        RestartTimer.AutoReset = False
        RestartTimer.Enabled = True
    End Sub

    Private Sub RestartTimer_Tick(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles RestartTimer.Elapsed
        If Not Stopping Then StartListener()
    End Sub

    Private Sub DWE_ShowDevices(ByRef Device As DWGMod.DWEntries) Handles DWE.ShowDevices
        Dim n As Integer
        If Entries Is Nothing Then
            n = 0
            ReDim Entries(0)
        Else
            n = Entries.Length
            ReDim Preserve Entries(n)
        End If
        Entries(n) = Device
    End Sub

#Region "Timer"
    ''' <summary>
    ''' Every countdown restarts from its full interval.
    ''' </summary>
    Private Sub StartTimer()
        Dim i As Integer
        SyncLock EntryLock
            If Not Entries Is Nothing Then
                For i = 0 To Entries.Length - 1
                    Entries(i).timeleft = DWE.GETTimeLeft(Entries(i).interval)
                Next
            End If
        End SyncLock
        running = True
        If Timer1 Is Nothing Then Timer1 = New System.Timers.Timer(1000)
        Timer1.Enabled = True
    End Sub

    Private Sub StopTimer()
        Timer1.Enabled = False
        running = True
    End Sub

    Private Sub PauseTimer()
        running = False
    End Sub

    Private Sub resumetimer()
        running = True
    End Sub

    ''' <summary>
    ''' Runs once a second: counts down each active entry whose day and hours match, and checks
    ''' it when it reaches zero.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer1.Elapsed
        Dim i As Integer
        If Intimer Then
            Exit Sub
        Else
            Intimer = True
        End If
        Try
            SyncLock EntryLock
                If running AndAlso Not Entries Is Nothing Then
                    For i = 0 To Entries.Length - 1
                        If IsDue(i) Then
                            Entries(i).timeleft = Entries(i).timeleft - 1
                            If Entries(i).timeleft <= 0 Then
                                CheckItem(i)
                                Entries(i).timeleft = DWE.GETTimeLeft(Entries(i).interval)
                            End If
                        End If
                    Next
                End If
            End SyncLock
        Catch ex As Exception
            Zaddtolog("Timer: Error " & ex.Message)
        End Try
        Intimer = False
    End Sub

    ''' <summary>
    ''' Active, today among DaysOfWeek ("SUNMON..."), and now between starttime and endtime
    ''' (hhmmss); equal start and end times mean the whole day, a start after the end spans
    ''' midnight.
    ''' </summary>
    Private Function IsDue(ByVal i As Integer) As Boolean
        If Not Entries(i).Isactive Then Return False
        Dim DayName As String = Mid(System.DateTime.Now.DayOfWeek.ToString(), 1, 3)
        If InStr(Entries(i).DaysOfWeek.ToUpper, DayName.ToUpper) = 0 Then Return False
        Dim st As Integer = DWE.GETTimeLeft(Entries(i).starttime)
        Dim et As Integer = DWE.GETTimeLeft(Entries(i).endtime)
        Dim nw As Integer = CInt(Int(System.DateTime.Now.TimeOfDay.TotalSeconds))
        If st = et Then Return True
        If st < et Then Return nw >= st And nw <= et
        Return nw >= st Or nw <= et
    End Function

    Private Sub CheckItemThread()
        Dim i As Integer
        If Entries Is Nothing Then Exit Sub
        For i = 0 To Entries.Length - 1
            If Not Entries(i).Isactive Then GoTo againX
            Dim dds As String = Mid(Date.Now.DayOfWeek.ToString, 1, 3)
            If InStr(Entries(i).DaysOfWeek.ToUpper, dds.ToUpper) > 0 Then
                CheckItem(i)
                Threading.Thread.Sleep(50)
            End If
againX:
        Next
    End Sub
#End Region

#Region "Checks"
    ''' <summary>
    ''' Runs entry i's check with the checker its service names; the checker's event handler below
    ''' records the result.
    ''' </summary>
    Private Sub CheckItem(ByVal i As Integer)
        Dim dw As DWGMod.DWEntries = Entries(i)
        Entries(i).LastRun = Date.Now.ToString
        Dim Impersonated As Boolean = False
        Try
            Impersonated = ImpersonAte()
            Select Case dw.service.ToUpper
                Case "PING"
                    PingF = New DBIcmpS
                    DBIcmpS.pttl = Val(dw.param1)
                    If DBIcmpS.pttl = 0 Then DBIcmpS.pttl = Val(Default_ttl)
                    DBIcmpS.ptout = Val(dw.param2)
                    If DBIcmpS.ptout = 0 Then DBIcmpS.ptout = Val(Default_tout)
                    DBIcmpS.pHip = dw.node
                    DBIcmpS.Taskid = i
                    DBIcmpS.DWE = dw
                    PingF.Pingit()
                Case "PORTSCANTCP"
                    ps = New PortScanTCP
                    ps.HostName = dw.node
                    ps.Portnumber = Val(dw.param1)
                    ps.DWID = i
                    ps.DWE = dw
                    ps.DoPortScan()
                Case "HTTPGET"
                    httpg = New W32HTTP
                    httpg.hServer = dw.node
                    httpg.hUrl = dw.param1
                    httpg.hIDNum = i
                    httpg.dWe = dw
                    httpg.httpGetPageT()
                Case "FILE MODIFIED"
                    fm = New W32FileModified
                    fm.Devname = dw.node
                    fm.Filename = dw.param1
                    fm.DWID = i
                    fm.DWX = dw
                    fm.ModDate = dw.CurrentStatus
                    fm.CheckFileMod()
                Case "CUSTOM ENTRY"
                    c1 = New W32Custom(dw.node, i, dw.param1, dw)
                    c1.Doit()
                Case "DISKMONITOR"
                    z1 = New DiskInfo
                    z1.DServ = dw.node
                    z1.DDrive = dw.param1
                    z1.DId = i
                    z1.DPcnt = Val(dw.param2)
                    z1.DW = dw
                    z1.GetDRSpaceEV2()
                Case "CPU UTILIZATION"
                    CpuUtil = New W32CpuUtil(dw.node, i, dw)
                    CpuUtil.WMIUtil()
                Case "SERVICEMONITOR"
                    Proc_ServiceStatus(dw.node, dw.param1, i, dw)
                Case "PROCESSMONITOR"
                    proc = New WProcess
                    proc.CHeckProc(dw.node, dw.param1, i, dw)
                Case "LOGGED ON LOCALLY"
                    Lol = New W32Lol
                    Lol.DEv = dw.node
                    Lol.DwTagid = i
                    Lol.dwx = dw
                    Lol.GetUl2()
                Case "OPEN FILES"
                    OpenF = New W32OpenFiles
                    OpenF.GetOpenFiles(dw.node, "", "", i, dw)
                Case "CONNECTIONS"
                    Cons = New Connections
                    Cons.Process(dw.node, dw, i)
                Case "EVENTLOGS"
                    Evnt = New W32Eventlogs
                    Evnt.TDevice = dw.node
                    Evnt.TEventlogType = dw.param1
                    Evnt.TEventtype = dw.param2
                    Evnt.TEventDate = dw.param4
                    Evnt.Tid = i
                    Evnt.TEventid = ""
                    Evnt.DW = dw
                    Evnt.ReadLogsT()
                    Entries(i).param4 = Date.Now.ToString
                Case "EVENT ID"
                    Evnt = New W32Eventlogs
                    Evnt.ReadLogs(dw.node, dw.param1, dw.param2, dw.param4, i, dw.param3)
                    Entries(i).param4 = Date.Now.ToString
                Case "EVENT SOURCE"
                    Evnt = New W32Eventlogs
                    Evnt.ReadLogsSource(dw.node, dw.param1, dw.param2, dw.param4, i, dw.param3)
                    Entries(i).param4 = Date.Now.ToString
                Case "SAVED LIST"
                    CheckSavedList(i, dw)
                Case Else
                    Zaddtolog("CheckItem: no check for " & dw.service)
            End Select
        Catch ex As Exception
            Entries(i).CurrentStatus = "Error:" & ex.Message
            Zaddtolog("CheckItem: " & dw.node & " " & dw.service & " Error " & ex.Message)
        Finally
            If Impersonated Then UnImpersonate()
        End Try
    End Sub

    ''' <summary>
    ''' A SAVED LIST entry names a saved entry list (param1, a full path): each active entry of it
    ''' is checked as if it were in Entries, which holds the saved list meanwhile. Its alerts and
    ''' mails go out as for any entry; the SAVED LIST entry shows how many of them failed.
    ''' </summary>
    Private Sub CheckSavedList(ByVal i As Integer, ByVal dw As DWGMod.DWEntries)
        Dim SavedList() As DWGMod.DWEntries
        Dim r As String = DWE.LoadEntryList(dw.param1, SavedList)
        If r <> "Ok" Then
            Entries(i).CurrentStatus = r
            Zaddtolog(r)
            Exit Sub
        End If
        Dim MainList() As DWGMod.DWEntries = Entries
        Dim j, failed As Integer
        Try
            Entries = SavedList
            For j = 0 To SavedList.Length - 1
                If SavedList(j).Isactive AndAlso SavedList(j).service.ToUpper <> "SAVED LIST" Then
                    CheckItem(j)
                    If SavedList(j).CurrentlyAlerted Then failed += 1
                End If
            Next
        Finally
            Entries = MainList
        End Try
        Entries(i).CurrentStatus = failed & " of " & SavedList.Length & " failed"
        If failed > 0 Then
            Entries(i).CurrentlyAlerted = True
        Else
            Entries(i).CurrentlyAlerted = False
        End If
    End Sub

    Private Function ImpersonAte() As Boolean
        If UseImpersonation Then
            Return ImpersonateUser(SecurityContext, SecurityContextDomain, SecurityContextPassword)
        Else
            Return False
        End If
    End Function

    Private Sub UnImpersonate()
        If UseImpersonation Then
            undoImpersonation()
        End If
    End Sub

    Private Sub pingf_PingResp(ByVal s As String, ByVal MyNumber As Integer, ByVal dw As DWGMod.DWEntries) Handles PingF.PingResp
        Entries(MyNumber).param4 = Date.Now.ToString
        Entries(MyNumber).CurrentStatus = s
        If InStr(s.ToUpper, "REPLY FROM") > 0 Then
            ProcessEntrySuccess(MyNumber, dw)
        Else
            ProcessEntryFail(MyNumber, dw, Nothing)
        End If
    End Sub

    Private Sub PS_ShowData(ByVal IP As String, ByVal PortNum As Integer, ByVal isopen As String, ByVal id As Integer, ByVal dwx As DWGMod.DWEntries) Handles ps.ShowData
        If InStr(isopen.ToUpper, "OPEN") = 1 Then
            Entries(id).CurrentStatus = "Open"
            ProcessEntrySuccess(id, dwx)
        ElseIf InStr(isopen.ToUpper, "CLOSED") = 1 Then
            Entries(id).CurrentStatus = "closed"
            ProcessEntryFail(id, dwx, Nothing)
        ElseIf InStr(isopen.ToUpper, "ERROR") = 1 Then
            Entries(id).CurrentStatus = isopen
        End If
    End Sub

    Private Sub httpg_ShowHttpGet(ByVal Server As String, ByVal URL As String, ByVal TaskNum As Integer, ByVal dw As DWGMod.DWEntries) Handles httpg.ShowHttpGet
        Entries(TaskNum).CurrentStatus = URL
        If InStr(URL.ToUpper, "OK") = 1 Then
            ProcessEntrySuccess(TaskNum, dw)
        Else
            Dim sr(0) As String
            sr(0) = URL
            ProcessEntryFail(TaskNum, dw, sr)
        End If
    End Sub

    Private Sub fm_ShowModifiedinit(ByVal Devname As String, ByVal id As Integer, ByVal Modtime As String, ByVal dwx As DWGMod.DWEntries) Handles fm.ShowModifiedInit
        Entries(id).CurrentStatus = "modified at " & Modtime
        Zaddtolog("File modified for " & dwx.node & "\" & dwx.param1 & " initialized")
    End Sub

    Private Sub fm_ShowModified(ByVal Devname As String, ByVal id As Integer, ByVal Modtime As String, ByVal dwx As DWGMod.DWEntries) Handles fm.ShowModified
        Entries(id).CurrentStatus = "modified at " & Modtime
        Dim s(0) As String
        If InStr(Modtime.ToUpper, "ERROR:") = 1 Then
            s(0) = Modtime
        ElseIf InStr(dwx.CurrentStatus.ToUpper, Modtime.ToUpper) = 0 Then
            s(0) = "file " & dwx.node & "\" & dwx.param1 & " was modified at " & Modtime
            ProcessEntryFail(id, dwx, s)
        End If
    End Sub

    Private Sub c1_ShowData(ByVal Node As String, ByVal Status As Integer, ByVal StatusString As String, ByVal index As Integer, ByVal DW As DWGMod.DWEntries) Handles c1.ShowData
        Select Case Status
            Case 0
                Entries(index).CurrentStatus = "FAILED"
                Zaddtolog("Custom Entry " & DW.param1 & " failed. " & StatusString)
            Case 1
                Entries(index).CurrentStatus = "ALERT"
                Dim s(0) As String
                s(0) = StatusString
                ProcessEntryFail(index, DW, s)
                Zaddtolog("Custom Entry " & DW.param1 & " Fired. ")
            Case 2
                Entries(index).CurrentStatus = "Ok"
                ProcessEntrySuccess(index, DW)
        End Select
    End Sub

    Private Sub z1_DrivePcnt(ByVal ID As Integer, ByVal PcntUsed As String, ByVal OverThresh As Boolean, ByVal dw As DWGMod.DWEntries) Handles z1.DrivePcnt
        Entries(ID).CurrentStatus = PcntUsed
        If InStr(PcntUsed.ToUpper, "ERROR:") > 0 Then Exit Sub
        If OverThresh Then
            Dim sa(0) As String
            sa(0) = "Disk space on drive " & dw.param1 & " is at " & PcntUsed & "% utilization"
            ProcessEntryFail(ID, dw, sa)
            Entries(ID).CurrentStatus = PcntUsed & "%"
        Else
            ProcessEntrySuccess(ID, dw)
        End If
    End Sub

    Private Sub cpuutil_showCpuUtil(ByVal Devname As String, ByVal Entryid As Integer, ByVal CpuUtiliz As String, ByVal dw As DWGMod.DWEntries) Handles CpuUtil.ShowCpuUtil
        Entries(Entryid).CurrentStatus = CpuUtiliz & "%"
        If Val(Entries(Entryid).param1) <= Val(CpuUtiliz) Then
            Dim s(0) As String
            s(0) = "CPU utilization on " & Devname & " is at " & CpuUtiliz
            ProcessEntryFail(Entryid, dw, s)
        Else
            ProcessEntrySuccess(Entryid, dw)
        End If
    End Sub

    Private Sub Proc_ServiceStatus(ByVal Devn As String, ByVal servname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries)
        SVCS = New W32Services
        Dim stat As String = SVCS.GetServiceStatus(Devn, servname, dw)
        Entries(Index).CurrentStatus = stat
        If stat.ToUpper = "STARTED" Then
            ProcessEntrySuccess(Index, dw)
        Else
            ProcessEntryFail(Index, dw, Nothing)
        End If
    End Sub

    Private Sub Proc_ProcessStatus(ByVal Devn As String, ByVal Procname As String, ByVal IsRunning As Boolean, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries) Handles proc.ProcessStatus
        If IsRunning Then
            Entries(Index).CurrentStatus = "Ok"
            ProcessEntrySuccess(Index, dw)
        Else
            Entries(Index).CurrentStatus = "Not Running"
            ProcessEntryFail(Index, dw, Nothing)
        End If
    End Sub

    Private Sub Proc_ProcessShort2(ByVal Devn As String, ByVal Procname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries) Handles proc.ProcessShort2
        Entries(Index).CurrentStatus = "Failed to Connect"
    End Sub

    Private Sub lol_SHowError(ByVal Devname As String, ByVal id As Integer, ByVal DW As DWGMod.DWEntries, ByVal DWError As String) Handles Lol.SHowError
        Entries(id).CurrentStatus = "ERROR"
        ProcessEntryFail(id, DW, Nothing)
    End Sub

    Private Sub lol_SHowUser(ByVal Devname As String, ByVal id As Integer, ByVal DW As DWGMod.DWEntries, ByVal User As String) Handles Lol.SHowUser
        Entries(id).CurrentStatus = User
        Dim dwe(0) As String
        dwe(0) = "User " & User & " is logged on to " & Devname
        ProcessEntryFail(id, DW, dwe)
    End Sub

    Private Sub openf_ShowOpenFIles(ByVal device As String, ByVal FileID As String, ByVal Filename As String, ByVal UserID As String, ByVal Tasknum As Integer, ByVal dw As DWGMod.DWEntries) Handles OpenF.ShowOpenFIles
        If device <> "-" Then
            Dim s(0) As String
            s(0) = "File " & Filename & " is open on " & device & " by " & UserID
            Entries(Tasknum).CurrentStatus = "*OPEN FILES*"
            ProcessEntryFail(Tasknum, dw, s, device & "OPEN FILES" & Filename)
        Else
            Entries(Tasknum).CurrentStatus = "Ok"
            ProcessEntrySuccess(Tasknum, dw)
        End If
    End Sub

    Private Sub cons_noconnections(ByVal Server As String, ByVal CDevice As String, ByVal dw As DWGMod.DWEntries, ByVal id As Integer) Handles Cons.NoConnections
        Entries(id).CurrentStatus = "no connections"
        Entries(id).CurrentlyAlerted = False 'so we can be notified of another alert
    End Sub

    Private Sub cons_ShowConnections(ByVal Server As String, ByVal CDevice As String, ByVal CUser As String, ByVal dw As DWGMod.DWEntries, ByVal id As Integer) Handles Cons.ShowConnections
        Entries(id).CurrentStatus = "*NEW*"
        Dim sx(0) As String
        sx(0) = CUser & " is connected to " & Server & " from " & CDevice
        ProcessEntryFail(id, dw, sx, "CONNECTIONS" & Server & CUser & CDevice)
    End Sub

    Private Sub evnt_SendEventLog(ByVal Device As String, ByVal Status As String, ByVal zdate As String, ByVal ztime As String, ByVal zsource As String, ByVal Cat As String, ByVal EventID As String, ByVal comp As String, ByVal User As String, ByVal ztext As String, ByVal tasknumber As Integer, ByVal dw As DWGMod.DWEntries) Handles Evnt.SendEventLog, Evnt.SendEventLogSource
        If InStr(Status.ToUpper, "*ERROR") <> 1 Then
            Entries(tasknumber).CurrentStatus = "*NEW*"
            Dim wrkitem() As String = New String() {Device, Status, zdate, ztime, zsource, Cat, EventID, comp, User, ztext}
            EventRows.Add(wrkitem)
            AddToFile(eventfile, String.Join(vbTab, wrkitem))
            Dim sm() As String = New String(0) {"Event ID " & EventID & " " & ztext}
            ProcessEntryFail(tasknumber, dw, sm, dw.service & dw.node & dw.param1 & EventID)
        Else
            Entries(tasknumber).CurrentStatus = "*ERROR*"
            Zaddtolog(dw.service & " " & dw.node & " " & Status)
        End If
    End Sub
#End Region

#Region "Process Entries"
    ''' <summary>
    ''' A failed check: flags the entry, logs, adds or renews its alert row (written to alertfile),
    ''' and sends the popup line, net send and mail the entry asks for, then its action. The tag
    ''' and text follow Form1.ProcessEntryFail; optionalinfo(0) replaces the text where given.
    ''' </summary>
    Private Sub ProcessEntryFail(ByVal index As Integer, ByVal dw As DWGMod.DWEntries, Optional ByVal optionalinfo() As String = Nothing, Optional ByVal tag As String = Nothing)
        Entries(index).CurrentlyAlerted = True
        Dim msg As String
        Select Case dw.service
            Case "PING"
                msg = dw.node & " is not reachable by ping"
            Case "HTTPGET"
                msg = dw.service & " for " & dw.node & dw.param1 & " could not open the page"
            Case "PORTSCANTCP"
                msg = "Port " & dw.param1 & " on " & dw.node & " is not open"
            Case "SERVICEMONITOR"
                msg = dw.service & " Service " & dw.param1 & " is not running on " & dw.node
            Case "PROCESSMONITOR"
                msg = dw.service & " Process " & dw.param1 & " is not running on " & dw.node
            Case Else
                msg = dw.service & " has detected new items  for " & dw.node
        End Select
        If Not optionalinfo Is Nothing AndAlso dw.service <> "HTTPGET" Then msg = optionalinfo(0)
        If tag Is Nothing Then
            tag = dw.service & dw.node & dw.param1
            If dw.service = "PING" Then tag = tag & ":" & dw.param2
        End If

        Zaddtolog("ALERT: " & msg)
        Dim subitems() As String = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg, tag}
        Dim alertindex As Integer = GetALertIndex(tag)
        If alertindex = -1 Then
            Alerts.Add(subitems)
        Else
            Alerts(alertindex) = subitems
        End If
        AddToFile(alertfile, String.Join(vbTab, subitems, 0, 5))
        Notify(dw, msg)
        RunAction(dw)
    End Sub

    ''' <summary>
    ''' A passed check: clears the entry's alert row; when NotifyEnable is set and the entry was
    ''' alerted, sends the recovery notice the entry asks for.
    ''' </summary>
    Private Sub ProcessEntrySuccess(ByVal index As Integer, ByVal DWE As DWGMod.DWEntries)
        Dim cur As Boolean = Entries(index).CurrentlyAlerted
        Dim tag As String = DWE.service & DWE.node & DWE.param1
        If DWE.service = "PING" Then tag = tag & ":" & DWE.param2
        Dim i As Integer
        For i = Alerts.Count - 1 To 0 Step -1
            Dim t As String = CType(Alerts(i), String())(5)
            If t = tag Or (DWE.service = "OPEN FILES" AndAlso InStr(t.ToUpper, DWE.node.ToUpper & "OPEN FILES") = 1) Then Alerts.RemoveAt(i)
        Next
        If NotifyEnable And cur Then
            If DWE.service = "PING" Then
                Notify(DWE, DWE.node & " is now responding to ping")
            Else
                Notify(DWE, DWE.service & " " & DWE.param1 & " on " & DWE.node & " is Ok again")
            End If
        End If
        Entries(index).CurrentlyAlerted = False
    End Sub

    Private Sub Notify(ByVal dw As DWGMod.DWEntries, ByVal msg As String)
        If dw.popup = True Then
            AddToFile(popupfile, Date.Now.ToString & " " & msg)
        End If
        If Not dw.SendMsgTo Is Nothing AndAlso dw.SendMsgTo.Length > 1 Then
            Dim csend As New ClsNetSend
            csend.SendMessage("", dw.SendMsgTo, msg)
        End If
        If Not dw.mailuser Is Nothing AndAlso dw.mailuser.Length > 1 Then
            Dim mj As New MailJob
            mj.emailbody = Date.Now.ToString & " " & dw.node & " " & msg
            mj.emailsubj = Date.Now.ToString & " " & dw.node & " " & msg
            mj.emailto = dw.mailuser
            Zaddtolog("Sending email notification to " & dw.mailuser & " for node " & dw.node)
            ' As in Form1: the mail goes out on its own thread, so a slow mail server holds up no
            ' check.
            Dim thr As New Threading.Thread(AddressOf mj.Send)
            thr.Start()
        End If
    End Sub

    ''' <summary>
    ''' One mail. EmailSend's fields are Shared, so each mail sets them and sends under one lock,
    ''' and two alerts of one tick can't swap their texts.
    ''' </summary>
    Private Class MailJob
        Private Shared MailLock As New Object
        Public emailto As String
        Public emailsubj As String
        Public emailbody As String

        Public Sub Send()
            SyncLock MailLock
                EmailSend.emailbody = emailbody
                EmailSend.emailfrom = MailStuff._mEmailAccount
                EmailSend.emailsubj = emailsubj
                EmailSend.emailto = emailto
                EmailSend.SMTPServer = MailStuff._mMailServer
                EmailSend.SendStuff()
            End SyncLock
        End Sub
    End Class

    Private Function GetALertIndex(ByVal Alertstring As String) As Integer
        Dim i As Integer
        For i = 0 To Alerts.Count - 1
            If CType(Alerts(i), String())(5) = Alertstring Then Return i
        Next
        Return -1
    End Function

    Private Sub AddToFile(ByVal fname As String, ByVal s As String)
        Try
            Dim sw As StreamWriter = File.AppendText(fname)
            sw.WriteLine(s)
            sw.Close()
        Catch ex As Exception
            Zaddtolog("Error writing " & fname & " " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the entry's action: "\\device\path args" on that device (through WMI's
    ''' Win32_Process.Create), anything else here.
    ''' </summary>
    Private Sub RunAction(ByVal dw As DWGMod.DWEntries)
        Dim sCmd As String = dw.action
        If sCmd Is Nothing OrElse sCmd = "-" Then sCmd = String.Empty
        If sCmd.Length = 0 Then Exit Sub
        Try
            If InStr(sCmd, "\\") = 1 Then
                Dim pos As Integer = InStr(3, sCmd, "\")
                If pos > 0 Then
                    Dim dev As String = Mid(sCmd, 3, pos - 3)
                    sCmd = Mid(sCmd, pos + 1, sCmd.Length)
                    If Mid(sCmd, 2, 1) = "$" Then sCmd = Mid(sCmd, 1, 1) & ":" & Mid(sCmd, 3, sCmd.Length)
                    Zaddtolog("Running " & sCmd & " on " & dev)
                    Dim pc As New System.Management.ManagementClass("\\" & dev & "\root\cimv2:Win32_Process")
                    pc.InvokeMethod("Create", New Object() {sCmd})
                End If
            Else
                Zaddtolog("Running " & sCmd & " locally")
                Dim parms As String = String.Empty
                sCmd = Trim(sCmd)
                If InStr(sCmd, ControlChars.Quote) = 1 AndAlso InStr(2, sCmd, ControlChars.Quote) > 0 Then
                    parms = Mid(sCmd, InStr(2, sCmd, ControlChars.Quote) + 1)
                    sCmd = Mid(sCmd, 2, InStr(2, sCmd, ControlChars.Quote) - 2)
                ElseIf InStr(sCmd, " ") > 0 Then
                    parms = Mid(sCmd, InStr(sCmd, " ") + 1)
                    sCmd = Mid(sCmd, 1, InStr(sCmd, " ") - 1)
                End If
                Process.Start(sCmd, parms)
            End If
        Catch ex As Exception
            Zaddtolog("RunAction: " & sCmd & " Error " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Listener"
    Private Function EntryToString(ByVal index As Integer) As String
        Dim s As String = ""
        Dim action As String = ""
        Dim isactive As String
        With Entries(index)
            s = s & .node + vbTab
            s = s & .service + vbTab
            s = s & .CurrentStatus + vbTab
            If .Isactive Then
                isactive = "Y"
            Else
                isactive = "N"
            End If
            s = s & isactive + vbTab
            s = s & .param1 + vbTab
            s = s & .param2 + vbTab
            s = s & .param3 + vbTab
            s = s & .param4 + vbTab
            s = s & .Description + vbTab
            If .popup Then s = s & "Y" + vbTab Else s = s & "N" + vbTab
            If .SendMsgTo = "" Then .SendMsgTo = "-"
            s = s & .SendMsgTo + vbTab
            If .mailuser = "" Then .mailuser = "-"
            s = s & .mailuser + vbTab
            action = .action
            If action = "" Then
                action = "-"
            End If
            s = s & action + vbTab
            s = s & .interval.ToString + vbTab
            s = s & .starttime + vbTab
            s = s & .timeleft.ToString + vbTab
            s = s & .endtime + vbTab
            s = s & .DaysOfWeek + vbTab
            If .CurrentlyAlerted Then s = s & "1" + vbTab Else s = s & "0" + vbTab
            s = s & index.ToString
        End With
        Return s
    End Function

    ''' <summary>
    ''' Parses the 15 fields LANBrowser's frmDWAdd sends (as DWDeviceList reads DWMain.ini); Nothing when
    ''' the count is wrong.
    ''' </summary>
    Private Function LineToEntry(ByVal Line As String) As Object
        Dim t As New DWGMod.DWEntries
        Dim X() As String = Line.Split(vbTab)
        If X.Length <> 15 Then
            Zaddtolog("Invalid Record ")
            Return Nothing
        End If
        t.node = X(0)
        t.service = X(1)
        t.Isactive = (X(2) = "Y")
        t.param1 = X(3)
        t.param2 = X(4)
        t.param3 = X(5)
        t.param4 = Date.Now.ToString()
        t.Description = X(6)
        t.popup = (X(7) = "Y")
        If X(8) <> "-" Then t.SendMsgTo = X(8) Else t.SendMsgTo = ""
        If X(9) <> "-" Then t.mailuser = X(9) Else t.mailuser = ""
        If X(10) <> "-" Then t.action = X(10) Else t.action = ""
        t.interval = X(11)
        If t.interval.Length = 0 Or Val(t.interval) = 0 Then
            t.interval = "000030"
        End If
        t.starttime = X(12)
        t.timeleft = 0
        t.endtime = X(13)
        t.DaysOfWeek = X(14)
        t.intervalCtr = 0
        t.CurrentlyAlerted = False
        Return t
    End Function

    Private Function AddEntry(ByVal line As String) As String
        Dim o As Object = LineToEntry(line)
        If o Is Nothing Then Return Nothing
        Dim entr As DWGMod.DWEntries = CType(o, DWGMod.DWEntries)
        Dim n As Integer
        If Not Entries Is Nothing Then
            ' CHeck duplicate
            For n = 0 To Entries.Length - 1
                If Entries(n).node.ToUpper = entr.node.ToUpper AndAlso Entries(n).service.ToUpper = entr.service.ToUpper _
                    AndAlso Entries(n).param1.ToUpper = entr.param1.ToUpper AndAlso Entries(n).param2.ToUpper = entr.param2.ToUpper _
                    AndAlso Entries(n).param3.ToUpper = entr.param3.ToUpper Then
                    Zaddtolog("Duplicate entry received for " + entr.node)
                    Return "Duplicate entry for " + Entries(n).node + "/" + Entries(n).service + "/" + Entries(n).param1
                End If
            Next
        End If
        If Entries Is Nothing Then
            n = 0
            ReDim Entries(0)
        Else
            n = Entries.Length
            ReDim Preserve Entries(n)
        End If
        entr.itemnumber = n
        Entries(n) = entr
        Return "ADDENTRY:Ok"
    End Function

    Private Function ModEntry(ByVal Line As String, ByVal Index As Integer) As String
        Dim o As Object = LineToEntry(Line)
        If o Is Nothing Then Return Nothing
        If Entries Is Nothing OrElse Index < 0 OrElse Index > Entries.Length - 1 Then
            Return "MODENTRY: Entry not found"
        End If
        Entries(Index) = CType(o, DWGMod.DWEntries)
        Entries(Index).itemnumber = Index
        Return "MODENTRY:Ok"
    End Function

    Private Sub RemoveEntry(ByVal Index As Integer)
        Dim j As Integer
        If Entries Is Nothing Then Exit Sub
        If Index > Entries.Length - 1 Then Exit Sub
        If Entries.Length = 1 Then
            Entries = Nothing
            Exit Sub
        End If
        For j = Index To Entries.Length - 2
            Entries(j) = Entries(j + 1)
            Entries(j).itemnumber = j
        Next
        ReDim Preserve Entries(Entries.Length - 2)
    End Sub

    Private Function AlarmToString(ByVal index As Integer) As String
        Dim a() As String = CType(Alerts(index), String())
        Return a(0) & ControlChars.Tab & a(1) & ControlChars.Tab & a(2) & ControlChars.Tab & a(3) & ControlChars.Tab & a(4) & ControlChars.Tab
    End Function

    Private Function EventToString(ByVal index As Integer) As String
        Return String.Join(ControlChars.Tab, CType(EventRows(index), String())) & ControlChars.Tab
    End Function

    Private Function MakeRandomFileName() As String
        Randomize()
        Dim s As String = DEFDir + "~tmp" + Int(Rnd() * 7254).ToString + ".tmp"
        Return s
    End Function

    ''' <summary>
    ''' One command from LANBrowser's clients (dwc1 hands it over upper-cased); every reply record ends
    ''' in Chr(27). Same commands and replies as Form1.listener_receivedData.
    ''' </summary>
    Private Sub listener_receivedData(ByVal S As String) Handles Listener.ReceivedData
        SyncLock EntryLock
            ReceivedCommand(S)
        End SyncLock
    End Sub

    Private Sub ReceivedCommand(ByVal S As String)
        Dim X() As String
        Dim cmd As String
        X = S.Split(vbTab)
        cmd = X(0)

        If cmd = "ADDENTRY:" Then
            Dim line As String
            line = Mid(S, 11, S.Length)
            Listener.SendData(AddEntry(line) + Chr(27))
        ElseIf cmd = "MODENTRY:" Then
            Dim line As String
            line = Mid(S, 10, S.Length)
            Dim p As Integer = InStr(line, vbTab)
            If p = 0 Then
                Throw New Exception("Modentry format is incorrect")
            End If
            p = InStr(p + 1, line, vbTab)
            line = Mid(line, p + 1, line.Length)
            Dim r As String = ModEntry(line, Val(X(1)))
            If r Is Nothing Then r = "MODENTRY: Invalid record"
            If r = "MODENTRY:Ok" Then r = "MODENTRY: Ok"
            Listener.SendData(r + Chr(27))
        ElseIf cmd = "GETENTRYSTATUS:" Then
            Dim index As Integer = Val(X(1))
            Dim line As String = EntryToString(index)
            Listener.SendData("GETENTRYSTATUS:" + vbTab + line + Chr(27))
        ElseIf cmd = "RUNALLENTRIES:" Then
            CheckItemThread()
            Listener.SendData("RUNALLENTRIES Ok" + Chr(27))
        ElseIf cmd = "RUNENTRY:" Then
            Dim i As Integer = Val(X(1))
            CheckItem(i)
            Dim s2 As String = EntryToString(i)
            Listener.SendData("GETENTRYSTATUS:" + vbTab + s2 + Chr(27))
            Listener.SendData("RUNENTRY Ok" + Chr(27))
        ElseIf cmd = "START_TIMER:" Then
            StartTimer()
            Listener.SendData("Start timer Ok" + Chr(27))
        ElseIf cmd = "PAUSE_TIMER:" Then
            PauseTimer()
            Listener.SendData("Pause timer Ok" + Chr(27))
        ElseIf cmd = "RESUME_TIMER:" Then
            resumetimer()
            Listener.SendData("Resume timer Ok" + Chr(27))
        ElseIf cmd = "STOP_TIMER:" Then
            StopTimer()
            Listener.SendData("Stop timer Ok" + Chr(27))
        ElseIf cmd = "ENABLEENTRY:" Then
            Dim entry As Integer = Val(X(1))
            Entries(entry).Isactive = True
            Entries(entry).CurrentStatus = ""
            Dim s2 As String = EntryToString(entry)
            Listener.SendData("GETENTRYSTATUS:" + vbTab + s2 + Chr(27))
            Listener.SendData("ENABLEENTRY Ok" + Chr(27))
        ElseIf cmd = "DISABLEENTRY:" Then
            Dim entry As Integer = Val(X(1))
            Entries(entry).Isactive = False
            Entries(entry).CurrentStatus = ""
            Dim s2 As String = EntryToString(entry)
            Listener.SendData("GETENTRYSTATUS:" + vbTab + s2 + Chr(27))
            Listener.SendData("DISABLEENTRY Ok" + Chr(27))
        ElseIf cmd = "SENDEVENTS:" Then
            Dim fname As String = MakeRandomFileName()
            Dim c As StreamWriter
            Try
                c = New StreamWriter(fname)
                For i As Integer = 0 To EventRows.Count - 1
                    c.WriteLine(EventToString(i))
                Next
                c.Close()
            Catch ex As Exception
                If Not c Is Nothing Then c.Close()
                Listener.SendData("ERROR: sending Events " + ex.Message + Chr(27))
                Exit Sub
            End Try
            Listener.SendData("SENDEVENTS: " + fname + Chr(27))
            Listener.SendData("SENDEVENTS Ok " + EventRows.Count.ToString + " sent." + Chr(27))
        ElseIf cmd = "SENDALARMS:" Then
            Dim fname As String = MakeRandomFileName()
            Dim c As StreamWriter
            Try
                c = New StreamWriter(fname)
                For i As Integer = 0 To Alerts.Count - 1
                    c.WriteLine(AlarmToString(i))
                Next
                c.Close()
            Catch ex As Exception
                If Not c Is Nothing Then c.Close()
                Listener.SendData("ERROR: sending alarms " + ex.Message + Chr(27))
                Zaddtolog("ERROR: sending alarms " + ex.Message)
                Exit Sub
            End Try
            Listener.SendData("SENDALARMS: " + fname + Chr(27))
            Listener.SendData("SENDALARMS Ok " + Alerts.Count.ToString + " sent." + Chr(27))
        ElseIf cmd = "REMOVEENTRY:" Then
            Dim index As Integer = Val(X(1))
            Zaddtolog("Removing entry")
            RemoveEntry(index)
            Listener.SendData("REMOVEENTRY: " + X(1) + " removed." + Chr(27))
        ElseIf cmd = "REQUESTENTRIES:" Then
            Dim fname As String = MakeRandomFileName()
            Dim c As StreamWriter
            Try
                c = New StreamWriter(fname)
                For i As Integer = 0 To Entries.Length - 1
                    c.WriteLine(EntryToString(i))
                Next
                c.Close()
                Listener.SendData("REQUESTENTRIES:" + fname + Chr(27))
            Catch ex As Exception
                If Not c Is Nothing Then c.Close()
                Listener.SendData("ERROR: sending entries " + ex.Message + Chr(27))
            End Try
        Else
            Listener.SendData("Unknown error" + Chr(27))
            Zaddtolog("Received " + S)
        End If
    End Sub
#End Region

End Class
