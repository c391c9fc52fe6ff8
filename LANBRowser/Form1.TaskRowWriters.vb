' Runs network jobs over a set of devices as background tasks and writes their results to per-task
' log files. The thread procedures first copy the device names out of GlobalCollection. They then
' register a task with its own copy of SearchStuff and release the shared collection by clearing
' it and setting GlobalInUse to False. After that they call a worker object once per device,
' checking after each device whether the task is terminating. The result handlers get rows tagged
' with a task number, drop rows that fail that task's SearchOk filter, and append each remaining
' row as one tab-separated line to the task's log file.
Option Strict Off
Option Explicit On 

Imports System.IO
Imports LANBRowser.GLobals
Imports System.Management
Imports Microsoft.Win32
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because these fields are WithEvents, events from the object currently assigned are routed to
    ''' the Handles methods below. Each thread procedure assigns a new instance, and reassigning a
    ''' WithEvents field detaches the handlers from the previous instance.
    ''' </summary>
    Private WithEvents Sdown As zShutdown
    Private WithEvents PNG As DBICMP
    Private WithEvents Procs As WProcess

    ''' <summary>
    ''' The per-device queue and name array are built before GlobalCollection is cleared, so the
    ''' task keeps its own list after the shared one is released. An empty collection gives a
    ''' zero-length array and a loop that never runs, but the task is still registered and marked
    ''' finished.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub ShutdownThread1()
        Dim myque As New Queue
        Dim DevName As String
        Dim myshutdown As GLobals.ShutdownOptions
        Dim taskname1 As String
        Dim taskname As String
        Dim mytasknumber As Integer
        Dim SearchStuff1 As GLobals.SearchParameters
        taskname1 = ""

        myshutdown = ShutdownParms

        ' This is sized from the collection count, so an empty collection yields a zero-length
        ' array rather than an error.
        Dim proparray1(GlobalCollection.Count - 1) As String

        Dim X As Integer = 0
        For Each DevName In GlobalCollection
            myque.Enqueue(DevName.ToString)
            proparray1(X) = DevName 'move this in here so we can use it later in the refresh file thing
            X = X + 1

            'set task name here
            If Len(taskname1) < 50 Then taskname1 = taskname1 & DevName.ToString & " "
        Next
        ' The length check runs before each append, so the name can pass 50 characters by one
        ' device name. For devices A and B the title is "Shutdown(A B ..".
        taskname = "Shutdown(" & taskname1 & ".."
        mytasknumber = AddtoTaskListLocal(taskname, "Shutdown")


        ' This runs only after the queue and array hold every name, because the collection is
        ' shared with whatever fills it next.
        GlobalCollection.Clear()

        'set task search stuff here
        SearchStuff1 = SearchStuff
        ' SearchStuff is copied and stored against the task before GlobalInUse is released, so a
        ' later request that overwrites SearchStuff cannot change this task's filter.
        SetTaskSearchParms(mytasknumber, SearchStuff1)

        'free up global collection 
        GlobalInUse = False

        If GLobals.Debugging Then ZAddtolog("task " & mytasknumber & " started.")
        ' The refresh file gets the device array and the same search parameters, and the array is
        ' dropped right after because the loop reads only the queue.
        CreateRefreshFile(mytasknumber, "SHUTDOWN", proparray1, SearchStuff1)
        SetTaskStatus(mytasknumber, TaskStatuses.running)
        proparray1 = Nothing
        Sdown = New zShutdown
        Dim tstr As String
        For Each DevName In myque

            tstr = DevName

            AddTaskinfo(mytasknumber, "Starting for " & tstr)
            ' The task number is passed through so result events from the worker can be matched to
            ' this task's log file and filter. "Finished" is recorded once this call returns.
            Sdown.InitiateShutdown(tstr, 30, myshutdown.ForceClose, myshutdown.Restart, mytasknumber)
            AddTaskinfo(mytasknumber, "Finished " & tstr)
            ' Termination is checked only between devices, so the device in progress always
            ' completes first.
            If GetTaskStatus(mytasknumber) = TaskStatuses.terminating Then Exit For

        Next
        ' The task is marked finished whether the loop ran to the end or stopped on a terminate
        ' request.
        SetTaskStatus(mytasknumber, TaskStatuses.finished)


        If GLobals.Debugging Then ZAddtolog("task " & mytasknumber & " started.")
    End Sub

    Private Sub DomUsers_Users_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' DetailedQuery is set before the dialog opens and stays set if the dialog is cancelled. The
    ''' task list is shown and LocalUsers_Ent is called only when the dialog returns OK.
    ''' </summary>
    Private Sub LocUser_Ent()
        GLobals.DetailedQuery = "LOCAL USERS"
        Dim z As New frmDetailedQuery
        If z.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            LocalUsers_Ent()
        End If
    End Sub
    Private Sub LocUsers_Users_Ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocUsers_Users_Ent.Click
        LocUser_Ent()
    End Sub

    ''' <summary>
    ''' Each call writes one row of remote time data. A row is written unless the task has search
    ''' parameters and SearchOk rejects it. A task with no stored parameters logs every row.
    ''' </summary>
    Private Sub Remtime_SHowData(ByVal Server As String, ByVal GMTTIme As String, ByVal LocalTime As String, ByVal tasknumber As Integer) Handles Remtime.SHowData
        'use file because it crashed if done directly
        Dim tstr As Object
        'check searchassumes much
        Dim SearchStuff1 As SearchParameters

        'check filters
        Dim mydata() As String = {Server, GMTTIme, LocalTime}

        Dim X As Integer

        If GetTaskSearchParms(tasknumber, SearchStuff1) Then
            If SearchOk(SearchStuff1, mydata) = False Then Exit Sub
        End If


        ' The log path comes from the task number, so rows from different tasks go to different
        ' files even when one worker object serves them.
        tstr = GetTaskLogFile(tasknumber)


        Dim fstr As FileStream
        ' FileMode.Append opens an existing file at its end or creates a missing one. The Create
        ' fallback runs only when Append throws, and Create empties any file already there. If
        ' Create also throws, the exception reaches whoever raised the event.
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        ' mydata always has at least one element, so index 0 is safe. For Server "S1", GMT "10:00"
        ' and local "05:00" the line is S1, tab, 10:00, tab, 05:00.
        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        ' Closing the writer also closes the FileStream, which flushes the line. The file is
        ' opened and closed once per row, so it is never held open between rows.
        s.Close()
    End Sub
    ''' <summary>
    ''' Uses the same filter-then-append pattern with four columns: device, path, file and
    ''' permissions. No Handles clause is attached here.
    ''' </summary>
    Private Sub Shares_showdata(ByVal Devname As String, ByVal path As String, ByVal filez As String, ByVal perms As String, ByVal tasknumber As Integer)
        'use file because it crashed if done directly
        Dim tstr As Object
        'check searchassumes much
        Dim SearchStuff1 As SearchParameters

        'check filters
        Dim mydata() As String = {Devname, path, filez, perms}

        Dim X As Integer

        If GetTaskSearchParms(tasknumber, SearchStuff1) Then
            If SearchOk(SearchStuff1, mydata) = False Then Exit Sub
        End If


        tstr = GetTaskLogFile(tasknumber)


        Dim fstr As FileStream
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        s.Close()

    End Sub
    ''' <summary>
    ''' jobid is turned into text so it can be filtered and joined along with the other string
    ''' columns.
    ''' </summary>
    Private Sub atjobs_SHowData(ByVal Device As String, ByVal commnd As String, ByVal daysofmonth As String, ByVal daysofweek As String, ByVal flags As String, ByVal jobid As Integer, ByVal jobtime As String, ByVal tasknumber As Integer) Handles atjobs.SHowData
        'use file because it crashed if done directly
        Dim tstr As Object
        'check searchassumes much
        Dim SearchStuff1 As SearchParameters

        'check filters
        Dim mydata() As String = {Device, commnd, daysofmonth, daysofweek, flags, jobid.ToString, jobtime}

        Dim X As Integer

        If GetTaskSearchParms(tasknumber, SearchStuff1) Then
            If SearchOk(SearchStuff1, mydata) = False Then Exit Sub
        End If


        tstr = GetTaskLogFile(tasknumber)


        Dim fstr As FileStream
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        s.Close()


    End Sub
    ''' <summary>
    ''' "Found" is added to the task info only for groups that pass the filter, and before the row
    ''' is written.
    ''' </summary>
    Private Sub Grinfo_groupinfo(ByVal Groupname As String, ByVal GroupPath As String, ByVal Groupdesc As String, ByVal grtype As String, ByVal Groupmembers As String, ByVal myNumber As Integer) Handles grinfo.Groupinfo
        'use file because it crashed if done directly
        Dim tstr As Object
        'check searchassumes much
        Dim SearchStuff1 As SearchParameters

        'check filters
        Dim mydata() As String = {Groupname, GroupPath, Groupdesc, grtype, Groupmembers}

        Dim X As Integer

        If GetTaskSearchParms(myNumber, SearchStuff1) Then
            If SearchOk(SearchStuff1, mydata) = False Then Exit Sub
        End If
        AddTaskinfo(myNumber, "Found " & Groupname)


        tstr = GetTaskLogFile(myNumber)


        Dim fstr As FileStream
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        s.Close()
    End Sub

    ''' <summary>
    ''' The same dialog-then-start pattern as LocUser_Ent. Only OK shows the task list and starts
    ''' the domain group thread.
    ''' </summary>
    Private Sub domGroups_Groups_Ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles domGroups_Groups_Ent.Click
        GLobals.DetailedQuery = "DomainGroups"
        Dim z As New frmQueryUsersGroups
        If z.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            DomainGroups_Ent()
        End If
    End Sub
    ''' <summary>
    ''' Each _Ent starter clears UseAuthentication and calls StartTimerIfNeeded before starting its
    ''' thread, so both are in place before the thread runs.
    ''' </summary>
    Private Sub LocalGroups_Ent()
        Dim x As New System.Threading.Thread(AddressOf LocalGroupInfoThread1)
        UseAuthentication = False
        StartTimerIfNeeded()

        x.Start()
    End Sub
    ''' <summary>
    ''' Starts the scheduled job enumeration thread. Its rows come back through atjobs_SHowData.
    ''' </summary>
    Private Sub EnumJobs_ent()
        Dim x As New System.Threading.Thread(AddressOf atjobsThread1)
        UseAuthentication = False
        StartTimerIfNeeded()

        x.Start()
    End Sub
    ''' <summary>
    ''' Starts the installed application thread. Its rows come back through InstApp_ShowData.
    ''' </summary>
    Private Sub InstalledApplications_Ent()
        Dim x As New System.Threading.Thread(AddressOf iNSTAppThread1)
        UseAuthentication = False

        StartTimerIfNeeded()
        x.Start()

    End Sub
    ''' <summary>
    ''' Starts the application search thread. Its rows come back through searchapp_ShowData.
    ''' </summary>
    Private Sub SearchforInstalledApplications_Ent()
        Dim x As New System.Threading.Thread(AddressOf SearchforAppThread1)
        UseAuthentication = False

        StartTimerIfNeeded()
        x.Start()

    End Sub


    Private Sub DomainGroups_Ent()
        Dim x As New System.Threading.Thread(AddressOf GroupInfoThread1)
        UseAuthentication = False
        StartTimerIfNeeded()
        x.Start()
    End Sub


    ''' <summary>
    ''' Unlike the other handlers, the whole filter-and-write step is wrapped in a Try. A failure is
    ''' shown in a message box instead of passing back to the object that raised the event.
    ''' </summary>
    Private Sub searchapp_ShowData(ByVal Devname As String, ByVal Appinfo As String, ByVal mytasknumber As Integer) Handles SearchApp.ShowData
        Dim mydata() As String = {Devname, Appinfo}

        Dim col As SearchParameters
        Dim X As Integer

        Try

            If GetTaskSearchParms(mytasknumber, col) Then
                If SearchOk(col, mydata) = False Then Exit Sub
            End If
            Dim tnum As Integer = mytasknumber
            Dim tstr As Object
            tstr = GetTaskLogFile(tnum)
            Dim fstr As FileStream
            Try
                fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
            Catch ex As Exception
                fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)
            End Try
            Dim s As New StreamWriter(fstr)

            Dim OneString As String
            OneString = mydata(0)
            For X = 1 To mydata.Length - 1
                OneString = OneString & vbTab & mydata(X)
            Next

            s.WriteLine(OneString)

            s.Close()

        Catch ex As Exception
            MsgBox("Error writing data for Searchapps.  " & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Uses two columns, device and application text, which are filtered and then appended like the
    ''' other handlers.
    ''' </summary>
    Private Sub InstApp_ShowData(ByVal Devname As String, ByVal Appinfo As String, ByVal mytasknumber As Integer) Handles InstApp.ShowData
        Dim mydata() As String = {Devname, Appinfo}

        Dim col As SearchParameters
        Dim X As Integer

        If GetTaskSearchParms(mytasknumber, col) Then
            If SearchOk(col, mydata) = False Then Exit Sub
        End If


        Dim tnum As Integer = mytasknumber
        Dim tstr As Object
        tstr = GetTaskLogFile(tnum)
        Dim fstr As FileStream
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        s.Close()


    End Sub
    ''' <summary>
    ''' Handles ShowDataI, while hfix_showdata handles ShowData. Both write three columns to the
    ''' same task log file, and here the third column is a status rather than a comment.
    ''' </summary>
    Private Sub hfix_showdatai(ByVal Devname As String, ByVal Hotfix As String, ByVal Hotfixstatus As String, ByVal Tasknum As Integer) Handles hfix.ShowDataI
        Dim mydata() As String = {Devname, Hotfix, Hotfixstatus}

        Dim col As SearchParameters
        Dim X As Integer

        If GetTaskSearchParms(Tasknum, col) Then
            If SearchOk(col, mydata) = False Then Exit Sub
        End If


        Dim tnum As Integer = Tasknum
        Dim tstr As Object
        tstr = GetTaskLogFile(tnum)
        Dim fstr As FileStream
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        s.Close()


    End Sub

    ''' <summary>
    ''' Same as hfix_showdatai, except the third column is the hotfix comment.
    ''' </summary>
    Private Sub hfix_showdata(ByVal Devname As String, ByVal Hotfix As String, ByVal HotfixComment As String, ByVal Tasknum As Integer) Handles hfix.ShowData
        Dim mydata() As String = {Devname, Hotfix, HotfixComment}

        Dim col As SearchParameters
        Dim X As Integer

        If GetTaskSearchParms(Tasknum, col) Then
            If SearchOk(col, mydata) = False Then Exit Sub
        End If


        Dim tnum As Integer = Tasknum
        Dim tstr As Object
        tstr = GetTaskLogFile(tnum)
        Dim fstr As FileStream
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        s.Close()

    End Sub
    ''' <summary>
    ''' Writes five columns per service row: device, service name, status, startup and account.
    ''' </summary>
    Private Sub zserv_ShowData(ByVal Devname As String, ByVal Servname As String, ByVal Status As String, ByVal Startup As String, ByVal Account As String, ByVal Tasknum As Integer) Handles zserv.ShowData
        Dim mydata() As String = {Devname, Servname, Status, Startup, Account}

        Dim col As SearchParameters
        Dim X As Integer

        If GetTaskSearchParms(Tasknum, col) Then
            If SearchOk(col, mydata) = False Then Exit Sub
        End If


        Dim tnum As Integer = Tasknum
        Dim tstr As Object
        tstr = GetTaskLogFile(tnum)
        Dim fstr As FileStream
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        s.Close()

    End Sub

    ''' <summary>
    ''' Cpupcnt arrives as Object and, with Option Strict Off, is converted implicitly when it is
    ''' placed in the string array.
    ''' </summary>
    Private Sub procs_ProcessString(ByVal Devn As String, ByVal procname As String, ByVal pid As String, ByVal Cpupcnt As Object, ByVal CpuTime As String, ByVal MemUsg As String, ByVal pMemusg As String, ByVal baseprio As String, ByVal mytask As Integer) Handles Procs.ProcessString
        Dim mydata() As String = {Devn, procname, pid, Cpupcnt, CpuTime, MemUsg, pMemusg, baseprio}

        Dim col As SearchParameters
        Dim X As Integer

        If GetTaskSearchParms(mytask, col) Then
            If SearchOk(col, mydata) = False Then Exit Sub
        End If


        Dim tnum As Integer = mytask
        Dim tstr As Object
        tstr = GetTaskLogFile(tnum)
        Dim fstr As FileStream
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        s.Close()

    End Sub
    ''' <summary>
    ''' Follows the same sequence as ShutdownThread1: copy the devices, register the task, store the
    ''' filter, release the collection, write the refresh file, then run the worker per device with
    ''' termination checks.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub ProcessThread1()
        Dim myque As New Queue
        Dim DevName As String
        Dim taskname1 As String
        Dim taskname As String
        Dim mytasknumber As Integer
        Dim SearchStuff1 As GLobals.SearchParameters
        taskname1 = ""

        Dim proparray1(GlobalCollection.Count - 1) As String

        Dim X As Integer = 0
        For Each DevName In GlobalCollection
            myque.Enqueue(DevName.ToString)
            proparray1(X) = DevName 'move this in here so we can use it later in the refresh file thing
            X = X + 1

            'set task name here
            If Len(taskname1) < 50 Then taskname1 = taskname1 & DevName.ToString & " "
        Next
        taskname = "Processes(" & taskname1 & ".."
        mytasknumber = AddtoTaskListLocal(taskname, "Processes")


        GlobalCollection.Clear()

        'set task search stuff here
        SearchStuff1 = SearchStuff
        SetTaskSearchParms(mytasknumber, SearchStuff1)

        'free up global collection 
        GlobalInUse = False

        If GLobals.Debugging Then ZAddtolog("task " & mytasknumber & " started.")
        CreateRefreshFile(mytasknumber, "PROCESSES", proparray1, SearchStuff1)
        SetTaskStatus(mytasknumber, TaskStatuses.running)
        proparray1 = Nothing
        ' A new WProcess is assigned for each run, so ProcessString events from this instance
        ' reach procs_ProcessString.
        Procs = New WProcess
        Dim tstr As String
        For Each DevName In myque

            tstr = DevName

            AddTaskinfo(mytasknumber, "Starting for " & tstr)
            Procs.Startit(tstr, mytasknumber)
            AddTaskinfo(mytasknumber, "Finished " & tstr)
            If GetTaskStatus(mytasknumber) = TaskStatuses.terminating Then Exit For

        Next
        SetTaskStatus(mytasknumber, TaskStatuses.finished)


        If GLobals.Debugging Then ZAddtolog("task " & mytasknumber & " started.")

    End Sub

    ''' <summary>
    ''' Each ping reply becomes one filtered row of address, host name and response text.
    ''' </summary>
    Public Sub png_BPingResp(ByVal ip As String, ByVal Hname As String, ByVal REsp As String, ByVal MyTask As Integer) Handles PNG.BPingResp

        Dim mydata() As String = {ip, Hname, REsp}
        Dim col As SearchParameters
        Dim X As Integer


        If GetTaskSearchParms(MyTask, col) Then
            If SearchOk(col, mydata) = False Then Exit Sub
        End If


        Dim tnum As Integer = MyTask
        Dim tstr As Object
        tstr = GetTaskLogFile(tnum)
        Dim fstr As FileStream
        Try
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Append)
        Catch ex As Exception
            fstr = New System.IO.FileStream(tstr, IO.FileMode.Create)

        End Try
        Dim s As New StreamWriter(fstr)

        Dim OneString As String
        OneString = mydata(0)
        For X = 1 To mydata.Length - 1
            OneString = OneString & vbTab & mydata(X)
        Next

        s.WriteLine(OneString)

        s.Close()

    End Sub

    ''' <summary>
    ''' A ping window's Start: SearchStuff holds the ping, which runs as a task on its own thread.
    ''' </summary>
    Private Sub frmp_StartPing()
        ' No StartTimerIfNeeded call or UseAuthentication change happens here, unlike the _Ent
        ' starters.
        Dim tthread As New System.Threading.Thread(AddressOf PingUtilThread1)
        tthread.Start()
    End Sub

    ''' <summary>
    ''' The targets come from the SearchStuff parameters rather than GlobalCollection. The
    ''' collection is still cleared and released so later requests can use it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub PingUtilThread1()
        Dim myque As New Queue
        Dim DevName As String
        Dim DevName2 As String
        Dim ip2Count As Integer
        Dim taskname1 As String = GLobals.DetailedQueryString
        Dim taskname As String
        Dim mytasknumber As Integer
        Dim X As Integer = 0

        taskname1 = ""
        X = 0
        Dim SearchStuff1 As GLobals.SearchParameters
        ' Only this copy is used afterwards, so SearchStuff can change once GlobalInUse is
        ' released.
        SearchStuff1 = GLobals.SearchStuff

        ' OtherParameters(0) chooses the mode. With mode 1, entries 1 to 4 are the start address,
        ' end address, ttl and wait. With modes 2 to 4, entry 1 is a file path and entries 2 and 3
        ' are waits. Any other value leaves tasktitle unset and runs no ping loop.
        Dim myname As String = SearchStuff1.OtherParameters(0)
        'whats happening here
        'myname tells us what type of PIng thing it is

        Dim tasktitle As String

        If myname = "1" Then
            tasktitle = "Ping Range"
        ElseIf myname = "2" Then
            tasktitle = "Ping Devices"

        ElseIf myname = "3" Then
            tasktitle = "Ping View file"
        ElseIf myname = "4" Then
            tasktitle = "Resolve Addresses"
        End If


        'start task
        mytasknumber = AddtoTaskListLocal(tasktitle, "PING UTILITIES")



        GlobalCollection.Clear()

        'set task search stuff here
        SetTaskSearchParms(mytasknumber, SearchStuff1)

        'free up global collection 
        GlobalInUse = False

        If GLobals.Debugging Then ZAddtolog("task " & mytasknumber & " started.")
        ' Nothing is passed instead of a device array, because the targets live in the stored
        ' search parameters.
        CreateRefreshFile(mytasknumber, "PING UTILITIES", Nothing, SearchStuff1)
        SetTaskStatus(mytasknumber, TaskStatuses.running)
        ' Assigning a new DBICMP attaches png_BPingResp to this instance's BPingResp events.
        PNG = New DBICMP


        Dim tstr As String


        ' The first three octets come from the start address only; the end address supplies just
        ' its last octet. A start ending in .10 and an end ending in .20 pings eleven hosts. An
        ' end octet below the start octet runs no pings. Either address with fewer than four parts
        ' throws here.
        If myname = "1" Then 'range
            Dim startip() As String
            startip = SearchStuff1.OtherParameters(1).Split(".")
            Dim endip() As String
            endip = SearchStuff1.OtherParameters(2).Split(".")
            Dim ip2ttl As Integer
            Dim hwaitms As Integer
            ' Val reads the leading number in the text, so non-numeric text gives 0.
            ip2ttl = Val(SearchStuff1.OtherParameters(3))
            hwaitms = Val(SearchStuff1.OtherParameters(4))
            Dim firstpart As String = startip(0) & "." & startip(1) & "." & startip(2)
            Dim st1 As Integer
            Dim far As Integer

            st1 = Val(startip(3))
            far = Val(endip(3))

            For X = st1 To far
                tstr = firstpart & "." & X
                AddTaskinfo(mytasknumber, "Pinging " & tstr)
                PNG.BPing(tstr, ip2ttl, hwaitms, mytasknumber)
                If GetTaskStatus(mytasknumber) = TaskStatuses.terminating Then Exit For

            Next
        ElseIf myname = "2" Then   'devices
            'File
            Dim hwaitms As Integer
            Dim twaitms As Integer

            ' Entry 3 goes to twaitms and entry 2 to hwaitms, and BPing2 takes hwaitms before
            ' twaitms.
            twaitms = Val(SearchStuff1.OtherParameters(3))
            hwaitms = Val(SearchStuff1.OtherParameters(2))

            Dim Devarray() As String

            ' If the device file cannot be read, no pings run, but the task is still marked
            ' finished below.
            If GetDevsFromFile(SearchStuff1.OtherParameters(1), Devarray) Then
                For X = 0 To Devarray.Length - 1
                    AddTaskinfo(mytasknumber, "Pinging " & Devarray(X))
                    PNG.BPing2(Devarray(X), hwaitms, twaitms, mytasknumber)
                    If GetTaskStatus(mytasknumber) = TaskStatuses.terminating Then Exit For

                Next
            End If
        ElseIf myname = "3" Then
            'view file
            Dim twaitms As Integer
            Dim hwaitms As Integer
            twaitms = Val(SearchStuff1.OtherParameters(3))
            hwaitms = Val(SearchStuff1.OtherParameters(2))
            Dim Devarray() As String
            ' Targets are read with GetDevsFromViewFile instead of GetDevsFromFile. Otherwise this
            ' matches mode 2.
            If GetDevsFromViewFile(SearchStuff1.OtherParameters(1), Devarray) Then
                For X = 0 To Devarray.Length - 1
                    AddTaskinfo(mytasknumber, "Pinging " & Devarray(X))
                    PNG.BPing2(Devarray(X), hwaitms, twaitms, mytasknumber)
                    If GetTaskStatus(mytasknumber) = TaskStatuses.terminating Then Exit For
                Next
            End If


        ElseIf myname = "4" Then

            Dim twaitms As Integer
            Dim hwaitms As Integer
            twaitms = Val(SearchStuff1.OtherParameters(3))
            hwaitms = Val(SearchStuff1.OtherParameters(2))

            'file
            Dim Devarray() As String
            ' Uses BPing, as mode 1 does, rather than BPing2, passing entries 2 and 3 as its
            ' second and third arguments.
            If GetDevsFromFile(SearchStuff1.OtherParameters(1), Devarray) Then
                For X = 0 To Devarray.Length - 1
                    AddTaskinfo(mytasknumber, "Resolving " & Devarray(X))
                    PNG.BPing(Devarray(X), hwaitms, twaitms, mytasknumber)
                    If GetTaskStatus(mytasknumber) = TaskStatuses.terminating Then Exit For

                Next
            End If

        End If

        ' Every mode ends here, whether it stopped early, completed, or had no readable device
        ' file.
        SetTaskStatus(mytasknumber, TaskStatuses.finished)
        If GLobals.Debugging Then ZAddtolog("task " & mytasknumber & " started.")
    End Sub


End Class
