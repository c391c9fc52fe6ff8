Module DWGMod
    Public Debugging As Boolean = False
    Friend ToolForm As frmMyTools
    Public MyLogfile As String
    Public Editing As Boolean = False
    Public EditEntry As DWEntries
    Public NewEntry As DWEntries
    Public ToolEditIndex As Integer = -1
    Public MailStuff As MailSettings
    Public NewTimeStructure As NewTimeStuff
    Public ServiceOption As Integer


    Public Sub ClearNewTime()

        NewTimeStructure.starttime = ""
        NewTimeStructure.endtime = ""
        NewTimeStructure.Interval = ""
        NewTimeStructure.SUn = -1
        NewTimeStructure.Mon = -1
        NewTimeStructure.tue = -1
        NewTimeStructure.wed = -1
        NewTimeStructure.thu = -1
        NewTimeStructure.fri = -1
        NewTimeStructure.Sat = -1
        NewTimeStructure.haschanged = False
    End Sub
    Public Sub DebugInfo(ByVal z As String)
        If Debugging = False Then Exit Sub
        Zaddtolog(z)
    End Sub

    Public Function GetDefDesc(ByVal S As String) As String

        Select Case S.ToUpper
            Case "CONNECTIONS"
                Return "Device connections"
            Case "CPU UTILIZATION"
                Return "CPU Usage"
            Case "CUSTOM ENTRY"
                Return "Custom Entry"
            Case "DISKMONITOR"
                Return "Disk space"
            Case "EVENTLOGS"
                Return "Eventlog records"
            Case "EVENT ID"
                Return "Check for Event ID's"
            Case "EVENT SOURCE"
                Return "Events by a source"
            Case "FILE MODIFIED"
                Return "Check when a file is changed"
            Case "HTTPGET"
                Return "Check website functionality"
            Case "LOGGED ON LOCALLY"
                Return "Logged in users"
            Case "OPEN FILES"
                Return "Open files on a device"
            Case "PING"
                Return "Check device availability"
            Case "PORTSCANTCP"
                Return "Check for an open port"
            Case "PROCESSMONITOR"
                Return "Check for a process"
            Case "SAVED LIST"
                Return "A group of entries"
            Case "SERVICEMONITOR"
                Return "Check that a service is running"
            Case Else
                Return "N/A"
        End Select
    End Function
    Public Function GetTempFileName() As String
        Randomize()
        Dim result As String = DEFDir & "~tmp" & Int(Rnd() * 7254).ToString & ".tmp"
        Return result

    End Function
    Public Sub Zaddtolog(ByVal s As String)
        Dim myLog As IO.StreamWriter

        Dim logFileName As String
        logFileName = MyLogfile
        Try
            If IO.File.Exists(logFileName) Then
                myLog = IO.File.AppendText(logFileName)
            Else
                myLog = IO.File.CreateText(logFileName)
            End If

            myLog.WriteLine(s)

            myLog.Close()
        Catch ex As Exception

        End Try
        mainFrm.ListBox1.Items.Add(s)

    End Sub

    Public Function unscramblepw(ByVal s As String) As String
        Dim i As Integer
        Dim v As Byte
        Dim result As String
        Dim x As String = s
        Try
            Dim tmp As String = String.Empty
            For i = 1 To x.Length
                v = Asc(Mid(x, i, 1))
                v = v Xor 18
                tmp = tmp & Chr(v)
            Next
            result = tmp
        Catch ex As Exception
            MsgBox("Error reading password " & ex.Message)
            result = ""
        End Try
        Return result
    End Function

    Public Function scramblepw(ByVal s As String) As String
        ' scrambles my password
        Dim i As Integer
        Dim v As Byte
        Dim x As String = s
        Dim tmp As String = String.Empty
        Try
            For i = 1 To x.Length
                v = Asc(Mid(x, i, 1)) Xor 18
                tmp = tmp & Chr(v)
            Next
            Return tmp
        Catch ex As Exception
            MsgBox("An error was found with your license code.  Please email support. ")
            Return ""
        End Try

    End Function

    Public Structure DWEntries
        Dim node As String
        Dim service As String
        Dim param1 As String
        Dim param2 As String
        Dim param3 As String
        Dim param4 As String
        Dim starttime As String
        Dim endtime As String
        Dim interval As String
        Dim intervalCtr As Integer
        Dim timeleft As Integer
        Dim DaysOfWeek As String
        Dim mailuser As String
        Dim popup As Boolean
        Dim SendMsgTo As String
        Dim action As String
        Dim Isactive As Boolean
        Dim Description As String
        Dim TimesFailed As Integer
        Dim OutageTotal As Integer
        Dim UptimeTotal As Integer
        Dim CurrentlyAlerted As Boolean
        Dim LastRun As String
        Dim CurrentStatus As String
        ' The checkers of the service part (DevWatchSvc) carry their own DWEntries: an entry passes between the two as the same fields.
        Public Shared Widening Operator CType(ByVal e As DWEntries) As DevWatchSvc.DWGMod.DWEntries
            Dim r As DevWatchSvc.DWGMod.DWEntries
            r.node = e.node
            r.service = e.service
            r.param1 = e.param1
            r.param2 = e.param2
            r.param3 = e.param3
            r.param4 = e.param4
            r.starttime = e.starttime
            r.endtime = e.endtime
            r.interval = e.interval
            r.intervalCtr = e.intervalCtr
            r.timeleft = e.timeleft
            r.DaysOfWeek = e.DaysOfWeek
            r.mailuser = e.mailuser
            r.popup = e.popup
            r.SendMsgTo = e.SendMsgTo
            r.action = e.action
            r.Isactive = e.Isactive
            r.Description = e.Description
            r.TimesFailed = e.TimesFailed
            r.OutageTotal = e.OutageTotal
            r.UptimeTotal = e.UptimeTotal
            r.CurrentlyAlerted = e.CurrentlyAlerted
            r.LastRun = e.LastRun
            r.CurrentStatus = e.CurrentStatus
            Return r
        End Operator
        Public Shared Widening Operator CType(ByVal e As DevWatchSvc.DWGMod.DWEntries) As DWEntries
            Dim r As DWEntries
            r.node = e.node
            r.service = e.service
            r.param1 = e.param1
            r.param2 = e.param2
            r.param3 = e.param3
            r.param4 = e.param4
            r.starttime = e.starttime
            r.endtime = e.endtime
            r.interval = e.interval
            r.intervalCtr = e.intervalCtr
            r.timeleft = e.timeleft
            r.DaysOfWeek = e.DaysOfWeek
            r.mailuser = e.mailuser
            r.popup = e.popup
            r.SendMsgTo = e.SendMsgTo
            r.action = e.action
            r.Isactive = e.Isactive
            r.Description = e.Description
            r.TimesFailed = e.TimesFailed
            r.OutageTotal = e.OutageTotal
            r.UptimeTotal = e.UptimeTotal
            r.CurrentlyAlerted = e.CurrentlyAlerted
            r.LastRun = e.LastRun
            r.CurrentStatus = e.CurrentStatus
            Return r
        End Operator
    End Structure

    Public Structure MailSettings

        Dim _mMailServer As String
        Dim _mDomain As String
        Dim _mEmailAccount As String
        Dim _mEmailDisplayName As String
        Dim _mReqAuth As Boolean
        Dim _mUserName As String
        Dim _mPassword As String

    End Structure

    Public Structure NewTimeStuff
        Dim starttime As String
        Dim endtime As String
        Dim Interval As String
        Dim SUn As Integer
        Dim Mon As Integer
        Dim tue As Integer
        Dim wed As Integer
        Dim thu As Integer
        Dim fri As Integer
        Dim Sat As Integer
        Dim haschanged As Boolean
    End Structure
End Module
