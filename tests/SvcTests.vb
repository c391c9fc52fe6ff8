Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' The DevWatch service, started as it is run (mono-service on DevWatchSvc.exe) with its settings in
''' Mono's registry, and talked to on 127.0.0.1:13000 as LANBrowser's clients do.
''' </summary>
<Collection("DevWatch settings and port 13000")>
Public Class SvcTests

    Private Const Days As String = "SUNMONTUEWEDTHUFRISAT"

    ''' <summary>
    ''' Writes the settings the service reads, starts it on DEFDir and waits for its port.
    ''' </summary>
    Friend Shared Function StartService(ByVal defdir As String, ByVal iniLines As String) As Integer
        Directory.CreateDirectory(defdir)
        File.WriteAllText(Path.Combine(defdir, "DWMain.ini"), iniLines)
        Dim k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MelreNor\Devwatch\Settings")
        k.SetValue("DEFDir", defdir & "\")
        k.SetValue("mMailServer", "127.0.0.1")
        k.SetValue("mEmailAccount", "devwatch@localhost")
        k.Close()
        Dim lockfile As String = Path.Combine(defdir, "dw.lock")
        Dim psi As New ProcessStartInfo("mono-service", "-l:" & lockfile & " -d:" & defdir & " " & GetType(DevWatchSvc.DevWatchService).Assembly.Location)
        psi.UseShellExecute = False
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Process.Start(psi).WaitForExit()
        ' Its own listener is up once its log says so (the port may still be held by another).
        Dim logfile As String = Path.Combine(defdir, "Devwatch20.log")
        For i As Integer = 1 To 200
            Thread.Sleep(100)
            If File.Exists(logfile) AndAlso File.ReadAllText(logfile).Contains("Waiting for a connection") Then
                Return CInt(File.ReadAllText(lockfile).Trim)
            End If
        Next
        If File.Exists(lockfile) Then StopService(CInt(File.ReadAllText(lockfile).Trim))
        Throw New Exception("service did not start")
    End Function

    Friend Shared Sub StopService(ByVal pid As Integer)
        Process.Start("kill", "-TERM " & pid).WaitForExit()
        ' Not our child, so WaitForExit can't be had (and Mono's GetProcessById still finds it for
        ' 10 s): wait until /proc has no such process.
        For i As Integer = 1 To 100
            If Not Directory.Exists("/proc/" & pid) Then Exit For
            Thread.Sleep(100)
        Next
    End Sub

    ''' <summary>
    ''' One command per connection, as TCPCli does; returns the reply records (ESC removed).
    ''' </summary>
    Private Shared Function Send(ByVal msg As String) As String()
        Dim c As New TcpClient("127.0.0.1", 13000)
        Dim st As NetworkStream = c.GetStream()
        Dim b() As Byte = Encoding.ASCII.GetBytes(msg)
        st.Write(b, 0, b.Length)
        c.ReceiveTimeout = 15000
        Dim buf(4096) As Byte
        Dim sb As New StringBuilder
        Dim n As Integer = st.Read(buf, 0, buf.Length)
        While n > 0
            sb.Append(Encoding.ASCII.GetString(buf, 0, n))
            n = st.Read(buf, 0, buf.Length)
        End While
        c.Close()
        Return sb.ToString.TrimEnd(Chr(27)).Split(Chr(27))
    End Function

    Private Shared Function EntryLine(ByVal node As String, ByVal service As String, ByVal p1 As String, ByVal mail As String, ByVal interval As String) As String
        Return node & vbTab & service & vbTab & "Y" & vbTab & p1 & vbTab & vbTab & vbTab & "test" & vbTab & "N" & vbTab & "-" & vbTab & mail & vbTab & "-" & vbTab & interval & vbTab & "000000" & vbTab & "000000" & vbTab & Days
    End Function

    <Fact>
    Public Sub AddedEntryIsListedAndItsStatusHasTwentyFields()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "svct1_" & Guid.NewGuid.ToString("N"))
        Dim pid As Integer = StartService(dir, "")
        Try
            Dim add As String = "ADDENTRY:" & vbTab & EntryLine("localhost", "PORTSCANTCP", "1", "-", "000100")
            Assert.Equal("ADDENTRY:Ok", Send(add)(0))
            Assert.StartsWith("Duplicate entry for LOCALHOST/PORTSCANTCP/1", Send(add)(0))

            Dim r As String = Send("REQUESTENTRIES:")(0)
            Assert.StartsWith("REQUESTENTRIES:", r)
            Dim listed() As String = File.ReadAllLines(Mid(r, 16).Replace("\", "/"))
            Assert.Single(listed)
            Assert.StartsWith("LOCALHOST" & vbTab & "PORTSCANTCP" & vbTab, listed(0))

            Thread.Sleep(2500)
            Dim f() As String = Send("GETENTRYSTATUS:" & vbTab & "0")(0).Split(vbTab)
            ' The record after the prefix is the 20 fields LANBrowser reads: status "closed" after the first
            ' check, then the countdown reloaded from "000100" (60 s).
            Assert.Equal(21, f.Length)
            Assert.Equal("closed", f(3))
            Assert.InRange(CInt(f(16)), 55, 60)
            Assert.Equal("0", f(20))

            Assert.Equal("Unknown error", Send("HELLO:")(0))
        Finally
            StopService(pid)
        End Try
    End Sub

    <Fact>
    Public Sub ListenerAnswersAgainAfterACommandWithoutReply()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "svct2_" & Guid.NewGuid.ToString("N"))
        Dim pid As Integer = StartService(dir, "")
        Try
            ' MODENTRY without its tabs throws in the handler, so nothing is queued: dwc1 gives up
            ' after 10 s and the service starts a new listener.
            Assert.Equal(New String() {""}, Send("MODENTRY:"))
            Dim ok As Boolean = False
            For i As Integer = 1 To 50
                Try
                    ok = Send("STOP_TIMER:")(0) = "Stop timer Ok"
                    Exit For
                Catch ex As Exception
                    Thread.Sleep(200)
                End Try
            Next
            Assert.True(ok)
        Finally
            StopService(pid)
        End Try
    End Sub

    <Fact>
    Public Sub PortScanGoesFromOpenToClosedAndMailsTheFailure()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "svct3_" & Guid.NewGuid.ToString("N"))
        Dim port As New TcpListener(IPAddress.Loopback, 23457)
        port.Start()
        Dim smtp As New TcpListener(IPAddress.Loopback, 25)
        smtp.Start()
        Dim mail As New StringBuilder
        Dim smtpThread As New Thread(Sub() SmtpSession(smtp, mail))
        smtpThread.IsBackground = True
        smtpThread.Start()
        Dim pid As Integer = 0
        Try
            pid = StartService(dir, EntryLine("localhost", "PORTSCANTCP", "23457", "ops@localhost", "000001") & vbCrLf)
            Thread.Sleep(2500)
            Dim f() As String = Send("GETENTRYSTATUS:" & vbTab & "0")(0).Split(vbTab)
            Assert.Equal("Open", f(3))
            Assert.Equal("0", f(19))

            port.Stop()
            Thread.Sleep(2500)
            f = Send("GETENTRYSTATUS:" & vbTab & "0")(0).Split(vbTab)
            Assert.Equal("closed", f(3))
            Assert.Equal("1", f(19))

            Assert.True(smtpThread.Join(10000))
            Assert.Contains("RCPT TO: <ops@localhost>", mail.ToString)
            Assert.Contains("Port 23457 on localhost is not open", mail.ToString)
            Dim alarms As String = Send("SENDALARMS:")(0)
            Assert.Contains("PORTSCANTCP" & vbTab & "localhost" & vbTab & "Port 23457 on localhost is not open", File.ReadAllText(Mid(alarms, 13).Replace("\", "/")))
        Finally
            ' The SMTP port goes first: mails still waiting on it would hold the service up.
            port.Stop()
            smtp.Stop()
            If pid > 0 Then StopService(pid)
        End Try
    End Sub

    <Fact>
    Public Sub RemovingEveryEntryIsSavedAtStop()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "svct4_" & Guid.NewGuid.ToString("N"))
        Dim pid As Integer = StartService(dir, EntryLine("localhost", "PORTSCANTCP", "1", "-", "000100") & vbCrLf & EntryLine("localhost", "PORTSCANTCP", "2", "-", "000100") & vbCrLf)
        Try
            Assert.Equal("REMOVEENTRY: 1 removed.", Send("REMOVEENTRY:" & vbTab & "1")(0))
            Assert.Equal("REMOVEENTRY: 0 removed.", Send("REMOVEENTRY:" & vbTab & "0")(0))
        Finally
            StopService(pid)
        End Try
        Assert.Equal("", File.ReadAllText(Path.Combine(dir, "DWMain.ini")))
    End Sub

    <Fact>
    Public Sub FailingLogonLeavesTheLaterEntriesChecked()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "svct5_" & Guid.NewGuid.ToString("N"))
        Const Key As String = "HKEY_LOCAL_MACHINE\Software\MelreNor\Devwatch\Settings"
        Microsoft.Win32.Registry.SetValue(Key, "DWSecurity", 1)
        Microsoft.Win32.Registry.SetValue(Key, "SecurityContext", "ops")
        Dim pid As Integer = 0
        Try
            pid = StartService(dir, EntryLine("localhost", "PORTSCANTCP", "1", "-", "000001") & vbCrLf & EntryLine("localhost", "PORTSCANTCP", "2", "-", "000001") & vbCrLf)
            Thread.Sleep(2500)
            ' advapi32's LogonUser can't be had here: each entry's check fails at its logon.
            Assert.StartsWith("Error:Error Occured in ImpersonateUser()", Send("GETENTRYSTATUS:" & vbTab & "1")(0).Split(vbTab)(3))
        Finally
            If pid > 0 Then StopService(pid)
            Microsoft.Win32.Registry.SetValue(Key, "DWSecurity", 0)
        End Try
    End Sub

    <Fact>
    Public Sub AShortLineOfTheListAddsNoEntry()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "svct6_" & Guid.NewGuid.ToString("N"))
        Dim pid As Integer = StartService(dir, EntryLine("localhost", "PORTSCANTCP", "1", "-", "000100") & vbCrLf & "localhost" & vbTab & "PING" & vbCrLf & EntryLine("localhost", "PORTSCANTCP", "2", "-", "000100") & vbCrLf)
        Try
            Dim r As String = Send("REQUESTENTRIES:")(0)
            Dim listed() As String = File.ReadAllLines(Mid(r, 16).Replace("\", "/"))
            Assert.Equal(2, listed.Length)
            Assert.All(listed, Sub(l) Assert.StartsWith("localhost" & vbTab & "PORTSCANTCP" & vbTab, l))
        Finally
            StopService(pid)
        End Try
    End Sub

    ''' <summary>
    ''' A PING entry's dotted address with an octet above 255 (it passes the IP check) converts to no
    ''' address rather than overflowing the byte it is put in (icmp.dll, which comes next, is Windows').
    ''' </summary>
    <Fact>
    Public Sub PingAddressWithAnOctetAbove255ConvertsToNoAddress()
        Dim convert As Reflection.MethodInfo = GetType(DevWatchSvc.DBIcmpS).GetMethod("convert", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Assert.Equal(0, CInt(convert.Invoke(Nothing, New Object() {"10.0.300.1"})))
        Assert.Equal(0, CInt(convert.Invoke(Nothing, New Object() {"10.0.0.300"})))
    End Sub

    ''' <summary>
    ''' A one-message SMTP server: answers each command and keeps what the client sent. A listener
    ''' stopped before any mail, or a client gone mid-session, ends it quietly (it runs on a thread of its own).
    ''' </summary>
    Friend Shared Sub SmtpSession(ByVal l As TcpListener, ByVal mail As StringBuilder)
        Try
            Using c As TcpClient = l.AcceptTcpClient()
                Dim r As New StreamReader(c.GetStream())
                Dim w As New StreamWriter(c.GetStream())
                w.NewLine = vbCrLf
                w.AutoFlush = True
                w.WriteLine("220 localhost")
                Dim indata As Boolean = False
                Dim line As String = r.ReadLine()
                While line IsNot Nothing
                    SyncLock mail
                        mail.AppendLine(line)
                    End SyncLock
                    If indata Then
                        If line = "." Then
                            indata = False
                            w.WriteLine("250 queued")
                        End If
                    ElseIf line.ToUpper.StartsWith("DATA") Then
                        indata = True
                        w.WriteLine("354 go ahead")
                    ElseIf line.ToUpper.StartsWith("QUIT") Then
                        w.WriteLine("221 bye")
                        Exit While
                    Else
                        w.WriteLine("250 ok")
                    End If
                    line = r.ReadLine()
                End While
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Class
