' Tests of LANBRowser's start and its device list, through the main window's own menus: File > Save
' and Load, Save selected, Remove, Insert a Device (fInsertDev's AddNewDev event), View > By Subnets,
' Exclusions, Start Here's discovery from the include list, Run a Command on this machine, a task's
' restart, and LANBmain.main refusing to start without Defdir and reading back the saved workgroups.
' Dialogs are answered from Application.Idle, which their own message loops raise; Mono's file
' dialogs through their fields.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports LANBRowser

<Collection("LANBrowser settings")>
Public Class StartTests

    ''' <summary>
    ''' Each step is tried on every open, visible form; the first that takes one (returns True) uses it
    ''' up. A step acts through BeginInvoke, so a dialog it opens runs its loop outside Idle.
    ''' </summary>
    Private Class Answers
        Private ReadOnly Steps As New Queue(Of Func(Of Form, Boolean))

        Public Sub New(ByVal ParamArray s() As Func(Of Form, Boolean))
            For Each f As Func(Of Form, Boolean) In s
                Steps.Enqueue(f)
            Next
            AddHandler Application.Idle, AddressOf OnIdle
        End Sub

        Public Sub Done()
            RemoveHandler Application.Idle, AddressOf OnIdle
            Assert.Equal(0, Steps.Count)
        End Sub

        Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
            If Steps.Count = 0 Then Exit Sub
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f.Visible AndAlso f.IsHandleCreated AndAlso Steps.Peek()(f) Then
                    Steps.Dequeue()
                    Exit Sub
                End If
            Next
        End Sub
    End Class

    Private Shared Function Later(ByVal f As Form, ByVal act As Action) As Boolean
        f.BeginInvoke(act)
        Return True
    End Function

    Private Shared Function Field(ByVal o As Object, ByVal t As Type, ByVal name As String) As Object
        Return t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    ''' <summary>Answers an Open or Save file dialog with a full path.</summary>
    Private Shared Function FileAnswer(ByVal fileName As String) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   If f.GetType().Name <> "DialogForm" Then Return False
                   Dim dlg As FileDialog = CType(Field(f, f.GetType(), "owner"), FileDialog)
                   Return Later(f, Sub()
                                       CType(Field(dlg, GetType(FileDialog), "fileNameComboBox"), ComboBox).Text = fileName
                                       CType(Field(dlg, GetType(FileDialog), "openSaveButton"), Button).PerformClick()
                                   End Sub)
               End Function
    End Function

    ''' <summary>
    ''' The main window as main opens it, on a folder of its own as DefDir, with no list to load at start.
    ''' </summary>
    Private Shared Function MainWindow() As Form1
        Dim dir As String = Path.Combine(Path.GetTempPath(), "starttests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "tasks"))
        Directory.CreateDirectory(Path.Combine(dir, "tmp"))
        GLobals.DefDir = dir & "\"
        If GLobals.Systemlog Is Nothing Then GLobals.Systemlog = Path.Combine(dir, "lb.log")
        Dim k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath)
        k.SetValue("AutoLoad", "0")
        k.Close()
        ' Tasks that earlier tests left are dropped: the main window's timer would open their reports.
        GLobals.Tasks = Nothing
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    Private Shared Sub AddDevices(ByVal f As Form1, ByVal ParamArray rows()() As String)
        For Each r As String() In rows
            f.ListView1.Items.Add(New ListViewItem(r))
        Next
    End Sub

    Private Shared Function Rows(ByVal lv As ListView) As String()
        Return lv.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    Private Shared ReadOnly PC1 As String() = {"PC1", "Server", "WG", "5.2", "10.1.2.3", "-"}
    Private Shared ReadOnly PC2 As String() = {"PC2", "Workstation", "WG", "5.1", "10.1.2.4", "-"}
    Private Shared ReadOnly PC3 As String() = {"PC3", "Workstation", "LAB", "6.1", "10.1.3.5", "-"}

    <Fact>
    Public Sub DeviceList_SavedAndLoadedBack()
        Dim f As Form1 = MainWindow()
        AddDevices(f, PC1, PC2)
        Dim list As String = GLobals.DefDir & "devices.txt"
        Dim a As New Answers(FileAnswer(list))
        f.save_file.PerformClick()
        a.Done()
        f.Close()
        Assert.Equal({String.Join(vbTab, PC1), String.Join(vbTab, PC2)}, File.ReadAllLines(list))

        Dim g As Form1 = MainWindow()
        AddDevices(g, PC3)
        a = New Answers(FileAnswer(list))
        g.load_file.PerformClick()
        a.Done()
        ' Load replaces the list, and each type gets its icon.
        Assert.Equal({String.Join("|", PC1), String.Join("|", PC2)}, Rows(g.ListView1))
        Assert.Equal({2, 3}, {g.ListView1.Items(0).ImageIndex, g.ListView1.Items(1).ImageIndex})
        g.Close()
    End Sub

    <Fact>
    Public Sub SaveSelected_WritesOnlyTheSelectedDevices()
        Dim f As Form1 = MainWindow()
        AddDevices(f, PC1, PC2, PC3)
        f.ListView1.Items(1).Selected = True
        Dim list As String = GLobals.DefDir & "selected.txt"
        Dim a As New Answers(FileAnswer(list))
        f.saveselect_File.PerformClick()
        a.Done()
        f.Close()
        Assert.Equal({String.Join(vbTab, PC2)}, File.ReadAllLines(list))
    End Sub

    <Fact>
    Public Sub Remove_DropsTheSelectedDevices()
        Dim f As Form1 = MainWindow()
        AddDevices(f, PC1, PC2, PC3)
        f.ListView1.Items(0).Selected = True
        f.ListView1.Items(2).Selected = True
        f.Tools_Remove.PerformClick()
        Assert.Equal({String.Join("|", PC2)}, Rows(f.ListView1))
        f.Close()
    End Sub

    <Fact>
    Public Sub InsertDevice_AddsTheIncludedDeviceOnce()
        Dim f As Form1 = MainWindow()
        AddDevices(f, PC1)
        f.InsertDevice_tools.PerformClick()
        Dim ins As fInsertDev = Application.OpenForms.OfType(Of fInsertDev)().Single()
        ' Rows of the include list: name, type, domain, version, IP, group, autoload, enabled.
        ins.ListView1.Items.Add(New ListViewItem({"NAS1", "Non Windows", "WG", "-", "10.1.2.9", "-", "No", "YES"}))
        ins.ListView1.Items.Add(New ListViewItem({"pc1", "Server", "WG", "5.2", "10.1.2.3", "-", "No", "YES"}))
        ins.ListView1.Items.Add(New ListViewItem({"OLD1", "Workstation", "WG", "5.0", "10.1.2.7", "-", "No", "NO"}))
        For Each i As ListViewItem In ins.ListView1.Items
            i.Checked = True
        Next
        ins.include_checked.PerformClick()
        ins.include_checked.PerformClick()
        ins.Close()
        ' PC1 is in the list already (any case), OLD1 is disabled.
        Assert.Equal({String.Join("|", PC1), "NAS1|Non Windows|WG|-|10.1.2.9|-"}, Rows(f.ListView1))
        Assert.True(File.Exists(GLobals.DefDir & "Incdev.ini"))
        f.Close()
    End Sub

    <Fact>
    Public Sub BySubnets_CountsTheDevicesOfEachSubnet()
        Dim f As Form1 = MainWindow()
        AddDevices(f, PC1, PC3, PC2)
        f.MenuItem2.PerformClick()
        Assert.Equal({"10.1.2(2)", "10.1.3(1)"}, f.ListView2.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
        Assert.True(f.ListView2.Visible)
        Assert.False(f.ListView1.Visible)
        f.MenuItem2.PerformClick()
        Assert.True(f.ListView1.Visible)
        f.Close()
    End Sub

    <Fact>
    Public Sub RightClickMenus_OpenWithTheSelectedRowsItems()
        Dim f As Form1 = MainWindow()
        AddDevices(f, PC1, PC2)
        ' A ContextMenu raises Popup through OnPopup as it opens (Show), before Mono's MouseUp.
        Dim opens As MethodInfo = GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.NonPublic Or BindingFlags.Instance)
        f.ListView1.Items(1).Selected = True
        opens.Invoke(f.tpopup_Srv, {EventArgs.Empty})
        Assert.Equal(f.connections_tools.Text, f.tpopup_Srv.MenuItems(0).Text)
        f.MenuItem2.PerformClick()
        f.ListView2.Items(0).Selected = True
        opens.Invoke(f.subnetmenu, {EventArgs.Empty})
        Assert.Equal({"View Devices"}, f.subnetmenu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub Exclusions_DropAnExcludedMachine()
        Dim f As Form1 = MainWindow()
        Dim a As New Answers(
            Function(d As Form) TypeOf d Is frmExclude AndAlso Later(d, Sub() CType(d, frmExclude).Button4.PerformClick()),
            Function(d As Form) d.Text = "Enter device" AndAlso Later(d, Sub()
                                                                           d.Controls.OfType(Of TextBox)().Single().Text = "Pc7"
                                                                           d.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                                                       End Sub),
            Function(d As Form) TypeOf d Is frmExclude AndAlso CType(d, frmExclude).ListBox2.Items.Count = 1 AndAlso Later(d, Sub() CType(d, frmExclude).Button5.PerformClick()))
        f.Enclusions_Ent.PerformClick()
        a.Done()
        f.Close()
        Assert.Equal({"Pc7"}, File.ReadAllLines(GLobals.DefDir & "mexclude.cfg"))
        ' The list as discovery loads it.
        Dim dev As New ADDevClass
        dev.LoadExclusions()
        Assert.True(dev.IsInList("PC7"))
        Assert.False(dev.IsInList("PC8"))
    End Sub

    <Fact>
    Public Sub StartHere_ListsTheEnabledDevicesOfTheIncludeList()
        Dim f As Form1 = MainWindow()
        File.WriteAllLines(GLobals.DefDir & "Incdev.ini", {String.Join(vbTab, PC1) & vbTab & "No" & vbTab & "YES", String.Join(vbTab, PC2) & vbTab & "No" & vbTab & "NO"})
        Dim a As New Answers(Function(d As Form) TypeOf d Is frSearchCri AndAlso Later(d, Sub()
                                                                                           CType(d, frSearchCri).cbinclude.Checked = True
                                                                                           CType(d, frSearchCri).cbo.Checked = False
                                                                                           CType(d, frSearchCri).Button1.PerformClick()
                                                                                       End Sub))
        f.Start_Here.PerformClick()
        a.Done()
        Assert.Equal({String.Join("|", PC1) & "|No|YES"}, Rows(f.ListView1))
        f.Close()
    End Sub

    <Fact>
    Public Sub RunACommand_StartsItOnTheSelectedDevice()
        Dim f As Form1 = MainWindow()
        AddDevices(f, {"localhost", "Workstation", "WG", "-", "127.0.0.1", "-"})
        f.ListView1.Items(0).Selected = True
        Dim made As String = GLobals.DefDir.Replace("\", "/") & "ran"
        Dim a As New Answers(Function(d As Form) d.Text = "Run a Command" AndAlso Later(d, Sub()
                                                                                             d.Controls.OfType(Of TextBox)().Single().Text = "touch " & made
                                                                                             d.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                                                                         End Sub))
        f.runCommand.PerformClick()
        a.Done()
        Dim resp As FrmRunCmdResp = Application.OpenForms.OfType(Of FrmRunCmdResp)().Single()
        Dim until As Date = Date.Now.AddSeconds(10)
        Do Until (resp.Button1.Enabled AndAlso File.Exists(made)) Or Date.Now > until
            Application.DoEvents()
        Loop
        Assert.StartsWith("Process touch " & made & " started on localhost. Process id ", resp.TextBox1.Text)
        Assert.True(File.Exists(made))
        resp.Close()
        f.Close()
    End Sub

    ''' <summary>
    ''' LANBRowser's start (its main) in StartHost, a process of its own: its registry gets the
    ''' settings (name=value), its DLLs are found in this folder (MONO_PATH). What StartHost prints of
    ''' the first window of the type named that shows (show: msgbox, status or lastrun) comes back,
    ''' and "main returned" if main ends by returning. Mono splits the command line as a shell does:
    ''' in single quotes a \ is kept.
    ''' </summary>
    Private Shared Function Started(ByVal window As String, ByVal show As String, ByVal ParamArray settings() As String) As String()
        Dim reg As String = Path.Combine(Path.GetTempPath(), "starttests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(reg)
        Dim psi As New System.Diagnostics.ProcessStartInfo("mono", String.Join(" ", {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StartHost.exe"), window, show}.Concat(settings).Select(Function(a) "'" & a & "'")))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("MONO_REGISTRY_PATH") = reg
        psi.EnvironmentVariables("MONO_PATH") = AppDomain.CurrentDomain.BaseDirectory
        Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
        Dim ended As Boolean = p.WaitForExit(30000)
        If Not ended Then p.Kill()
        Assert.True(ended)
        Return p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub Start_RefusesWithoutDefdir()
        ' Settings without Defdir: the message, then End (main does not return).
        Assert.Equal({"LANBrowser has not been installed correctly.  Please reinstall"},
                     Started("MessageBoxForm", "msgbox"))
    End Sub

    <Fact>
    Public Sub Start_ReadsBackTheSavedWorkgroups()
        ' Defdir written as the README writes it, holding the workgroups View > Domains saved: the main
        ' window counts them, and Create Users' result file lies in Defdir.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "starttests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "tmp"))
        File.WriteAllLines(Path.Combine(dir, "WGR.CFG"), {"WG1", "WG2"})
        Assert.Equal({"Domains/Workgroups:0/2 " & dir & "\$creuser.tmp", "main returned"},
                     Started("Form1", "status", "Defdir=" & dir & "\", "UpdateMethod=0", "AutoLoad=0"))
    End Sub

    ''' <summary>
    ''' An updater in folder dir named name: a shell script that makes the file it returns.
    ''' </summary>
    Private Shared Function Updater(ByVal dir As String, ByVal name As String) As String
        Dim made As String = Path.Combine(dir, name & ".ran")
        File.WriteAllText(Path.Combine(dir, name), "#!/bin/sh" & vbLf & "touch " & made & vbLf)
        System.Diagnostics.Process.Start("chmod", "+x " & Path.Combine(dir, name)).WaitForExit()
        Return made
    End Function

    Private Shared Function Ran(ByVal made As String) As Boolean
        Dim until As Date = Date.Now.AddSeconds(10)
        Do Until File.Exists(made) Or Date.Now > until
            Threading.Thread.Sleep(100)
        Loop
        Return File.Exists(made)
    End Function

    <Fact>
    Public Sub Start_RunsTheWeeklyUpdateCheck()
        ' UpdateMethod 1 and no check run recorded yet: main starts Defdir's updatecheck.exe and
        ' records the run.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "starttests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "tmp"))
        Dim made As String = Updater(dir, "updatecheck.exe")
        Dim shown As String() = Started("Form1", "lastrun", "Defdir=" & dir & "\", "UpdateMethod=1", "AutoLoad=0")
        Assert.True(Ran(made))
        Assert.Equal("main returned", shown(1))
        Assert.InRange(Date.Now - Date.Parse(shown(0)), TimeSpan.Zero, TimeSpan.FromMinutes(1))
    End Sub

    <Fact>
    Public Sub CheckForUpdates_StartsTheUpdater()
        ' Help > Check for Updates, not licensed: only the check is offered, and it starts Defdir's
        ' softupdate20.exe.
        Dim f As Form1 = MainWindow()
        Dim made As String = Updater(GLobals.DefDir.TrimEnd("\"c), "softupdate20.exe")
        Dim offered As String() = Nothing
        Dim a As New Answers(Function(d As Form) TypeOf d Is frmchkUpdates AndAlso Later(d, Sub()
                                                                                              offered = CType(d, frmchkUpdates).ComboBox1.Items.Cast(Of String)().ToArray()
                                                                                              CType(d, frmchkUpdates).Button1.PerformClick()
                                                                                          End Sub))
        f.checkupdates_help.PerformClick()
        a.Done()
        f.Close()
        Assert.Equal({"Check for updates"}, offered)
        Assert.True(Ran(made))
    End Sub

    <Fact>
    Public Sub SpawnDeviceList_StartsDevWatchOnTheList()
        ' DevWatch > Spawn Current Device List on a Defdir that holds DevWatchApp and its DLLs (a copy
        ' of this folder): the DevWatchApp it starts loads the list it is handed, deletes it, and is
        ' then ended.
        Dim f As Form1 = MainWindow()
        Dim dir As String = GLobals.DefDir.TrimEnd("\"c)
        For Each fn As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(fn, Path.Combine(dir, Path.GetFileName(fn)))
        Next
        Dim k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(DevWatchApp.DWMain.RegPath)
        k.SetValue("DEFDir", GLobals.DefDir)
        k.Close()
        AddDevices(f, PC1)
        f.MenuItem10.PerformClick()
        f.Close()
        Dim until As Date = Date.Now.AddSeconds(20)
        Do While Directory.GetFiles(dir, "~tmp*").Length > 0 AndAlso Date.Now < until
            Threading.Thread.Sleep(100)
        Loop
        For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses()
            If File.Exists("/proc/" & p.Id & "/cmdline") AndAlso File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(dir) Then p.Kill()
        Next
        Assert.Empty(Directory.GetFiles(dir, "~tmp*"))
    End Sub

    <Fact>
    Public Sub MainWindow_OpensAgainAtTheSizeItClosedAt()
        Dim f As Form1 = MainWindow()
        Dim was As Drawing.Size = f.Size
        f.Location = New Drawing.Point(10, 10)
        f.Size = New Drawing.Size(600, 400)
        f.Close()
        f = MainWindow()
        Dim got As Drawing.Size = f.Size
        f.Size = was
        f.Close()
        Assert.Equal(New Drawing.Size(600, 400), got)
    End Sub

    <Fact>
    Public Sub Start_WritesTheDefaultChangeLogBackUnderTheNameItReads()
        Dim k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath)
        k.DeleteValue("Changelog", False)
        k.Close()
        Dim dir As String = GLobals.DefDir, sys As String = GLobals.Systemlog, ch As String = GLobals.Changelog
        GLobals.DefDir = "/tmp/starttests/"
        GetType(LANBmain).GetMethod("GetLogValues", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        GLobals.DefDir = dir
        GLobals.Systemlog = sys
        GLobals.Changelog = ch
        Assert.Equal("/tmp/starttests/lbchanges.log", Microsoft.Win32.Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath).GetValue("Changelog"))
    End Sub

    <Fact>
    Public Sub BySubnets_SkipsADeviceWithoutAddressAndKeepsSubnetsThatEndAlike()
        Dim f As Form1 = MainWindow()
        AddDevices(f, {"PC9", "Workstation", "WG", "5.1", "110.1.2.7", "-"}, {"PC8", "Workstation", "WG", "5.1", "", "-"}, PC1)
        f.MenuItem2.PerformClick()
        Assert.Equal({"110.1.2(1)", "10.1.2(1)"}, f.ListView2.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub InsertDevice_KeepsTheDevicesAfterABlankLineOfTheIncludeList()
        Dim f As Form1 = MainWindow()
        Dim inc As String = GLobals.DefDir & "Incdev.ini"
        File.WriteAllLines(inc, {String.Join(vbTab, PC1) & vbTab & "No" & vbTab & "YES", "", String.Join(vbTab, PC2) & vbTab & "No" & vbTab & "YES"})
        Assert.Empty(LicTests.Messages(Sub() f.InsertDevice_tools.PerformClick()))
        Dim ins As fInsertDev = Application.OpenForms.OfType(Of fInsertDev)().Single()
        Assert.Contains("PC2", ins.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        ins.Close()
        f.Close()
        ' Closing writes the list back, so a device the load dropped would be gone from the file.
        Assert.Contains(String.Join(vbTab, PC2) & vbTab & "No" & vbTab & "YES", File.ReadAllLines(inc))
    End Sub

    <Fact>
    Public Sub RestartedTask_AndAJobStartedRightAfter_EachKeepTheirOwnDevice()
        ' A System Uptime task on PC1 restarts, and Tools > System Uptime on the selected PC2 follows
        ' at once: each new task's refresh file lists its own device only.
        Dim f As Form1 = MainWindow()
        GLobals.Refreshdir = GLobals.DefDir & "tmp"
        Dim task As Integer = GLobals.AddtoTaskList("System Uptime(PC1 ..", "SYSTEM UPTIME", "NORMAL")
        File.WriteAllLines(Path.Combine(GLobals.DefDir.TrimEnd("\"c), "tmp", "refresh" & task), {"DEVICE=PC1", "QTYPE=SYSTEM UPTIME"})
        AddDevices(f, PC2)
        f.ListView1.Items(0).Selected = True
        GetType(Form1).GetMethod("RestartTask", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Array.FindIndex(GLobals.Tasks, Function(t) t.taskid = task)})
        f.sysuptime_tools.PerformClick()
        ' A task is marked running once its refresh file is written.
        Dim until As Date = Date.Now.AddSeconds(10)
        Do Until GLobals.Tasks.Count(Function(t) t.taskStatus = GLobals.TaskStatuses.running Or t.taskStatus = GLobals.TaskStatuses.finished Or t.taskStatus = GLobals.TaskStatuses.Completed) = 2 Or Date.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Dim files As String() = Directory.GetFiles(Path.Combine(GLobals.DefDir.TrimEnd("\"c), "tmp"), "refresh*")
        Dim devices As String() = files.Select(Function(n) String.Join("|", File.ReadAllLines(n).Where(Function(l) l.StartsWith("DEVICE=")))).OrderBy(Function(d) d).ToArray()
        f.Close()
        For Each r As ReportFormB In Application.OpenForms.OfType(Of ReportFormB)().ToList()
            r.Close()
        Next
        Assert.Equal({"DEVICE=PC1", "DEVICE=PC2"}, devices)
    End Sub

    <Fact>
    Public Sub RunAs_FindsTheDevicesLoginAfterABlankLine()
        ' A blank line in MyLogins.ini: the device's login after it is still found and tried (the
        ' logon itself needs Windows, so it fails here with ImpersonateUser's error).
        Dim f As Form1 = MainWindow()
        File.WriteAllLines(GLobals.DefDir & "MyLogins.ini", {"", String.Join(vbTab, {"DEVICE=PC1", "NAME=u", "DOMAIN=d", "PASS=p"})})
        Dim shown As List(Of String) = LicTests.Messages(Sub() GetType(Form1).GetMethod("RunAs", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {"PC1"}))
        f.Close()
        Assert.Contains("ImpersonateUser", shown.Single())
    End Sub

    <Fact>
    Public Sub InsertDevice_ExitWithoutSavingLeavesTheIncludeList()
        Dim f As Form1 = MainWindow()
        Dim inc As String = GLobals.DefDir & "Incdev.ini"
        Dim lines As String() = {String.Join(vbTab, PC1) & vbTab & "No" & vbTab & "YES", String.Join(vbTab, PC2) & vbTab & "No" & vbTab & "YES"}
        File.WriteAllLines(inc, lines)
        f.InsertDevice_tools.PerformClick()
        Dim ins As fInsertDev = Application.OpenForms.OfType(Of fInsertDev)().Single()
        ins.ListView1.Items(0).Selected = True
        ins.remove_devices.PerformClick()
        ' File > Exit asks "Save changes?", answered No.
        Dim a As New Answers(Function(d As Form) d.GetType().Name = "MessageBoxForm" AndAlso Later(d, Sub() d.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "No").PerformClick()))
        ins.MenuItem2.PerformClick()
        a.Done()
        f.Close()
        Assert.Equal(lines, File.ReadAllLines(inc))
    End Sub

    ''' <summary>
    ''' A file job restarted on a folder of many folders, and the same job restarted on another folder
    ''' while the first still runs: the first job's log still holds the file of each of its folders.
    ''' </summary>
    <Theory>
    <InlineData("FILESECURITY", "*.txt" & vbTab & "True" & vbTab & "False" & vbTab & "0" & vbTab & "True")>
    <InlineData("FILEPROPERTIES", "*.txt" & vbTab & "True" & vbTab & "False" & vbTab & "0")>
    <InlineData("FILECONTENT", "*.txt" & vbTab & "True" & vbTab & "False" & vbTab & "0|needle|0" & vbTab & "0")>
    Public Sub FileJob_SecondStartedWhileTheFirstRuns_LeavesTheFirstAllItsFolders(ByVal type As String, ByVal parms As String)
        Dim f As Form1 = MainWindow()
        Dim dir As String = GLobals.DefDir.TrimEnd("\"c)
        GLobals.Refreshdir = dir & "\tmp"
        For n As Integer = 1 To 200
            Directory.CreateDirectory(Path.Combine(dir, "a", "d" & n))
            File.WriteAllText(Path.Combine(dir, "a", "d" & n, "f.txt"), "needle")
        Next
        Directory.CreateDirectory(Path.Combine(dir, "b", "d1"))
        File.WriteAllText(Path.Combine(dir, "b", "d1", "g.txt"), "needle")
        Dim restart As Func(Of String, Integer) = Function(folder As String)
                                                      Dim task As Integer = GLobals.AddtoTaskList("x", type, "NORMAL")
                                                      File.WriteAllLines(Path.Combine(dir, "tmp", "refresh" & task), {"DEVICE=tmp"}.Concat((dir.Substring(5).Replace("/", "\") & "\" & folder & vbTab & parms).Split("|"c).Select(Function(p) "PARMS=" & p)))
                                                      GetType(Form1).GetMethod("RestartTask", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Array.FindIndex(GLobals.Tasks, Function(t) t.taskid = task)})
                                                      Return task
                                                  End Function
        Dim after As Integer = restart("a")
        Dim jobs As Func(Of GLobals.TaskStuff()) = Function() If(GLobals.Tasks, {}).Where(Function(t) t.taskid > after).ToArray()
        Dim until As Date = Date.Now.AddSeconds(30)
        Do Until (jobs().Length = 1 AndAlso File.Exists(jobs()(0).taskfile)) Or Date.Now > until
            Application.DoEvents()
        Loop
        Dim first As String = jobs()(0).taskfile
        restart("b")
        Do Until (jobs().Length = 2 AndAlso jobs().All(Function(t) t.taskStatus = GLobals.TaskStatuses.finished Or t.taskStatus = GLobals.TaskStatuses.Completed)) Or Date.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Dim found As Integer = File.ReadAllLines(first).Count(Function(l) l.Contains("f.txt"))
        f.Close()
        For Each r As ReportFormB In Application.OpenForms.OfType(Of ReportFormB)().ToList()
            r.Close()
        Next
        Assert.Equal(200, found)
    End Sub

End Class
