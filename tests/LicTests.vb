' Tests of LANBRowser's licence and trial (LicModule, frmLicense): activation against the licence-server
' stand-in (stubs/LicenceServer, started as a process on a free loopback port), the trial's days, and expiry.
' They write the registry values they need and remove the trial values afterwards.
Public Class LicTests

    Private Const Expired As String = "This program has expired.  Thank you for trying LANBrowser."

    <Fact>
    Public Sub Activation_IsRefusedByTheLicenceServer()
        Dim settings As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LANBRowser.GLobals.AppRegParmPath)
        settings.DeleteValue("LICKEY", False)
        Dim server As New StandIn()
        Try
            settings.SetValue("LicServer", "127.0.0.1:" & server.Port)
            Dim frm As New LANBRowser.frmLicense
            frm.Show()
            ' An upgrade: the version 1 code goes to the server before anything is stored.
            frm.lbupgrade.Checked = True
            frm.tbupgrade.Text = "abcd-1234-efgh"
            frm.l1.Text = "AAAAA" : frm.l2.Text = "BBBBB" : frm.l3.Text = "CCCCC" : frm.l4.Text = "DDDDD"
            Dim msgs As System.Collections.Generic.List(Of String) = Messages(Sub() frm.bnAddLic.PerformClick())

            Assert.Equal({"Your license is invalid.  Do not include any spaces or dashes(-) in the version 1 license"}, msgs.ToArray())
            Assert.True(server.Received("GET /cgi-bin/verify12.pl?ABCD1234EFGH 200"))
            Assert.NotEqual("Licensed", frm.lblicensestatus.Text)
            Assert.False(LANBRowser.LicModule.GetLicStatus())
            frm.Close()
        Finally
            server.Stop()
            settings.DeleteValue("LicServer", False)
            settings.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Trial_DaysAreCountedFromTheStoredFirstStart()
        ClearTrial()
        Try
            Dim ok As Boolean
            ' The first start stores today's date: no day of the trial is used.
            Assert.Empty(Messages(Sub() ok = LANBRowser.LicModule.SetupAndCheckExpiration()))
            Assert.True(ok)
            Assert.Equal(0, LANBRowser.LicModule.TimeLeft)

            ' A first start 29 days ago is the trial's last day.
            StoreFirstStart(Today.AddDays(-29))
            Assert.Empty(Messages(Sub() ok = LANBRowser.LicModule.SetupAndCheckExpiration()))
            Assert.True(ok)
            Assert.Equal(29, LANBRowser.LicModule.TimeLeft)
            Dim frm As New LANBRowser.frmLicense
            frm.Show()
            Assert.Equal("Not Licensed ( 1 days remaining)", frm.lblicensestatus.Text)
            frm.Close()
        Finally
            ClearTrial()
        End Try
    End Sub

    <Fact>
    Public Sub Trial_ExpiredStopsTheStart()
        ClearTrial()
        Try
            Dim ok As Boolean = True
            StoreFirstStart(Today.AddDays(-30))
            Assert.Equal({Expired}, Messages(Sub() ok = LANBRowser.LicModule.SetupAndCheckExpiration()).ToArray())
            Assert.False(ok)

            ' Once expired, a new first-start date does not open the trial again.
            StoreFirstStart(Today)
            ok = True
            Assert.Equal({Expired}, Messages(Sub() ok = LANBRowser.LicModule.SetupAndCheckExpiration()).ToArray())
            Assert.False(ok)
        Finally
            ClearTrial()
        End Try
    End Sub

    ' Stores a first-start date through the program's own routine (LicModule.CreateNewDateKey, key ddMMyyyy).
    Private Shared Sub StoreFirstStart(ByVal d As Date)
        Dim m As System.Reflection.MethodInfo = GetType(LANBRowser.LicModule).GetMethod("CreateNewDateKey", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Static)
        m.Invoke(Nothing, New Object() {d.ToString("ddMMyyyy"), ""})
    End Sub

    ' Removes the trial's first-start values, its expiry mark and the expiry file. The start sets the
    ' system log before the trial check, which logs; a log is given here if no test has set one.
    Private Shared Sub ClearTrial()
        If LANBRowser.GLobals.Systemlog Is Nothing Then LANBRowser.GLobals.Systemlog = Path.Combine(Path.GetTempPath(), "lictests.log")
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LANBRowser.GLobals.AppRegParmPath).Close()
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software").Close()
        For Each hive As Microsoft.Win32.RegistryKey In {Microsoft.Win32.Registry.LocalMachine, Microsoft.Win32.Registry.CurrentUser}
            Dim k As Microsoft.Win32.RegistryKey = hive.OpenSubKey("Software\MelreNor", True)
            If Not k Is Nothing Then k.DeleteValue("ApplicationVerInfo", False) : k.Close()
        Next
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\MelreNor\LANBrowser\Service_U", False)
        File.Delete(Environment.SystemDirectory & "\fsb2cklf.dll")
    End Sub

    ' Runs act and closes each message box it shows on this thread (Mono's MessageBoxForm), returning their texts.
    Friend Shared Function Messages(ByVal act As Action) As System.Collections.Generic.List(Of String)
        Dim got As New System.Collections.Generic.List(Of String)
        Dim t As New System.Windows.Forms.Timer()
        t.Interval = 200
        AddHandler t.Tick, Sub()
                               Dim open As New System.Collections.Generic.List(Of System.Windows.Forms.Form)
                               For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                                   open.Add(f)
                               Next
                               For Each f As System.Windows.Forms.Form In open
                                   If f.GetType().Name = "MessageBoxForm" AndAlso Not f.InvokeRequired Then
                                       got.Add(CStr(f.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).GetValue(f)))
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return got
    End Function

    ' The licence-server stand-in as a process of its own; it writes each request it answers to its output.
    Private Class StandIn
        Private ReadOnly proc As System.Diagnostics.Process
        Private ReadOnly lines As New System.Collections.Generic.List(Of String)
        Public ReadOnly Port As Integer

        Public Sub New()
            ' A port that is free now, so that test runs side by side don't meet.
            Dim probe As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
            probe.Start()
            Port = CType(probe.LocalEndpoint, System.Net.IPEndPoint).Port
            probe.Stop()
            Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenceServer.exe")
            Dim psi As New System.Diagnostics.ProcessStartInfo(exe, Port.ToString())
            If Not Type.GetType("Mono.Runtime") Is Nothing Then psi = New System.Diagnostics.ProcessStartInfo("mono", """" & exe & """ " & Port)
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            proc = System.Diagnostics.Process.Start(psi)
            AddHandler proc.OutputDataReceived, Sub(s, e)
                                                    SyncLock lines
                                                        If Not e.Data Is Nothing Then lines.Add(e.Data)
                                                    End SyncLock
                                                End Sub
            proc.BeginOutputReadLine()
            If Not Received("Listening on http://127.0.0.1:" & Port & "/") Then
                [Stop]()
                Assert.Fail("The licence-server stand-in did not start on port " & Port)
            End If
        End Sub

        Public Function Received(ByVal line As String) As Boolean
            For i As Integer = 1 To 50
                SyncLock lines
                    If lines.Contains(line) Then Return True
                End SyncLock
                System.Threading.Thread.Sleep(100)
            Next
            Return False
        End Function

        Public Sub [Stop]()
            proc.Kill()
            proc.WaitForExit()
        End Sub
    End Class

End Class
