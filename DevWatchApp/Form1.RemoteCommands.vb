Imports System.IO
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region " Code added by user "

#Region " WebService Functions integrated "

    Private Function EntryToString(ByVal index As Integer) As String
        Dim i As Integer = 0
        Dim s As String = ""
        Dim action As String = ""
        Dim isactive As String
        With Entries(index)
            s = s & .node + vbTab
            s = s & .service + vbTab
            s = s & GetStatus(index) + vbTab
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
    Private Function ModEntry(ByVal Line As String, ByVal Index As Integer) As String
        Dim i As Integer
        Dim t As New DWEntries
        Dim result As Integer = -1
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Tag = Index Then
                result = i
            End If
        Next
        Dim X() As String
        X = Line.Split(vbTab)
        If X.Length = 15 Then
            t.node = X(0)
            t.service = X(1)
            If X(2) = "Y" Then
                t.Isactive = True
            Else : t.Isactive = False
            End If

            t.param1 = X(3)
            t.param2 = X(4)
            t.param3 = X(5)
            t.param4 = Date.Now.ToString()
            t.Description = X(6)

            If X(7) = "Y" Then
                t.popup = True
            Else
                t.popup = False
            End If
            If X(8) <> "-" Then
                t.SendMsgTo = X(8)
            Else
                t.SendMsgTo = ""
            End If

            If X(9) <> "-" Then
                t.mailuser = X(9)
            Else
                t.mailuser = ""
            End If
            If X(10) <> "-" Then
                t.action = X(10)
            Else
                t.action = ""
            End If
            t.interval = X(11)
            If t.interval.Length = 0 Or Val(t.interval) = 0 Then
                t.interval = "000030"
            End If
            t.starttime = X(12)
            t.timeleft = "0"
            t.endtime = X(13)
            t.DaysOfWeek = X(14)
            t.intervalCtr = 0
            t.CurrentlyAlerted = False
        Else
            Zaddtolog("Invalid Record ")
            Return Nothing
        End If
        If result = -1 Then
            Return "MODENTRY: Entry not found"
        Else
            Entries(Index) = t
            ShowEntry(result, Entries(Index), False)
            Return "MODENTRY:Ok"
        End If

    End Function
    Private Function AddEntry(ByVal line As String) As String
        Dim entr As New DWEntries
        Dim X() As String
        X = line.Split(vbTab)
        If X.Length = 15 Then
            entr.node = X(0)
            entr.service = X(1)
            If X(2) = "Y" Then
                entr.Isactive = True
            Else : entr.Isactive = False
            End If

            entr.param1 = X(3)
            entr.param2 = X(4)
            entr.param3 = X(5)
            entr.param4 = Date.Now.ToString()
            entr.Description = X(6)
            If X(7) = "Y" Then
                entr.popup = True
            Else
                entr.popup = False
            End If
            If X(8) <> "-" Then
                entr.SendMsgTo = X(8)
            Else
                entr.SendMsgTo = ""
            End If

            If X(9) <> "-" Then
                entr.mailuser = X(9)
            Else
                entr.mailuser = ""
            End If
            If X(10) <> "-" Then
                entr.action = X(10)
            Else
                entr.action = ""
            End If
            entr.interval = X(11)
            If entr.interval.Length = 0 Or Val(entr.interval) = 0 Then
                entr.interval = "000030"
            End If
            entr.starttime = X(12)
            entr.timeleft = "0"
            entr.endtime = X(13)
            entr.DaysOfWeek = X(14)
            entr.intervalCtr = 0
            entr.CurrentlyAlerted = False
        Else
            Zaddtolog("Invalid Record ")
            Return Nothing
        End If
        Dim n As Integer
        If Not Entries Is Nothing Then
            ' CHeck duplicate
            For n = 0 To Entries.Length - 1
                If Entries(n).node.ToUpper = entr.node.ToUpper Then
                    If Entries(n).service.ToUpper = entr.service.ToUpper Then
                        If Entries(n).param1.ToUpper = entr.param1.ToUpper Then
                            If Entries(n).param2.ToUpper = entr.param2.ToUpper Then
                                If Entries(n).param3.ToUpper = entr.param3.ToUpper Then
                                    Zaddtolog("Duplicate entry received for " + entr.node)
                                    Return "Duplicate entry for " + Entries(n).node + "/" + Entries(n).service + "/" + Entries(n).param1
                                End If
                            End If
                        End If
                    End If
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
        Entries(n) = entr
        ShowEntry(n, Entries(n), True)
        UpdateStatusCount()
        Return "ADDENTRY:Ok"

    End Function
    Private Sub Remoteremoveentry(ByVal index As Integer)
        Dim s As Integer
        Dim i As Integer = 0
        If ListView1.Items.Count = 0 Then
            Exit Sub
        End If
        Dim WasInTimer As Boolean = False
        If Intimer Then
            Zaddtolog("In Timer..Waiting")
            WasInTimer = True
            While Intimer
                Application.DoEvents()
            End While
            Intimer = True
        End If
        Zaddtolog("Removing entry")
        RemoveEntry(index)
        For s = 0 To ListView1.Items.Count - 1
            If ListView1.Items(s).Tag = index Then
                ListView1.Items.RemoveAt(s)
                Exit For
            End If
        Next
        For s = 0 To ListView1.Items.Count - 1
            If ListView1.Items(s).Tag > index Then
                ListView1.Items(s).Tag = ListView1.Items(s).Tag - 1
                i = GetColIndexof("ARRAYINDEX")
                If i >= 0 Then ListView1.Items(s).SubItems(i).Text = ListView1.Items(s).Tag
            End If
        Next
        Zaddtolog("Entry removed")
        If WasInTimer Then Intimer = False
        UpdateStatusCount()
    End Sub

    Private Sub listener_rst() Handles Listener.ReStartThread

        Zaddtolog("Restarting Server Thread")
        RST = True
        Listener.KillThread()
        t1.Abort()
        t1.Join()
        Intimer2 = True
        Me.BeginInvoke(New MethodInvoker(AddressOf ArmRestartTimer))
    End Sub
    Private Function EventRecFromString(ByVal Index As Integer) As String
        Try
            Dim result As String
            Dim c As Integer
            Dim value(9) As String
            value(0) = lvEvents.Items(Index).Text
            value(1) = lvEvents.Items(Index).SubItems(1).Text
            value(2) = lvEvents.Items(Index).SubItems(2).Text
            value(3) = lvEvents.Items(Index).SubItems(3).Text
            value(4) = lvEvents.Items(Index).SubItems(4).Text
            value(5) = lvEvents.Items(Index).SubItems(5).Text
            value(6) = lvEvents.Items(Index).SubItems(6).Text
            value(7) = lvEvents.Items(Index).SubItems(7).Text
            value(8) = lvEvents.Items(Index).SubItems(8).Text
            value(9) = lvEvents.Items(Index).SubItems(9).Text
            For c = 0 To value.Length - 1
                result += value(c)
                If c < value.Length - 1 Then result += vbTab
            Next
            Return result
        Catch ex As Exception
            Return "Error reading events.  Error " + ex.Message
        End Try

    End Function

    Private Function DIsableIcon() As Integer
        Return 3
    End Function
    Private Sub listener_receivedData(ByVal S As String) Handles Listener.ReceivedData
        ' Raised on the server's thread: the command runs on the window's thread, which owns the
        ' list, the timer and the popup, and the server waits for it.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf listener_receivedData), S)
            Exit Sub
        End If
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
            Dim entry As Integer = Val(X(1))
            CheckItem(GetLVIndexFromTag(entry))
            Dim s2 As String = EntryToString(entry)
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
            Dim i As Integer = GetLVIndexFromTag(entry)
            Entries(entry).Isactive = True
            Me.ListView1.Items(i).SubItems(3).Text = "Y"
            Me.ListView1.Items(i).SubItems(2).Text = ""
            Me.ListView1.Items(i).ImageIndex = 0
            Dim s2 As String = EntryToString(entry)
            Listener.SendData("GETENTRYSTATUS:" + vbTab + s2 + Chr(27))
            Listener.SendData("ENABLEENTRY Ok" + Chr(27))
        ElseIf cmd = "DISABLEENTRY:" Then
            Dim entry As Integer = Val(X(1))
            Dim i As Integer = GetLVIndexFromTag(entry)
            Entries(entry).Isactive = False
            Me.ListView1.Items(i).SubItems(3).Text = "N"
            Me.ListView1.Items(i).SubItems(2).Text = ""
            Me.ListView1.Items(i).ImageIndex = DIsableIcon()
            Dim s2 As String = EntryToString(entry)
            Listener.SendData("GETENTRYSTATUS:" + vbTab + s2 + Chr(27))
            Listener.SendData("DISABLEENTRY Ok" + Chr(27))
        ElseIf cmd = "SENDEVENTS:" Then
            ' 1 get file name
            ' 2  create file
            ' 3  write contwent
            Dim fname As String = MakeRandomFileName()
            Dim c As StreamWriter
            Try
                c = New StreamWriter(fname)
                For i As Integer = 0 To Me.lvEvents.Items.Count - 1
                    Dim s2 As String = EventToString(i)
                    c.WriteLine(s2)
                Next
                c.Close()
            Catch ex As Exception
                If Not c Is Nothing Then c.Close()
                Listener.SendData("ERROR: sending Events " + ex.Message + Chr(27))
                Exit Sub
            End Try

            Listener.SendData("SENDEVENTS: " + fname + Chr(27))
            Listener.SendData("SENDEVENTS Ok " + Me.lvEvents.Items.Count.ToString + " sent." + Chr(27))
        ElseIf cmd = "SENDALARMS:" Then
            ' 1 get file name
            ' 2  create file
            ' 3  write contwent
            Dim fname As String = MakeRandomFileName()
            Dim c As StreamWriter
            Try
                c = New StreamWriter(fname)
                For i As Integer = 0 To Me.lvAlerts.Items.Count - 1
                    Dim s2 As String = AlarmToString(i)
                    c.WriteLine(s2)
                Next
                c.Close()
            Catch ex As Exception
                If Not c Is Nothing Then c.Close()
                Listener.SendData("ERROR: sending alarms " + ex.Message + Chr(27))
                Zaddtolog("ERROR: sending alarms " + ex.Message)
                Exit Sub
            End Try

            Listener.SendData("SENDALARMS: " + fname + Chr(27))
            Listener.SendData("SENDALARMS Ok " + Me.lvAlerts.Items.Count.ToString + " sent." + Chr(27))
        ElseIf cmd = "REMOVEENTRY:" Then


            Dim index As Integer = Val(X(1))
            Me.Remoteremoveentry(index)
            Listener.SendData("REMOVEENTRY: " + X(1) + " removed." + Chr(27))
        ElseIf cmd = "REQUESTENTRIES:" Then
            Dim fname As String = MakeRandomFileName()
            Dim c As StreamWriter
            Try
                c = New StreamWriter(fname)
                For i As Integer = 0 To Entries.Length - 1
                    Dim s2 As String = EntryToString(i)
                    c.WriteLine(s2)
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
    Private Function MakeRandomFileName() As String
        Randomize()
        Dim s As String = DEFDir + "~tmp" + Int(Rnd() * 7254).ToString + ".tmp"
        Return s
    End Function

    Private Sub SetFormLocationAndSize()
        Dim l As Integer = Me.Location.X
        Dim t As Integer = Me.Location.Y
        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height
        Try
            SetRegVal("mfrmx", l.ToString)
            SetRegVal("mfrmy", t.ToString)
            SetRegVal("mfrmW", w.ToString)
            SetRegVal("mfrmH", h.ToString)
        Catch ex As Exception
        End Try
        ' set columns

        Dim colFlags As String
        Dim ss() As String = {"Device", "Procedure", "Status", "Active", "Param1", "Param2", "Param3", "Last Run", "Description", "Popup", "SendTo", "Email", "Action", "Interval", "Time Left", "Start Time", "Stop Time", "Days"}
        Dim i As Integer
        Dim j As Integer
        Dim Found As Boolean
        For i = 0 To ss.Length - 1
            Found = False
            For j = 0 To ListView1.Columns.Count - 1
                If ss(i).ToUpper = ListView1.Columns(j).Text.ToUpper Then
                    Found = True
                    Exit For
                End If
            Next
            If Found Then colFlags += "1" Else colFlags += "0"
        Next

        SetRegVal("DWColumns", colFlags)
    End Sub
    Private Sub GetFormLocationAndSize()
        Dim l As String = GetRegVal("mfrmx")
        Dim t As String = GetRegVal("mfrmy")
        Dim w As String = GetRegVal("mfrmW")
        Dim h As String = GetRegVal("mfrmH")
        If l Is Nothing Then Exit Sub
        If t Is Nothing Then Exit Sub
        If w Is Nothing Then Exit Sub
        If h Is Nothing Then Exit Sub
        If CDbl(l) < 0 Then Exit Sub
        If CDbl(t) < 0 Then Exit Sub
        If CDbl(w) < 0 Then Exit Sub
        If CDbl(h) < 0 Then Exit Sub
        Dim lt As New Point(CInt(Val(l)), CInt(Val(t)))
        Dim tw As Integer = CInt(Val(w))
        Dim th As Integer = CInt(Val(h))
        Me.Location = lt
        Me.Width = tw
        Me.Height = th
    End Sub
    Private Sub Setinitialcolumns()
        Dim s As String = GetRegVal("DWColumns")
        If s Is Nothing Then Exit Sub
        If s.Length <= 4 Then Exit Sub
        Dim i As Integer
        Dim ss() As String = {"Device", "Procedure", "Status", "Active", "Param1", "Param2", "Param3", "Last Run", "Description", "Popup", "SendTo", "Email", "Action", "Interval", "Time Left", "Start Time", "Stop Time", "Days"}
        ColumnChange = Nothing
        For i = 1 To s.Length
            If CDbl(Mid(s, i, 1)) = 1 Then
                If ColumnChange Is Nothing Then
                    ReDim ColumnChange(0)
                Else : ReDim Preserve ColumnChange(ColumnChange.Length)
                End If
                ColumnChange(ColumnChange.Length - 1) = ss(i - 1)
            End If
        Next
        ListView1.Columns.Clear()
        For i = 0 To ColumnChange.Length - 1
            Dim C As ColumnHeader
            C = New ColumnHeader
            C.Text = ColumnChange(i)
            C.Width = 100
            ListView1.Columns.Add(C)
        Next
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mainFrm = Me
        lv = Me.lvAlerts
        Resume_Devices.Enabled = False
        Me.StatusBar1.Panels(1).Text = "Ready"
        GetFormLocationAndSize()
        Setinitialcolumns()
        fPopup.WindowState = FormWindowState.Minimized
        fPopup.Show()
        fPopup.Visible = False
        fPopup.WindowState = FormWindowState.Normal

        If Not UsingCommandLIne Then
            DWE = New DWDeviceList
            DWE.LoadEntries(True)
            Me.StatusBar1.Panels(2).Text = "Current File:" + CurrentDefault
        Else
            ' read file name
            ListView1.Items.Clear()
            Entries = Nothing
            Dim i As Integer
            Dim S As String
            For i = 0 To CommandLineString.Length - 1
                S += CommandLineString(i)
                If i < CommandLineString.Length - 1 Then
                    S += " "
                End If
            Next
            DWE = New DWDeviceList
            DWE.LoadFile(S, True)
            If InStr(S.ToUpper, "~TMP") > 0 Then
                File.Delete(S)
            End If
            Me.StatusBar1.Panels(2).Text = "Current File:" + CurrentDefault
        End If

        Dim j As Integer
        For j = 0 To ListView1.Items.Count - 1
            Me.ListView1.Items(j).SubItems(2).Text = "-"
            If Entries(j).Isactive Then
                Me.ListView1.Items(j).SubItems(3).Text = "Y"
            Else
                Me.ListView1.Items(j).SubItems(3).Text = "N"
            End If
        Next
        UpdateStatusCount()
        StartListener()
        GetToolsList()
        CheckForFilesModified()
    End Sub
    Private Sub CheckForFilesModified()
        If Entries Is Nothing Then Exit Sub
        Dim i As Integer
        Dim fName As String
        For i = 0 To Entries.Length - 1
            If Entries(i).service.ToUpper = "FILE MODIFIED" Then
                fName = Entries(i).param1
                Try
                    Dim s As String = CType(File.GetLastWriteTime(fName), String)
                    Entries(i).CurrentStatus = s
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub
    Private Sub UpdateStatusCount()
        StatusBar1.Panels(0).Text = ListView1.Items.Count & " entries"
    End Sub
#End Region

#End Region

#Region " Instanced vars added for WebService"

#End Region
End Class
