' Tests of LANBrowser's DevWatch menu windows against the DevWatch service as it runs (mono-service, started
' by SvcTests.StartService) on 127.0.0.1:13000: an entry sent from the add dialog, then read back in
' the entries, alarms and events windows as Form1 opens them.
Imports System.Collections.Generic
Imports System.Threading
Imports System.Windows.Forms
Imports LANBRowser

<Collection("DevWatch settings and port 13000")>
Public Class DwClientTests

    ''' <summary>
    ''' Runs act; each response dialog or message box shown meanwhile on this thread is read and
    ''' closed. Returns their texts.
    ''' </summary>
    Private Shared Function Shown(ByVal act As Action) As List(Of String)
        Dim got As New List(Of String)
        Dim t As New System.Windows.Forms.Timer()
        t.Interval = 200
        AddHandler t.Tick, Sub()
                               Dim open As New List(Of Form)
                               For Each f As Form In Application.OpenForms
                                   open.Add(f)
                               Next
                               For Each f As Form In open
                                   If TypeOf f Is frmResponse AndAlso f.Visible Then
                                       got.Add(CType(f, frmResponse).TextBox1.Text)
                                       f.Close()
                                   ElseIf f.GetType().Name = "MessageBoxForm" Then
                                       got.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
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

    <Fact>
    Public Sub EntryAddedThroughTheDialogIsListedAndAlarmed()
        If GLobals.Systemlog Is Nothing Then GLobals.Systemlog = "/tmp/dwclient_sys.log"
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath).Close()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "dwcl_" & Guid.NewGuid.ToString("N"))
        Dim pid As Integer = SvcTests.StartService(dir, "")
        Try
            ' As Send To DevWatch opens it for one selected device.
            DWMod.DWDevices = New String() {"localhost"}
            DWMod.DEVWatch_Default_Parms.service = "PING"
            DWMod.DEVWatch_Default_Parms.UseDefault = True
            Dim add As New frmDWAdd
            add.Show()
            add.cbServ.SelectedItem = "PORTSCANTCP"
            add.tbParm1.Text = "23459"
            add.m3.Text = "00"
            add.s3.Text = "01"
            ' CheckIfRunning must find the service's mono process, or nothing is sent.
            Assert.Equal(New String() {"ADDENTRY:Ok" & vbCrLf}, Shown(Sub() add.bnOK.PerformClick()).ToArray)
            add.Close()

            ' Nothing listens on that port: the service's first check raises the alarm.
            Thread.Sleep(3000)
            Dim en As New frmDWEntries
            en.Show()
            Assert.Equal(1, en.ListView1.Items.Count)
            Assert.Equal("LOCALHOST", en.ListView1.Items(0).Text)
            Assert.Equal("PORTSCANTCP", en.ListView1.Items(0).SubItems(1).Text)
            Assert.Equal("closed", en.ListView1.Items(0).SubItems(2).Text)
            en.Close()

            Dim al As New frmDWAlarms
            al.Show()
            Assert.Equal(1, al.lvAlarms.Items.Count)
            ' Date, Time, Service, Node, Text.
            Assert.Equal(Date.Today, CDate(al.lvAlarms.Items(0).Text).Date)
            Assert.Equal("PORTSCANTCP", al.lvAlarms.Items(0).SubItems(2).Text)
            Assert.Equal("Port 23459 on LOCALHOST is not open", al.lvAlarms.Items(0).SubItems(4).Text)
            al.Close()

            ' The service keeps no events here (no event log): the window gets an empty file.
            Dim msgs As List(Of String) = Shown(Sub() Call New frmDwEvents().Show())
            Assert.Single(msgs)
            Assert.Matches("^Events:.*~tmp\d+\.tmp is empty$", msgs(0))
        Finally
            SvcTests.StopService(pid)
        End Try
    End Sub

    ''' <summary>
    ''' An events file with an empty line before its end: the events after that line are listed too.
    ''' </summary>
    <Fact>
    Public Sub EventsFileWithAnEmptyLineIsReadToItsEnd()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllLines(file, {"E1" & vbTab & "PING", "", "E2" & vbTab & "PING"})
        Dim ev As New frmDwEvents
        Dim read As Reflection.MethodInfo = GetType(frmDwEvents).GetMethod("n_Addevents", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Shown(Sub() read.Invoke(ev, New Object() {file}))
        Dim last As String = ev.ListView2.Items(ev.ListView2.Items.Count - 1).Text
        ev.Dispose()
        Assert.Equal("E2", last)
    End Sub

    <Fact>
    Public Sub MultiAddSendsADeviceWithoutAServiceNoneOfThePreviousOne()
        If GLobals.Systemlog Is Nothing Then GLobals.Systemlog = "/tmp/dwclient_sys.log"
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath).Close()
        Dim pid As Integer = SvcTests.StartService(Path.Combine(Path.GetTempPath(), "dwcl_" & Guid.NewGuid.ToString("N")), "")
        Try
            ' "device/service" gives that device its service; an item without "/" gives none.
            DWMod.DWDevices = New String() {"localhost/cron", "localhost"}
            DWMod.DEVWatch_Default_Parms.service = "SERVICEMONITOR"
            DWMod.DEVWatch_Default_Parms.UseDefault = True
            Dim add As New frmDWAddMulti
            add.Show()
            Assert.Equal(New String() {"ADDENTRY:Ok" & vbCrLf & "ADDENTRY:Ok" & vbCrLf}, Shown(Sub() add.bnOK.PerformClick()).ToArray)
            add.Close()
        Finally
            SvcTests.StopService(pid)
        End Try
    End Sub

    <Fact>
    Public Sub AddDialogForACpuEntryShowsItsThreshold()
        DWMod.DWDevices = New String() {"localhost"}
        DWMod.DEVWatch_Default_Parms.service = "CPU UTILIZATION"
        DWMod.DEVWatch_Default_Parms.UseDefault = True
        Dim add As New frmDWAdd
        add.Show()
        Assert.True(add.tbthresh.Visible)
        Assert.Equal("80", add.tbthresh.Text)
        add.Close()
    End Sub

    <Fact>
    Public Sub ReplyInTwoPartsWhoseLastRecordHasNoSeparatorIsRaisedOnceWhole()
        ' A reply in two parts 300 ms apart whose last record has no ESC after it, the connection
        ' closed after it as the services do: each client must raise that whole record once and return.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 13000)
        l.Start()
        Dim serve As New Thread(Sub()
                                    Try
                                        For Each r As String In New String() {"SENDALARMS: /tmp/a.txt", "SENDEVENTS: /tmp/e.txt"}
                                            Using c As Net.Sockets.TcpClient = l.AcceptTcpClient()
                                                Dim buf(255) As Byte
                                                c.GetStream().Read(buf, 0, buf.Length)
                                                c.GetStream().Write(Text.Encoding.ASCII.GetBytes(r), 0, 15)
                                                Thread.Sleep(300)
                                                c.GetStream().Write(Text.Encoding.ASCII.GetBytes(r), 15, r.Length - 15)
                                            End Using
                                        Next
                                    Catch ex As Exception
                                        ' The listener was stopped.
                                    End Try
                                End Sub)
        serve.IsBackground = True
        serve.Start()
        Try
            GLobals.DWAlarmForm = New Form
            GLobals.DWEventForm = New Form
            Dim got As New List(Of String)
            Dim a As New TCPClA
            AddHandler a.AddAlarms, Sub(s) If got.Count < 3 Then got.Add(s) Else Throw New Exception("raised again")
            a.SendTCP("SENDALARMS:")
            Dim e As New TCPCli
            AddHandler e.Addevents, Sub(s) If got.Count < 3 Then got.Add(s) Else Throw New Exception("raised again")
            e.SendTCP("SENDEVENTS:")
            Assert.Equal(New String() {"/tmp/a.txt", "/tmp/e.txt"}, got.ToArray)
        Finally
            l.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The entries reply arriving in two parts 300 ms apart, the service closing the connection after
    ''' it as it does: the whole reply is read, and the entry in the file it names is listed.
    ''' </summary>
    <Fact>
    Public Sub EntriesReplyInTwoPartsIsReadWhole()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath).Close()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, String.Join(vbTab, {"PC1", "PING", "ok", "Y", "", "", "", "", "test", "N", "-", "-", "-", "000030", "000000", "0", "000000", "SUNMON", "0", "1"}) & vbCrLf)
        Dim reply() As Byte = Text.Encoding.ASCII.GetBytes("REQUESTENTRIES:" & file & Chr(27))
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 13000)
        l.Start()
        Dim serve As New Thread(Sub()
                                    Try
                                        Using c As Net.Sockets.TcpClient = l.AcceptTcpClient()
                                            Dim buf(255) As Byte
                                            c.GetStream().Read(buf, 0, buf.Length)
                                            c.GetStream().Write(reply, 0, 20)
                                            Thread.Sleep(300)
                                            c.GetStream().Write(reply, 20, reply.Length - 20)
                                        End Using
                                    Catch ex As Exception
                                        ' The client was gone.
                                    End Try
                                End Sub)
        serve.IsBackground = True
        serve.Start()
        Try
            Dim en As New frmDWEntries
            en.Show()
            Assert.Equal(1, en.ListView1.Items.Count)
            en.Close()
        Finally
            l.Stop()
        End Try
    End Sub

End Class
