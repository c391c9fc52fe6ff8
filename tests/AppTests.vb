' Tests of DevWatchApp's console (Form1) as DWMain.main opens it: the entry list loaded from DEFDir and
' saved, checks run from the Devices and Timer menus with their alert rows and mail, the server that
' answers LANBrowser on 127.0.0.1:13000 and its restart, the notification menus and My Tools.
' Each test works in a folder of its own under /tmp; the SMTP server on 127.0.0.1:25 is the test's own.
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports DevWatchApp

<Collection("DevWatch settings and port 13000")>
Public Class AppTests

    Private Shared Function NewDir() As String
        Dim d As String = Path.Combine("/tmp", "apptests_" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(d)
        Return d & "\"
    End Function

    ''' <summary>A DWMain.ini line: node, service, active, param1..3, description, popup, send, mail, action, interval, start, end, days.</summary>
    Private Shared Function Entry(ByVal node As String, ByVal service As String, ByVal p1 As String, Optional ByVal mail As String = "-", Optional ByVal interval As String = "000030", Optional ByVal popup As String = "N") As String
        Return String.Join(vbTab, {node, service, "Y", p1, "", "", "-", popup, "-", mail, "-", interval, "", "", "SUNMONTUEWEDTHUFRISAT"})
    End Function

    ''' <summary>
    ''' Opens the console as DWMain.main does once the settings are read: DEFDir holds DWMain.ini.
    ''' </summary>
    Private Shared Function OpenConsole(ByVal defdir As String, ByVal ParamArray lines() As String) As Form1
        Prepare(defdir, lines)
        Dim f As New Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Sub Prepare(ByVal defdir As String, ByVal ParamArray lines() As String)
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(DWMain.RegPath).Close()
        File.WriteAllLines(defdir & "DWMain.ini", lines)
        DWMain.DEFDir = defdir
        DevWatchSvc.DWGMod.DEFDir = defdir
        DWMain.ThisMachine = Environment.MachineName
        DWGMod.MyLogfile = defdir & "Devwatch20.log"
        DWMain.UsingCommandLIne = False
        DWMain.Entries = Nothing
    End Sub

    ''' <summary>Closes the console and waits until its server has let port 13000 go.</summary>
    Private Shared Sub CloseConsole(ByVal f As Form1)
        f.Close()
        For i As Integer = 1 To 50
            Try
                Using c As New TcpClient("127.0.0.1", 13000)
                End Using
                Pump(100)
            Catch ex As SocketException
                Exit Sub
            End Try
        Next
    End Sub

    Private Shared Sub Click(ByVal f As Form, ByVal item As String)
        CType(f.GetType().GetProperty(item, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MenuItem).PerformClick()
    End Sub

    Private Shared Sub SelectRows(ByVal f As Form1, ByVal ParamArray rows() As Integer)
        For Each it As ListViewItem In f.ListView1.Items
            it.Selected = rows.Contains(it.Index)
        Next
    End Sub

    Private Shared Sub Pump(ByVal ms As Integer)
        Dim till As Date = Now.AddMilliseconds(ms)
        While Now < till
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' One message to the console's server, as LANBrowser sends it; the form keeps pumping meanwhile.
    ''' Returns what came back within the wait (the server answers once its handler has queued a reply).
    ''' </summary>
    Private Shared Function Send(ByVal msg As String) As String
        Dim reply As New StringBuilder
        Dim io As New Thread(Sub()
                                 Try
                                     Using c As New TcpClient("127.0.0.1", 13000)
                                         Dim s As NetworkStream = c.GetStream()
                                         Dim b() As Byte = Encoding.ASCII.GetBytes(msg)
                                         s.Write(b, 0, b.Length)
                                         s.ReadTimeout = 3000
                                         Dim buf(4095) As Byte
                                         Dim n As Integer = s.Read(buf, 0, buf.Length)
                                         While n > 0
                                             SyncLock reply
                                                 reply.Append(Encoding.ASCII.GetString(buf, 0, n))
                                             End SyncLock
                                             n = s.Read(buf, 0, buf.Length)
                                         End While
                                     End Using
                                 Catch ex As Exception
                                 End Try
                             End Sub)
        io.Start()
        While io.IsAlive
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return reply.ToString()
    End Function

    ''' <summary>What the SMTP session has had so far, once it holds text (at most 10 s).</summary>
    Private Shared Function MailWith(ByVal mail As StringBuilder, ByVal text As String) As String
        Dim till As Date = Now.AddSeconds(10)
        Do
            Pump(50)
            SyncLock mail
                If mail.ToString().Contains(text) Or Now > till Then Return mail.ToString()
            End SyncLock
        Loop
    End Function

    Private Shared Sub WaitForServer()
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", 13000)
                End Using
                Pump(300)
                Exit Sub
            Catch ex As SocketException
                Pump(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Answers the next prompt (InputBox or MsgBox) of the program: types the text, if any, and presses its Ok/Yes button (or the one named).
    ''' </summary>
    Private Shared Function Answer(ByVal text As String, Optional ByVal button As String = "OK|YES") As System.Windows.Forms.Timer
        Dim t As New System.Windows.Forms.Timer()
        t.Interval = 150
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If TypeOf f Is Form1 OrElse f.GetType().Name = "frmPopup" OrElse Not f.Modal Then Continue For
                                   For Each c As Control In f.Controls
                                       If TypeOf c Is TextBox AndAlso text IsNot Nothing Then c.Text = text
                                   Next
                                   For Each c As Control In f.Controls
                                       If TypeOf c Is Button AndAlso button.Split("|"c).Contains(c.Text.Replace("&", "").ToUpper) Then
                                           CType(c, Button).PerformClick()
                                           Exit Sub
                                       End If
                                   Next
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    <Fact>
    Public Sub EntryList_IsLoadedAtStartAndSavedBack()
        Dim d As String = NewDir()
        ' The short line between the two entries is no record: it adds no row.
        Dim f As Form1 = OpenConsole(d, Entry("host1", "PING", "30"), "host3" & vbTab & "PING", Entry("host2", "PORTSCANTCP", "8080"))
        Try
            Assert.Equal(2, f.ListView1.Items.Count)
            Assert.Equal("host2", f.ListView1.Items(1).Text)
            Assert.Equal("PORTSCANTCP", f.ListView1.Items(1).SubItems(1).Text)

            DWMain.CurrentDefault = d & "saved.ini"
            Click(f, "Save_file")
            Dim back() As DWGMod.DWEntries = Nothing
            Assert.Equal("Ok", New DWDeviceList().LoadEntryList(d & "saved.ini", back))
            Assert.Equal({"host1", "host2"}, back.Select(Function(x) x.node).ToArray())
            Assert.Equal({"30", "8080"}, back.Select(Function(x) x.param1).ToArray())
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub Print_GivesThePrintDialogTheListAsText()
        Dim f As Form1 = OpenConsole(NewDir(), Entry("host1", "PING", "30"))
        Try
            Dim printed() As String = ReportTests.PrintedLines(Sub() Click(f, "print_file"))
            Assert.StartsWith("Device", printed(0))
            Assert.StartsWith("host1", printed(1))
            ' With no page settings (no Page Setup before) Mono's print stops with a NullReferenceException.
            Assert.NotNull(CType(GetType(Form1).GetProperty("pdoc", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Drawing.Printing.PrintDocument).DefaultPageSettings)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub Start_WithLANBrowsersListFile_LoadsItAndDeletesTheTemporaryFile()
        Dim d As String = NewDir()
        Dim list As String = d & "~tmp4711.tmp"
        File.WriteAllLines(list, {Entry("host9", "HTTPGET", "/index.html")})
        Prepare(d, Entry("host1", "PING", "30"))
        ' DEVWatchapp.exe <file>, as LANBrowser starts it: main keeps the words of its command line.
        DWMain.UsingCommandLIne = True
        DWMain.CommandLineString = {list}
        Dim f As New Form1
        Try
            f.Show()
            Application.DoEvents()
            Assert.Equal({"host9"}, DWMain.Entries.Select(Function(x) x.node).ToArray())
            Assert.Equal(list, DWMain.CurrentDefault)
            Assert.False(File.Exists(list))
        Finally
            DWMain.UsingCommandLIne = False
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub Add_PutsTheDialogsEntryOnTheList()
        Dim d As String = NewDir()
        Dim f As Form1 = OpenConsole(d, Entry("host1", "PING", "30"))
        Dim t As New System.Windows.Forms.Timer()
        t.Interval = 150
        AddHandler t.Tick, Sub()
                               For Each o As Form In Application.OpenForms
                                   If TypeOf o Is frmEntryAdd Then
                                       Dim a As frmEntryAdd = CType(o, frmEntryAdd)
                                       a.tbnode.Text = "web1"
                                       a.cbServ.SelectedItem = "PORTSCANTCP"
                                       a.tbParm1.Text = "443"
                                       a.bnOK.PerformClick()
                                       Exit Sub
                                   End If
                               Next
                           End Sub
        Try
            t.Start()
            Click(f, "add_devices")
            t.Stop()
            Assert.Equal(2, DWMain.Entries.Length)
            Assert.Equal({"web1", "PORTSCANTCP", "443", "000500"}, {DWMain.Entries(1).node, DWMain.Entries(1).service, DWMain.Entries(1).param1, DWMain.Entries(1).interval})
            Assert.Equal("web1", f.ListView1.Items(1).Text)
            Assert.Equal("2 entries", f.Controls.OfType(Of StatusBar).First().Panels(0).Text)
        Finally
            t.Dispose()
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub HttpGet_FailsWithAlertRowAndMail_ThenRecoversWithMail()
        Dim d As String = NewDir()
        Dim site As String = "127.0.0.1:18913"
        DWGMod.MailStuff._mMailServer = "127.0.0.1"
        DWGMod.MailStuff._mEmailAccount = "devwatch@example.org"
        DWMain.NotifyEnable = True
        Dim smtp As New TcpListener(IPAddress.Loopback, 25)
        smtp.Start()
        Dim mail As New StringBuilder
        Dim smtpThread As New Thread(Sub()
                                         SvcTests.SmtpSession(smtp, mail)
                                         SvcTests.SmtpSession(smtp, mail)
                                     End Sub)
        smtpThread.IsBackground = True
        smtpThread.Start()
        Dim f As Form1 = OpenConsole(d, Entry(site, "HTTPGET", "/", "ops@example.org"))
        Dim web As New HttpListener
        Try
            SelectRows(f, 0)
            Click(f, "runselectedEntries_devices")
            Assert.Equal("HTTPGET for " & site & "/ could not open the page", f.lvAlerts.Items(0).SubItems(4).Text)
            Assert.Contains("ops@example.org>", MailWith(mail, "could not open the page"))

            web.Prefixes.Add("http://" & site & "/")
            web.Start()
            web.BeginGetContext(Sub(r) web.EndGetContext(r).Response.Close(), Nothing)
            Click(f, "runselectedEntries_devices")
            Assert.Equal("Ok", f.ListView1.Items(0).SubItems(2).Text)
            Assert.Equal(0, f.lvAlerts.Items.Count)
            Assert.False(DWMain.Entries(0).CurrentlyAlerted)
            Assert.Contains("HTTPGET / on " & site & " is Ok again", MailWith(mail, "is Ok again"))
        Finally
            DWMain.NotifyEnable = False
            web.Close()
            smtp.Stop()
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub SavedList_ChecksEachEntryOfItsList_AndShowsHowManyFailed()
        Dim d As String = NewDir()
        File.WriteAllLines(d & "list.ini", {Entry("127.0.0.1", "PORTSCANTCP", "18916"), Entry("127.0.0.1:18917", "HTTPGET", "/")})
        Dim svc As New TcpListener(IPAddress.Loopback, 18916)
        svc.Start()
        Dim f As Form1 = OpenConsole(d, Entry("localhost", "SAVED LIST", d & "list.ini"))
        Try
            SelectRows(f, 0)
            Click(f, "runselectedEntries_devices")
            Assert.Equal("1 of 2 failed", f.ListView1.Items(0).SubItems(2).Text)
            Assert.Equal({"HTTPGET for 127.0.0.1:18917/ could not open the page"}, f.lvAlerts.Items.Cast(Of ListViewItem).Select(Function(a) a.SubItems(4).Text).ToArray())
        Finally
            svc.Stop()
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub RunSelected_AsAnotherUser_TriesEachEntryThoughTheLogonFails()
        Dim d As String = NewDir()
        Dim f As Form1 = OpenConsole(d, Entry("127.0.0.1", "PORTSCANTCP", "18918"), Entry("127.0.0.1", "PORTSCANTCP", "18919"))
        DWMain.UseImpersonation = True
        Try
            SelectRows(f, 0, 1)
            Click(f, "runselectedEntries_devices")
            ' Here LogonUser (advapi32) fails: each entry's row says so, the second as well.
            Assert.All(f.ListView1.Items.Cast(Of ListViewItem), Sub(i) Assert.StartsWith("Error: Error Occured in ImpersonateUser()", i.SubItems(2).Text))
        Finally
            DWMain.UseImpersonation = False
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub StartTimerCommand_MakesTheTimerCheckAnEntryWhenItsIntervalRunsOut()
        Dim d As String = NewDir()
        Dim f As Form1 = OpenConsole(d, Entry("127.0.0.1", "PORTSCANTCP", "18914", interval:="000001"))
        Try
            WaitForServer()
            Assert.Equal("Start timer Ok" & Chr(27), Send("START_TIMER:"))
            Pump(2500)
            Click(f, "Stop_Timer")
            Assert.Equal("closed", f.ListView1.Items(0).SubItems(2).Text)
            Assert.Equal(1, f.lvAlerts.Items.Count)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub Server_AnswersAddEntryAndRequestEntries()
        Dim d As String = NewDir()
        Dim f As Form1 = OpenConsole(d, Entry("host1", "PING", "30"))
        Try
            WaitForServer()
            Dim fields As String = String.Join(vbTab, {"host2", "PORTSCANTCP", "Y", "8080", "", "", "Web", "N", "-", "-", "-", "000100", "", "", "MONTUE"})
            Assert.Equal("ADDENTRY:Ok" & Chr(27), Send("ADDENTRY:" & vbTab & fields))
            Assert.Equal(2, f.ListView1.Items.Count)
            Assert.StartsWith("Duplicate entry for host2/PORTSCANTCP/8080", Send("ADDENTRY:" & vbTab & fields))

            Dim reply As String = Send("REQUESTENTRIES:")
            Assert.StartsWith("REQUESTENTRIES:" & d & "~tmp", reply)
            Dim lines() As String = File.ReadAllLines(reply.Substring(15).TrimEnd(Chr(27)))
            Assert.Equal(2, lines.Length)
            Assert.Equal(20, lines(1).Split(CChar(vbTab)).Length)
            Assert.StartsWith("host2" & vbTab & "PORTSCANTCP" & vbTab, lines(1))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub RunEntryCommand_ChecksTheEntryOfThatNumber_AndAnswersWithItsPopupShown()
        Dim d As String = NewDir()
        Dim f As Form1 = OpenConsole(d, Entry("127.0.0.1", "PORTSCANTCP", "18919", popup:="Y"), Entry("127.0.0.1", "PORTSCANTCP", "18918"))
        Try
            WaitForServer()
            ' A click on the Param1 column puts entry 1 on the first row.
            GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ListView1, {New ColumnClickEventArgs(4)})
            Assert.EndsWith("RUNENTRY Ok" & Chr(27), Send("RUNENTRY:" & vbTab & "0"))
            Assert.Equal({"18918|-", "18919|closed"}, f.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(4).Text & "|" & i.SubItems(2).Text).ToArray())
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub Server_StartsAgainAfterACommandFails()
        Dim d As String = NewDir()
        Dim f As Form1 = OpenConsole(d)
        Try
            WaitForServer()
            ' A MODENTRY without its fields makes the handler throw: the server thread ends and restarts.
            Send("MODENTRY:")
            WaitForServer()
            Dim fields As String = String.Join(vbTab, {"host3", "PING", "Y", "30", "30", "", "-", "N", "-", "-", "-", "000100", "", "", "MON"})
            Assert.Equal("ADDENTRY:Ok" & Chr(27), Send("ADDENTRY:" & vbTab & fields))
            Assert.Contains("Restarting Server Thread", f.ListBox1.Items.Cast(Of String))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub NotificationAndDescriptionMenus_ChangeEverySelectedEntry()
        Dim d As String = NewDir()
        Dim f As Form1 = OpenConsole(d, Entry("host1", "PING", "30"), Entry("host2", "PING", "30"), Entry("host3", "PING", "30"))
        Dim t As System.Windows.Forms.Timer = Nothing
        Try
            Dim desc1 As String = DWMain.Entries(1).Description
            SelectRows(f, 0, 2)
            t = Answer("ops@example.org")
            ' Each menu shows the changed rows anew, which leaves them unselected.
            Click(f, "setemail")
            SelectRows(f, 0, 2)
            Click(f, "setDesc")
            SelectRows(f, 0, 2)
            Click(f, "setpopup")
            t.Stop()
            Assert.Equal({"ops@example.org", "", "ops@example.org"}, DWMain.Entries.Select(Function(x) x.mailuser).ToArray())
            Assert.Equal({"ops@example.org", desc1, "ops@example.org"}, DWMain.Entries.Select(Function(x) x.Description).ToArray())
            Assert.Equal({True, False, True}, DWMain.Entries.Select(Function(x) x.popup).ToArray())
            Assert.Equal("ops@example.org", f.ListView1.Items(2).SubItems(11).Text)
        Finally
            If t IsNot Nothing Then t.Dispose()
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub MyTools_AddedToolIsSavedAndRunsForTheSelectedEntry()
        Dim d As String = NewDir()
        Dim f As Form1 = OpenConsole(d, Entry("host1", "PING", "30"))
        ' A command line as a user types it here: the tool's path with /.
        Dim tool As String = d.Replace("\", "/") & "lister"
        File.WriteAllText(tool, "#!/bin/sh" & vbLf & "echo ""$@"" > " & d.Replace("\", "/") & "out.txt" & vbLf)
        Process.Start("chmod", "+x " & tool).WaitForExit()
        Dim tools As New frmMyTools
        Dim t As New System.Windows.Forms.Timer()
        t.Interval = 150
        AddHandler t.Tick, Sub()
                               For Each o As Form In Application.OpenForms
                                   If TypeOf o Is frmToolEdit Then
                                       CType(o, frmToolEdit).tbname.Text = "Lister"
                                       CType(o, frmToolEdit).tbcmd.Text = tool & " $device"
                                       CType(o, frmToolEdit).bnok.PerformClick()
                                       Exit Sub
                                   End If
                               Next
                           End Sub
        Try
            tools.Show()
            t.Start()
            tools.bnAdd.PerformClick()
            t.Stop()
            Assert.Equal({"NAME=Lister" & vbTab & "CMD=" & tool & " $device"}, File.ReadAllLines(d & "DWTools.ini"))
            f.GetToolsList()
            Dim menu As MenuItem = CType(GetType(Form1).GetProperty("MyTools", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MenuItem)
            Assert.Equal({"&Manage my tools", "Lister"}, menu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
            SelectRows(f, 0)
            t = Answer(Nothing)
            menu.MenuItems(1).PerformClick()
            Pump(1000)
            Assert.Equal("host1", File.ReadAllText(d & "out.txt").Trim())
        Finally
            t.Dispose()
            tools.Close()
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub Options_WindowPositionAndCustomEntries_AreReadUnderTheNamesTheyAreSavedUnder()
        Dim d As String = NewDir()
        Dim f As Form1 = OpenConsole(d)
        Dim o As New frmSettings
        o.Show()
        o.tbTout.Text = "45"
        o.bnOK.PerformClick()
        o.Close()
        f.Location = New Drawing.Point(123, 77)
        CloseConsole(f)
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\" & DWMain.RegPath, "DEFDir", d)
        GetType(Form1).Assembly.GetType("DevWatchApp.DWMain").GetMethod("GetRegistrySettings", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        Assert.Equal("45", DWMain.Default_tout)
        f = OpenConsole(NewDir())
        Dim ce As New frmCustomEntry
        Dim cl As New frmCustom
        Try
            ' Mono centres a CenterScreen window after its Load: the position Load read is set again.
            GetType(Form1).GetMethod("GetFormLocationAndSize", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
            Assert.Equal(123, f.Location.X)
            ce.Show()
            ce.tbname.Text = "chk"
            ce.tbapp.Text = "chk.sh"
            ce.tboutput.Text = "chk.out"
            ce.tbclausetext.Text = "ok"
            ce.Button1.PerformClick()
            cl.Show()
            Assert.Equal({"chk"}, cl.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        Finally
            ce.Close()
            cl.Close()
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub Options_MailPassword_IsNotSavedAsItIsTyped_AndIsReadBack()
        Dim f As Form1 = OpenConsole(NewDir())
        Dim o As New frmSettings
        Try
            o.Show()
            o.tbMailPwd.Text = "Secret9m"
            o.bnOK.PerformClick()
            Assert.NotEqual("Secret9m", Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\" & DWMain.RegPath, "mPassword", Nothing))
            DWGMod.MailStuff._mPassword = Nothing
            GetType(Form1).Assembly.GetType("DevWatchApp.DWMain").GetMethod("GetMailRegSettings", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
            Assert.Equal("Secret9m", DWGMod.MailStuff._mPassword)
        Finally
            o.Close()
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub Remove_AfterSortingTheList_RemovesTheEntryOfTheSelectedRow()
        Dim f As Form1 = OpenConsole(NewDir(), Entry("host1", "PING", "30"), Entry("host2", "PING", "20"), Entry("host3", "PING", "10"))
        Try
            ' A click on the Param1 column puts host3 (entry 2) on the first row.
            GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ListView1, {New ColumnClickEventArgs(4)})
            SelectRows(f, 0)
            Click(f, "Remove_Devices")
            Assert.Equal({"host1", "host2"}, DWMain.Entries.Select(Function(x) x.node).ToArray())
            Assert.Equal({"host2|1", "host1|0"}, f.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & CStr(i.Tag)).ToArray())
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub New_WithEntriesListedAndAnEmptyLog_AsksBeforeClearingThem()
        Dim f As Form1 = OpenConsole(NewDir(), Entry("host1", "PING", "30"))
        Dim t As System.Windows.Forms.Timer = Answer(Nothing, "NO")
        Try
            f.ListBox1.Items.Clear()
            Click(f, "new_file")
            Assert.Equal(1, f.ListView1.Items.Count)
            Assert.Equal({"host1"}, DWMain.Entries.Select(Function(x) x.node).ToArray())
        Finally
            t.Dispose()
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub AlertWindow_ShowsEachAlertOnce_AndTheAlertsRaisedWhileItIsOpen()
        Dim f As Form1 = OpenConsole(NewDir(), Entry("127.0.0.1", "PORTSCANTCP", "18921"), Entry("127.0.0.1", "PORTSCANTCP", "18922"))
        Try
            SelectRows(f, 0)
            Click(f, "runselectedEntries_devices")
            Click(f, "alerts_view")
            Dim fa As frmAlerts = Application.OpenForms.OfType(Of frmAlerts).First()
            Assert.Equal(1, fa.lvAlerts.Items.Count)
            SelectRows(f, 1)
            Click(f, "runselectedEntries_devices")
            Assert.Equal(2, f.lvAlerts.Items.Count)
            Assert.Equal(f.lvAlerts.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(4).Text).ToArray(), fa.lvAlerts.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(4).Text).ToArray())
            fa.Close()
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub RemoveEntryCommand_KeepsEachRowOnItsOwnEntry()
        Dim f As Form1 = OpenConsole(NewDir(), Entry("host1", "PING", "30"), Entry("host2", "PING", "30"), Entry("host3", "PING", "30"))
        Try
            WaitForServer()
            Assert.Equal("REMOVEENTRY: 0 removed." & Chr(27), Send("REMOVEENTRY:" & vbTab & "0"))
            Assert.Equal({"host2", "host3"}, f.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) DWMain.Entries(CInt(Val(i.Tag))).node).ToArray())
        Finally
            CloseConsole(f)
        End Try
    End Sub
End Class
