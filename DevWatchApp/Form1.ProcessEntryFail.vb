' Raises an alert when a monitored entry fails its check, and sends it to every channel that entry
' is set up for. The entry's service name picks a branch, and each branch builds its own message
' text. Most branches then add or replace a row in the alert list, and all branches write to the
' log, popup, network message, email and the entry's action, in that order. Two things are shared
' across calls. The Entries collection gets the alerted flag. The form-level ShowPopups flag
' decides, after the branch has run, whether the popup form is shown. The emSend field is replaced
' with a new EmailSend before each mail is started.
Imports DWGMod.DWMain
Imports DWGMod.SharedCode

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Process Entries"
    ''' <summary>
    ''' Called for one failed entry. The index addresses both Entries and the list-view tag lookup.
    ''' Only optionalinfo(0) is ever read: when supplied, it usually replaces the default message
    ''' text, and a missing array falls back to a fixed sentence per service.
    ''' </summary>
    Private Sub ProcessEntryFail(ByVal index As Integer, ByVal dw As DWGMod.DWEntries, Optional ByVal optionalinfo() As String = Nothing)
        Dim lvindex As Integer = GetLVIndexFromTag(index)
        ' Marks the stored entry as alerted before any branch runs, so the flag is set even for
        ' services that never touch dw.CurrentlyAlerted.
        Entries(index).CurrentlyAlerted = True

        ' Branch selection is an exact string comparison on the service name, so any name not
        ' listed here, including a different spelling, falls through to Case Else.
        Select Case dw.service
            Case "PING"
                Dim newlvi As ListViewItem
                ' The PING key adds a colon and param2, unlike the other branches. For example,
                ' node "srv1", param1 "10" and param2 "3" give "PINGsrv110:3". Two ping entries
                ' for the same node therefore share an alert row only if both params match.
                Dim tag As String = "PING" & dw.node & dw.param1 & ":" & dw.param2
                ' A result of -1 means no alert row with this tag exists yet. Any other value is
                ' the row that gets replaced, so a repeating failure refreshes one row instead of
                ' stacking duplicates.
                Dim alertindex As Integer = GetALertIndex(tag)
                Dim subitems() As String
                DWGMod.Zaddtolog("ALERT: Ping failed for " & dw.node)
                dw.CurrentlyAlerted = True

                If alertindex = -1 Then
                    ' Row columns are the current date and time, the time of day alone, the
                    ' service, the node and the message text. The other branches build their rows
                    ' in the same order.
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, "PING", dw.node, dw.node & " is not reachable by ping"}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTADD(newlvi)

                Else
                    ' The replacement row differs from a new row only by a trailing period in the
                    ' message, so an updated ping alert is visible by that character.
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, dw.node & " is not reachable by ping."}

                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTMOD(alertindex, newlvi)
                End If
                If dw.popup = True Then
                    fPopup.ListBox1.Items.Add(Date.Now.ToString & " Ping failed for " & dw.node)
                    ' The popup is not shown here. The flag is only set, and the check after the
                    ' Select shows the form once, after all text has been added.
                    ShowPopups = True ' Show the popups at the end of the processing
                End If
                ' A length test of greater than 1 means an empty or one-character recipient sends
                ' no network message.
                If dw.SendMsgTo.Length > 1 Then
                    Dim csend As New ClsNetSend
                    csend.SendMessage("", dw.SendMsgTo, "Ping failed for " & dw.node)
                End If
                If dw.mailuser.Length > 1 Then
                    emSend = New EmailSend
                    ' Both text arguments are the same sentence here, so the mail carries
                    ' identical lines in both places.
                    StartMailSerialized(Date.Now.ToString & " " & dw.node & " is not responding to ping", Date.Now.ToString & " " & dw.node & " is not responding to ping", dw.mailuser)
                End If
                ' The configured action runs last in every branch, after log, list, popup, message
                ' and mail have been handled.
                RunAction(dw)

            ' Open-files alerts add no row to the alert list. They only reach the popup, the
            ' network message, the mail and the action.
            Case "OPEN FILES"
                If dw.popup = True Then
                    ' The log line is written only when a popup is configured and extra info was
                    ' supplied, so open-files failures without a popup leave no log entry from
                    ' this method.
                    If Not optionalinfo Is Nothing Then DWGMod.Zaddtolog("ALERT:" & optionalinfo(0))
                    If Not optionalinfo Is Nothing Then
                        fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & dw.service & " " & optionalinfo(0))
                    Else
                        fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & dw.service & " has detected new items  for " & dw.node)
                    End If
                    ShowPopups = True
                End If
                If dw.SendMsgTo.Length > 1 Then
                    Dim csend As New ClsNetSend
                    If Not optionalinfo Is Nothing Then
                        csend.SendMessage("", dw.SendMsgTo, optionalinfo(0)) 'optionalinfo line
                    Else
                        csend.SendMessage("", dw.SendMsgTo, "New open files alerts detected for " & dw.node)
                    End If
                End If

                ' Email
                If dw.mailuser.Length > 1 Then
                    emSend = New EmailSend
                    Dim body As String
                    If optionalinfo Is Nothing Then
                        body = Date.Now.ToString & " " & dw.node & " has new open files"
                    Else
                        body = Date.Now.ToString & " " & optionalinfo(0)
                    End If
                    ' The second argument repeats the node name, e.g. node "fs1" gives "<now> fs1
                    ' Open files alert for fs1".
                    StartMailSerialized(body, Date.Now.ToString & " " & dw.node & " Open files alert for " & dw.node, dw.mailuser)
                End If
                RunAction(dw)
            Case "DISKMONITOR"
                ' The key is service, node and param1 joined without separators. For example,
                ' "DISKMONITOR", "srv1" and "C:" give "DISKMONITORsrv1C:".
                Dim tag As String = dw.service & dw.node & dw.param1
                Dim alertindex As Integer = GetALertIndex(tag)
                Dim subitems() As String
                Dim msg As String
                dw.CurrentlyAlerted = True

                ' Supplied info becomes the whole message, shared by the log, the row, the popup,
                ' the network message and the mail body.
                If Not optionalinfo Is Nothing Then
                    msg = optionalinfo(0)
                Else
                    msg = dw.service & " has detected new items  for " & dw.node
                End If

                DWGMod.Zaddtolog(msg)


                ' No member access inside this block uses the With target. The adding, popup,
                ' message and mail steps behave as they would outside it.
                With lv
                    Dim newlvi As ListViewItem
                    If alertindex = -1 Then
                        subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}

                        newlvi = New ListViewItem(subitems)
                        newlvi.Tag = tag
                        LVALERTADD(newlvi)
                    Else
                        subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}

                        newlvi = New ListViewItem(subitems)
                        newlvi.Tag = tag
                        LVALERTMOD(alertindex, newlvi)
                    End If

                    If dw.popup = True Then
                        If Not optionalinfo Is Nothing Then
                            fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & dw.service & " " & optionalinfo(0))
                        Else
                            fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & dw.service & " has detected new items  for " & dw.node)
                        End If
                        ShowPopups = True
                    End If
                    If dw.SendMsgTo.Length > 1 Then
                        Dim csend As New ClsNetSend
                        If Not optionalinfo Is Nothing Then
                            csend.SendMessage("", dw.SendMsgTo, optionalinfo(0)) 'optionalinfo line
                        Else
                            csend.SendMessage("", dw.SendMsgTo, dw.service & " has added alerts detected for " & dw.node)
                        End If
                    End If

                    ' Email
                    If dw.mailuser.Length > 1 Then
                        emSend = New EmailSend
                        Dim body As String
                        If Not optionalinfo Is Nothing Then
                            body = Date.Now.ToString & " " & optionalinfo(0)
                        Else
                            body = Date.Now.ToString & " " & dw.node & " has new alerts"
                        End If

                        ' Unlike the body, this line always uses the generic "has added alerts"
                        ' wording, even when extra info was supplied.
                        StartMailSerialized(body, Date.Now.ToString & " " & dw.node & "  " & dw.service & " has added alerts detected for " & dw.node, dw.mailuser)
                    End If
                    RunAction(dw)
                End With

            Case "HTTPGET"
                Dim tag As String = dw.service & dw.node & dw.param1
                Dim alertindex As Integer = GetALertIndex(tag)
                Dim subitems() As String
                Dim msg As String
                Dim newlvi As ListViewItem
                dw.CurrentlyAlerted = True

                ' param1 is appended directly after the node with no separator. Node "web1" and
                ' param1 "/index.htm" give "HTTPGET for web1/index.htm could not open the page".
                msg = dw.service & " for " & dw.node & dw.param1 & " could not open the page"
                DWGMod.Zaddtolog(msg)
                If alertindex = -1 Then
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    ' A new HTTP alert row is added straight to the list's Items rather than
                    ' through LVALERTADD, which the other branches use.
                    lv.Items.Add(newlvi)
                Else
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTMOD(alertindex, newlvi)

                End If

                If dw.popup = True Then
                    fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & msg)
                    ShowPopups = True
                End If
                If dw.SendMsgTo.Length > 1 Then
                    Dim csend As New ClsNetSend
                    csend.SendMessage("", dw.SendMsgTo, msg)
                End If

                ' Email
                If dw.mailuser.Length > 1 Then
                    emSend = New EmailSend
                    ' The first text line carries the node and failure message. The second uses
                    ' the generic "has added alerts" wording.
                    StartMailSerialized(Date.Now.ToString & " " & dw.node & " " & msg, Date.Now.ToString & " " & dw.node & " " & dw.service & " has added alerts detected for " & dw.node, dw.mailuser)
                End If
                RunAction(dw)

            Case "PORTSCANTCP"
                Dim tag As String = dw.service & dw.node & dw.param1
                Dim alertindex As Integer = GetALertIndex(tag)
                Dim subitems() As String
                Dim msg As String
                Dim newlvi As ListViewItem
                dw.CurrentlyAlerted = True

                ' param1 is treated as the port number in the text. Node "srv1" and param1 "80"
                ' give "Port 80 on srv1 is not open".
                msg = "Port " & dw.param1 & " on " & dw.node & " is not open"
                DWGMod.Zaddtolog(msg)
                If alertindex = -1 Then
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTADD(newlvi)
                Else
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTMOD(alertindex, newlvi)

                End If

                If dw.popup = True Then
                    fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & msg)
                    ShowPopups = True
                End If
                If dw.SendMsgTo.Length > 1 Then
                    Dim csend As New ClsNetSend
                    csend.SendMessage("", dw.SendMsgTo, msg)
                End If

                ' Email
                If dw.mailuser.Length > 1 Then
                    emSend = New EmailSend
                    ' Both mail text lines are the same date, node and port message.
                    StartMailSerialized(Date.Now.ToString & " " & dw.node & " " & msg, Date.Now.ToString & " " & dw.node & " " & msg, dw.mailuser)
                End If
                RunAction(dw)

            Case "SERVICEMONITOR"
                Dim tag As String = dw.service & dw.node & dw.param1
                Dim alertindex As Integer = GetALertIndex(tag)
                Dim subitems() As String
                Dim msg As String
                Dim newlvi As ListViewItem
                dw.CurrentlyAlerted = True

                ' The service name is repeated before the word Service. Param1 "Spooler" on node
                ' "srv1" gives "SERVICEMONITOR Service Spooler is not running on srv1".
                msg = dw.service & " Service " & dw.param1 & " is not running on " & dw.node
                DWGMod.Zaddtolog(msg)
                If alertindex = -1 Then
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTADD(newlvi)
                Else
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTMOD(alertindex, newlvi)
                End If

                If dw.popup = True Then
                    fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & msg)
                    ShowPopups = True ' Show the popups at the end of the processing
                End If
                If dw.SendMsgTo.Length > 1 Then
                    Dim csend As New ClsNetSend
                    csend.SendMessage("", dw.SendMsgTo, msg)
                End If
                ' Email
                If dw.mailuser.Length > 1 Then
                    emSend = New EmailSend
                    ' Mail wording matches the HTTP branch: a specific first line and a generic
                    ' second line.
                    StartMailSerialized(Date.Now.ToString & " " & dw.node & " " & msg, Date.Now.ToString & " " & dw.node & " " & dw.service & " has added alerts detected for " & dw.node, dw.mailuser)
                End If
                RunAction(dw)
            Case "CPU UTILIZATION"
                Dim tag As String = dw.service & dw.node & dw.param1
                Dim alertindex As Integer = GetALertIndex(tag)
                Dim subitems() As String
                Dim msg As String
                Dim newlvi As ListViewItem
                dw.CurrentlyAlerted = True

                ' When no info is supplied, the default states the threshold from param1. Param1
                ' "90" on node "srv1" gives "CPU UTILIZATION is greater than 90  on srv1", with
                ' the double space kept.
                If Not optionalinfo Is Nothing Then
                    msg = optionalinfo(0)
                Else
                    msg = dw.service & " is greater than " & dw.param1 & "  on " & dw.node
                End If
                DWGMod.Zaddtolog(msg)
                If alertindex = -1 Then
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTADD(newlvi)
                Else
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTMOD(alertindex, newlvi)

                End If

                If dw.popup = True Then
                    fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & msg)
                    ShowPopups = True ' Show the popups at the end of the processing
                End If
                If dw.SendMsgTo.Length > 1 Then
                    Dim csend As New ClsNetSend
                    csend.SendMessage("", dw.SendMsgTo, msg)
                End If
                ' Email
                If dw.mailuser.Length > 1 Then
                    emSend = New EmailSend
                    ' The second text line joins date and node with a hyphen, while the first uses
                    ' a space. Otherwise the two lines are identical.
                    StartMailSerialized(Date.Now.ToString & " " & dw.node & " " & msg, Date.Now.ToString & "-" & dw.node & " " & msg, dw.mailuser)
                End If
                RunAction(dw)
            Case "PROCESSMONITOR"
                Dim tag As String = dw.service & dw.node & dw.param1
                Dim alertindex As Integer = GetALertIndex(tag)
                Dim subitems() As String
                Dim msg As String
                Dim newlvi As ListViewItem
                dw.CurrentlyAlerted = True

                ' Built like the service branch, with param1 as the process name. "notepad.exe" on
                ' "srv1" gives "PROCESSMONITOR Process notepad.exe is not running on srv1".
                msg = dw.service & " Process " & dw.param1 & " is not running on " & dw.node
                DWGMod.Zaddtolog(msg)
                If alertindex = -1 Then
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTADD(newlvi)
                Else
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTMOD(alertindex, newlvi)
                End If

                If dw.popup = True Then
                    fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & msg)
                    ShowPopups = True ' Show the popups at the end of the processing
                End If
                If dw.SendMsgTo.Length > 1 Then
                    Dim csend As New ClsNetSend
                    csend.SendMessage("", dw.SendMsgTo, msg)
                End If
                ' Email
                If dw.mailuser.Length > 1 Then
                    emSend = New EmailSend
                    ' The first mail line names the process. The second line is the generic alert
                    ' sentence.
                    StartMailSerialized(Date.Now.ToString & " " & dw.node & " " & msg, Date.Now.ToString & " " & dw.node & " " & dw.service & " has added alerts detected for " & dw.node, dw.mailuser)
                End If
                RunAction(dw)
            ' Handles every service name not matched above, using the same service, node and
            ' param1 tag as most branches.
            Case Else
                Dim tag As String = dw.service & dw.node & dw.param1
                Dim alertindex As Integer = GetALertIndex(tag)
                Dim subitems() As String
                Dim msg As String
                If Not optionalinfo Is Nothing Then
                    msg = optionalinfo(0)
                Else
                    msg = dw.service & " has detected new items  for " & dw.node
                End If

                DWGMod.Zaddtolog(msg)
                Dim newlvi As ListViewItem
                If alertindex = -1 Then
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTADD(newlvi)
                Else
                    ' Only a replaced row prefixes the message with the node name, so an updated
                    ' generic alert reads "<node> <msg>" while a new one shows just the message.
                    subitems = New String() {Date.Now.ToString, Date.Now.TimeOfDay.ToString, dw.service, dw.node, dw.node & " " & msg}
                    newlvi = New ListViewItem(subitems)
                    newlvi.Tag = tag
                    LVALERTMOD(alertindex, newlvi)
                End If

                ' Here the entry's alerted flag is set after the list update, whereas the named
                ' branches set it before building the message.
                dw.CurrentlyAlerted = True
                If dw.popup = True Then
                    If Not optionalinfo Is Nothing Then
                        ' With extra info, the popup line is service, info, then node. For
                        ' example, "<now> MYSVC 3 new items srv1".
                        fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & dw.service & " " & optionalinfo(0) & " " & dw.node)
                    Else
                        fPopup.ListBox1.Items.Add(Date.Now.ToString & " " & dw.service & " has added new alerts for " & dw.node)
                    End If
                    ShowPopups = True
                End If
                ' This branch alone checks SendMsgTo for Nothing before reading its length.
                If dw.SendMsgTo IsNot Nothing Then
                    If dw.SendMsgTo.Length > 1 Then
                        Dim csend As New ClsNetSend
                        If Not optionalinfo Is Nothing Then
                            csend.SendMessage("", dw.SendMsgTo, dw.service & " " & optionalinfo(0) & " " & dw.node)
                        Else
                            csend.SendMessage("", dw.SendMsgTo, dw.service & " has added alerts detected for " & dw.node)
                        End If
                    End If
                End If
                ' Email
                If Not dw.mailuser Is Nothing AndAlso dw.mailuser.Length > 1 Then
                    emSend = New EmailSend
                    Dim body As String
                    If Not optionalinfo Is Nothing Then
                        body = Date.Now.ToString & " " & dw.service & " " & optionalinfo(0) & " " & dw.node
                    Else
                        body = Date.Now.ToString & " " & dw.service & " has added alerts detected for " & dw.node
                    End If

                    ' Node and service are joined with no space in the second mail line. Node
                    ' "srv1" and service "MYSVC" give "<now> srv1MYSVC has added alerts detected
                    ' for srv1".
                    StartMailSerialized(body, Date.Now.ToString & " " & dw.node & dw.service & " has added alerts detected for " & dw.node, dw.mailuser)
                End If
                RunAction(dw)
        End Select

        ' This method only ever sets ShowPopups to True and never clears it. Once True, the flag
        ' shows the popup form on this and any later call until other code resets it.
        If ShowPopups = True Then
            fPopup.Show()
        End If
    End Sub

#End Region

End Class
