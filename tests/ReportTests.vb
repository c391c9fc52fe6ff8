' Tests of LANBRowser's results viewer, ReportFormB, opened on a task's report file as Form1's
' ShowBReport opens it: the rows listed, File > Save, File > Print up to the print dialog (Mono here
' has no printer, so the document stops there), View > Select Columns, and the event log report's
' Clear action run through the Actions menu the form builds, against Mono's file-backed event log.
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports LANBRowser

<Collection("LANBrowser settings")>
Public Class ReportTests

    ''' <summary>
    ''' An event log record as Form1's event log sink writes it, with its blank line after it.
    ''' </summary>
    Private Shared Function Record(ByVal device As String, ByVal log As String, ByVal text As String) As String
        Return String.Join(vbTab, {device, log, "Error", "12/1/2026", "10:00:00", "Src", "None", "100", device, "N/A", text}) & vbCrLf
    End Function

    ''' <summary>
    ''' Writes the lines into the file of a new task of the report type, the task a report window
    ''' opens on next.
    ''' </summary>
    Private Shared Sub NewTask(ByVal reportType As String, ByVal ParamArray lines() As String)
        If GLobals.Systemlog Is Nothing Then GLobals.Systemlog = "/tmp/reporttests_sys.log"
        If GLobals.Changelog Is Nothing Then GLobals.Changelog = "/tmp/reporttests_change.log"
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath).Close()
        ' The task's file and the print's temporary files lie under DefDir (kept where another test
        ' class has set it); Mono maps the backslashes of absolute paths only.
        If String.IsNullOrEmpty(GLobals.DefDir) Then GLobals.DefDir = Path.Combine(Path.GetTempPath(), "reporttests") & "\"
        Directory.CreateDirectory(Path.Combine(GLobals.DefDir, "tmp"))
        Dim task As Integer = GLobals.AddtoTaskList(reportType & "(PC1 ..", reportType, "NORMAL")
        Dim file As String = Path.GetFullPath(GLobals.GetTaskLogFile(task).Replace("\", "/"))
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using w As New StreamWriter(file)
            For Each l As String In lines
                w.WriteLine(l)
            Next
        End Using
        GLobals.ReportTaskId = task
    End Sub

    ''' <summary>
    ''' Opens the report on such a task as ShowBReport does.
    ''' </summary>
    Private Shared Function OpenReport(ByVal reportType As String, ByVal ParamArray lines() As String) As ReportFormB
        NewTask(reportType, lines)
        Dim rb As New ReportFormB
        rb.Show()
        Return rb
    End Function

    Private Shared Sub Click(ByVal f As Form, ByVal text As String)
        f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub

    ''' <summary>
    ''' Saves the report through File > Save, fields split by ";", no title, column headers if
    ''' saveCols is "1", answering the save dialog with the file saved (removed first, so the dialog
    ''' asks no overwrite question). Returns the messages the save showed.
    ''' </summary>
    Private Shared Function SaveThroughDialog(ByVal rb As ReportFormB, ByVal saveCols As String, ByVal saved As String) As Generic.List(Of String)
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath)
        key.SetValue("SaveDelimChar", ";")
        key.SetValue("SaveCols", saveCols)
        key.SetValue("SaveTitle", "0")
        key.Close()
        File.Delete(saved)
        Dim drv As New FormsTests.Driver
        drv.When("DialogForm", Sub(f As Form)
                                   f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = saved
                                   Click(f, "Save")
                               End Sub)
        SaveThroughDialog = LicTests.Messages(AddressOf rb.MenuItem2.PerformClick)
        drv.Done()
        Assert.Equal(0, drv.Pending)
    End Function

    ''' <summary>
    ''' Runs print (a File > Print click) and returns the lines of the document the print dialog was
    ''' given; the dialog is cancelled (no printer here).
    ''' </summary>
    Friend Shared Function PrintedLines(ByVal print As Action) As String()
        Dim printed As TextDocument = Nothing
        Dim drv As New FormsTests.Driver
        drv.When("DialogForm", Sub(f As Form)
                                   Dim owner As FieldInfo = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic).GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   printed = CType(CType(owner.GetValue(f), PrintDialog).Document, TextDocument)
                                   Click(f, "Cancel")
                               End Sub)
        print()
        drv.Done()
        Return printed.text
    End Function

    <Fact>
    Public Sub SavedReport_IsListed_SavedWithItsColumns_AndItsLinesGoToThePrintDialog()
        Dim rb As ReportFormB = OpenReport("EVENTLOG", Record("PC1", "Application", "disk full"), Record("PC2", "System", "late"))
        Assert.Equal({"PC1|Application|disk full", "PC2|System|late"}, rb.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(10).Text).ToArray())

        Dim saved As String = Path.Combine(Path.GetTempPath(), "reporttests_saved.txt")
        SaveThroughDialog(rb, "1", saved)
        Dim tmpFiles() As String = Directory.GetFiles(Path.Combine(GLobals.DefDir, "tmp"))
        Dim printed() As String = PrintedLines(AddressOf rb.MenuItem3.PerformClick)
        rb.Close()

        Assert.Equal(tmpFiles, Directory.GetFiles(Path.Combine(GLobals.DefDir, "tmp")))
        Dim lines() As String = File.ReadAllLines(saved)
        Assert.Equal("Device;Eventlog;Status", String.Join(";", lines(0).Split(";"c).Take(3)))
        Assert.Equal({"PC1;Application;Error", "PC2;System;Error"}, lines.Skip(1).Select(Function(l) String.Join(";", l.Split(";"c).Take(3))).ToArray())
        Assert.Equal(3, lines.Length)
        ' The event log report prints vertically: one "Column:Value" line per cell, the rows apart.
        Assert.Equal({"Device:PC1", "Eventlog:Application"}, printed.Take(2).ToArray())
        Assert.Contains("Device:PC2", printed)
        Assert.Contains(rb.ListView1.Columns(10).Text & ":late", printed)
    End Sub

    <Fact>
    Public Sub EventLogReport_PrintWithAShortRow_GivesTheTemporaryFileMessage()
        Dim rb As ReportFormB = OpenReport("EVENTLOG", String.Join(vbTab, {"PC1", "Application", "Error", "12/1/2026", "10:00:00", "Src"}))
        Dim shown As String = Nothing
        Dim drv As New FormsTests.Driver
        drv.When("MessageBoxForm", Sub(f As Form)
                                       shown = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                                       f.Close()
                                   End Sub)
        rb.MenuItem3.PerformClick()
        drv.Done()
        rb.Close()
        Assert.StartsWith("Unable to create temporary file. ", shown)
    End Sub

    <Fact>
    Public Sub ServicesReport_PrintsItsHeadersThenEachRowsCells()
        Dim rb As ReportFormB = OpenReport("SERVICES", "PC1" & vbTab & "Spooler" & vbTab & "Started" & vbTab & "Automatic" & vbTab & "LocalSystem", "PC2" & vbTab & "Fax" & vbTab & "" & vbTab & "Manual")
        Dim printed() As String = PrintedLines(AddressOf rb.MenuItem3.PerformClick)
        rb.Close()
        Assert.Equal({"Device", "ServiceName", "Status", "Startup", "Account", "PC1", "Spooler", "Started", "Automatic", "LocalSystem", "PC2", "Fax", "", "Manual", ""}, printed)
    End Sub

    <Fact>
    Public Sub ServicesReport_SaveWithAShortRow_WritesEveryRow()
        Dim rb As ReportFormB = OpenReport("SERVICES", "PC1" & vbTab & "Spooler" & vbTab & "Started" & vbTab & "Automatic" & vbTab & "LocalSystem", "PC2" & vbTab & "Fax" & vbTab & "" & vbTab & "Manual")
        Dim saved As String = Path.Combine(Path.GetTempPath(), "reporttests_short.txt")
        Dim shown As Generic.List(Of String) = SaveThroughDialog(rb, "0", saved)
        rb.Close()
        Assert.Empty(shown)
        Assert.Equal({"PC1;Spooler;Started;Automatic;LocalSystem", "PC2;Fax;;Manual;"}, File.ReadAllLines(saved))
    End Sub

    <Fact>
    Public Sub SelectColumns_HidesTheUncheckedColumnsButNotTheMandatoryOnes()
        Dim rb As ReportFormB = OpenReport("SERVICES", "PC1" & vbTab & "Spooler" & vbTab & "Started" & vbTab & "Automatic" & vbTab & "LocalSystem")
        Dim drv As New FormsTests.Driver
        drv.When("ReportFrmSelColumns", Sub(f As Form)
                                            Dim c As ReportFrmSelColumns = CType(f, ReportFrmSelColumns)
                                            c.CLB.SetItemChecked(0, False)
                                            c.CLB.SetItemChecked(2, False)
                                            c.Button1.PerformClick()
                                        End Sub)
        rb.mnSelectColumns_View.PerformClick()
        drv.Done()
        Dim cols() As String = rb.ListView1.Columns.Cast(Of ColumnHeader).Select(Function(h) h.Text).ToArray()
        rb.Close()
        Assert.Equal(0, drv.Pending)
        ' Device and ServiceName, the report's first two columns, can't be hidden.
        Assert.Equal({"Device", "ServiceName", "Startup", "Account"}, cols)
    End Sub

    <Fact>
    Public Sub EventLogReport_ClearThroughItsMenu_ClearsEachSelectedLogOnce()
        Dim before As String = Environment.GetEnvironmentVariable("MONO_EVENTLOG_TYPE")
        Dim store As String = Path.Combine(Path.GetTempPath(), "reporttests_evl")
        If Directory.Exists(store) Then Directory.Delete(store, True)
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & store)
        Try
            System.Diagnostics.EventLog.CreateEventSource("ReportTestsApp", "Application")
            System.Diagnostics.EventLog.CreateEventSource("ReportTestsSys", "System")
            System.Diagnostics.EventLog.WriteEntry("ReportTestsApp", "one")
            System.Diagnostics.EventLog.WriteEntry("ReportTestsSys", "two")
            Dim rb As ReportFormB = OpenReport("EVENTLOG", Record("PC1", "Application", "a"), Record("PC1", "Application", "b"), Record("PC2", "System", "c"))
            Dim item As ListViewItem
            For Each item In rb.ListView1.Items
                item.Selected = True
            Next
            Dim response As String = Nothing
            Dim drv As New FormsTests.Driver
            drv.When("MessageBoxForm", Sub(f As Form) Click(f, "Yes"))
            drv.When("frmResponse", Sub(f As Form)
                                        response = CType(f, frmResponse).TextBox1.Text
                                        f.Close()
                                    End Sub)
            rb.Actions_Top.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "&Clear").PerformClick()
            drv.Done()
            rb.Close()

            Assert.Equal(0, drv.Pending)
            Assert.Equal({"Application log on PC1 cleared.", "System log on PC2 cleared."}, response.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
            Assert.Equal(0, New System.Diagnostics.EventLog("Application").Entries.Count)
            Assert.Equal(0, New System.Diagnostics.EventLog("System").Entries.Count)
        Finally
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", before)
        End Try
    End Sub

    <Fact>
    Public Sub FileCompareReport_UpdateFromSource_ReplacesAFileOfAnotherSize()
        Dim d As String = Path.Combine(Path.GetTempPath(), "reporttests_cmp")
        Directory.CreateDirectory(d)
        File.WriteAllText(Path.Combine(d, "src.txt"), "new text")
        File.WriteAllText(Path.Combine(d, "dst.txt"), "old")
        NewTask("FILECOMPARE", String.Join(vbTab, {"PC1", "PC2", Path.Combine(d, "src.txt"), Path.Combine(d, "dst.txt"), "dst.txt", "FILE SIZE DIFFERENCE", "-", "8/3"}))
        Dim rc As New ReportFormC
        rc.Show()
        rc.ListView1.Items(0).Selected = True
        Dim drv As New FormsTests.Driver
        drv.When("MessageBoxForm", Sub(f As Form) Click(f, "Yes"))
        rc.updatedest.PerformClick()
        drv.Done()
        For Each f As frmResponse In Application.OpenForms.OfType(Of frmResponse).ToList()
            f.Close()
        Next
        rc.Close()
        Assert.Equal("new text", File.ReadAllText(Path.Combine(d, "dst.txt")))
    End Sub

    <Fact>
    Public Sub AddToFavorites_KeepsEveryOptionOfTheQuery()
        Dim rb As ReportFormB = OpenReport("DISK INFORMATION", "PC1" & vbTab & "C:" & vbTab & "System")
        GLobals.Refreshdir = GLobals.DefDir & "tmp"
        File.WriteAllLines(Path.GetFullPath((GLobals.Refreshdir & "\refresh" & GLobals.ReportTaskId).Replace("\", "/")), {"DEVICE=PC1", "QTYPE=DISK INFORMATION", "OPTION FIELD1=Drive", "OPTION OP==", "OPTION FIELD2=C:", "OPTION ANDOR=1", "OPTION FIELD1=Label", "OPTION OP==", "OPTION FIELD2=System", "OPTION ANDOR=0"})
        Dim favDir As String = Path.GetFullPath((GLobals.DefDir & "Favorites").Replace("\", "/"))
        ' A favourite of that name left by an earlier run would make the dialog ask to overwrite it.
        If Directory.Exists(favDir) Then Array.ForEach(Directory.GetFiles(favDir, "twoopts", SearchOption.AllDirectories), AddressOf File.Delete)
        Dim drv As New FormsTests.Driver
        drv.When("frmAddFavs", Sub(f As Form)
                                   CType(f, frmAddFavs).fName.Text = "twoopts"
                                   CType(f, frmAddFavs).bnOk.PerformClick()
                               End Sub)
        rb.Actions_Top.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "&Add to Favorites").PerformClick()
        drv.Done()
        rb.Close()
        Dim saved() As String = File.ReadAllLines(Directory.GetFiles(favDir, "twoopts", SearchOption.AllDirectories).Single())
        Assert.Equal({"OPTION FIELD1=Drive", "OPTION FIELD1=Label"}, saved.Where(Function(l) l.StartsWith("OPTION FIELD1=")).ToArray())
    End Sub

    <Fact>
    Public Sub LocalUsers_InitialProgramWorkingDirectory_ChangesTheWorkingDirectory()
        ' Actions > Terminal Services > Initial Program working directory, answered "C:\work": the
        ' response window tells of the user's working directory, not of the start program (here the
        ' user's path cannot be read, so it tells of that failure).
        Dim rb As ReportFormB = OpenReport("LOCAL USERS", String.Join(vbTab, {"user1", "\\PC1", "User One", "-", "No"}))
        rb.ListView1.Items(0).Selected = True
        Dim drv As New FormsTests.Driver
        drv.When("Form", Sub(f As Form)
                             f.Controls.OfType(Of TextBox).First().Text = "C:\work"
                             Click(f, "OK")
                         End Sub)
        Dim ts As MenuItem = rb.Actions_Top.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Terminal Services")
        ts.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Initial Program working directory").PerformClick()
        drv.Done()
        Dim fr As frmResponse = Application.OpenForms.OfType(Of frmResponse).Single()
        Dim response As String = fr.TextBox1.Text
        fr.Close()
        rb.Close()
        Assert.Contains("TS program initial directory", response)
    End Sub

    ''' <summary>
    ''' A blank line in MyTools.ini: the tools after it are still listed and found, with no error.
    ''' </summary>
    <Fact>
    Public Sub MyTools_ABlankLineLeavesTheToolsAfterIt()
        Dim rb As ReportFormB = OpenReport("EVENTLOG", Record("PC1", "Application", "a"))
        Dim ini As String = GLobals.DefDir & "MyTools.ini"
        File.WriteAllText(ini, "NAME=One" & vbTab & "CMD=a" & vbCrLf & vbCrLf & "NAME=Two" & vbTab & "CMD=b" & vbCrLf)
        Try
            Dim cmd As String = Nothing
            Assert.Empty(LicTests.Messages(Sub()
                                               rb.GetToolsList()
                                               cmd = rb.GetToolToRun("Two")
                                           End Sub))
            Assert.Equal({"&Manage my tools", "One", "Two"}, rb.mytools_main.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
            Assert.Equal("b", cmd)
        Finally
            File.Delete(ini)
            rb.Close()
        End Try
    End Sub

End Class
