' Form handlers and task routines that gather user, computer, network and event-log details for a
' list of targets and write matching results to per-task log files. Each task routine copies the
' targets from GLobals.GlobalCollection, registers a task number with AddtoTaskListLocal, and
' stores its search parameters and a refresh file under that number. It then walks the targets,
' checking after each one whether the task has been set to terminating. Worker objects held in
' WithEvents fields raise events back into this form, where handlers filter each row through
' SearchOk and append it to the task's log.
Imports System.IO
Imports System.Management
Imports System.Security.Principal
Imports System.Net
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Worker fields are declared WithEvents, so assigning a new instance rewires its event
    ''' handlers to the new object. DCOMP.ShowCompData and Z1.SendNetinfoB are handled below, each
    ''' writing one tab-separated row per event.
    ''' </summary>
    Private WithEvents DUsers As ADUsers
    Private WithEvents Z1 As W32Netinfo
    ''' <summary>
    ''' Lock object that serializes NetworkinfoThread1's use of the shared Z1 field, so one run
    ''' cannot replace Z1 while another is still calling it.
    ''' </summary>
    Private ReadOnly NetinfoLock As New Object
    Private WithEvents evl As W32Eventlogs
    Private WithEvents ADU As ADUsers
    Private WithEvents DCOMP As CompSysInfo

    ''' <summary>
    ''' Chooses between domain and local user enumeration from the selected device's type. An empty
    ''' type cancels the click. The match is case-insensitive because of ToUpper, so "pdc" also
    ''' takes the domain branch. Each branch sets the same query name in three places:
    ''' DetailedQuery, the global selection and the task list.
    ''' </summary>
    Private Sub detailed_user_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles detailed_user_tools.Click
        Dim devtype As String
        devtype = GetDeviceType()
        If devtype.Length = 0 Then Exit Sub
        Select Case devtype.ToUpper
            Case "DC", "PDC", "PRIMARYDC", "BDC"
                GLobals.DetailedQuery = "DOMAIN USERS"
                GetGlobalSelectionsDev("DOMAIN USERS")
                ShowTaskList("DOMAIN USERS")
                DomainUsers_Ent()
            Case Else
                GLobals.DetailedQuery = "LOCAL USERS"
                GetGlobalSelectionsDev("LOCAL USERS")
                ShowTaskList("LOCAL USERS")
                LocalUsers_Ent()
        End Select
    End Sub


    ''' <summary>
    ''' Enumerates local accounts on every selected machine. The first loop copies GlobalCollection
    ''' into a queue (the work list) and an array (saved in the refresh file), then the collection
    ''' is cleared. Because of that, the collection must be filled before this runs. An empty
    ''' collection yields a zero-length array and a task that goes straight to finished.
    ''' </summary>
    Private Sub LocalUserInfoThread1()
        Dim l1 As New Queue
        Dim up As String = ""

        Dim i As Integer
        Dim j As Integer
        Dim sl As String
        Dim p As String
        Dim MyQuerySpecs(GLobals.GlobalCollection.Count - 1) As String
        i = 0

        For Each sl In GLobals.GlobalCollection
            p = sl
            l1.Enqueue(sl.ToString)
            MyQuerySpecs(i) = p
            ' The length check runs before each append, so the label can exceed 50 characters.
            ' With 48 characters already in the label, adding "SERVER01 " makes 57, and nothing
            ' more is added after that.
            If Len(up) < 50 Then up = up & sl.ToString & " "
            i = i + 1
        Next

        ' The returned task number j keys everything that follows: search parameters, refresh
        ' file, status, progress text and the log file that the event handlers append to.
        j = AddtoTaskListLocal("Local Users(" & up & "..", "Local Users")
        GLobals.GlobalCollection.Clear()
        Dim searchparms As GLobals.SearchParameters = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(j, searchparms)
        GLobals.CreateRefreshFile(j, "LOCAL USERS", MyQuerySpecs, searchparms)
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.running)
        MyQuerySpecs = Nothing


        ' GlobalInUse is cleared only after the shared collection has been copied and emptied.
        GLobals.GlobalInUse = False
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
        Dim ztermiate As Boolean = False
        Dim usl As String
        Dim SL2 As String

        For Each usl In l1
            SL2 = usl
            Dim lserv As String
            lserv = SL2.ToString
            GLobals.AddTaskinfo(j, "Starting for " & lserv)
            DUsers = New ADUsers
            ' Adds a UNC prefix when it is missing, so "PC1" becomes "\\PC1". A name already
            ' starting with "\\" is passed through unchanged.
            If Mid(lserv, 1, 2) <> "\\" Then lserv = "\\" & lserv
            DUsers.LocalEnumerateAccountsDetailedB(lserv, j)
            ' Cancellation is checked only between targets, so a terminate request takes effect
            ' once the current machine's enumeration returns.
            If GLobals.GetTaskStatus(j) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
    End Sub

    ''' <summary>
    ''' Receives one computer's details from CompSysInfo. It builds 10 fields, or 11 when the
    ''' password age is included. If the task has search parameters and SearchOk rejects the row,
    ''' nothing is written. Otherwise the fields are joined with tabs in the order given and
    ''' appended as one line to the task's log file.
    ''' </summary>
    Private Sub dcomp_ShowCompData(ByVal Devname As String, ByVal Location As String, ByVal Memory As String, ByVal Cpus As String, ByVal CPUCOUnt As String, ByVal OSVer As String, ByVal SPVer As String, ByVal Drivesinfo As String, ByVal Volsinfo As String, ByVal serialnum As String, ByVal pwdage As String, ByVal showpwdage As Boolean, ByVal mytasknumber As Integer) Handles DCOMP.ShowCompData
        Dim SearchCriteria As GLobals.SearchParameters

        Dim FullInfo() As String
        If Not showpwdage Then
            Dim x() As String = {Devname, Location, Memory, Cpus, CPUCOUnt, OSVer, SPVer, Drivesinfo, Volsinfo, serialnum}
            FullInfo = x
        Else
            Dim x() As String = {Devname, Location, Memory, Cpus, CPUCOUnt, OSVer, SPVer, Drivesinfo, Volsinfo, serialnum, pwdage}
            FullInfo = x
        End If
        Dim i As Integer
        Dim xx As String
        If GLobals.GetTaskSearchParms(mytasknumber, SearchCriteria) Then
            If Not SearchOk(SearchCriteria, FullInfo) Then
                Exit Sub
            End If
        End If

        Dim logname As Object = GLobals.GetTaskLogFile(mytasknumber)
        Dim lf As FileStream
        ' If opening for append throws, the handler tries to create the file instead. A failure
        ' there is not caught and propagates out of the handler.
        Try
            lf = New FileStream(logname, FileMode.Append)
        Catch exc As Exception
            lf = New FileStream(logname, FileMode.Create)
        End Try
        Dim sw As New StreamWriter(lf)
        ' Joining starts from field 0 and prefixes every later field with a tab, so a row never
        ' has a leading or trailing tab.
        xx = FullInfo(0)
        For i = 1 To FullInfo.Length - 1
            xx = xx & vbTab & FullInfo(i)
        Next
        sw.WriteLine(xx)
        sw.Close()
    End Sub
    ''' <summary>
    ''' Same task pattern as the other routines, recorded as "DOMAINCOMPUTERS". A target containing
    ''' "DC=" is treated as a directory path and handed to GetCompInfoByOu. Any other target is
    ''' queried as a single device. Results arrive through dcomp_ShowCompData.
    ''' </summary>
    Private Sub DomainComputerPWDAge()
        Dim l1 As New Queue
        Dim up As String = ""

        Dim i As Integer
        Dim j As Integer
        Dim sl As String
        Dim p As String
        Dim MyQuerySpecs(GLobals.GlobalCollection.Count - 1) As String
        i = 0

        For Each sl In GLobals.GlobalCollection
            p = sl
            l1.Enqueue(sl.ToString)
            MyQuerySpecs(i) = p
            If Len(up) < 50 Then up = up & sl & " "
            i = i + 1
        Next
        j = AddtoTaskListLocal("DomainComputers(" & up & "..", "DomainComputers")
        GLobals.GlobalCollection.Clear()
        Dim searchparms As GLobals.SearchParameters = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(j, searchparms)
        GLobals.CreateRefreshFile(j, "DOMAINCOMPUTERS", MyQuerySpecs, searchparms)
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.running)
        MyQuerySpecs = Nothing


        GLobals.GlobalInUse = False
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
        Dim ztermiate As Boolean = False
        Dim usl As String
        Dim SL2 As String

        For Each usl In l1
            SL2 = usl
            Dim lserv As String
            lserv = SL2.ToString
            GLobals.AddTaskinfo(j, "Starting for " & lserv)
            If InStr(lserv.ToUpper, "DC=") > 0 Then
                DCOMP = New CompSysInfo
                ' Derives the container by dropping the first CN component. For
                ' "CN=PC1,OU=Sales,DC=corp,DC=local", "CN=" is at 1 and the comma search from 4
                ' finds 7. Mid from 8 then gives "OU=SALES,DC=CORP,DC=LOCAL", upper-cased. If
                ' "CN=" is absent, lstart is 0 and the search starts at position 3.
                Dim lstart As Integer = InStr(lserv.ToUpper, "CN=")
                Dim lend As Integer = InStr(lstart + 3, lserv.ToUpper, ",")
                Dim ADSPath As String = Mid(lserv.ToUpper, lend + 1, lserv.Length)
                DCOMP.GetCompInfoByOu(lserv, ADSPath, j)
            Else
                DCOMP = New CompSysInfo
                DCOMP.GetCompInfoByDev(lserv, j)
            End If
            If GLobals.GetTaskStatus(j) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
    End Sub
    ''' <summary>
    ''' Like DomainComputerPWDAge, but it records the refresh file under GLobals.DetailedQuery
    ''' instead of a fixed name. It also calls LoadExclusions on each new CompSysInfo before
    ''' querying.
    ''' </summary>
    Private Sub DomainComputersInfoThread1()
        Dim l1 As New Queue
        Dim up As String = ""

        Dim i As Integer
        Dim j As Integer
        Dim sl As String
        Dim p As String
        Dim MyQuerySpecs(GLobals.GlobalCollection.Count - 1) As String
        i = 0

        For Each sl In GLobals.GlobalCollection
            p = sl
            l1.Enqueue(sl.ToString)
            MyQuerySpecs(i) = p
            If Len(up) < 50 Then up = up & sl & " "
            i = i + 1
        Next

        j = AddtoTaskListLocal("DOMAINCOMPUTERS(" & up & "..", "DOMAINCOMPUTERS")
        GLobals.GlobalCollection.Clear()
        Dim searchparms As GLobals.SearchParameters = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(j, searchparms)
        GLobals.CreateRefreshFile(j, GLobals.DetailedQuery, MyQuerySpecs, searchparms)
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.running)
        MyQuerySpecs = Nothing


        GLobals.GlobalInUse = False
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
        Dim ztermiate As Boolean = False
        Dim usl As String
        Dim SL2 As String

        For Each usl In l1
            SL2 = usl
            Dim lserv As String
            lserv = SL2.ToString
            GLobals.AddTaskinfo(j, "Starting for " & lserv)
            If InStr(lserv.ToUpper, "DC=") > 0 Then
                DCOMP = New CompSysInfo
                DCOMP.LoadExclusions()
                Dim lstart As Integer = InStr(lserv.ToUpper, "CN=")
                Dim lend As Integer = InStr(lstart + 3, lserv.ToUpper, ",")
                Dim ADSPath As String = Mid(lserv.ToUpper, lend + 1, lserv.Length)
                DCOMP.GetCompInfoByOu(lserv, ADSPath, j)
            Else
                DCOMP = New CompSysInfo
                DCOMP.LoadExclusions()
                DCOMP.GetCompInfoByDev(lserv, j)
            End If
            If GLobals.GetTaskStatus(j) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
    End Sub
    ''' <summary>
    ''' Domain user enumeration that creates a fresh ADUsers object for every target. AD domains go
    ''' to EnumUserAccounts and NT domains to EnumerateAccountsNT. Anything else goes to the
    ''' recursive detailed enumeration through the DUsers field rather than ADU.
    ''' </summary>
    Private Sub DomainUserInfoThread1O()
        Dim l1 As New Queue
        Dim up As String = ""

        Dim i As Integer
        Dim j As Integer
        Dim sl As String
        Dim p As String
        Dim MyQuerySpecs(GLobals.GlobalCollection.Count - 1) As String
        i = 0

        For Each sl In GLobals.GlobalCollection
            p = sl
            l1.Enqueue(sl.ToString)
            MyQuerySpecs(i) = p
            If Len(up) < 50 Then up = up & sl & " "
            i = i + 1
        Next

        j = AddtoTaskListLocal("DomainUsers(" & up & "..", "DomainUsers")
        GLobals.GlobalCollection.Clear()
        Dim searchparms As GLobals.SearchParameters = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(j, searchparms)
        GLobals.CreateRefreshFile(j, "DOMAINUSERS", MyQuerySpecs, searchparms)
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.running)
        MyQuerySpecs = Nothing


        GLobals.GlobalInUse = False
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
        Dim ztermiate As Boolean = False
        Dim usl As String
        Dim SL2 As String

        For Each usl In l1
            SL2 = usl
            Dim lserv As String
            lserv = SL2.ToString
            GLobals.AddTaskinfo(j, "Starting for " & lserv)
            If GLobals.IsAdDomain(lserv) Then
                ADU = New ADUsers
                ADU.EnumUserAccounts(lserv, j)
            ElseIf GLobals.IsanNTDomain(lserv) Then
                ADU = New ADUsers
                ADU.EnumerateAccountsNT(lserv, j)
            Else
                DUsers = New ADUsers
                DUsers.EnumerateAccountsDetailedRecurse(lserv, j)
            End If
            If GLobals.GetTaskStatus(j) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
    End Sub
    ''' <summary>
    ''' Same dispatch as DomainUserInfoThread1O, but a single ADUsers instance in ADU is created
    ''' before the loop and reused for every target and branch.
    ''' </summary>
    Private Sub DomainUserInfoThread1()
        Dim l1 As New Queue
        Dim up As String = ""

        Dim i As Integer
        Dim j As Integer
        Dim sl As String
        Dim p As String
        Dim MyQuerySpecs(GLobals.GlobalCollection.Count - 1) As String
        i = 0

        For Each sl In GLobals.GlobalCollection
            p = sl
            l1.Enqueue(sl.ToString)
            MyQuerySpecs(i) = p
            If Len(up) < 50 Then up = up & sl & " "
            i = i + 1
        Next
        j = AddtoTaskListLocal("DomainUsers(" & up & "..", "DomainUsers")
        GLobals.GlobalCollection.Clear()
        Dim searchparms As GLobals.SearchParameters = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(j, searchparms)
        GLobals.CreateRefreshFile(j, "DOMAINUSERS", MyQuerySpecs, searchparms)
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.running)
        MyQuerySpecs = Nothing


        GLobals.GlobalInUse = False
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
        Dim ztermiate As Boolean = False
        Dim usl As String
        Dim SL2 As String
        ADU = New ADUsers
        For Each usl In l1
            SL2 = usl
            Dim lserv As String
            lserv = SL2.ToString
            GLobals.AddTaskinfo(j, "Starting for " & lserv)
            If GLobals.IsAdDomain(lserv) Then
                ADU.EnumUserAccounts(lserv, j)
            ElseIf GLobals.IsanNTDomain(lserv) Then
                ADU.EnumerateAccountsNT(lserv, j)
            Else
                ADU.EnumerateAccountsDetailedRecurse(lserv, j)
            End If
            If GLobals.GetTaskStatus(j) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
    End Sub
    ''' <summary>
    ''' User enumeration recorded as "LOCAL USERS". Here the search parameters are stored and
    ''' GlobalInUse is released before the refresh file is created and the task is marked running.
    ''' </summary>
    Private Sub UserInfoThread1()
        Dim l1 As New Queue
        Dim up As String = ""

        Dim i As Integer
        Dim j As Integer
        Dim sl As String
        Dim p As String
        Dim MyQuerySpecs(GLobals.GlobalCollection.Count - 1) As String
        i = 0

        For Each sl In GLobals.GlobalCollection
            p = sl
            l1.Enqueue(sl.ToString)
            If Len(up) < 50 Then up = up & sl.ToString & " "
            MyQuerySpecs(i) = p
            i = i + 1
        Next
        j = AddtoTaskListLocal("LOCAL USERS" & up & "..", "LOCAL USERS")
        GLobals.GlobalCollection.Clear()
        Dim searchparms As GLobals.SearchParameters = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(j, searchparms)
        GLobals.GlobalInUse = False

        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
        GLobals.CreateRefreshFile(j, "LOCAL USERS", MyQuerySpecs, searchparms)
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.running)
        Dim ztermiate As Boolean = False
        Dim usl As String
        Dim SL2 As String
        For Each usl In l1
            SL2 = usl
            Dim lserv As String
            lserv = SL2.ToString
            GLobals.AddTaskinfo(j, "Starting for " & lserv)
            ' InStr returns a position, and any nonzero position converts to True. So a target
            ' containing "=", such as "OU=Sales,DC=corp", goes to EnumUserAccounts, while a plain
            ' machine name takes the detailed local path.
            If InStr(lserv, "=") Then
                ADU = New ADUsers
                ADU.EnumUserAccounts(lserv, j)
            Else
                DUsers = New ADUsers
                ADUsers.EnumerateAccountsDetailedB(lserv, j)
            End If
            If GLobals.GetTaskStatus(j) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
    End Sub
    ''' <summary>
    ''' Shows "&lt;taskname&gt; submitted" in the status bar's third panel (index 2).
    ''' </summary>
    Private Sub showSubmit(ByVal taskname As String)
        StatusBar1.Panels(2).Text = taskname & " submitted"


    End Sub
    ''' <summary>
    ''' Reads event logs from each target computer. OtherParameters(0) holds semicolon-separated log
    ''' names, (1) a message filter and (2) how far back to look in hours. Any exception in the
    ''' routine is caught at the end and reported in a message box.
    ''' </summary>
    Private Sub EventlogThread()
        Try
            Dim l1 As New Queue
            Dim up As String = ""

            Dim i As Integer
            Dim sl As String
            Dim p As String
            Dim MyQuerySpecs(GLobals.GlobalCollection.Count - 1) As String
            i = 0

            For Each sl In GLobals.GlobalCollection
                p = sl
                MyQuerySpecs(i) = p
                i = i + 1
                l1.Enqueue(sl.ToString)
                If Len(up) < 50 Then up = up & sl.ToString & " "
            Next
            Dim j As Integer = AddtoTaskListLocal("Eventlogs(" & up & "..", "Eventlog")
            GLobals.GlobalCollection.Clear()
            Dim searchparms As GLobals.SearchParameters = GLobals.SearchStuff
            GLobals.SetTaskSearchParms(j, searchparms)
            Call showSubmit("Eventlog")
            GLobals.GlobalInUse = False
            GLobals.CreateRefreshFile(j, "EVENTLOG", MyQuerySpecs, searchparms)
            GLobals.SetTaskStatus(j, GLobals.TaskStatuses.running)
            MyQuerySpecs = Nothing

            evl = New W32Eventlogs
            If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
            Dim ztermiate As Boolean = False
            Dim sl2 As String
            Dim lserv As String
            Dim howmany As Integer
            Dim Msg As String = searchparms.OtherParameters(1)
            Dim hourback As String
            ' If reading the third parameter throws, for example because the array has fewer
            ' entries, hourback falls back to -1.
            Try
                hourback = searchparms.OtherParameters(2)
            Catch exc As Exception
                hourback = -1
            End Try
            For Each sl2 In l1
                lserv = sl2
                GLobals.AddTaskinfo(j, "Starting")
                Dim computerName As String = lserv.ToString
                ' Splitting "Application;System" gives two logs, and ReadLogs is called once for
                ' each on every computer.
                Dim MyLogs() As String = searchparms.OtherParameters(0).Split(CChar(";"))
                Dim z As Integer
                For z = 0 To MyLogs.Length - 1
                    howmany = evl.ReadLogs(computerName, MyLogs(z), Msg, hourback, j)
                    ' A terminate request sets ztermiate and leaves the log loop. The outer check
                    ' then leaves the computer loop as well, so both loops stop after the current
                    ' log.
                    If GLobals.GetTaskStatus(j) = GLobals.TaskStatuses.terminating Then
                        ztermiate = True
                        Exit For
                    End If
                Next
                If ztermiate Then
                    Exit For
                End If
            Next
            GLobals.SetTaskStatus(j, GLobals.TaskStatuses.finished)
            If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
        Catch exc As Exception
            MsgBox("EventlogThread Failed: " & exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores "Connections" as the detailed query, gathers the current selections under that name,
    ''' then starts the connections task.
    ''' </summary>
    Private Sub connections_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles connections_tools.Click
        GLobals.DetailedQuery = "Connections"
        GetGlobalSelections("Connections")

        Connections_ENT()
    End Sub
    ''' <summary>
    ''' Receives one adapter's settings from W32Netinfo. The row holds 12 fields in parameter order
    ''' and is filtered by SearchOk only when the task has search parameters. Matching rows are
    ''' appended to the task's log exactly as dcomp_ShowCompData does.
    ''' </summary>
    Private Sub z1_SendNetinfob(ByVal dname As String, ByVal niccard As String, ByVal IPAddress As String, ByVal subnetmask As String, ByVal gateway As String, ByVal DomainName As String, ByVal dhcp As String, ByVal dhcpserver As String, ByVal hostname As String, ByVal domainsearchlist As String, ByVal dnsserves As String, ByVal Winsservers As String, ByVal tasknumber As Integer) Handles Z1.SendNetinfoB
        Dim SearchCriteria As GLobals.SearchParameters

        Dim FullInfo() As String = {dname, niccard, IPAddress, subnetmask, gateway, DomainName, _
        dhcp, dhcpserver, hostname, domainsearchlist, dnsserves, Winsservers}
        If GLobals.GetTaskSearchParms(tasknumber, SearchCriteria) Then
            If Not SearchOk(SearchCriteria, FullInfo) Then
                Exit Sub
            End If
        End If

        Dim i As Integer
        Dim xx As String

        Dim logname As Object = GLobals.GetTaskLogFile(tasknumber)
        Dim lf As FileStream

        Try
            lf = New FileStream(logname, FileMode.Append)

        Catch exc As Exception
            lf = New FileStream(logname, FileMode.Create)
        End Try
        Dim sw As New StreamWriter(lf)
        xx = FullInfo(0)
        For i = 1 To FullInfo.Length - 1
            xx = xx & vbTab & FullInfo(i)
        Next
        sw.WriteLine(xx)
        sw.Close()
    End Sub
    ''' <summary>
    ''' Collects network configuration for each selected machine, with results arriving through
    ''' z1_SendNetinfob. The whole target loop runs inside SyncLock NetinfoLock, so only one run at
    ''' a time creates and uses Z1.
    ''' </summary>
    Private Sub NetworkinfoThread1()

        Dim l1 As New Queue
        Dim up As String = ""

        Dim i As Integer
        Dim j As Integer
        Dim sl As String
        Dim MyQuerySpecs(GLobals.GlobalCollection.Count - 1) As String
        i = 0

        For Each sl In GLobals.GlobalCollection
            l1.Enqueue(sl.ToString)
            MyQuerySpecs(i) = sl
            i = i + 1
            If Len(up) < 50 Then up = up & sl.ToString & " "
        Next
        j = AddtoTaskListLocal("Network Information(" & up & "..", "NetworkInformation")
        GLobals.GlobalCollection.Clear()
        Dim searchparms As GLobals.SearchParameters = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(j, searchparms)

        GLobals.GlobalInUse = False
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
        GLobals.CreateRefreshFile(j, "NETWORKINFORMATION", MyQuerySpecs, searchparms)
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.running)
        MyQuerySpecs = Nothing

        Dim name As String
        Dim sl2 As String
        SyncLock NetinfoLock
        Z1 = New W32Netinfo
        For Each sl2 In l1
            name = sl2.ToString
            ' WMI is tried first. Getinfob runs only when GetinfoWMI returns False for that
            ' machine, so each machine is queried by at most one method.
            If Not Z1.GetinfoWMI(name, j) Then
                Z1.Getinfob(name, j)
            End If
            If GLobals.GetTaskStatus(j) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        End SyncLock
        ' Records the last machine processed after the loop, whether it ended normally or on
        ' termination.
        GLobals.AddTaskinfo(j, "Finished " & name)
        GLobals.SetTaskStatus(j, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & j & " started.")
    End Sub
    ''' <summary>
    ''' Formats a time as hh:mm:ss with two digits each. For 9:05:03, Hour gives "9", which is
    ''' padded to "09", so the result is "09:05:03". The date part is ignored.
    ''' </summary>
    Private Function DateStuff(ByVal d As Date) As String
        Dim h As String = Hour(d)
        Dim m As String = DateAndTime.Minute(d)
        Dim s As String = Second(d)
        If h.Length = 1 Then h = "0" & h
        If m.Length = 1 Then m = "0" & m
        If s.Length = 1 Then s = "0" & s
        Return h & ":" & m & ":" & s
    End Function
End Class
