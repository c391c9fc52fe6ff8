' Tests of LANBRowser's Form1 jobs as the program joins them: a menu item's Click reaching its
' handler, and a worker's event reaching the Form1 sink that writes the task's report file, which
' Timer1_Tick hands to ShowBReport. A worker's event is raised as its RaiseEvent would raise it,
' through the delegate behind the event, so only what the Handles clauses join is reached.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports LANBRowser

<Collection("LANBrowser settings")>
Public Class JoinsTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Private ReadOnly Opened As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
    Private ReadOnly Made As New List(Of Form1)

    ''' <summary>
    ''' Disposes the main windows and the LANBRowser windows a test left open: their timers would
    ''' otherwise tick from another test's message loop, on that test's thread.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If frm.GetType().Assembly Is GetType(Form1).Assembly AndAlso Not Opened.Contains(frm) Then frm.Dispose()
        Next
        For Each f As Form1 In Made
            f.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' DefDir with the folders the jobs write to (tasks, tmp, Favorites), the settings key the
    ''' task numbers are kept in, and the logs.
    ''' </summary>
    Private Function NewForm() As Form1
        Dim dir As String = Path.Combine(Path.GetTempPath(), "joinstests")
        Directory.CreateDirectory(Path.Combine(dir, "tasks"))
        Directory.CreateDirectory(Path.Combine(dir, "tmp"))
        GLobals.DefDir = dir & "\"
        GLobals.Refreshdir = GLobals.DefDir & "tmp"
        If GLobals.Systemlog Is Nothing Then GLobals.Systemlog = Path.Combine(dir, "lb.log")
        If GLobals.Changelog Is Nothing Then GLobals.Changelog = Path.Combine(dir, "lbchanges.log")
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath).Close()
        Made.Add(New Form1)
        Return Made(Made.Count - 1)
    End Function

    ''' <summary>Puts a worker into a WithEvents field of Form1, which joins its Handles subs.</summary>
    Private Shared Sub Assign(ByVal f As Form1, ByVal field As String, ByVal worker As Object)
        GetType(Form1).GetProperty(field, Flags).SetValue(f, worker, Nothing)
    End Sub

    ''' <summary>Raises a worker's event as its RaiseEvent does.</summary>
    Private Shared Sub Raise(ByVal worker As Object, ByVal eventName As String, ByVal args() As Object)
        Dim d As [Delegate] = CType(worker.GetType().GetField(eventName & "Event", Flags).GetValue(worker), [Delegate])
        Assert.True(d IsNot Nothing, eventName & " has no handler")
        d.DynamicInvoke(args)
    End Sub

    Private Shared Function CallForm(ByVal f As Form1, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return GetType(Form1).GetMethod(name, Flags).Invoke(f, args)
    End Function

    Private Shared Function Rows(ByVal task As Integer) As String()
        Dim file As String = GLobals.GetTaskLogFile(task)
        If Not IO.File.Exists(file) Then Return New String() {}
        Return IO.File.ReadAllLines(file)
    End Function

    ''' <summary>
    ''' Ticks Form1's timer (as its Timer1 does) until a report window (ReportFormB, or ReportFormC
    ''' for a comparison) is open for a task of the given type that was not open before.
    ''' </summary>
    Private Shared Function ReportOf(ByVal f As Form1, ByVal taskType As String, ByVal seconds As Integer) As Form
        Dim seen As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim until As Date = Now.AddSeconds(seconds)
        Do
            CallForm(f, "Timer1_Tick", f, EventArgs.Empty)
            Application.DoEvents()
            For Each frm As Form In Application.OpenForms
                If (TypeOf frm Is ReportFormB OrElse TypeOf frm Is ReportFormC) AndAlso Not seen.Contains(frm) _
                    AndAlso CStr(frm.GetType().GetField("ReportType", Flags).GetValue(frm)) = taskType Then Return frm
            Next
            Threading.Thread.Sleep(50)
        Loop While Now < until
        Return Nothing
    End Function

    Private Shared Function TaskOf(ByVal report As Form) As Integer
        Return CInt(report.GetType().GetField("MyReportID", Flags).GetValue(report))
    End Function

    ''' <summary>
    ''' One row a Windows-only job: the Form1 field its thread puts the worker in, the worker, the
    ''' event and the values it carries (-1 stands for the task number), and the fields the report
    ''' row must hold in order.
    ''' </summary>
    Public Shared Iterator Function WindowsSinks() As IEnumerable(Of Object())
        Dim n As Integer = -1
        Yield New Object() {"dsk", New DiskInfo, "DiskData", New Object() {"PC1", "C:", "SYS", "Fixed", "NTFS", "100", "40", "40", "60", n}, "PC1 C: SYS Fixed NTFS 100 40 40 60"}
        Yield New Object() {"Z1", New W32Netinfo, "SendNetinfoB", New Object() {"PC1", "NIC0", "10.1.1.5", "255.0.0.0", "10.1.1.1", "corp", "Yes", "10.1.1.2", "pc1", "corp", "10.1.1.3", "10.1.1.4", n}, "PC1 NIC0 10.1.1.5 255.0.0.0 10.1.1.1 corp Yes 10.1.1.2 pc1 corp 10.1.1.3 10.1.1.4"}
        Yield New Object() {"DCOMP", New CompSysInfo, "ShowCompData", New Object() {"PC1", "Hall", "512", "x86", "2", "5.1", "SP2", "C:", "SYS", "S1", "30", False, n}, "PC1 Hall 512 x86 2 5.1 SP2 C: SYS S1"}
        Yield New Object() {"zserv", New W32Services, "ShowData", New Object() {"PC1", "Spooler", "Running", "Auto", "LocalSystem", n}, "PC1 Spooler Running Auto LocalSystem"}
        Yield New Object() {"zsysup", New W32Sysup, "ShowData", New Object() {"PC1", "3 days", n}, "PC1 3 days"}
        Yield New Object() {"Sdown", New zShutdown, "ShowData", New Object() {"PC1", "Restarting", n}, "PC1 Restarting"}
        Yield New Object() {"grinfo", New W32Groups, "Groupinfo", New Object() {"Admins", "WinNT://PC1/Admins", "Local admins", "bob", "Local", n}, "Admins WinNT://PC1/Admins Local admins bob Local"}
        Yield New Object() {"InstApp", New W32InstApps, "ShowData", New Object() {"PC1", "Editor 2", n}, "PC1 Editor 2"}
        Yield New Object() {"SearchApp", New W32InstApps, "ShowData", New Object() {"PC1", "Viewer 3", n}, "PC1 Viewer 3"}
        Yield New Object() {"hfix", New W32Hotfix, "ShowData", New Object() {"PC1", "KB100", "Security", n}, "PC1 KB100 Security"}
        Yield New Object() {"hfix", New W32Hotfix, "ShowDataI", New Object() {"PC1", "KB200", "Installed", n}, "PC1 KB200 Installed"}
        Yield New Object() {"CPUUtil", New W32CpuUtil, "ShowCpuUtil", New Object() {"PC1", n, "12%"}, "PC1 12%"}
        Yield New Object() {"IIS1", New W32IISInfo, "SHowData", New Object() {"PC1", "Web", "W3SVC", "C:\www", "Started", ":80:", n}, "PC1 Web :80: W3SVC C:\www Started"}
        Yield New Object() {"lol", New W32Lol, "ShowDataB", New Object() {"PC1", "bob", "CORP", n}, "PC1 bob CORP"}
        Yield New Object() {"WMIQ", New WMIQueryClass, "ShowData1", New Object() {"PC1", 2, n, "Win32" & vbTab & "5.1", False}, "PC1 Win32 5.1"}
        Yield New Object() {"ADQ", New ADQueryClass, "ShowData1", New Object() {"CN=PC1", 1, n, "PC1.corp", False}, "CN=PC1 PC1.corp"}
        Yield New Object() {"PNG", New DBICMP, "BPingResp", New Object() {"10.1.1.5", "pc1", "12 ms", n}, "10.1.1.5 pc1 12 ms"}
        Yield New Object() {"DUsers", New ADUsers, "UserDetailWinNTbL", New Object() {"bob", "PC1", "Bob's", "Bob B", "No", "No", "today", "H:", "s.cmd", "P", "0", "WinNT://PC1/bob", "Users", n}, "bob PC1 Bob's Bob B No No today H: s.cmd P 0 WinNT://PC1/bob Users"}
        Yield New Object() {"ADU", New ADUsers, "UserInfoz", New Object() {"bob", "CORP", "Bob's", "Bob B", "No", n}, "bob CORP Bob's Bob B No"}
        Yield New Object() {"ADU", New ADUsers, "UserDetailWinNTb", Values(45), Expected(45)}
        Yield New Object() {"DUsers", New ADUsers, "UserDetailWinNTbS", Values(37), Expected(37)}
        Yield New Object() {"ADU", New ADUsers, "UserDetailWinNTbSD", Values(37), Expected(37)}
        Yield New Object() {"Comply", New W32Compliance("", 0), "MsgStatus", New Object() {"PC1" & vbTab & "ERROR" & vbTab & "PC1 is unreachable.", n}, "PC1 ERROR PC1 is unreachable."}
        Yield New Object() {"Procs", New WProcess, "ProcessString", New Object() {"PC1", "svc.exe", "400", "3", "0:01", "2048", "1%", "8", n}, "PC1 svc.exe 400 3 0:01 2048 1% 8"}
        Yield New Object() {"Remtime", New W32RemoteTOD, "SHowData", New Object() {"PC1", "10:00", "11:00", n}, "PC1 10:00 11:00"}
        Yield New Object() {"atjobs", New W32Schedulejobs, "SHowData", New Object() {"PC1", "backup.cmd", "1", "M", "0", 3, "02:00", n}, "PC1 backup.cmd 1 M 0 3 02:00"}
        Yield New Object() {"atjobs_S", New W32Schedulejobs, "ShowDatab", New Object() {"PC1" & vbTab & "Job 4 added", n}, "PC1 Job 4 added"}
        Yield New Object() {"OPF", New W32OpenFiles, "ShowOpenFIles", New Object() {"PC1", "77", "D:\a.doc", "bob", n}, "PC1 77 D:\a.doc bob"}
        Yield New Object() {"WTS_UserInfo", New WTS, "showdata", New Object() {"TS1", "PC1", "2", "Active", "bob", "CORP", "c", "d", n}, "TS1 PC1 2 Active bob CORP c d"}
        Yield New Object() {"evl", New W32Eventlogs, "SendEventLog", New Object() {"PC1", "System", "Error", "1/2/2026", "10:00", "Disk", "(0)", "7", "PC1", "", "bad block", n}, "PC1 System Error 1/2/2026 10:00 Disk None 7 PC1 N/A bad block"}
        Yield New Object() {"ADU2", New ADUsers2, "UserPropsData", New Object() {"bob", "CORP", "bob" & vbTab & "CORP" & vbTab & "Bob B", n, False}, "bob CORP Bob B"}
    End Function

    ''' <summary>Values v0..v(count-1) and the task number, for the long user detail events.</summary>
    Private Shared Function Values(ByVal count As Integer) As Object()
        Dim v(count) As Object
        For i As Integer = 0 To count - 1
            v(i) = "v" & i
        Next
        v(count) = -1
        Return v
    End Function

    Private Shared Function Expected(ByVal count As Integer) As String
        Dim v(count - 1) As String
        For i As Integer = 0 To count - 1
            v(i) = "v" & i
        Next
        Return String.Join(" ", v)
    End Function

    <Theory>
    <MemberData(NameOf(WindowsSinks))>
    Public Sub WindowsOnlyJob_SinkWritesTheReportRowFromItsWorkersEvent(ByVal field As String, ByVal worker As Object, ByVal eventName As String, ByVal args() As Object, ByVal expected As String)
        Dim f As Form1 = NewForm()
        Dim task As Integer = GLobals.AddtoTaskList(field & " " & eventName, "JOINS", "NORMAL")
        For i As Integer = 0 To args.Length - 1
            If TypeOf args(i) Is Integer AndAlso CInt(args(i)) = -1 Then args(i) = task
        Next
        Assign(f, field, worker)
        Try
            Raise(worker, eventName, args)
        Finally
            ' A shared event (ADUsers' UserDetailWinNTbS) stays joined to every form holding a worker.
            Assign(f, field, Nothing)
        End Try
        ' The event log sink leaves a blank line after each record.
        Dim r() As String = Rows(task).Where(Function(l) l <> "").ToArray()
        Assert.Single(r)
        Assert.Equal(expected, r(0).Replace(vbTab, " ").Trim())
    End Sub

    <Fact>
    Public Sub TaskList_ShowsTheSubmittedTasks()
        Dim f As Form1 = NewForm()
        Dim task As Integer = GLobals.AddtoTaskList("Joins task list", "JOINS", "NORMAL")
        f.tasklist_view.PerformClick()
        Dim tl As frmTaskList = CType(GetType(Form1).GetField("tasklist", Flags).GetValue(f), frmTaskList)
        Assert.True(tl.Visible)
        Assert.Contains(tl.ListView1.Items.Cast(Of ListViewItem)(), Function(i) i.Text = "Joins task list")
        tl.Dispose()
    End Sub

    <Fact>
    Public Sub SystemAndChangeLogs_ShowTheirFilesNewestFirst()
        Dim f As Form1 = NewForm()
        IO.File.WriteAllLines(GLobals.Systemlog, {"sys one", "sys two"})
        IO.File.WriteAllLines(GLobals.Changelog, {"change one", "change two"})
        f.log_view.PerformClick()
        f.MenuItem16.PerformClick()
        Dim sys As frLog = Application.OpenForms.OfType(Of frLog)().First(Function(x) Not TypeOf x Is frmchLog)
        Dim chg As frmchLog = Application.OpenForms.OfType(Of frmchLog)().First()
        Dim sysLines As List(Of String) = sys.ListBox1.Items.Cast(Of String)().ToList()
        Dim chgLines As List(Of String) = chg.ListBox1.Items.Cast(Of String)().ToList()
        Assert.InRange(sysLines.IndexOf("sys two"), 0, sysLines.IndexOf("sys one") - 1)
        Assert.InRange(chgLines.IndexOf("change two"), 0, chgLines.IndexOf("change one") - 1)
        sys.Close()
        chg.Close()
    End Sub

    <Fact>
    Public Sub MyTools_RunsTheToolForTheSelectedDevice()
        Dim f As Form1 = NewForm()
        Dim bin As String = Path.Combine(Path.GetTempPath(), "joinstests", "bin")
        Directory.CreateDirectory(bin)
        Dim outFile As String = Path.Combine(bin, "out.txt")
        IO.File.Delete(outFile)
        IO.File.WriteAllText(Path.Combine(bin, "joinstool"), "#!/bin/sh" & vbLf & "echo ""$@"" > " & outFile & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "joinstool")).WaitForExit()
        If Not Environment.GetEnvironmentVariable("PATH").Contains(bin) Then
            Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
        End If
        IO.File.WriteAllText(GLobals.DefDir & "MyTools.ini", "NAME=Echo it" & vbTab & "CMD=joinstool $device $IPADDRESS" & vbTab & "SCOPE=ALL" & vbCrLf)
        f.ListView1.Items.Add(New ListViewItem(New String() {"pc1", "Workstation", "CORP", "5.1", "10.1.1.5"})).Selected = True
        f.GetToolsList()
        Dim tool As MenuItem = f.MyTools_Main.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = "Echo it")
        tool.PerformClick()
        Dim until As Date = Now.AddSeconds(10)
        Do While Not IO.File.Exists(outFile) AndAlso Now < until
            Threading.Thread.Sleep(50)
        Loop
        Threading.Thread.Sleep(200)
        Assert.Equal("pc1 10.1.1.5", IO.File.ReadAllText(outFile).Trim())
    End Sub

    ''' <summary>
    ''' A registry search saved as a favourite and run from the favourites window: the task restarts
    ''' through Form1's timer, W32SearchReg reports each key to searchreg_ShowRegData and the report
    ''' opens. Mono has no remote registry (OpenRemoteBaseKey), so the row is the worker's ERROR row.
    ''' </summary>
    <Fact>
    Public Sub Favourite_RunsTheRegistrySearchAndOpensItsReport()
        Dim f As Form1 = NewForm()
        Dim sp As GLobals.SearchParameters
        Dim parms() As String = {"10111", "HKEY_LOCAL_MACHINE\Software", "Melrenor"}
        Dim favs As New LBFavs
        Dim favFile As String = GLobals.DefDir & "Favorites\joinsreg"
        If IO.File.Exists(favFile) Then IO.File.Delete(favFile)
        Assert.True(favs.SaveFavorites("Search Registry", New String() {"localhost"}, sp, "joinsreg", parms, GLobals.DefDir & "Favorites"))
        f.MenuItem6.PerformClick()
        Dim fv As frmFavorits = Application.OpenForms.OfType(Of frmFavorits)().First()
        Dim node As TreeNode = fv.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) CStr(n.Tag).EndsWith("joinsreg"))
        fv.TreeView1.SelectedNode = node
        fv.run_favs.PerformClick()
        Dim report As Form = ReportOf(f, "Search Registry", 30)
        Assert.NotNull(report)
        Dim r() As String = Rows(TaskOf(report))
        Assert.NotEmpty(r)
        Assert.All(r, Sub(row) Assert.StartsWith("localhost" & vbTab & "ERROR:", row))
        Assert.Equal(r.Length, CType(report, ReportFormB).ListView1.Items.Count)
        report.Close()
        fv.Close()
    End Sub

    ''' <summary>
    ''' File contents on a local folder, two levels deep: FileQuery3 leaves the devices and parameters
    ''' in the globals, and the job's thread reports each matching line with its file's name. A device
    ''' "tmp" makes the job's \\dev\path the local /tmp/path.
    ''' </summary>
    <Fact>
    Public Sub FileContents_ReportsTheMatchingLinesOfALocalFolder()
        Dim f As Form1 = NewForm()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "joinstests", "fc")
        Directory.CreateDirectory(Path.Combine(dir, "sub", "deeper"))
        IO.File.WriteAllLines(Path.Combine(dir, "sub", "deeper", "d.txt"), {"needle too deep"})
        IO.File.WriteAllLines(Path.Combine(dir, "a.txt"), {"nothing here", "the Needle line"})
        IO.File.WriteAllLines(Path.Combine(dir, "sub", "b.txt"), {"needle again"})
        IO.File.WriteAllLines(Path.Combine(dir, "c.log"), {"needle in a log"})
        GLobals.GlobalCollection.Clear()
        GLobals.GlobalCollection.Enqueue("tmp")
        Dim sp As GLobals.SearchParameters
        sp.OtherParameters = New String() {"joinstests\fc" & vbTab & "*.txt" & vbTab & "False" & vbTab & "True" & vbTab & "2", "needle", "0" & vbTab & "0"}
        GLobals.SearchStuff = sp
        CallForm(f, "FileContThread1")
        Dim report As Form = ReportOf(f, "FileContent", 10)
        Assert.NotNull(report)
        Dim r() As String = Rows(TaskOf(report)).Select(Function(x) x.Replace("\", "/")).OrderBy(Function(x) x).ToArray()
        Assert.Equal(2, r.Length)
        Assert.Matches("^tmp\t.*fc/a\.txt\ta\.txt\tthe Needle line$", r(0))
        Assert.Matches("^tmp\t.*fc/sub/b\.txt\tb\.txt\tneedle again$", r(1))
        report.Close()
    End Sub

    ''' <summary>
    ''' File properties of a local folder (device "tmp" as above), recursing one level: the file of
    ''' the mask in the subfolder is reported by name, the one a level further down is not.
    ''' </summary>
    <Fact>
    Public Sub FileProps_ReportsTheMaskDownToItsDepth()
        Dim f As Form1 = NewForm()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "joinstests", "fp")
        Directory.CreateDirectory(Path.Combine(dir, "sub", "deeper"))
        IO.File.WriteAllText(Path.Combine(dir, "sub", "x.dll"), "12345")
        IO.File.WriteAllText(Path.Combine(dir, "sub", "y.txt"), "no")
        IO.File.WriteAllText(Path.Combine(dir, "sub", "deeper", "deep.dll"), "1")
        GLobals.GlobalCollection.Clear()
        GLobals.GlobalCollection.Enqueue("tmp")
        Dim sp As GLobals.SearchParameters
        sp.OtherParameters = New String() {"joinstests\fp" & vbTab & "*.dll" & vbTab & "False" & vbTab & "True" & vbTab & "1"}
        GLobals.SearchStuff = sp
        CallForm(f, "FilePropThread1")
        Dim report As Form = ReportOf(f, "FileProperties", 10)
        Assert.NotNull(report)
        Assert.Equal({"x.dll 5"}, Rows(TaskOf(report)).Select(Function(r) r.Split(vbTab)(2) & " " & r.Split(vbTab)(12)))
        report.Close()
    End Sub

    ''' <summary>
    ''' Processes of this machine: this process is a row of the report, with its base priority and
    ''' its handle under the columns of those names.
    ''' </summary>
    <Fact>
    Public Sub Processes_ReportsBasePriorityAndHandleUnderTheirColumns()
        Dim f As Form1 = NewForm()
        GLobals.GlobalCollection.Clear()
        GLobals.GlobalCollection.Enqueue(Environment.MachineName)
        GLobals.SearchStuff = New GLobals.SearchParameters
        CallForm(f, "ProcessThread1")
        Dim report As ReportFormB = CType(ReportOf(f, "Processes", 20), ReportFormB)
        Dim cols As List(Of String) = report.ListView1.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text).ToList()
        Dim self As Process = Process.GetCurrentProcess()
        Dim row As ListViewItem = report.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(2).Text = self.Id.ToString)
        Assert.Equal(self.BasePriority.ToString, row.SubItems(cols.IndexOf("Base Priority")).Text)
        Assert.True(CLng(row.SubItems(cols.IndexOf("Handle")).Text) > 0)
        report.Close()
    End Sub

    ''' <summary>
    ''' File comparison of two local folders (devices "tmp" as above) from its menu: after an OK
    ''' refused for a recursive count of 0, the OK with count 1 reports the file missing on the
    ''' compared device once, and the comparison opens in ReportFormC.
    ''' </summary>
    <Fact>
    Public Sub FileCompare_ReportsAFileMissingOnTheComparedDeviceOnceAfterARefusedOk()
        Dim f As Form1 = NewForm()
        Dim root As String = Path.Combine(Path.GetTempPath(), "joinstests")
        For Each d As String In {"src", "dst"}
            If Directory.Exists(Path.Combine(root, d)) Then Directory.Delete(Path.Combine(root, d), True)
            Directory.CreateDirectory(Path.Combine(root, d))
            IO.File.WriteAllText(Path.Combine(root, d, "same.txt"), "x")
        Next
        IO.File.WriteAllText(Path.Combine(root, "src", "only.txt"), "y")
        GLobals.GlobalCollection.Clear()
        Dim refused As List(Of String) = Nothing
        Answer(Of frmFileCompare)(Sub(fc As frmFileCompare)
                                      fc.tbsource.Text = "tmp"
                                      fc.tbsourcedir.Text = "joinstests\src\*.*"
                                      fc.ListView1.Items.Clear()
                                      fc.ListView1.Items.Add(New ListViewItem(New String() {"tmp", "joinstests\dst\*.*"}))
                                      fc.ifd.Checked = False
                                      fc.ifs.Checked = False
                                      fc.rbreconly.Checked = True
                                      fc.tbRecurseCount.Text = "0"
                                      refused = LicTests.Messages(Sub() fc.Button8.PerformClick())
                                      fc.tbRecurseCount.Text = "1"
                                      fc.Button8.PerformClick()
                                  End Sub)
        f.filecomp_fileserv.PerformClick()
        Assert.Equal({"The recursive count must be at least 1"}, refused)
        Dim report As Form = ReportOf(f, "FileCompare", 10)
        Assert.IsType(Of ReportFormC)(report)
        Dim r() As String = Rows(TaskOf(report))
        Assert.Single(r)
        Assert.Contains("only.txt", r(0))
        Assert.Contains("REMOTE FILE NOT FOUND", r(0))
        report.Close()
    End Sub

    ''' <summary>
    ''' A copy job as frmNewCopy's Start hands it over (its StartCopy event with the saved job file,
    ''' lines of source, device, remote name, replace, create dir, execute): the files are copied,
    ''' an existing one kept unless Replace, and the task's FILECOPY report opens with no message.
    ''' </summary>
    <Fact>
    Public Sub CopyJob_CopiesTheFilesAndOpensItsReport()
        Dim f As Form1 = NewForm()
        Dim d As String = Path.Combine(Path.GetTempPath(), "joinstests", "copy")
        If Directory.Exists(d) Then Directory.Delete(d, True)
        Directory.CreateDirectory(Path.Combine(d, "to"))
        IO.File.WriteAllText(Path.Combine(d, "a.txt"), "new a")
        IO.File.WriteAllText(Path.Combine(d, "b.txt"), "new b")
        IO.File.WriteAllText(Path.Combine(d, "to", "b.txt"), "old b")
        Dim job As String = Path.Combine(d, "job.txt")
        Dim dev As String = Environment.MachineName
        IO.File.WriteAllLines(job, {
            "FILE=" & d & "/a.txt" & vbTab & dev & vbTab & d & "/to/a.txt" & vbTab & "Yes" & vbTab & "-" & vbTab & vbTab,
            "FILE=" & d & "/b.txt" & vbTab & dev & vbTab & d & "/to/b.txt" & vbTab & "-" & vbTab & "-" & vbTab & vbTab})
        Dim copy As New frmNewCopy
        Assign(f, "Fcopy", copy)
        Raise(copy, "StartCopy", New Object() {job})
        Dim report As Form = Nothing
        Assert.Empty(LicTests.Messages(Sub() report = ReportOf(f, "FILECOPY", 10)))
        Assert.NotNull(report)
        Assert.Equal("new a", IO.File.ReadAllText(Path.Combine(d, "to", "a.txt")))
        Assert.Equal("old b", IO.File.ReadAllText(Path.Combine(d, "to", "b.txt")))
        Assert.Contains(Rows(TaskOf(report)), Function(m) m.Contains("not replaced"))
        report.Close()
    End Sub

    ''' <summary>
    ''' Tools > Ping over a range of addresses: the ping task's report lists each address with the
    ''' answer (here an ERROR row, as Mono has no icmp.dll).
    ''' </summary>
    <Fact>
    Public Sub Ping_ReportsEachAddressOfTheRange()
        Dim f As Form1 = NewForm()
        f.ping_tools.PerformClick()
        Dim png As frmPing = Application.OpenForms.OfType(Of frmPing)().First()
        png.TextBox1.Text = "127.0.0.1"
        png.TextBox2.Text = "127.0.0.2"
        png.Button2.PerformClick()
        Dim report As Form = ReportOf(f, "PING UTILITIES", 10)
        Assert.NotNull(report)
        Dim r() As String = Rows(TaskOf(report))
        Assert.Equal({"127.0.0.1", "127.0.0.2"}, r.Select(Function(x) x.Split(vbTab)(0)))
        Assert.All(r, Sub(x) Assert.StartsWith("ERROR", x.Split(vbTab)(2)))
        report.Close()
    End Sub

    ''' <summary>Acts once on the first visible form of type T, from the idle of the modal loop that shows it.</summary>
    Private Shared Sub Answer(Of T As Form)(ByVal act As Action(Of T))
        Dim onIdle As EventHandler = Nothing
        onIdle = Sub(sender As Object, e As EventArgs)
                     Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                     If frm Is Nothing Then Exit Sub
                     RemoveHandler Application.Idle, onIdle
                     act(frm)
                 End Sub
        AddHandler Application.Idle, onIdle
    End Sub

    <Fact>
    Public Sub Settings_SavesANewSystemLog()
        Dim f As Form1 = NewForm()
        Dim oldLog As String = GLobals.Systemlog
        Dim newLog As String = Path.Combine(Path.GetTempPath(), "joinstests", "settings.log")
        IO.File.Delete(newLog)
        Answer(Of FrmSettings)(Sub(s As FrmSettings)
                                   s.tbsyslog.Text = newLog
                                   s.bnOk.PerformClick()
                               End Sub)
        Try
            f.settings_file.PerformClick()
            Assert.Equal(newLog, GLobals.Systemlog)
            Assert.True(IO.File.Exists(newLog))
            ' Under the name the next start reads it back by (LANBmain.GetLogValues).
            Assert.Equal(newLog, Microsoft.Win32.Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath).GetValue("Systemlog"))
        Finally
            GLobals.Systemlog = oldLog
            GLobals.SaveRegistrySettings()
        End Try
    End Sub

    <Fact>
    Public Sub SpawnDeviceList_GivesEachDeviceTheTimeoutDevWatchSaved()
        Dim f As Form1 = NewForm()
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\MelreNor\Devwatch\Settings", "DefaultTout", "45")
        For Each old As String In Directory.GetFiles(GLobals.DefDir, "~tmp*.tmp")
            File.Delete(old)
        Next
        f.ListView1.Items.Add("PC1")
        Try
            f.MenuItem10.PerformClick()
        Catch ex As System.ComponentModel.Win32Exception
            ' No DevWatchApp.exe in DefDir here; the list file is written before the start.
        End Try
        Assert.StartsWith("PC1" & vbTab & "PING" & vbTab & "Y" & vbTab & "30" & vbTab & "45" & vbTab, File.ReadAllText(Directory.GetFiles(GLobals.DefDir, "~tmp*.tmp").Single()))
    End Sub

    <Fact>
    Public Sub EventLogQuery_OpensAgainWithTheLogAndTypeItRanWith()
        LANBmain.MainForm = NewForm()
        GLobals.DetailedQuery = "Eventlog"
        Dim q As New frmDetailedQuery3
        q.Show()
        q.ddbevlog.SetItemChecked(2, True)
        q.cbwarning.Checked = True
        q.ListView2.Items.Add("PC1")
        q.bnOk.PerformClick()
        GLobals.GlobalCollection.Clear()
        q = New frmDetailedQuery3
        Assert.True(q.ddbevlog.GetItemChecked(2))
        Assert.True(q.cbwarning.Checked)
    End Sub

    ''' <summary>A user properties row passes a filter on its user name column (column 0).</summary>
    <Fact>
    Public Sub UserProps_FilterOnTheUserNameKeepsTheMatchingRow()
        Dim f As Form1 = NewForm()
        Dim task As Integer = GLobals.AddtoTaskList("ADU2 filter", "JOINS", "NORMAL")
        Dim sp As GLobals.SearchParameters
        sp.Options = {New GLobals.AndOrOptions With {.Field1 = "0", .op1 = "EQUALS", .field2 = "bob"}}
        GLobals.SetTaskSearchParms(task, sp)
        Dim worker As New ADUsers2
        Assign(f, "ADU2", worker)
        Try
            Raise(worker, "UserPropsData", New Object() {"bob", "CORP", "bob" & vbTab & "CORP" & vbTab & "Bob B", task, False})
        Finally
            Assign(f, "ADU2", Nothing)
        End Try
        Assert.Equal({"bob" & vbTab & "CORP" & vbTab & "Bob B"}, Rows(task))
    End Sub

    ''' <summary>
    ''' File compare parameters with too few fields: after the error message the shared targets are
    ''' cleared and released, so the next job does not wait for them forever.
    ''' </summary>
    <Fact>
    Public Sub FileCompare_TooFewParametersReleaseTheSharedTargets()
        Dim f As Form1 = NewForm()
        GLobals.GlobalInUse = True
        GLobals.GlobalCollection.Clear()
        GLobals.GlobalCollection.Enqueue("PC1")
        Dim sp As GLobals.SearchParameters
        sp.OtherParameters = New String() {"PC1" & vbTab & "C$\data"}
        GLobals.SearchStuff = sp
        Try
            Assert.Equal({"Error parsing File comparison parameters"}, LicTests.Messages(Sub() CallForm(f, "FileCompThread1")))
            Assert.False(GLobals.GlobalInUse)
            Assert.Equal(0, GLobals.GlobalCollection.Count)
        Finally
            GLobals.GlobalInUse = False
            GLobals.GlobalCollection.Clear()
        End Try
    End Sub

    ''' <summary>New share with no device selected does nothing instead of failing.</summary>
    <Fact>
    Public Sub NewShare_WithNothingSelectedDoesNothing()
        Dim f As Form1 = NewForm()
        f.ListView1.Items.Add("PC1")
        CallForm(f, "mnNewshare_Click", f, EventArgs.Empty)
        Assert.Empty(Application.OpenForms.OfType(Of frmNewShare)())
    End Sub

    <Fact>
    Public Sub CreateUsers_AddWithNoDirectoryNodeSelected_AddsNothing()
        LANBmain.MainForm = NewForm()
        Dim cu As New FrmCreateUsers
        cu.Show()
        cu.ComboBox1.SelectedIndex = 1
        Assert.True(cu.tv.Visible)
        cu.Button4.PerformClick()
        Assert.Equal(0, cu.ListView1.Items.Count)
    End Sub

    ''' <summary>
    ''' File contents of a local folder from its menu (device "tmp" as above): an OK refused for a
    ''' recursive count of 0 frees the shared queue, and the OK with count 1 reports the line once.
    ''' </summary>
    <Fact>
    Public Sub FileContents_ReportsTheLineOnceAfterARefusedOk()
        Dim f As Form1 = NewForm()
        LANBmain.MainForm = f
        Dim dir As String = Path.Combine(Path.GetTempPath(), "joinstests", "fc3")
        Directory.CreateDirectory(dir)
        IO.File.WriteAllLines(Path.Combine(dir, "a.txt"), {"the needle line"})
        GLobals.GlobalCollection.Clear()
        Dim refused As List(Of String) = Nothing
        Dim inUse As Boolean = True
        Answer(Of FileQuery3)(Sub(q As FileQuery3)
                                  q.ListView2.Items.Clear()
                                  q.ListView2.Items.Add(New ListViewItem(New String() {"tmp", "Workstation"}))
                                  q.tbQueryString.Text = "joinstests\fc3\*.txt"
                                  q.slf.Items.Clear()
                                  q.slf.Items.Add("needle")
                                  q.rbreconly.Checked = True
                                  q.tbreccount.Text = "0"
                                  refused = LicTests.Messages(Sub() q.bnOk.PerformClick())
                                  inUse = GLobals.GlobalInUse
                                  q.tbreccount.Text = "1"
                                  If inUse Then q.DialogResult = DialogResult.Cancel Else q.bnOk.PerformClick()
                              End Sub)
        f.filecont_fileserv.PerformClick()
        Assert.Equal({"The recursive count must be at least 1"}, refused)
        Assert.False(inUse)
        Dim report As Form = ReportOf(f, "FileContent", 10)
        Assert.NotNull(report)
        Dim r() As String = Rows(TaskOf(report))
        Assert.Single(r)
        Assert.Contains("the needle line", r(0))
        report.Close()
    End Sub

    ''' <summary>
    ''' File security of a local folder for a device given as "\\tmp" (a name with its leading
    ''' backslashes): the subfolder is reported under its path from the share, and its file is found.
    ''' </summary>
    <Fact>
    Public Sub FileSecurity_WalksTheSubfoldersOfADeviceGivenWithBackslashes()
        Dim f As Form1 = NewForm()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "joinstests", "np")
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
        IO.File.WriteAllText(Path.Combine(dir, "sub", "x.txt"), "x")
        GLobals.GlobalCollection.Clear()
        GLobals.GlobalCollection.Enqueue("\\tmp")
        Dim sp As GLobals.SearchParameters
        sp.OtherParameters = New String() {"joinstests\np" & vbTab & "*.txt" & vbTab & "True" & vbTab & "False" & vbTab & "0" & vbTab & "True"}
        GLobals.SearchStuff = sp
        CallForm(f, "NTFSPermsThread1")
        Dim report As Form = ReportOf(f, "FileSecurity", 10)
        Assert.NotNull(report)
        Dim r() As String = Rows(TaskOf(report)).Select(Function(x) x.Replace("\", "/")).ToArray()
        Assert.Contains(r, Function(x) x.StartsWith("//tmp" & vbTab & "joinstests/np/sub" & vbTab & "FOLDER"))
        Assert.Contains(r, Function(x) x.Contains("np/sub/x.txt"))
        report.Close()
    End Sub

    ''' <summary>
    ''' File comparison from its menu of joinstests\src with joinstests\dst on device "tmp", all folders
    ''' recursed and the sizes compared or not: the messages shown while its report opens (report).
    ''' </summary>
    Private Shared Function CompareFolders(ByVal f As Form1, ByVal src As String, ByVal dst As String, ByVal sizes As Boolean, ByRef report As Form) As List(Of String)
        GLobals.GlobalCollection.Clear()
        Answer(Of frmFileCompare)(Sub(fc As frmFileCompare)
                                      fc.tbsource.Text = "tmp"
                                      fc.tbsourcedir.Text = "joinstests\" & src & "\*.*"
                                      fc.ListView1.Items.Clear()
                                      fc.ListView1.Items.Add(New ListViewItem(New String() {"tmp", "joinstests\" & dst & "\*.*"}))
                                      fc.ifd.Checked = False
                                      fc.ifs.Checked = sizes
                                      fc.rbrecall.Checked = True
                                      fc.Button8.PerformClick()
                                  End Sub)
        f.filecomp_fileserv.PerformClick()
        Dim opened As Form = Nothing
        Dim shown As List(Of String) = LicTests.Messages(Sub() opened = ReportOf(f, "FileCompare", 10))
        report = opened
        Return shown
    End Function

    ''' <summary>
    ''' File comparison of two local folders with the size compared: a file of 2048 bytes against
    ''' one of 2 bytes is a size difference, though both sizes read 2 in their K and byte forms.
    ''' </summary>
    <Fact>
    Public Sub FileCompare_ReportsASizeDifferenceAcrossUnits()
        Dim f As Form1 = NewForm()
        Dim root As String = Path.Combine(Path.GetTempPath(), "joinstests")
        For Each d As String In {"szsrc", "szdst"}
            If Directory.Exists(Path.Combine(root, d)) Then Directory.Delete(Path.Combine(root, d), True)
            Directory.CreateDirectory(Path.Combine(root, d))
        Next
        IO.File.WriteAllText(Path.Combine(root, "szsrc", "a.txt"), New String("x"c, 2048))
        IO.File.WriteAllText(Path.Combine(root, "szdst", "a.txt"), "xx")
        Dim report As Form = Nothing
        Assert.Empty(CompareFolders(f, "szsrc", "szdst", True, report))
        Assert.NotNull(report)
        Assert.Contains(Rows(TaskOf(report)), Function(r) r.Contains("FILE SIZE DIFFERENCE") AndAlso r.Contains("a.txt"))
        report.Close()
    End Sub

    ''' <summary>
    ''' A source of files only compared with a folder holding only a folder: the file missing on the
    ''' compared device and the folder missing on the source are both reported.
    ''' </summary>
    <Fact>
    Public Sub FileCompare_ReportsWhatASideLacksWhenItHoldsNothingOfThatKind()
        Dim f As Form1 = NewForm()
        Dim root As String = Path.Combine(Path.GetTempPath(), "joinstests")
        For Each d As String In {"fsrc", "fdst"}
            If Directory.Exists(Path.Combine(root, d)) Then Directory.Delete(Path.Combine(root, d), True)
        Next
        Directory.CreateDirectory(Path.Combine(root, "fsrc"))
        Directory.CreateDirectory(Path.Combine(root, "fdst", "sub"))
        IO.File.WriteAllText(Path.Combine(root, "fsrc", "a.txt"), "x")
        Dim report As Form = Nothing
        CompareFolders(f, "fsrc", "fdst", False, report)
        Dim r() As String = Rows(TaskOf(report))
        report.Close()
        Assert.Contains(r, Function(l) l.Contains("a.txt") AndAlso l.Contains("REMOTE FILE NOT FOUND"))
        Assert.Contains(r, Function(l) l.Contains("sub"))
    End Sub

    <Fact>
    Public Sub DetailedQuery_WhereLineWithoutValueKeepsTheDialogAndFreesTheTargets()
        LANBmain.MainForm = NewForm()
        GLobals.DetailedQuery = "Services"
        GLobals.GlobalInUse = False
        GLobals.GlobalCollection.Clear()
        Dim q As New frmDetailedQuery
        q.Show()
        q.ListView2.Items.Add("PC1")
        q.TextBox2.Text = "'Name' Equals"
        Assert.Equal({"Error in Where Statement "}, LicTests.Messages(Sub() q.bnOk.PerformClick()))
        Assert.False(GLobals.GlobalInUse)
        Assert.Empty(GLobals.GlobalCollection)
        Assert.Equal(DialogResult.None, q.DialogResult)
        q.Close()
    End Sub

    <Fact>
    Public Sub EventLogQuery_WhereLineWithoutValueShowsTheErrorAndStaysOpen()
        LANBmain.MainForm = NewForm()
        GLobals.DetailedQuery = "Eventlog"
        Dim q As New frmDetailedQuery3
        q.Show()
        q.ddbevlog.SetItemChecked(2, True)
        q.cbwarning.Checked = True
        q.ListView2.Items.Add("PC1")
        q.TextBox2.Text = "'Source' Equals"
        Assert.Equal({"Error in Where Statement "}, LicTests.Messages(Sub() q.bnOk.PerformClick()))
        Assert.Equal(DialogResult.None, q.DialogResult)
        q.Close()
    End Sub

    <Fact>
    Public Sub TaskList_DropsTheRowOfARemovedTask()
        Dim f As Form1 = NewForm()
        Dim kept As Integer = GLobals.AddtoTaskList("Joins kept task", "JOINS", "NORMAL")
        Dim gone As Integer = GLobals.AddtoTaskList("Joins removed task", "JOINS", "NORMAL")
        f.tasklist_view.PerformClick()
        Dim tl As frmTaskList = CType(GetType(Form1).GetField("tasklist", Flags).GetValue(f), frmTaskList)
        GLobals.RemoveFromTaskList(gone)
        GetType(frmTaskList).GetMethod("UpdateTaskList", Flags).Invoke(tl, Nothing)
        Dim texts As List(Of String) = tl.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
        GLobals.RemoveFromTaskList(kept)
        tl.Dispose()
        Assert.Contains("Joins kept task", texts)
        Assert.DoesNotContain("Joins removed task", texts)
    End Sub

    ''' <summary>
    ''' Program search whose second where line lacks its quoted value: OK shows the error instead of
    ''' reusing the first line's value, keeps the dialog open and queues no device.
    ''' </summary>
    <Fact>
    Public Sub ProgramSearch_SecondWhereLineWithoutValueShowsTheErrorAndQueuesNothing()
        LANBmain.MainForm = NewForm()
        GLobals.DetailedQuery = "Program Search"
        GLobals.GlobalCollection.Clear()
        Dim q As New frmInstSearch
        q.Show()
        q.ListView2.Items.Add(New ListViewItem({"PC1", "Workstation"}))
        q.tbQueryString.Text = "notepad"
        q.TextBox2.Text = "'Application Name' Contains 'note'" & vbCrLf & "AND 'Device' Equals PC1"
        Assert.Equal({"Error in Where Statement "}, LicTests.Messages(Sub() q.bnOk.PerformClick()))
        Assert.Empty(GLobals.GlobalCollection)
        Assert.Equal(DialogResult.None, q.DialogResult)
        q.Close()
    End Sub

    ''' <summary>
    ''' Scheduled job with an hour of 25: OK shows the message, keeps the dialog open and releases
    ''' the shared flag, so the next OK does not wait for it forever.
    ''' </summary>
    <Fact>
    Public Sub ScheduleTask_InvalidHourStaysOpenAndReleasesTheSharedFlag()
        LANBmain.MainForm = NewForm()
        GLobals.GlobalInUse = False
        GLobals.GlobalCollection.Clear()
        Dim q As New frmScheduleTask
        q.Show()
        q.ListView2.Items.Add(New ListViewItem({"PC1", "Workstation"}))
        q.tbcmd.Text = "backup.cmd"
        q.tbhour.Text = "25"
        Try
            Assert.Equal({"Invalid Hour"}, LicTests.Messages(Sub() q.bnOk.PerformClick()))
            Assert.False(GLobals.GlobalInUse)
            Assert.Empty(GLobals.GlobalCollection)
            Assert.Equal(DialogResult.None, q.DialogResult)
        Finally
            GLobals.GlobalInUse = False
            q.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TaskCalls_AfterTheLastTaskIsRemovedFindNoTaskAndLeaveTheListFree()
        NewForm()
        Dim gone As Integer = GLobals.AddtoTaskList("Joins last task", "JOINS", "NORMAL")
        For Each t As GLobals.TaskStuff In GLobals.Tasks.ToArray()
            GLobals.RemoveFromTaskList(t.taskid)
        Next
        Assert.Equal(GLobals.TaskStatuses.unknown, GLobals.GetTaskStatus(gone))
        Assert.Null(GLobals.GetTaskLogFile(gone))
        Assert.False(GLobals.TaskBusy)
    End Sub

    <Fact>
    Public Sub AddtoTaskList_GivesDistinctIdsWhenTheSeedCannotBeSaved()
        NewForm()
        Dim key As String = GLobals.AppRegParmPath
        GLobals.AppRegParmPath = key & "\Missing"
        Dim one, two As Integer
        Try
            one = GLobals.AddtoTaskList("Joins seed one", "JOINS", "NORMAL")
            two = GLobals.AddtoTaskList("Joins seed two", "JOINS", "NORMAL")
        Finally
            GLobals.AppRegParmPath = key
        End Try
        GLobals.RemoveFromTaskList(one)
        GLobals.RemoveFromTaskList(two)
        Assert.NotEqual(one, two)
    End Sub

    ''' <summary>
    ''' The folder filter of the file searches (file security, properties, contents and compare): a
    ''' folder is left out when an exclusion entry is found in its path, so the parents of a deep entry
    ''' and a folder whose name is a piece of an entry are still searched.
    ''' </summary>
    <Theory>
    <InlineData("EnumerateFileS")>
    <InlineData("FilePropsEnum")>
    <InlineData("FileContents")>
    <InlineData("FileCompare")>
    Public Sub FileSearchExclusions_LeaveOutOnlyTheFoldersOfAnEntry(ByVal className As String)
        Dim t As Type = GetType(Form1).Assembly.GetType("LANBRowser." & className)
        Dim search As Object = Activator.CreateInstance(t, True)
        t.GetField("Exclusions", Flags).SetValue(search, New String() {"data\old\archive", "tmp"})
        Dim passes As Func(Of String, Boolean) = Function(p As String) CBool(t.GetMethod("NotInExclusions", Flags).Invoke(search, New Object() {p}))
        Assert.True(passes("data\old"))
        Assert.True(passes("data\ol"))
        Assert.False(passes("data\old\archive"))
        Assert.False(passes("data\Tmp"))
    End Sub

    ''' <summary>
    ''' Select Files (the copy job's file picker): a click on the Modified header orders the files by
    ''' their time, a file of December 2023 before one of January 2024.
    ''' </summary>
    <Fact>
    Public Sub SelectFiles_ModifiedHeaderSortsTheFilesByTime()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "joinstests", "sf")
        Directory.CreateDirectory(dir)
        IO.File.WriteAllText(Path.Combine(dir, "new.txt"), "n")
        IO.File.SetLastWriteTime(Path.Combine(dir, "new.txt"), New Date(2024, 1, 5, 9, 0, 0))
        IO.File.WriteAllText(Path.Combine(dir, "old.txt"), "o")
        IO.File.SetLastWriteTime(Path.Combine(dir, "old.txt"), New Date(2023, 12, 5, 9, 0, 0))
        Dim fs As New frmSelfiles
        Try
            fs.Show()
            fs.ShowFiles(dir)
            GetType(frmSelfiles).GetMethod("fileView_ColumnClick", Flags).Invoke(fs, New Object() {fs.fileView, New ColumnClickEventArgs(2)})
            Assert.Equal({"old.txt", "new.txt"}, fs.fileView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        Finally
            fs.Dispose()
        End Try
    End Sub

    ''' <summary>Runs act and closes each window of type T it shows; True when one was shown.</summary>
    Private Shared Function Shows(Of T As Form)(ByVal act As Action) As Boolean
        Dim shown As Boolean = False
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each frm As T In Application.OpenForms.OfType(Of T)().Where(Function(x) x.Visible).ToList()
                                    shown = True
                                    frm.Close()
                                Next
                            End Sub
        tm.Start()
        Try
            act()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Return shown
    End Function

    ''' <summary>
    ''' Sequential creation of groups or users with the From field emptied: after the warning nothing
    ''' is created, and no result window opens.
    ''' </summary>
    <Fact>
    Public Sub CreateGroupsAndUsers_SequentialWithoutFromStopsAtTheWarning()
        LANBmain.MainForm = NewForm()
        Dim cg As New frmCreateGroups
        cg.Show()
        cg.grname.Text = "GRP$N"
        cg.slow.Text = ""
        Dim shown As Boolean
        Assert.Equal({"No lower bound value was entered in the from field"}, LicTests.Messages(Sub() shown = Shows(Of frmCreGroupsResp)(Sub() cg.Button1.PerformClick())))
        Assert.False(shown)
        Dim cu As New FrmCreateUsers
        cu.Show()
        cu.TextBox1.Text = "user$n"
        cu.slow.Text = ""
        Assert.Equal({"No lower bound value was entered in the from field"}, LicTests.Messages(Sub() shown = Shows(Of frmcreateUserResp)(Sub() cu.Button1.PerformClick())))
        Assert.False(shown)
    End Sub

    ''' <summary>
    ''' Directory users from a file, after a From value was typed in sequential mode: the hidden
    ''' From field skips no imported row, so each row is tried (and fails here, with no directory).
    ''' </summary>
    <Fact>
    Public Sub CreateUsers_FromFileTriesEveryRowWhateverTheHiddenFrom()
        LANBmain.MainForm = NewForm()
        Dim cu As New FrmCreateUsers
        cu.Show()
        cu.slow.Text = "1"
        cu.creselect.SelectedIndex = 1
        cu.ListView2.Items.Add("alice")
        cu.ListView2.Items.Add("bob")
        cu.ListView1.Items.Add(New ListViewItem(New String() {"127.0.0.1/CN=Users,DC=example,DC=com", "Domain"}))
        Dim msgs As List(Of String) = LicTests.Messages(Sub() Shows(Of frmcreateUserResp)(Sub() cu.Button1.PerformClick()))
        Assert.Equal({"alice", "bob"}, msgs.Where(Function(m) m.StartsWith("CreatedFailed")).Select(Function(m) m.Split(" "c)(3)))
    End Sub

    ''' <summary>A combo box that notes the thread of each read of its text, and whether it took picks then.</summary>
    Private Class ThreadCombo
        Inherits ComboBox
        Public ReadOnly Threads As New System.Collections.Concurrent.ConcurrentBag(Of Integer)
        Public ReadOnly EnabledAtRead As New System.Collections.Concurrent.ConcurrentBag(Of Boolean)
        Public Overrides Property Text As String
            Get
                Threads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
                EnabledAtRead.Add(Enabled)
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Add to group and Remove from group load the directory's users and groups on two worker threads
    ''' (here they find no directory): they read the chosen domain, and fill the lists, on the window's
    ''' thread.
    ''' </summary>
    <Theory>
    <InlineData("frmAddToGroup")>
    <InlineData("frmRemfromGroup")>
    Public Sub AddOrRemoveFromGroup_WorkersReachTheControlsOnTheWindowsThread(ByVal className As String)
        Dim t As Type = GetType(Form1).Assembly.GetType("LANBRowser." & className)
        Dim f As Form = CType(Activator.CreateInstance(t), Form)
        Try
            Dim h As IntPtr = f.Handle
            Dim cb As New ThreadCombo
            cb.Text = "127.0.0.1"
            t.GetProperty("cbdomains", Flags).SetValue(f, cb)
            t.GetMethod("Timer1_Tick", Flags).Invoke(f, New Object() {f, EventArgs.Empty})
            Dim lv As ListView = CType(t.GetProperty("lvUsersAndGroups", Flags).GetValue(f), ListView)
            Assert.StartsWith("Error ", lv.Items.Cast(Of ListViewItem)().Single().Text)
            Assert.NotEmpty(cb.Threads)
            Assert.All(cb.Threads, Sub(id As Integer) Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, id))
        Finally
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Check with a computer's account typed as \\computer\name: the name is checked on that computer
    ''' (which is not found here, so it stays as typed), not searched for in the domains.
    ''' </summary>
    <Theory>
    <InlineData("frmAddToGroup")>
    <InlineData("frmRemfromGroup")>
    Public Sub AddOrRemoveFromGroup_CheckTakesAComputersAccountAsQualified(ByVal className As String)
        Dim t As Type = GetType(Form1).Assembly.GetType("LANBRowser." & className)
        Dim f As Form = CType(Activator.CreateInstance(t), Form)
        Try
            Dim h As IntPtr = f.Handle
            CType(t.GetProperty("cbdomains", Flags).GetValue(f), ComboBox).Items.AddRange(New Object() {"example.com", "example.org"})
            Dim tb As TextBox = CType(t.GetProperty("sgroups", Flags).GetValue(f), TextBox)
            tb.Text = "\\PC1\ann"
            Dim searched As Boolean
            LicTests.Messages(Sub() Shows(Of frmSelCorrect)(
                Sub() searched = Shows(Of selSearch)(Sub() t.GetMethod("Button1_Click", Flags).Invoke(f, New Object() {f, EventArgs.Empty}))))
            Assert.False(searched)
            Assert.Equal("\\PC1\ann", tb.Text)
        Finally
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Add to group: while the chosen domain's users and groups load, the domain box takes no other
    ''' pick (it would start a second load into the same lists); once they are in, it does again.
    ''' </summary>
    <Fact>
    Public Sub AddToGroup_DomainBoxTakesNoPickWhileTheListsLoad()
        Dim f As New frmAddToGroup
        Try
            Dim h As IntPtr = f.Handle
            Dim cb As New ThreadCombo
            cb.Text = "127.0.0.1"
            GetType(frmAddToGroup).GetProperty("cbdomains", Flags).SetValue(f, cb)
            GetType(frmAddToGroup).GetMethod("Timer1_Tick", Flags).Invoke(f, New Object() {f, EventArgs.Empty})
            Assert.NotEmpty(cb.EnabledAtRead)
            Assert.DoesNotContain(True, cb.EnabledAtRead)
            Assert.True(cb.Enabled)
        Finally
            f.Dispose()
        End Try
    End Sub

End Class
