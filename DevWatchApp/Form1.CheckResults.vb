' Handles check results for the monitored entries in DWMain.Entries and keeps ListView1 and the
' alert list in step with them. The result handlers find the ListView1 row whose Tag holds the
' entry's index, write status text into sub-item 2 and set the row icon. They then pass the entry
' to ProcessEntryFail or ProcessEntrySuccess. ProcessEntrySuccess removes the entry's lvAlerts
' row, clears CurrentlyAlerted and, where the entry was alerted and notification is on, sends a
' recovery notice by popup, ClsNetSend or mail; mail runs on its own thread and writes EmailSend's
' shared fields under one lock. CheckItemThread walks every row in order, runs CheckItem for
' active entries scheduled for today and stamps the Last Run column.
Imports System.Net.Mail
Imports System.security.cryptography
Imports System.IO
Imports System.Data.SqlClient
Imports System.Management
Imports System.Math
Imports System.Data.OleDb

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " windows stuff"

#End Region

    ''' <summary>
    ''' Clears the alert-list row for an entry whose check succeeded. The key built for each service
    ''' must match the tag given to the alert row, or GetALertIndex returns -1 and the alert stays.
    ''' PING and the services of Case Else send a recovery notice.
    ''' </summary>
    Private Sub ProcessEntrySuccess(ByVal index As Integer, ByVal DWE As DWGMod.DWEntries, ByVal isvisible As Boolean)
        ' LVIND is only filled when isvisible is True, and it is only read under the same test in
        ' the PING case, so callers passing False never touch ListView1 here.
        Dim LVIND As Integer
        If isvisible Then
            LVIND = GetLVIndexFromTag(index)
        End If

        Select Case DWE.service
            Case "PING"
                ' PING keys on node, param1, a colon and param2. The other services key on node
                ' and param1 only.
                Dim itms As String = "PING" & DWE.node & DWE.param1 & ":" & DWE.param2
                ' For node "SRV1", param1 "4" and param2 "500" the key is "PINGSRV14:500"; a tag
                ' built any other way makes ndx -1 and leaves the alert row in place.
                Dim ndx As Integer = GetALertIndex(itms)
                Dim cur As Boolean = DWE.CurrentlyAlerted
                If cur Then
                    If isvisible Then ListView1.Items(LVIND).ImageIndex = NormalIcon()
                Else
                    cur = DWE.CurrentlyAlerted
                End If
                If ndx >= 0 Then
                    LVALERTRemove(ndx)
                End If
                ' Recovery notices go out only when notification is globally on and the entry was
                ' alerted, so a run of successes sends at most one notice.
                If DWMain.NotifyEnable And cur Then
                    If DWE.popup Then
                        fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & DWE.node & " is now responding to ping")
                        ShowPopups = True
                    End If
                    ' A length of 0 or 1 counts as no recipient, for both the net-send target and
                    ' the mail address.
                    If DWE.SendMsgTo.Length > 1 Then
                        Dim okl As New ClsNetSend
                        okl.SendMessage("", DWE.SendMsgTo, DWE.node & " is now responding to ping")
                    End If
                    If DWE.mailuser.Length > 1 Then
                        emSend = New EmailSend
                        StartMailSerialized(Date.Now.ToString & " " & DWE.node & " is now responding to ping", Date.Now.ToString & " " & DWE.node & " is now responding to ping", DWE.mailuser)
                        Zaddtolog("Sending email notification to " & DWE.mailuser & " for node " & DWE.node)
                    End If
                    ' The flag is only cleared inside this branch; the ping handlers clear it
                    ' again after calling here, so it is reset even when notification is off.
                    DWE.CurrentlyAlerted = False
                End If
            Case "DISKMONITOR"
                ' For node "SRV1" and param1 "C:" the key is "DISKMONITORSRV1C:", the same
                ' service-node-param1 pattern the next cases and Case Else use.
                Dim s As String = "DISKMONITOR" & DWE.node & DWE.param1
                Dim l As Integer = GetALertIndex(s)
                ' The flag is cleared on the stored entry by index, not on the DWE argument.
                DWMain.Entries(index).CurrentlyAlerted = False
                If l >= 0 Then LVALERTRemove(l)
            Case "CPU UTILIZATION"
                Dim s As String = "CPU UTILIZATION" & DWE.node & DWE.param1
                Dim l As Integer = GetALertIndex(s)
                DWMain.Entries(index).CurrentlyAlerted = False
                If l >= 0 Then LVALERTRemove(l)
            Case "PROCESSMONITOR"
                Dim s As String = "PROCESSMONITOR" & DWE.node & DWE.param1
                Dim l As Integer = GetALertIndex(s)
                DWMain.Entries(index).CurrentlyAlerted = False
                If l >= 0 Then LVALERTRemove(l)
            Case "SERVICEMONITOR"
                Dim s As String = "SERVICEMONITOR" & DWE.node & DWE.param1
                Dim l As Integer = GetALertIndex(s)
                DWMain.Entries(index).CurrentlyAlerted = False
                If l >= 0 Then LVALERTRemove(l)
            Case "PORTSCANTCP"
                Dim s As String = "PORTSCANTCP" & DWE.node & DWE.param1
                Dim l As Integer = GetALertIndex(s)
                DWMain.Entries(index).CurrentlyAlerted = False
                If l >= 0 Then LVALERTRemove(l)
            Case "OPEN FILES"
                ' Open-file alerts are matched by prefix rather than by one exact key: any tag
                ' that starts, case-insensitively, with the node followed by "OPEN FILES" is
                ' collected. For node "srv1" a tag "SRV1OPEN FILES..." matches. This case leaves
                ' CurrentlyAlerted as it is and sends no notice.
                Dim cnt As Integer = 0
                Dim idx() As Integer
                Dim ix As Integer
                For ix = 0 To lvAlerts.Items.Count - 1
                    Dim tg As String = CStr(lvAlerts.Items(ix).Tag)
                    If InStr(tg.ToUpper, DWE.node.ToUpper & "OPEN FILES") = 1 Then
                        ReDim Preserve idx(cnt)
                        idx(cnt) = ix
                        cnt += 1
                    End If
                Next
                If Not idx Is Nothing Then
                    ' Rows are removed from the highest index down, so if a removal shifts later
                    ' rows, the indices still waiting, all lower, keep pointing at the right rows.
                    For ix = idx.Length - 1 To 0 Step -1
                        LVALERTRemove(idx(ix))
                    Next
                    idx = Nothing
                End If

            Case Else
                ' The alerted state is read before it is cleared below, so the notice decision
                ' sees whether this entry was alerted before the success.
                Dim cur As Boolean = DWMain.Entries(index).CurrentlyAlerted
                Dim Dmx As String = DWE.service & DWE.node & DWE.param1
                Dim ln As Integer = GetALertIndex(Dmx)
                DWMain.Entries(index).CurrentlyAlerted = False
                If ln >= 0 Then LVALERTRemove(ln)
                ' For service "SERVICEMONITOR", param1 "Spooler" and node "SRV1" this reads
                ' "SERVICEMONITOR Spooler on SRV1 is Ok again"; the mail below uses it, with the
                ' time and node in front, as both body and subject.
                Dim msg As String = DWE.service & " " & DWE.param1 & " on " & DWE.node & " is Ok again"
                If DWMain.NotifyEnable And cur Then
                    If DWE.popup Then
                        fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & msg)
                        ShowPopups = True
                    End If
                    If DWE.SendMsgTo.Length > 1 Then
                        Dim okl As New ClsNetSend
                        okl.SendMessage("", DWE.SendMsgTo, msg)
                    End If
                    If DWE.mailuser.Length > 1 Then
                        emSend = New EmailSend
                        StartMailSerialized(Date.Now.ToString & " " & DWE.node & " " & msg, Date.Now.ToString & " " & DWE.node & " " & msg, DWE.mailuser)
                        Zaddtolog("Sending email notification to " & DWE.mailuser & " for node " & DWE.node)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Shared, so one lock covers every Form1 instance, in step with the shared EmailSend fields it
    ''' guards.
    ''' </summary>
    Private Shared ReadOnly mailFieldsLock As New Object
    ''' <summary>
    ''' Sends one mail on a thread of its own. EmailSend's fields are shared by all sends, so the
    ''' thread sets them under a lock, together with the send.
    ''' </summary>
    Private Sub StartMailSerialized(ByVal body As String, ByVal subj As String, ByVal mailTo As String)
        Dim se As New Threading.Thread(AddressOf SendMailSerialized)
        ' The array order (body, sender account, subject, recipient, server) must match the
        ' indices SendMailSerialized reads; the account and server are read here, on the calling
        ' thread, when the send is queued.
        se.Start(New String() {body, MailStuff._mEmailAccount, subj, mailTo, MailStuff._mMailServer})
    End Sub
    Private Sub SendMailSerialized(ByVal state As Object)
        Dim p() As String = CType(state, String())
        ' Setting the five fields and calling SendStuff inside one lock keeps a second mail thread
        ' from overwriting a field between the assignments and the send, so sends run one at a
        ' time.
        SyncLock mailFieldsLock
            EmailSend.emailbody = p(0)
            EmailSend.emailfrom = p(1)
            EmailSend.emailsubj = p(2)
            EmailSend.emailto = p(3)
            EmailSend.SMTPServer = p(4)
            EmailSend.SendStuff()
        End SyncLock
    End Sub
    ''' <summary>
    ''' Second ping handler: it records the reply text in CurrentStatus, passes isvisible False and,
    ''' on failure, sets image 3 directly rather than AlertIcon().
    ''' </summary>
    Private Sub pingf2_PingResp(ByVal s As String, ByVal MyNumber As Integer, ByVal dw As DWGMod.DWEntries) Handles PingF2.PingResp
        Dim VTimeB As Integer = MyNumber
        Dim ListViewit1 As Integer = GetLVIndexFromTag(VTimeB)
        ' Any reply text containing "REPLY FROM", in any case, counts as success; every other
        ' text, including empty, goes to the failure path.
        If InStr(s.ToUpper, "REPLY FROM") > 0 Then
            DWMain.Entries(VTimeB).CurrentStatus = s
            ListView1.Items(ListViewit1).SubItems(2).Text = s
            ListView1.Items(ListViewit1).ImageIndex = NormalIcon()
            ProcessEntrySuccess(VTimeB, dw, False)
            DWMain.Entries(VTimeB).CurrentlyAlerted = False
        Else
            DWMain.Entries(VTimeB).CurrentStatus = s
            ListView1.Items(ListViewit1).SubItems(2).Text = s
            ListView1.Items(ListViewit1).ImageIndex = 3
            ProcessEntryFail(VTimeB, dw, Nothing)
        End If
        ' Setting the WithEvents field to Nothing unhooks this handler from that ping object, so
        ' the next check must assign a new one to receive results.
        PingF2 = Nothing
    End Sub
    Private Sub pingf_PingResp(ByVal s As String, ByVal MyNumber As Integer, ByVal dw As DWGMod.DWEntries) Handles PingF.PingResp
        Dim VTimeB As Integer = MyNumber
        Dim ListViewit1 As Integer = GetLVIndexFromTag(VTimeB)
        With DWMain.Entries(VTimeB)
            ' param4 is stamped with the current time on every result, success or failure, before
            ' the reply is judged.
            .param4 = Date.Now.ToString
        End With
        If InStr(s.ToUpper, "REPLY FROM") > 0 Then
            ListView1.Items(ListViewit1).SubItems(2).Text = s
            ListView1.Items(ListViewit1).ImageIndex = NormalIcon()
            ProcessEntrySuccess(VTimeB, dw, True)
            DWMain.Entries(VTimeB).CurrentlyAlerted = False
        Else
            ListView1.Items(ListViewit1).SubItems(2).Text = s
            ListView1.Items(ListViewit1).ImageIndex = AlertIcon()
            ProcessEntryFail(VTimeB, dw, Nothing)
        End If
        PingF = Nothing
    End Sub
    ''' <summary>
    ''' Second drive-usage handler: on an over-threshold result it leaves the row icon unchanged and
    ''' reads the drive from dw rather than from the stored entry.
    ''' </summary>
    Private Sub z2_DrivePcnt(ByVal ID As Integer, ByVal PcntUsed As String, ByVal OverThresh As Boolean, ByVal dw As DWGMod.DWEntries) Handles z2.DrivePcnt
        Dim listviewindex As Integer = GetLVIndexFromTag(ID)
        ' Text containing "ERROR:" anywhere ends the handler after showing it with image 3, with
        ' no alert or recovery processing.
        If InStr(PcntUsed.ToUpper, "ERROR:") > 0 Then
            UpdateStatus(ID, PcntUsed)
            ListView1.Items(listviewindex).ImageIndex = 3
            Exit Sub
        End If
        UpdateStatus(ID, PcntUsed)
        ' For PcntUsed "92" on drive "C:" the alert text is "Disk space on drive C: is at 92%
        ' utilization" and the status cell ends as "92%".
        If OverThresh Then
            Dim sa(0) As String
            sa(0) = "Disk space on drive " & dw.param1 & " is at " & PcntUsed & "% utilization"
            ProcessEntryFail(ID, dw, sa)
            UpdateStatus(ID, PcntUsed & "%")
        Else
            ProcessEntrySuccess(ID, dw, False)
            ListView1.Items(listviewindex).ImageIndex = NormalIcon()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' First drive-usage handler: it matches the second except that it sets AlertIcon before
    ''' failing, reads the drive from DWMain.Entries and passes isvisible True on success.
    ''' </summary>
    Private Sub z1_DrivePcnt(ByVal ID As Integer, ByVal PcntUsed As String, ByVal OverThresh As Boolean, ByVal dw As DWGMod.DWEntries) Handles z1.DrivePcnt
        Dim listviewindex As Integer = GetLVIndexFromTag(ID)
        If InStr(PcntUsed.ToUpper, "ERROR:") > 0 Then
            UpdateStatus(ID, PcntUsed)
            ListView1.Items(listviewindex).ImageIndex = 3
            Exit Sub
        End If
        UpdateStatus(ID, PcntUsed)
        If OverThresh Then
            Dim sa(0) As String
            sa(0) = "Disk space on drive " & DWMain.Entries(ID).param1 & " is at " & PcntUsed & "% utilization"
            ' Same row lookup as listviewindex above, repeated for the icon update.
            Dim ListViewit1 As Integer = GetLVIndexFromTag(ID)
            ListView1.Items(ListViewit1).ImageIndex = AlertIcon()
            ProcessEntryFail(ID, dw, sa)
            UpdateStatus(ID, PcntUsed & "%")
        Else
            ProcessEntrySuccess(ID, dw, True)
            ListView1.Items(listviewindex).ImageIndex = NormalIcon()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Status 0 sets the normal icon and 1 the alert icon; any other value, or a missing row (ui
    ''' below 0), leaves the row untouched.
    ''' </summary>
    Private Sub evnt_Done(ByVal ID As Integer, ByVal Status As Integer, ByVal dw As DWGMod.DWEntries) Handles Evnt.Done
        Dim ui As Integer = GetLVIndexFromTag(ID)
        If ui >= 0 Then
            Select Case Status
                Case 0
                    ListView1.Items(ui).ImageIndex = NormalIcon()
                Case 1
                    ListView1.Items(ui).ImageIndex = AlertIcon()
            End Select
        End If
    End Sub

    Private Sub evnt2_Done(ByVal ID As Integer, ByVal Status As Integer, ByVal dw As DWGMod.DWEntries) Handles Evnt2.Done
        Dim ui As Integer = GetLVIndexFromTag(ID)
        If ui >= 0 Then
            Select Case Status
                Case 0
                    ListView1.Items(ui).ImageIndex = NormalIcon()
                Case 1
                    ListView1.Items(ui).ImageIndex = AlertIcon()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The loop has no Exit For, so every row whose tag value equals id is marked "ERROR" and sent
    ''' to ProcessEntryFail, once per matching row.
    ''' </summary>
    Private Sub lol2_SHowError(ByVal Devname As String, ByVal id As Integer, ByVal DW As DWGMod.DWEntries, ByVal DWError As String) Handles Lol2.SHowError
        Dim ix As Integer
        For ix = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(ix).Tag) = id Then
                ListView1.Items(ix).SubItems(2).Text = "ERROR"
                ProcessEntryFail(ListView1.Items(ix).Tag, DW, Nothing)
                ListView1.Items(ix).ImageIndex = AlertIcon()
            End If
        Next
    End Sub
    Private Sub lol_SHowError(ByVal Devname As String, ByVal id As Integer, ByVal DW As DWGMod.DWEntries, ByVal DWError As String) Handles Lol.SHowError
        Dim ix As Integer
        For ix = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(ix).Tag) = id Then
                ListView1.Items(ix).SubItems(2).Text = "ERROR"
                ProcessEntryFail(ListView1.Items(ix).Tag, DW, Nothing)
                ListView1.Items(ix).ImageIndex = AlertIcon()
            End If
        Next
    End Sub
    ''' <summary>
    ''' A logged-on user is reported through ProcessEntryFail with the user message, and the info
    ''' icon is set after that call, so it is the last icon this handler gives the row.
    ''' </summary>
    Private Sub lol2_SHowUser(ByVal Devname As String, ByVal id As Integer, ByVal DW As DWGMod.DWEntries, ByVal User As String) Handles Lol2.SHowUser
        Dim ix As Integer
        For ix = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(ix).Tag) = id Then
                ListView1.Items(ix).SubItems(2).Text = User
                Dim dwe(0) As String
                dwe(0) = "User " & User & " is logged on to " & Devname
                ProcessEntryFail(id, DW, dwe)
                ListView1.Items(ix).ImageIndex = InfoIcon()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fixed image index used for rows in a normal state; InfoIcon below works the same way with
    ''' index 5.
    ''' </summary>
    Private Function NormalIcon() As Integer
        Return 0
    End Function
    Private Function InfoIcon() As Integer
        Return 5
    End Function
    Private Sub lol_SHowUser(ByVal Devname As String, ByVal id As Integer, ByVal DW As DWGMod.DWEntries, ByVal User As String) Handles Lol.SHowUser
        Dim ix As Integer
        For ix = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(ix).Tag) = id Then
                ListView1.Items(ix).SubItems(2).Text = User
                Dim dwe(0) As String
                dwe(0) = "User " & User & " is logged on to " & Devname
                ProcessEntryFail(id, DW, dwe)
                ListView1.Items(ix).ImageIndex = InfoIcon()

            End If
        Next
    End Sub

    ''' <summary>
    ''' First report from the file watcher: it records the modification time as status with the
    ''' normal icon and logs, without alert processing, and stops at the first matching row.
    ''' </summary>
    Private Sub fm_ShowModifiedinit(ByVal Devname As String, ByVal id As Integer, ByVal Modtime As String, ByVal dwx As DWGMod.DWEntries) Handles fm.ShowModifiedInit
        Dim ix As Integer
        For ix = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(ix).Tag) = id Then
                ListView1.Items(ix).SubItems(2).Text = "modified at " & Modtime
                DWMain.Entries(id).CurrentStatus = "modified at " & Modtime
                ListView1.Items(ix).ImageIndex = NormalIcon()
                Zaddtolog("File modified for " & dwx.node & "\" & dwx.param1 & " initialized")
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over this handler. A time already present in the
    ''' status dwx carries is taken as unchanged; a new time raises an alert.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub fm_ShowModified(ByVal Devname As String, ByVal id As Integer, ByVal Modtime As String, ByVal dwx As DWGMod.DWEntries) Handles fm.ShowModified
        Dim ix As Integer
        For ix = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(ix).Tag) = id Then
                ListView1.Items(ix).SubItems(2).Text = "modified at " & Modtime
                DWMain.Entries(id).CurrentStatus = "modified at " & Modtime
                Dim s(0) As String
                ' Modtime starting with "ERROR:" only fills s(0) and the status text; the icon and
                ' alert state stay as they were.
                If InStr(Modtime.ToUpper, "ERROR:") = 1 Then
                    s(0) = Modtime
                Else
                    ' Modtime "10:15" against a dwx.CurrentStatus of "modified at 10:15" counts as
                    ' unchanged, since the match is a case-insensitive substring test.
                    If InStr(dwx.CurrentStatus.ToUpper, Modtime.ToUpper) > 0 Then
                        ListView1.Items(ix).ImageIndex = NormalIcon()
                    Else
                        s(0) = "file " & dwx.node & "\" & dwx.param1 & " was modified at " & Modtime
                        ListView1.Items(ix).ImageIndex = AlertIcon()
                        ProcessEntryFail(id, dwx, s)
                    End If
                End If
                Exit For
            End If
        Next
    End Sub

    Private Function UnImpersonate() As Boolean
        If DWMain.UseImpersonation Then
            undoImpersonation()
        End If
    End Function
    ''' <summary>
    ''' Returns True only when impersonation is enabled and ImpersonateUser succeeds with the stored
    ''' context, domain and password; when impersonation is off it returns False without trying.
    ''' </summary>
    Private Function ImpersonAte() As Boolean
        If DWMain.UseImpersonation Then
            Dim zx As Boolean = ImpersonateUser(DWMain.SecurityContext, DWMain.SecurityContextDomain, DWMain.SecurityContextPassword)
            If zx = True Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Variant using SVCS2; Proc_ServiceStatus below is the same using SVCS.
    ''' </summary>
    Private Sub Proc_ServiceStatusB(ByVal Devn As String, ByVal servname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries)
        Dim stat As String
        stat = SVCS2.GetServiceStatus(Devn, servname, DWMain.Entries(Index))
        Dim ix As Integer
        For ix = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(ix).Tag) = Index Then
                ' Only the exact text "STARTED", in any case, counts as success; every other
                ' status, empty text included, fails the entry. The first row with this tag is
                ' updated and the loop stops.
                If stat.ToUpper = "STARTED" Then
                    ListView1.Items(ix).SubItems(2).Text = stat
                    ListView1.Items(ix).ImageIndex = NormalIcon()
                    ProcessEntrySuccess(ListView1.Items(ix).Tag, dw, True)
                Else
                    ListView1.Items(ix).SubItems(2).Text = stat
                    ListView1.Items(ix).ImageIndex = AlertIcon()
                    ProcessEntryFail(ListView1.Items(ix).Tag, dw, Nothing)
                End If
                Exit For
            End If
        Next
    End Sub

    Private Sub Proc_ServiceStatus(ByVal Devn As String, ByVal servname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries)
        Dim stat As String
        stat = SVCS.GetServiceStatus(Devn, servname, DWMain.Entries(Index))
        Dim ix As Integer
        For ix = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(ix).Tag) = Index Then
                If stat.ToUpper = "STARTED" Then
                    ListView1.Items(ix).SubItems(2).Text = stat
                    ListView1.Items(ix).ImageIndex = NormalIcon()
                    ProcessEntrySuccess(ListView1.Items(ix).Tag, dw, True)
                Else
                    ListView1.Items(ix).SubItems(2).Text = stat
                    ListView1.Items(ix).ImageIndex = AlertIcon()
                    ProcessEntryFail(ListView1.Items(ix).Tag, dw, Nothing)
                End If
                Exit For
            End If
        Next
    End Sub

    Private Sub d1_ShowData(ByVal Node As String, ByVal Status As Integer, ByVal StatusString As String, ByVal index As Integer, ByVal DW As DWGMod.DWEntries) Handles d1.ShowData
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(i).Tag) = index Then
                ' Status 0 marks the row FAILED and logs it but does not call ProcessEntryFail, so
                ' no alert is raised; 1 raises an alert with StatusString as its text; 2 clears
                ' it. Any other value changes nothing, and the loop still stops at the first
                ' matching row.
                Select Case Status
                    Case 0
                        ListView1.Items(i).SubItems(2).Text = "FAILED"
                        ListView1.Items(i).ImageIndex = AlertIcon()
                        Zaddtolog("Custom Entry " & DW.param1 & " failed. " & StatusString)
                    Case 1
                        ListView1.Items(i).SubItems(2).Text = "ALERT"
                        Dim s(0) As String
                        s(0) = StatusString
                        ListView1.Items(i).ImageIndex = AlertIcon()
                        ProcessEntryFail(ListView1.Items(i).Tag, DW, s)
                        Zaddtolog("Custom Entry " & DW.param1 & " Fired. ")
                    Case 2
                        ListView1.Items(i).SubItems(2).Text = "Ok"
                        ListView1.Items(i).ImageIndex = NormalIcon()
                        ProcessEntrySuccess(ListView1.Items(i).Tag, DW, True)
                End Select
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same handling as d1_ShowData, for the c1 object.
    ''' </summary>
    Private Sub cl_ShowData(ByVal Node As String, ByVal Status As Integer, ByVal StatusString As String, ByVal index As Integer, ByVal DW As DWGMod.DWEntries) Handles c1.ShowData
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(i).Tag) = index Then
                Select Case Status
                    Case 0
                        ListView1.Items(i).SubItems(2).Text = "FAILED"
                        ListView1.Items(i).ImageIndex = AlertIcon()
                        Zaddtolog("Custom Entry " & DW.param1 & " failed. " & StatusString)
                    Case 1
                        ListView1.Items(i).SubItems(2).Text = "ALERT"

                        Dim s(0) As String
                        s(0) = StatusString
                        ListView1.Items(i).ImageIndex = AlertIcon()
                        ProcessEntryFail(ListView1.Items(i).Tag, DW, s)
                        Zaddtolog("Custom Entry " & DW.param1 & " Fired. ")

                    Case 2
                        ListView1.Items(i).SubItems(2).Text = "Ok"
                        ListView1.Items(i).ImageIndex = NormalIcon()
                        ProcessEntrySuccess(ListView1.Items(i).Tag, DW, True)

                End Select
                Exit For
            End If
        Next
    End Sub

    Private Sub cpuutil2_showCpuUtil(ByVal Devname As String, ByVal Entryid As Integer, ByVal CpuUtiliz As String, ByVal dw As DWGMod.DWEntries) Handles CpuUtil2.ShowCpuUtil
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(i).Tag) = Entryid Then
                ListView1.Items(i).SubItems(2).Text = CpuUtiliz & "%"
                ' The entry's param1 is the alert threshold and the comparison is inclusive:
                ' threshold "80" with reading "80" alerts, "79.5" does not. Val turns non-numeric
                ' text into 0, so a blank threshold alerts on every reading and a non-numeric
                ' reading counts as 0.
                If Val(DWMain.Entries(Entryid).param1) <= Val(CpuUtiliz) Then
                    Dim s(0) As String
                    s(0) = "CPU utilization on " & Devname & " is at " & CpuUtiliz
                    ProcessEntryFail(Entryid, dw, s)
                    ListView1.Items(i).ImageIndex = AlertIcon()
                Else
                    ListView1.Items(i).ImageIndex = NormalIcon()
                    ProcessEntrySuccess(Entryid, dw, True)
                End If
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same handling as cpuutil2_showCpuUtil, for the CpuUtil object.
    ''' </summary>
    Private Sub cpuutil_showCpuUtil(ByVal Devname As String, ByVal Entryid As Integer, ByVal CpuUtiliz As String, ByVal dw As DWGMod.DWEntries) Handles CpuUtil.ShowCpuUtil
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(i).Tag) = Entryid Then
                ListView1.Items(i).SubItems(2).Text = CpuUtiliz & "%"
                If Val(DWMain.Entries(Entryid).param1) <= Val(CpuUtiliz) Then
                    Dim s(0) As String
                    s(0) = "CPU utilization on " & Devname & " is at " & CpuUtiliz
                    ProcessEntryFail(Entryid, dw, s)
                    ListView1.Items(i).ImageIndex = AlertIcon()
                Else
                    ListView1.Items(i).ImageIndex = NormalIcon()
                    ProcessEntrySuccess(Entryid, dw, True)
                End If

                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' The URL argument carries the check result text and is shown as status; this variant passes
    ''' isvisible False on success, httpg_ShowHttpGet below passes True.
    ''' </summary>
    Private Sub httpg2_ShowHttpGet(ByVal Server As String, ByVal URL As String, ByVal TaskNum As Integer, ByVal dw As DWGMod.DWEntries) Handles httpg2.ShowHttpGet
        Dim ListViewit1 As Integer = GetLVIndexFromTag(TaskNum)
        ListView1.Items(ListViewit1).SubItems(2).Text = URL
        ' Tested in order: text starting with "OK" (so "OKAY" too) succeeds; text starting with
        ' "ERROR:" fails with image 3; anything else fails with the alert icon. Both failure paths
        ' pass the text as the alert message.
        If InStr(URL.ToUpper, "OK") = 1 Then
            ListView1.Items(ListViewit1).ImageIndex = NormalIcon()
            ProcessEntrySuccess(TaskNum, dw, False)
        Else
            If InStr(URL.ToUpper, "ERROR:") = 1 Then
                ListView1.Items(ListViewit1).ImageIndex = 3
                Dim sr(0) As String
                sr(0) = URL
                ProcessEntryFail(TaskNum, dw, sr)
            Else
                ListView1.Items(ListViewit1).ImageIndex = AlertIcon()
                Dim sr(0) As String
                sr(0) = URL
                ProcessEntryFail(TaskNum, dw, sr)
            End If
        End If
    End Sub
    Private Sub httpg_ShowHttpGet(ByVal Server As String, ByVal URL As String, ByVal TaskNum As Integer, ByVal dw As DWGMod.DWEntries) Handles httpg.ShowHttpGet
        Dim ListViewit1 As Integer = GetLVIndexFromTag(TaskNum)
        ListView1.Items(ListViewit1).SubItems(2).Text = URL
        If InStr(URL.ToUpper, "OK") = 1 Then
            ListView1.Items(ListViewit1).ImageIndex = NormalIcon()
            ProcessEntrySuccess(TaskNum, dw, True)
        Else
            If InStr(URL.ToUpper, "ERROR:") = 1 Then
                ListView1.Items(ListViewit1).ImageIndex = 3
                Dim sr(0) As String
                sr(0) = URL
                ProcessEntryFail(TaskNum, dw, sr)
            Else
                ListView1.Items(ListViewit1).ImageIndex = AlertIcon()
                Dim sr(0) As String
                sr(0) = URL
                ProcessEntryFail(TaskNum, dw, sr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs synchronously on the thread that calls it; the menu handler calls it directly, so
    ''' ListView1 is updated in place and the 50 ms pause per checked row blocks the caller.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub CheckItemThread()
        IsChecking = True
        Me.CheckNow_Devices.Enabled = False
        Me.runselectedEntries_devices.Enabled = False
        Dim pv As String = Me.StatusBar1.Panels(1).Text
        Dim c1 As Integer
        For c1 = 0 To ListView1.Items.Count - 1
            Dim xfmtag As Integer = ListView1.Items(c1).Tag

            ' Each row's Tag is used as the index into DWMain.Entries. An inactive entry jumps
            ' past the cancel test below, so a cancel is only seen after a row whose entry is
            ' active.
            If Not DWMain.Entries(xfmtag).Isactive Then GoTo againX
            Dim dt As Date = Date.Now
            ' The day is the first three letters of the DayOfWeek name, e.g. Wednesday gives
            ' "WED", matched as a substring of DaysOfWeek in any case, so "Mon,Wed,Fri" runs on
            ' Wednesday.
            Dim dds As String = Mid(dt.DayOfWeek.ToString, 1, 3)
            If InStr(DWMain.Entries(xfmtag).DaysOfWeek.ToUpper, dds.ToUpper) > 0 Then
                Dim bb As Integer = ListView1.Items(c1).ImageIndex
                ListView1.Items(c1).SubItems(2).Text = ""
                ' The status cell is cleared and image 2 set before CheckItem runs, so a row shows
                ' this state until a result handler replaces it.
                ListView1.Items(c1).ImageIndex = 2
                CheckItem(c1)
                Dim lrp As Integer = GetColIndex("Last Run")
                ' Only an index above 0 is used, so a missing column and column 0, which holds the
                ' item text, are both left alone.
                If lrp > 0 Then
                    ListView1.Items(c1).SubItems(lrp).Text = Date.Now.ToString
                End If
                Threading.Thread.Sleep(50)
            End If
            ' IsChecking set False while the loop runs ends it after the current row and shows
            ' "Cancelled".
            If Not IsChecking Then
                StatusBar1.Panels(0).Text = "Cancelled"
                Exit For
            End If
againX:
        Next
        Me.CheckNow_Devices.Enabled = True
        Me.runselectedEntries_devices.Enabled = True
        ' The status text saved before the loop is put back, replacing "Checking all entries" set
        ' by the menu handler.
        Me.StatusBar1.Panels(1).Text = pv
        IsChecking = False
    End Sub
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckNow_Devices.Click
        StatusBar1.Panels(1).Text = "Checking all entries"
        CheckItemThread()
    End Sub
    ''' <summary>
    ''' Returns the status text of the first row whose Tag equals TagIndex; with no match the return
    ''' value is never assigned and stays Nothing.
    ''' </summary>
    Private Function GetStatus(ByVal TagIndex As Integer) As String
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Tag = TagIndex Then
                GetStatus = ListView1.Items(i).SubItems(2).Text
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Joins the item text (the date) and sub-items 1 to 4 with a tab after each, so the result
    ''' ends in a tab: the Date, Time, Service, Node and Text columns of LANBrowser's frmDWAlarms.
    ''' </summary>
    Private Function AlarmToString(ByVal index As Integer) As String
        Dim i As Integer = 0
        Dim s As String = ""
        With lvAlerts.Items(index)
            s = .Text & Chr(9)
            s = s & .SubItems(1).Text.ToString & Chr(9)
            s = s & .SubItems(2).Text.ToString & Chr(9)
            s = s & .SubItems(3).Text.ToString & Chr(9)
            s = s & .SubItems(4).Text.ToString & Chr(9)
        End With
        Return s
    End Function
    ''' <summary>
    ''' Joins the item text and sub-items 1 to 9, ten fields with a tab after each, so the result
    ''' ends in a tab; a row with fewer than ten columns makes the SubItems lookup throw.
    ''' </summary>
    Private Function EventToString(ByVal index As Integer) As String
        Dim i As Integer = 0
        Dim s As String = ""
        With lvEvents.Items(index)
            s = .Text & Chr(9)
            s = s & .SubItems(1).Text.ToString & Chr(9)
            s = s & .SubItems(2).Text.ToString & Chr(9)
            s = s & .SubItems(3).Text.ToString & Chr(9)
            s = s & .SubItems(4).Text.ToString & Chr(9)
            s = s & .SubItems(5).Text.ToString & Chr(9)
            s = s & .SubItems(6).Text.ToString & Chr(9)
            s = s & .SubItems(7).Text.ToString & Chr(9)
            s = s & .SubItems(8).Text.ToString & Chr(9)
            s = s & .SubItems(9).Text.ToString & Chr(9)
        End With
        Return s
    End Function
End Class
