' Restarts saved tasks from their refresh files and writes user-account results from enumeration
' events into per-task log files. RestartTask parses a refresh file into a target list and a
' SearchParameters value, then passes both to a worker thread through the shared globalcollection
' and SearchStuff, guarded by the GlobalInUse flag. A worker such as DomainUserInfoPropsThread1
' copies those globals, releases the flag, writes a new refresh file and drives the ADU2
' enumerator. ADU2 raises events that land in adu2_UserPropsData. That handler and the UserInfoz
' handlers append tab-separated rows to the task's log file, filtered through SearchOk when the
' task has stored search parameters.
Imports System
Imports System.Threading
Imports System.IO
Imports system.Net
Imports system.management
Imports Microsoft.Win32
Imports system.Drawing.Graphics
Imports system.Drawing
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports LANbrowser.GLobals
Imports LANbrowser.Regstuff
Imports LANbrowser.dotnetstuff
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Declared WithEvents so that adu2_UserPropsData receives UserPropsData from whichever
    ''' ADUsers2 instance is currently assigned; DomainUserInfoPropsThread1 assigns a new instance
    ''' each time it runs.
    ''' </summary>
    Private WithEvents ADU2 As ADUsers2
    ''' <summary>
    ''' Builds a three-column row of name, comment and flags. Str gives a non-negative number a
    ''' leading space, so flags 5 becomes " 5". Image index 0 marks a disabled account and 1 an
    ''' enabled one.
    ''' </summary>
    Private Sub NBU_UserInfox(ByVal Username As String, ByVal Usercomment As String, ByVal UserFlags As Integer, ByVal isdisabled As Boolean, ByVal thenumber As Integer)
        Dim lvi As ListViewItem
        Dim astringofitems(2) As String
        astringofitems(0) = Username
        astringofitems(1) = Usercomment
        astringofitems(2) = Str(UserFlags)
        lvi = New ListViewItem(astringofitems)
        If isdisabled Then
            lvi.ImageIndex = 0
        Else
            lvi.ImageIndex = 1
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds a task from its refresh file and starts it again. The file holds Name=Value lines:
    ''' DEVICE lines are targets, QTYPE, OPTION and PARMS lines fill the search parameters, and
    ''' SECTION lines are ignored. The task's type chooses the worker thread that is started.
    ''' </summary>
    Private Sub RestartTask(ByVal taskid As Integer)
        Dim reply As String
        Dim searchparms As SearchParameters
        Dim i, j As Integer
        Dim strs() As String
        Dim sr As StreamReader
        Dim Line, Name, Value As String
        Dim ctr As Integer
        Dim task As TaskStuff = Tasks(taskid)
        Dim strTaskID As String = Tasks(taskid).taskid.ToString
        ' The old task entry is marked completed before its file is read, even if parsing later
        ' aborts.
        SetTaskStatus(Val(strTaskID), TaskStatuses.Completed)
        Dim ttype As String = Tasks(taskid).taskType
        Dim line1 As String
        Dim filename As String = Refreshdir & "\refresh" & strTaskID
        sr = New StreamReader(filename)
        line1 = sr.ReadLine
        sr.Close()
        Dim cmdnumber As Integer = 0
        Dim refreshfilename As String = Refreshdir & "\refresh" & strTaskID
        Dim opnumber As Integer = 0
        Dim parmnumber As Integer = 0
        ' A second reader parses the same refresh file from its start, one Name=Value line per
        ' loop pass.
        Dim REFIL As StreamReader = New StreamReader(refreshfilename)
        Dim thedatacollection() As String = Nothing
        Dim cmdcounter As Integer = 0
        Line = REFIL.ReadLine
        Do Until Line Is Nothing
            ctr = InStr(Line, "=")
            ' A line with no "=" stops the restart before any shared state is touched. The refresh
            ' file and the task list entry are left as they were.
            If ctr = 0 Then
                ZAddtolog("RestartTask: " & refreshfilename & " is corrupt or invalid")
                REFIL.Close()
                Exit Sub
            End If
            Name = Mid(Line, 1, ctr - 1)
            ' Only the first "=" splits the line, so "PARMS=a=b" gives Name "PARMS" and Value
            ' "a=b".
            Value = Mid(Line, ctr + 1, Line.Length)
            ' Keywords are compared in upper case, so "Option Field1" matches the same case as
            ' "OPTION FIELD1".
            Select Case Name.ToUpper
                Case "DEVICE"
                    ' The array grows by one slot for each DEVICE line, so cmdcounter ends equal
                    ' to the number of targets.
                    ReDim Preserve thedatacollection(cmdcounter)
                    thedatacollection(cmdcounter) = Value
                    cmdcounter += 1
                Case "SECTION"
                Case "QTYPE"
                    searchparms.QueryType = Value
                Case "OPTION FIELD1"
                    ' FIELD1 opens a new option slot at opnumber. OP, FIELD2 and ANDOR then write
                    ' into that same slot, and ANDOR closes it by advancing opnumber. Each option
                    ' group in the file must therefore start with FIELD1 and end with ANDOR.
                    ReDim Preserve searchparms.options(opnumber)
                    searchparms.options(opnumber).field1 = Value
                Case "OPTION OP"
                    searchparms.options(opnumber).op1 = Value
                Case "OPTION FIELD2"
                    searchparms.options(opnumber).field2 = Value
                Case "OPTION ANDOR"
                    ' Val turns a non-numeric value into 0.
                    searchparms.options(opnumber).andoroption = Val(Value)
                    opnumber += 1
                Case "PARMS"
                    ReDim Preserve searchparms.otherparameters(parmnumber)
                    searchparms.otherparameters(parmnumber) = Value
                    parmnumber += 1
                Case Else
                    ' An unknown keyword only shows a message box. Parsing continues with the next
                    ' line.
                    MsgBox("RestartTask: Unknown Keyword " & Name & " in line:" & Line)
            End Select
            Line = REFIL.ReadLine
        Loop
        REFIL.Close()
        ' The target list and search filters reach the job only through shared globals, so wait
        ' until no other job holds them. DoEvents keeps the form responsive meanwhile. The started
        ' job releases GlobalInUse once it has copied them.
        Do Until globalinuse = False
            Application.DoEvents()
        Loop
        ' Claimed on the UI thread after the wait. For every threaded case, the flag stays set
        ' until the started worker has copied the globals.
        GlobalInUse = True
        globalcollection.Clear()
        For i = 0 To cmdcounter - 1
            globalcollection.Enqueue(thedatacollection(i))
        Next
        SearchStuff = searchparms
        ' The old task entry and its refresh file are removed before dispatch. The started worker
        ' registers a new task and writes its own refresh file, as DomainUserInfoPropsThread1
        ' does.
        RemoveFromTaskList(Val(strTaskID))
        DeleteRefreshFile(strTaskID)
        ' Several types accept more than one spelling, for example "SHARES" and "SHARE
        ' INFORMATION". Matching is done in upper case.
        Select Case ttype.ToUpper
            Case "PING UTILITIES"
                Dim tthread As New System.Threading.Thread(AddressOf PingUtilThread1)
                tthread.Start()
            Case "USERS"
                Dim tthread As New System.Threading.Thread(AddressOf UsersThread)
                tthread.Start()
            Case "DOMAINUSERS", "DOMAIN USERS"
                Dim tthread As New System.Threading.Thread(AddressOf DomainUserInfoThread1)
                tthread.Start()
            Case "SYSTEM UPTIME"
                Dim tthread As New System.Threading.Thread(AddressOf SysUpThread1)
                tthread.Start()
            Case "SHARE INFORMATION", "SHARES"
                Dim tthread As New System.Threading.Thread(AddressOf ShareInfoThread1)
                tthread.Start()
            Case "DOMAIN USER PROPERTIES"
                Dim tthread As New System.Threading.Thread(AddressOf DomainUserInfoPropsThread1)
                tthread.Start()
            Case "SEARCH REGISTRY"
                Dim tthread As New System.Threading.Thread(AddressOf searchRegThread1)
                tthread.Start()
            Case "COMPLIANCE"
                Dim tthread As New System.Threading.Thread(AddressOf DoComply)
                tthread.Start()
            Case "DISK INFORMATION"
                Dim tthread As New System.Threading.Thread(AddressOf DiskInfoThread1)
                tthread.Start()
            Case "CPU UTILIZATION"
                Dim tthread As New System.Threading.Thread(AddressOf cpuUtilThread1)
                tthread.Start()
            Case "EVENTLOG", "EVENTLOGS"
                Dim tthread As New System.Threading.Thread(AddressOf EventlogThread)
                tthread.Start()
            Case "NETWORKINFORMATION", "NETINFO"
                Dim tthread As New System.Threading.Thread(AddressOf NetworkinfoThread1)
                tthread.Start()
            Case "CONNECTIONINFORMATION", "CONNECTIONS"
                Dim tthread As New System.Threading.Thread(AddressOf ConnectioninfoThread1)
                tthread.Start()
            Case "IIS"
                Dim tthread As New System.Threading.Thread(AddressOf IISInfoThread1)
                tthread.Start()
            Case "SHUTDOWN"
                Dim tthread As New System.Threading.Thread(AddressOf ShutdownThread1)
                tthread.Start()
            Case "DOMAINCOMPUTERS", "COMPUTERS"
                Dim tthread As New System.Threading.Thread(AddressOf DomainComputersInfoThread1)
                tthread.Start()
            Case "PROCESSES"
                Dim tthread As New System.Threading.Thread(AddressOf ProcessThread1)
                tthread.Start()
            Case "SEARCHHOTFIX", "SEARCHFORHOTFIX", "SEARCH FOR HOTFIX"
                Dim tthread As New System.Threading.Thread(AddressOf SearchforHotFixThread1)
                tthread.Start()
            Case "DISPLAYHOTFIX"
                Dim tthread As New System.Threading.Thread(AddressOf DispHotFixThread1)
                tthread.Start()
            Case "REMOTETIME"
                Dim tthread As New System.Threading.Thread(AddressOf RemoteTimeThread1)
                tthread.Start()
            Case "SCHEDULEDJOBS"
                Dim tthread As New System.Threading.Thread(AddressOf atjobsThread1)
                tthread.Start()
            Case "SERVICES"
                Dim tthread As New System.Threading.Thread(AddressOf ServicesThread1)
                tthread.Start()
            Case "PROGRAM SEARCH"
                Dim tthread As New System.Threading.Thread(AddressOf SearchforAppThread1)
                tthread.Start()
            Case "INSTALLEDAPPS", "INSTALLED PROGRAMS"
                Dim tthread As New System.Threading.Thread(AddressOf iNSTAppThread1)
                tthread.Start()
            Case "LOCALGROUPS"
                Dim tthread As New System.Threading.Thread(AddressOf LocalGroupInfoThread1)
                tthread.Start()
            Case "LOGGEDONLOCALLY"
                Dim tthread As New System.Threading.Thread(AddressOf LolThread1)
                tthread.Start()
            Case "OPENFILES", "OPEN FILES"
                Dim tthread As New System.Threading.Thread(AddressOf OpenfileThread1)
                tthread.Start()
            Case "GROUPINFORMATION", "DOMAINGROUPS"
                Dim tthread As New System.Threading.Thread(AddressOf GroupInfoThread1)
                tthread.Start()
            Case "FILESECURITY", "NTFSPERMS"
                Dim tthread As New System.Threading.Thread(AddressOf NTFSPermsThread1)
                tthread.Start()
            Case "FILEPROPERTIES", "FILEPROPS"
                Dim tthread As New System.Threading.Thread(AddressOf FilePropThread1)
                tthread.Start()
            Case "FILECOPY", "COPY FILES", "FILE COPY"
                ' Copy jobs are not given a thread here. SubmitCopyJob runs on the calling thread
                ' and has emptied the queue when it returns.
                SubmitCopyJob()
                GlobalInUse = False
            Case "FILECONTENTS", "FILE CONTENTS", "FILECONTENT"
                Dim tthread As New System.Threading.Thread(AddressOf FileContThread1)
                tthread.Start()
            Case "FILECOMPARE", "FILE COMPARE"
                Dim tthread As New System.Threading.Thread(AddressOf FileCompThread1)
                tthread.Start()
            Case "TERMINALSERVICES"
                Dim tthread As New System.Threading.Thread(AddressOf TermServThread1)
                tthread.Start()
            Case "TERMINALSERVICESD"
                Dim tthread As New System.Threading.Thread(AddressOf TermServThread2)
                tthread.Start()
            Case "LOCAL USERS"
                Dim tthread As New System.Threading.Thread(AddressOf LocalUserInfoThread1)
                tthread.Start()
            Case "ADQUERY"
                Dim tthread As New System.Threading.Thread(AddressOf ADQThread1)
                ' The PARMS values are joined with ";" before the thread starts, so PARMS=a then
                ' PARMS=b gives "a;b". With no PARMS lines the string stays empty.
                ADQUERYPARAMETERS = String.Empty
                If SearchStuff.OtherParameters IsNot Nothing Then
                    For i = 0 To SearchStuff.OtherParameters.Length - 1
                        ADQUERYPARAMETERS &= SearchStuff.OtherParameters(i)
                        If i < SearchStuff.OtherParameters.Length - 1 Then
                            ADQUERYPARAMETERS &= ";"
                        End If
                    Next
                End If
                tthread.Start()
            Case "WMIQUERY", "WMI"
                Dim tthread As New System.Threading.Thread(AddressOf WMIThread1)
                ' Built the same way as the AD query string: the values joined by ";", and empty
                ' when there are no PARMS lines.
                WMIQueryParameters = String.Empty
                If SearchStuff.OtherParameters IsNot Nothing Then
                    For i = 0 To SearchStuff.OtherParameters.Length - 1
                        WMIQueryParameters &= SearchStuff.OtherParameters(i)
                        If i < SearchStuff.OtherParameters.Length - 1 Then
                            WMIQueryParameters &= ";"
                        End If
                    Next
                End If
                tthread.Start()
            Case Else
                ' No worker was started to release the flag, so it is cleared here. The refresh
                ' file and task entry are already gone at this point.
                GlobalInUse = False
                MsgBox("RestartTask: Unable to find " & ttype)
        End Select
    End Sub

    ''' <summary>
    ''' Appends one tab-separated property row to the log file of task Mynumber. Title rows are
    ''' always written. Data rows are first checked with SearchOk when the task has stored search
    ''' parameters.
    ''' </summary>
    Private Sub adu2_UserPropsData(ByVal Username As String, ByVal domain As String, ByVal propinfo As String, ByVal Mynumber As Integer, ByVal istitle As Boolean) Handles ADU2.UserPropsData
        Dim s As String = propinfo
        Dim sp As SearchParameters
        Dim j As Integer
        ' Splitting and later rejoining with tabs reproduces propinfo, so the row written is
        ' exactly the text received.
        Dim tmpstrs() As String = s.Split(vbTab)
        If istitle = False Then
            If GetTaskSearchParms(Mynumber, sp) = True Then
                Dim tmpstrs1 As String() = propinfo.Split(vbTab)
                ' The filter candidate has the same number of columns as propinfo. Columns 0 and 1
                ' are replaced by Username and domain, and the rest are copied from propinfo.
                Dim cusername(tmpstrs1.Length - 1) As String
                cusername(0) = Username
                cusername(1) = domain
                For j = 2 To tmpstrs1.Length - 1
                    cusername(j) = tmpstrs1(j)
                Next
                ' Rows whose user name is "ERROR" in any case skip the filter, so errors always
                ' reach the log.
                If Username.ToUpper <> "ERROR" Then
                    If SearchOk(sp, cusername) = False Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        Dim ado As Object
        Dim MYFILE As FileStream
        Dim LogFileStream As StreamWriter
        ado = GetTaskLogFile(Mynumber)
        Try
            ' If opening for append throws, the file is opened again with Create.
            MYFILE = New FileStream(ado, FileMode.Append)
        Catch ex As Exception
            MYFILE = New FileStream(ado, FileMode.Create)
        End Try
        LogFileStream = New StreamWriter(MYFILE)
        Dim astring As String = tmpstrs(0)
        Dim i As Integer
        For i = 1 To tmpstrs.Length - 1
            astring &= vbTab & tmpstrs(i)
        Next
        LogFileStream.WriteLine(astring)
        LogFileStream.Close()
    End Sub
    ''' <summary>
    ''' Runs one Domain User Properties task on its own thread. The debugger steps over it because
    ''' of the attribute. Results arrive through the ADU2 events, not through return values.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub DomainUserInfoPropsThread1()
        Dim at2 As Queue = New Queue
        Dim tstr As String = ""
        Dim foundone As Boolean
        Dim domainuser As String
        Dim i As Integer
        ' Sized from the queue before it is cleared. The array becomes the DEVICE list of the new
        ' refresh file.
        Dim rstr(globalcollection.Count - 1) As String
        i = 0
        For Each domainuser In globalcollection
            at2.Enqueue(domainuser.ToString)
            rstr(i) = domainuser
            ' Names are added while the label is under 50 characters, so the last name added can
            ' push it past 50.
            If Len(tstr) < 50 Then
                tstr = tstr & domainuser & " "
            End If
            i = i + 1
        Next
        Dim tasknumber As Integer = AddtoTaskListLocal("Domain User Properties(" & tstr & "..", "Domain User Properties")
        globalcollection.Clear()
        ' The search parameters are copied and stored under the new task number. The event
        ' handlers read them back with GetTaskSearchParms to filter rows.
        Dim searchparms As SearchParameters = SearchStuff
        SetTaskSearchParms(tasknumber, searchparms)
        Dim allprops() As String
        ' The property list comes from the first PARMS value, split on ";". At least one PARMS
        ' value must be present.
        allprops = searchparms.OtherParameters(0).Split(";")
        ' Writes the targets and parameters to a new refresh file, which RestartTask can later
        ' read back to restart this task.
        CreateRefreshFile(tasknumber, "DOMAIN USER Properties", rstr, searchparms)
        SetTaskStatus(tasknumber, TaskStatuses.running)
        rstr = Nothing
        ' Released only after the targets and parameters have been copied into locals. From here
        ' on, RestartTask or another job may overwrite the globals.
        GlobalInUse = False
        If debugging Then
            ZAddtolog("task " & tasknumber & " started.")
        End If
        foundone = False
        ' Assigning a new instance to the WithEvents field moves the UserPropsData handler onto
        ' it.
        ADU2 = New ADUsers2
        For Each domainuser In at2
            Dim uname As String = domainuser.ToString
            AddTaskinfo(tasknumber, "Starting for " & uname)
            ' AD domains and NT domains are enumerated as whole domains. Any other name goes to
            ' the detailed recursive enumeration, which is given the requested property list.
            If IsAdDomain(uname) Then
                ADU2.EnumUserAccounts(uname, tasknumber)
            ElseIf IsanNTDomain(uname) Then
                ADU2.EnumerateAccountsNT(uname, tasknumber)
            Else
                ADU2.EnumerateAccountsDetailedrecurseStart(uname, allprops, tasknumber)
            End If
            ' A terminate request is checked only between targets. A target that has already
            ' started runs to completion.
            If GetTaskStatus(tasknumber) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tasknumber, TaskStatuses.finished)
        If debugging Then
            ZAddtolog("task " & tasknumber & " started.")
        End If
    End Sub

    ''' <summary>
    ''' Appends Username, Domain, comment, full name and disabled flag as one tab-separated row to
    ''' the task's log file, without applying any search filter.
    ''' </summary>
    Private Sub ADU_UserInfoz1(ByVal Username As String, ByVal Domain As String, ByVal usercomment As String, ByVal fullname As String, ByVal isdisabled As String, ByVal tasknumber As Integer)
        Dim astringofitems(4) As String
        Dim i As Integer
        Dim ado As Object
        Dim MYFILE As FileStream
        Dim LogFileStream As StreamWriter
        astringofitems(0) = Username
        astringofitems(1) = Domain
        astringofitems(2) = usercomment
        astringofitems(3) = fullname
        astringofitems(4) = isdisabled
        ado = GetTaskLogFile(tasknumber)
        Try
            MYFILE = New FileStream(ado, FileMode.Append)
        Catch ex As Exception
            MYFILE = New FileStream(ado, FileMode.Create)
        End Try
        LogFileStream = New StreamWriter(MYFILE)
        Dim astring As String = astringofitems(0)
        For i = 1 To astringofitems.Length - 1
            astring &= vbTab & astringofitems(i)
        Next
        LogFileStream.WriteLine(astring)
        LogFileStream.Close()
        ' InStr returns 1 only when the name starts with "ERROR" in upper case. Such rows are also
        ' copied to the main log.
        If InStr(Username, "ERROR") = 1 Then
            ZAddtolog(Username & " " & usercomment)
        End If
    End Sub

    ''' <summary>
    ''' Has the same row layout and log handling as ADU_UserInfoz1. When the task has search
    ''' parameters, rows failing SearchOk are dropped before anything is written, including to the
    ''' main log.
    ''' </summary>
    Private Sub ADU_UserInfoz(ByVal Username As String, ByVal Domain As String, ByVal usercomment As String, ByVal fullname As String, ByVal isdisabled As String, ByVal tasknumber As Integer) Handles ADU.UserInfoz
        Dim sp As SearchParameters
        Dim astringofitems(4) As String
        Dim i As Integer
        Dim ado As Object
        Dim MYFILE As FileStream
        Dim LogFileStream As StreamWriter
        astringofitems(0) = Username
        astringofitems(1) = Domain
        astringofitems(2) = usercomment
        astringofitems(3) = fullname
        astringofitems(4) = isdisabled
        If GetTaskSearchParms(tasknumber, sp) = True Then
            If SearchOk(sp, astringofitems) = False Then
                Exit Sub
            End If
        End If
        ' The log file path comes from the task number that travels with each event. Several tasks
        ' can therefore write through this one handler, each to its own file.
        ado = GetTaskLogFile(tasknumber)
        Try
            MYFILE = New FileStream(ado, FileMode.Append)
        Catch ex As Exception
            MYFILE = New FileStream(ado, FileMode.Create)
        End Try
        LogFileStream = New StreamWriter(MYFILE)
        Dim astring As String = astringofitems(0)
        For i = 1 To astringofitems.Length - 1
            astring &= vbTab & astringofitems(i)
        Next
        LogFileStream.WriteLine(astring)
        LogFileStream.Close()
        If InStr(Username, "ERROR") = 1 Then
            ZAddtolog(Username & " " & usercomment)
        End If
    End Sub

End Class
