' Runs network queries against a list of target machines as tracked tasks, and writes results that
' pass the task's search filter to per-task log files. Each worker copies the target names out of
' the shared GlobalCollection and registers a task with AddtoTaskListLocal. It then clears the
' collection, resets GlobalInUse, and stores the SearchStuff parameters and a refresh file for the
' task. Next it hands each target in turn to one of the W32 query objects; opf_ShowOpenFIles shows
' how an event row is filtered with SearchOk and appended, tab-separated, to the task's log file.
' A task stays running until its loop ends or its status becomes terminating, and that status is
' checked only after each target finishes.
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that handlers marked Handles on these fields follow whichever
    ''' instance is currently assigned. Each worker below assigns a new instance before its loop,
    ''' which moves the event wiring to that instance.
    ''' </summary>
    Private WithEvents lol As W32Lol
    Private WithEvents hfix As W32Hotfix
    Private WithEvents Remtime As W32RemoteTOD
    Private WithEvents atjobs As W32Schedulejobs
    Private WithEvents zserv As W32Services
    Private WithEvents InstApp As W32InstApps
    ''' <summary>
    ''' SearchforAppThread1 does not assign this field. It creates a local W32InstApps and joins it
    ''' to searchapp_ShowData with AddHandler.
    ''' </summary>
    Private WithEvents SearchApp As W32InstApps
    ''' <summary>
    ''' Events from the instance held here arrive in opf_ShowOpenFIles, which filters and logs each
    ''' open-file row.
    ''' </summary>
    Private WithEvents OPF As W32OpenFiles
    ''' <summary>
    ''' LocalGroupInfoThread1 and GroupInfoThread1 join their own W32Groups to its handler with
    ''' AddHandler instead, so overlapping tasks neither replace nor clear each other's instance.
    ''' </summary>
    Private WithEvents grinfo As W32Groups

    ''' <summary>
    ''' Loads device names from a tab-separated view file into DEVS, keeping only the trimmed first
    ''' column of each line; for example the line "SRV1&lt;tab&gt;Windows" yields "SRV1". Returns
    ''' False if opening or reading fails, and DEVS may then already hold the lines read so far.
    ''' </summary>
    Private Function GetDevsFromViewFile(ByVal FileName As String, ByRef DEVS() As String) As Boolean
        Try
            Dim sr As StreamReader
            Dim inst As Integer
            sr = New StreamReader(FileName)
            inst = 0
            Dim l As String = sr.ReadLine
            Dim cols() As String
            While Not (l Is Nothing)
                cols = l.Split(vbTab)
                ' DEVS grows one slot per line, so it ends with exactly as many entries as the
                ' file has lines, even if the caller passed a longer array. An empty file leaves
                ' DEVS as passed in.
                ReDim Preserve DEVS(inst)
                If cols.Length > 0 Then
                    DEVS(inst) = Trim(cols(0))
                Else
                    DEVS(inst) = Trim(l)
                End If

                inst += 1
                l = sr.ReadLine
            End While
            sr.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same as GetDevsFromViewFile, but keeps the whole trimmed line: blank lines become empty
    ''' entries and tab-separated columns are not split.
    ''' </summary>
    Private Function GetDevsFromFile(ByVal FileName As String, ByRef DEVS() As String) As Boolean
        Try
            Dim sr As StreamReader
            Dim inst As Integer
            sr = New StreamReader(FileName)
            inst = 0
            Dim l As String = sr.ReadLine
            While Not (l Is Nothing)
                ReDim Preserve DEVS(inst)
                DEVS(inst) = Trim(l)
                inst += 1
                l = sr.ReadLine
            End While
            sr.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over this method, as it does for every worker in
    ''' this file. This worker searches each target for an application matching the first extra
    ''' search parameter, and matches go through searchapp_ShowData. Its whole body is inside a Try,
    ''' so an exception is logged and the task is still marked finished.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub SearchforAppThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim i As String
        Dim targ1 As String
        Dim tnum As Integer
        Dim other As String
        Dim cpar As GLobals.SearchParameters
        Dim item As String
        Dim x As Integer
        Dim l() As String
        Dim sa As W32InstApps = Nothing
        Try
            ' The targets are copied three ways: into mq for the loop, into l for the refresh
            ' file, and into w for the task label. A count of zero gives a zero-length l and an
            ' empty loop, so the task goes straight from running to finished.
            ReDim l(GlobalCollection.Count - 1)
            x = 0
            For Each i In GlobalCollection
                mq.Enqueue(i.ToString)
                l(x) = i
                x += 1
                ' w grows while it is shorter than 50 characters, so the last name added can carry
                ' it past 50. For example, if w is at 45 characters and the next name has 20, w
                ' ends at 66 (45 + 20 + one space) and stops growing.
                If Len(w) < 50 Then
                    w = w & i.ToString & " "
                End If
            Next
            tnum = AddtoTaskListLocal("Program Search(" & w & "..", "Program Search")
            ' The collection is cleared only after its targets are in mq and l, and GlobalInUse is
            ' reset only after SearchStuff has been copied into cpar. Both shared values are
            ' therefore released only once this task no longer reads them.
            GlobalCollection.Clear()
            cpar = SearchStuff
            ' Only the first entry of OtherParameters is used; it is passed with every target as
            ' the text to search for.
            other = cpar.OtherParameters(0)
            SetTaskSearchParms(tnum, cpar)
            GlobalInUse = False
            If Debugging Then ZAddtolog("task " & tnum & " started.")
            ' The refresh file records a task-kind tag, the target list and the parameters. Each
            ' worker passes its own tag.
            CreateRefreshFile(tnum, "APPLICATIONSEARCH", l, cpar)
            SetTaskStatus(tnum, TaskStatuses.running)
            l = Nothing
            sa = New W32InstApps
            ' Joining the handler to a local instance keeps this task's wiring separate from the
            ' SearchApp and InstApp fields.
            AddHandler sa.ShowData, AddressOf searchapp_ShowData
            For Each item In mq
                targ1 = item
                AddTaskinfo(tnum, "Starting for " & targ1)
                sa.SearchForApp(targ1, other, tnum)
                AddTaskinfo(tnum, "Finished " & targ1)
                ' Termination is checked only after a target completes, so a terminating task
                ' still finishes the target in progress before leaving the loop.
                If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ZAddtolog("Error running application search query. " & ex.Message)
        End Try
        ' Reached whether or not the Try above caught an exception, so the task always ends as
        ' finished.
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")

    End Sub
    ''' <summary>
    ''' Same flow as SearchforAppThread1: each target is searched for hotfixes matching the first
    ''' extra search parameter, through the shared hfix field. Exceptions are logged and the task is
    ''' still marked finished.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub SearchforHotFixThread1()
        Dim mq As New Queue
        Dim w As String
        Dim i As String
        Dim targ1 As String
        Dim tnum As Integer
        Dim other As String
        Dim cpar As GLobals.SearchParameters
        Dim item As String
        Dim x As Integer
        Dim l() As String
        Try
            w = ""
            ReDim l(GlobalCollection.Count - 1)
            x = 0
            For Each i In GlobalCollection
                mq.Enqueue(i.ToString)
                l(x) = i
                x += 1
                If Len(w) < 50 Then
                    w = w & i.ToString & " "
                End If
            Next
            tnum = AddtoTaskListLocal("SearchforHotfix(" & w & "..", "SearchforHotfix")
            GlobalCollection.Clear()
            cpar = SearchStuff
            SetTaskSearchParms(tnum, cpar)
            GlobalInUse = False
            If (Debugging) Then ZAddtolog("task " & tnum & " started.")
            ' Taken from the local copy cpar, so later changes to SearchStuff do not affect this
            ' task.
            other = cpar.OtherParameters(0)
            CreateRefreshFile(tnum, "SEARCHFORHOTFIX", l, cpar)
            SetTaskStatus(tnum, TaskStatuses.running)
            l = Nothing
            hfix = New W32Hotfix
            For Each item In mq
                targ1 = item
                AddTaskinfo(tnum, "Starting for " & targ1)
                hfix.SearchforHotfixes(targ1, other, tnum)
                AddTaskinfo(tnum, "Finished " & targ1)
                If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ZAddtolog("Error processing hotfix query" & ex.Message)
        End Try
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")
    End Sub
    ''' <summary>
    ''' Lists the hotfixes on each target. There is no Try here, so an exception from
    ''' DisplayHotfixes leaves the method before the task is marked finished.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub DispHotFixThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim i As String
        Dim targ1 As String
        Dim tnum, x As Integer
        Dim cpar As GLobals.SearchParameters
        ' l is sized from the count before the loop fills it, so GlobalCollection must not change
        ' in between. An empty collection gives a zero-length array.
        Dim l(GlobalCollection.Count - 1) As String
        Dim item As String
        x = 0
        For Each i In GlobalCollection
            mq.Enqueue(i.ToString)
            l(x) = i
            x += 1
            If Len(w) < 50 Then
                w = w & i.ToString & " "
            End If
        Next
        tnum = AddtoTaskListLocal("DisplayHotfix(" & w & "..", "DisplayHotfix")
        GlobalCollection.Clear()
        cpar = SearchStuff
        SetTaskSearchParms(tnum, cpar)
        GlobalInUse = False
        If (Debugging) Then ZAddtolog("task " & tnum & " started.")
        CreateRefreshFile(tnum, "DISPLAYHOTFIX", l, cpar)
        SetTaskStatus(tnum, TaskStatuses.running)
        l = Nothing
        ' Shares the hfix field with SearchforHotFixThread1, and a fresh instance is assigned on
        ' each run.
        hfix = New W32Hotfix

        For Each item In mq
            targ1 = item
            AddTaskinfo(tnum, "Starting for " & targ1)
            hfix.DisplayHotfixes(targ1, tnum)
            AddTaskinfo(tnum, "Finished " & targ1)
            If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")

    End Sub
    ''' <summary>
    ''' Queries the time of day on each target, passing True unchanged to RemoteTimeOfDay for every
    ''' target.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub RemoteTimeThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim i As String
        Dim targ1 As String
        Dim tnum, x As Integer
        Dim cpar As GLobals.SearchParameters
        Dim l(GlobalCollection.Count - 1) As String
        Dim item As String
        x = 0
        For Each i In GlobalCollection
            mq.Enqueue(i.ToString)
            l(x) = i
            x += 1
            If Len(w) < 50 Then
                w = w & i.ToString & " "
            End If
        Next
        tnum = AddtoTaskListLocal("RemoteTime(" & w & "..", "RemoteTime")
        GlobalCollection.Clear()
        cpar = SearchStuff
        SetTaskSearchParms(tnum, cpar)
        GlobalInUse = False
        If (Debugging) Then ZAddtolog("task " & tnum & " started.")
        CreateRefreshFile(tnum, "REMOTETIME", l, cpar)
        SetTaskStatus(tnum, TaskStatuses.running)
        l = Nothing
        Remtime = New W32RemoteTOD

        For Each item In mq
            targ1 = item
            AddTaskinfo(tnum, "Starting for " & targ1)
            Remtime.RemoteTimeOfDay(targ1, True, tnum)
            AddTaskinfo(tnum, "Finished " & targ1)
            If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")

    End Sub
    ''' <summary>
    ''' Enumerates scheduled jobs on each target through a fresh instance in the atjobs field.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub atjobsThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim j As String
        Dim targ1 As String
        Dim tnum, x As Integer
        Dim cpar As GLobals.SearchParameters
        Dim l(GlobalCollection.Count - 1) As String
        Dim item As String
        x = 0
        For Each j In GlobalCollection
            mq.Enqueue(j.ToString)
            l(x) = j
            x += 1
            If Len(w) < 50 Then
                w = w & j.ToString & " "
            End If
        Next
        tnum = AddtoTaskListLocal("Scheduled Jobs(" & w & "..", "ScheduledJobs")
        GlobalCollection.Clear()
        cpar = SearchStuff
        SetTaskSearchParms(tnum, cpar)
        GlobalInUse = False
        If (Debugging) Then ZAddtolog("task " & tnum & " started.")
        CreateRefreshFile(tnum, "SCHEDULEDJOBS", l, cpar)
        SetTaskStatus(tnum, TaskStatuses.running)
        l = Nothing
        atjobs = New W32Schedulejobs
        For Each item In mq
            targ1 = item
            AddTaskinfo(tnum, "Starting for " & targ1)
            atjobs.EnumATJobs(targ1, tnum)
            AddTaskinfo(tnum, "Finished " & targ1)
            If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")

    End Sub
    ''' <summary>
    ''' Lists services on each target, always passing "TYPENOTSPECIFIED" as the type argument to
    ''' GetServices.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub ServicesThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim j As String
        Dim targ1 As String
        Dim tnum, x As Integer
        Dim cpar As GLobals.SearchParameters
        Dim l(GlobalCollection.Count - 1) As String
        Dim item As String
        x = 0
        For Each j In GlobalCollection
            mq.Enqueue(j.ToString)
            l(x) = j
            x += 1
            If Len(w) < 50 Then
                w = w & j.ToString & " "
            End If
        Next
        tnum = AddtoTaskListLocal("Services(" & w & "..", "Services")
        GlobalCollection.Clear()
        cpar = SearchStuff
        SetTaskSearchParms(tnum, cpar)
        GlobalInUse = False
        If (Debugging) Then ZAddtolog("task " & tnum & " started.")
        CreateRefreshFile(tnum, "SERVICES", l, cpar)
        SetTaskStatus(tnum, TaskStatuses.running)
        l = Nothing
        zserv = New W32Services
        For Each item In mq
            targ1 = item
            AddTaskinfo(tnum, "Starting for " & targ1)
            zserv.GetServices(targ1, "TYPENOTSPECIFIED", tnum)
            AddTaskinfo(tnum, "Finished " & targ1)
            If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")

    End Sub
    ''' <summary>
    ''' Lists installed applications on each target through the InstApp field, separate from the
    ''' local instance that SearchforAppThread1 creates.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub iNSTAppThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim j As String
        Dim targ1 As String
        Dim tnum, x As Integer
        Dim cpar As GLobals.SearchParameters
        Dim l(GlobalCollection.Count - 1) As String
        Dim item As String
        x = 0
        For Each j In GlobalCollection
            mq.Enqueue(j.ToString)
            l(x) = j
            x += 1
            If Len(w) < 50 Then
                w = w & j.ToString & " "
            End If
        Next
        tnum = AddtoTaskListLocal("Installed Applications(" & w & "..", "InstalledApps")
        GlobalCollection.Clear()
        cpar = SearchStuff
        SetTaskSearchParms(tnum, cpar)
        GlobalInUse = False
        If (Debugging) Then ZAddtolog("task " & tnum & " started.")
        CreateRefreshFile(tnum, "INSTALLEDAPPS", l, cpar)
        SetTaskStatus(tnum, TaskStatuses.running)
        l = Nothing
        InstApp = New W32InstApps
        For Each item In mq
            targ1 = item
            AddTaskinfo(tnum, "Starting for " & targ1)
            InstApp.ShowInstalledApps(targ1, tnum)
            AddTaskinfo(tnum, "Finished " & targ1)
            If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")

    End Sub
    ''' <summary>
    ''' Reads local groups with one W32Groups instance that is reused for every target and joined to
    ''' Grinfo_groupinfo with AddHandler.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub LocalGroupInfoThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim j As String
        Dim targ1 As String
        Dim tnum, x As Integer
        Dim cpar As GLobals.SearchParameters
        Dim l(GlobalCollection.Count - 1) As String
        Dim item As String
        x = 0
        For Each j In GlobalCollection
            mq.Enqueue(j.ToString)
            l(x) = j
            x += 1
            If Len(w) < 50 Then
                w = w & j.ToString & " "
            End If
        Next
        tnum = AddtoTaskListLocal("Local Groups(" & w & "..", "LocalGroups")
        GlobalCollection.Clear()
        cpar = SearchStuff
        SetTaskSearchParms(tnum, cpar)
        GlobalInUse = False
        If (Debugging) Then ZAddtolog("task " & tnum & " started.")
        CreateRefreshFile(tnum, "LOCALGROUPS", l, cpar)
        SetTaskStatus(tnum, TaskStatuses.running)
        l = Nothing
        Dim lgr As New W32Groups
        AddHandler lgr.Groupinfo, AddressOf Grinfo_groupinfo
        For Each item In mq
            targ1 = item
            ' Names are normalised to a leading \\. A target given as "\\PC1" is cut to "PC1" from
            ' its third character, and "\\PC1" is then passed below, just as for a target given as
            ' plain "PC1".
            If InStr(targ1.ToUpper, "\\") = 1 Then
                targ1 = Mid(targ1, 3, targ1.Length)
            End If
            AddTaskinfo(tnum, "Starting for " & targ1)
            lgr.GetGroups("\\" & targ1, tnum)
            AddTaskinfo(tnum, "Finished " & targ1)
            If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")

    End Sub
    ''' <summary>
    ''' Builds each open-file row raised by OPF from device, FileID, Filename and UserID. The row is
    ''' dropped if the task has stored parameters and SearchOk rejects it; otherwise it is appended
    ''' as one tab-separated line, such as "SRV1&lt;tab&gt;12&lt;tab&gt;C:\data.txt&lt;tab&gt;U1". A
    ''' task with no stored parameters has every row written.
    ''' </summary>
    Private Sub opf_ShowOpenFIles(ByVal device As String, ByVal FileID As String, ByVal Filename As String, ByVal UserID As String, ByVal Tasknum As Integer) Handles OPF.ShowOpenFIles
        Dim cpar As GLobals.SearchParameters
        Dim mess(3) As String
        mess(0) = device
        mess(1) = FileID
        mess(2) = Filename
        mess(3) = UserID
        ' The field order in mess is both the order SearchOk receives and the column order in the
        ' log line.
        If GetTaskSearchParms(Tasknum, cpar) Then
            If Not SearchOk(cpar, mess) Then
                Exit Sub
            End If
        End If
        Dim i As Integer
        Dim tnumobj As Object
        Dim sw As StreamWriter
        Dim fs As FileStream
        Dim s As String
        Dim tnum As Integer
        tnum = Tasknum
        ' The log file path comes back as an Object and is converted to String when the FileStream
        ' is opened.
        tnumobj = GetTaskLogFile(tnum)
        Try
            ' FileMode.Append opens the file at its end, or creates it if it is absent. The Create
            ' attempt runs only if that open throws.
            fs = New FileStream(CType(tnumobj, String), FileMode.Append)
        Catch ex As Exception
            fs = New FileStream(CType(tnumobj, String), FileMode.Create)
        End Try
        sw = New StreamWriter(fs)
        s = mess(0)
        For i = 1 To mess.Length - 1
            s = s & vbTab & mess(i)
        Next
        sw.WriteLine(s)
        ' Closing the writer flushes the line and closes fs. The file is reopened for every row.
        sw.Close()
    End Sub
    ''' <summary>
    ''' Lists the users logged on locally at each target. Its progress lines read "Running for"
    ''' rather than "Starting for".
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub LolThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim j As String
        Dim targ1 As String
        Dim tnum, x As Integer
        Dim cpar As GLobals.SearchParameters
        Dim l(GlobalCollection.Count - 1) As String
        Dim item As String
        x = 0
        For Each j In GlobalCollection
            mq.Enqueue(j.ToString)
            l(x) = j
            x += 1
            If Len(w) < 50 Then
                w = w & j.ToString & " "
            End If
        Next
        tnum = AddtoTaskListLocal("Logged On Locally(" & w & "..", "LoggedOnLocally")
        GlobalCollection.Clear()
        cpar = SearchStuff
        SetTaskSearchParms(tnum, cpar)
        GlobalInUse = False
        If (Debugging) Then ZAddtolog("task " & tnum & " started.")
        CreateRefreshFile(tnum, "LOGGEDONLOCALLY", l, cpar)
        SetTaskStatus(tnum, TaskStatuses.running)
        l = Nothing
        lol = New W32Lol

        For Each item In mq
            targ1 = item
            AddTaskinfo(tnum, "Running for " & targ1)
            lol.GetUL(targ1, tnum)
            AddTaskinfo(tnum, "Finished " & targ1)
            If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")

    End Sub
    ''' <summary>
    ''' Lists open files on each target through the OPF field, whose rows are filtered and logged by
    ''' opf_ShowOpenFIles. The two empty strings are passed to GetOpenFiles unchanged for every
    ''' target.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub OpenfileThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim j As String
        Dim targ1 As String
        Dim tnum, x As Integer
        Dim cpar As GLobals.SearchParameters
        Dim l(GlobalCollection.Count - 1) As String
        Dim item As String
        x = 0
        For Each j In GlobalCollection
            mq.Enqueue(j.ToString)
            l(x) = j
            x += 1
            If Len(w) < 50 Then
                w = w & j.ToString & " "
            End If
        Next
        tnum = AddtoTaskListLocal("Open Files(" & w & "..", "OpenFiles")
        GlobalCollection.Clear()
        cpar = SearchStuff
        SetTaskSearchParms(tnum, cpar)
        GlobalInUse = False
        If (Debugging) Then ZAddtolog("task " & tnum & " started.")
        CreateRefreshFile(tnum, "OPENFILES", l, cpar)
        SetTaskStatus(tnum, TaskStatuses.running)
        l = Nothing
        OPF = New W32OpenFiles

        For Each item In mq
            targ1 = item
            AddTaskinfo(tnum, "Running for " & targ1)
            OPF.GetOpenFiles(targ1, "", "", tnum)
            AddTaskinfo(tnum, "Finished " & targ1)
            If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tnum, TaskStatuses.finished)
        If (Debugging) Then ZAddtolog("task " & tnum & " finished.")

    End Sub
    ''' <summary>
    ''' Reads group information for each target with a new W32Groups each time, joined to
    ''' Grinfo_groupinfo with AddHandler. Unlike LocalGroupInfoThread1, it passes the target name
    ''' unchanged, without adding a \\ prefix.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub GroupInfoThread1()
        Dim mq As New Queue
        Dim w As String = ""
        Dim j As String
        Dim targ1 As String
        Dim tnum, x As Integer
        Dim cpar As GLobals.SearchParameters
        Dim l(GlobalCollection.Count - 1) As String
        Dim item As String
        x = 0
        For Each j In GlobalCollection
            mq.Enqueue(j.ToString)
            l(x) = j
            x += 1
            If Len(w) < 50 Then
                w = w & j.ToString & " "
            End If
        Next
        tnum = AddtoTaskListLocal("Group Information(" & w & "..", "GroupInformation")
        GlobalCollection.Clear()
        ' showSubmit runs after the shared collection is cleared and before GlobalInUse is reset.
        ' No other worker here calls it.
        showSubmit("Group Information")
        cpar = SearchStuff
        SetTaskSearchParms(tnum, cpar)
        GlobalInUse = False
        If Debugging Then ZAddtolog("task " & tnum & " started.")
        CreateRefreshFile(tnum, "GROUPINFORMATION", l, cpar)
        SetTaskStatus(tnum, TaskStatuses.running)
        l = Nothing
        For Each item In mq
            Dim gr As New W32Groups
            AddHandler gr.Groupinfo, AddressOf Grinfo_groupinfo
            targ1 = item
            AddTaskinfo(tnum, "Starting for " & targ1)
            gr.GetGroups(targ1, tnum)
            AddTaskinfo(tnum, "Finished " & targ1)
            If GetTaskStatus(tnum) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        SetTaskStatus(tnum, TaskStatuses.finished)
        If Debugging Then ZAddtolog("task " & tnum & " finished.")
    End Sub

    Private Sub DoLoGroups()
    End Sub

End Class
