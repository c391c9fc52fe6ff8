Option Strict Off
Option Explicit On
Imports System.Net.Sockets
Imports System.Text

Public Class dwc1
    Public Event ReStartThread()
    Public Event ReceivedData(ByVal S As String)
    Private Shared ListenerPort As Integer = 8080 'change the port..
    Private Shared SenderPort As Integer = 8080 'change the port..
    Private Shared m_Client As System.Net.Sockets.TcpClient
    Private Shared LocalPort As Integer
    Private Shared RemotePort As Integer
    Private Shared m_szHostName As String
    Private Shared m_LocalHost As System.Net.IPHostEntry
    Private Shared m_RemoteEP As System.Net.IPEndPoint
    Private Shared m_Done As Boolean = False
    ''' <summary>
    ''' Holds the last string passed to SendData; Listener sends from DataToSend2 instead.
    ''' </summary>
    Public DataToSend As String
    ''' <summary>
    ''' Queue of pending replies: Nothing means none, and Listener sends all queued strings and then
    ''' sets it back to Nothing.
    ''' </summary>
    Public DataToSend2() As String
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()
        DataToSend = String.Empty 'Default
    End Sub

    ''' <summary>
    ''' m_Done is Shared; StartStuff sets it back to False for the next listener.
    ''' </summary>
    Sub KillThread()
        m_Done = True
    End Sub

    Sub Serv_Load()
        Debugging = False
        Try
            ' Debug logging is on only when a file named "debug" exists in DEFDir; any failure
            ' while checking leaves it off.
            Debugging = System.IO.File.Exists(DEFDir & "debug")
        Catch ex As Exception
        End Try

        m_szHostName = System.Net.Dns.GetHostName()
        m_LocalHost = System.Net.Dns.GetHostByName(m_szHostName)
        LocalPort = SenderPort
        RemotePort = ListenerPort

        StartStuff()

    End Sub

    Private Sub StartStuff()
        Dim ListenerThread As System.Threading.Thread
        m_Client = New System.Net.Sockets.TcpClient()
        ListenerThread = New System.Threading.Thread(AddressOf Listener)
        ' The flag is reset before the thread starts, so a listener started after KillThread does
        ' not exit at once.
        m_Done = False

        'Starts threads
        ListenerThread.Start()

    End Sub

    Private Sub ParseInput(ByVal S As String)
        RaiseEvent ReceivedData(S)
    End Sub

    ''' <summary>
    ''' Appends to the reply queue: two calls before Listener flushes give two writes, in call
    ''' order.
    ''' </summary>
    Public Sub SendData(ByVal s As String)
        If DataToSend2 Is Nothing Then
            ReDim DataToSend2(0)
            DataToSend2(0) = s
        Else
            Dim i As Integer = DataToSend2.Length
            ReDim Preserve DataToSend2(i)
            DataToSend2(i) = s
        End If

        DataToSend = s
    End Sub

    Private Sub Listener()
        Dim t As TcpListener
        Try
            Dim Client As TcpClient
            Dim RecievBuffer As Byte()
            Dim Data As String
            Dim blen As Integer
            Dim j As Integer

            Dim ipAddress As System.Net.IPAddress
            Dim port As Int32
            ' The listening port is fixed here rather than taken from ListenerPort.
            port = 13000
            ipAddress = System.Net.IPAddress.Parse("127.0.0.1")


            t = New TcpListener(ipAddress, port)
            t.Start()
            'Bytes are quicker to send then strings
            RecievBuffer = New [Byte](2048) {}
            Data = Nothing
            Zaddtolog("Waiting for a connection")

            ' Polling Pending every 100 ms instead of blocking in AcceptTcpClient lets the loop
            ' notice m_Done.
            While m_Done = False
                Doevents()
                System.Threading.Thread.Sleep(100)
                If t.Pending Then
                    Client = t.AcceptTcpClient
                    Data = Nothing

                    Dim Networkstream As NetworkStream = Client.GetStream
                    Dim cntr As Integer = 0
                    ' Waits at most 31 sleeps of 40 ms, about 1.24 seconds, for the first bytes;
                    ' if none come the client is closed without a reply.
                    While Networkstream.DataAvailable = False
                        Doevents()
                        System.Threading.Thread.Sleep(40)
                        cntr += 1
                        If cntr > 30 Then
                            Exit While
                        End If
                    End While
                    While (Networkstream.DataAvailable)

                        blen = Networkstream.Read(RecievBuffer, 0, RecievBuffer.Length())

                        ' Each Read result is passed on as one message, so text longer than the
                        ' buffer or split across packets reaches ReceivedData in several pieces.
                        While (blen <> 0)
                            Data = Text.Encoding.ASCII.GetString(RecievBuffer, 0, blen)
                            Data = Data.ToUpper 'uppercase
                            Try
                                ParseInput(Data)
                                If Debugging Then Zaddtolog("Listener:ParseInput:" & Data & " length = " & Data.Length.ToString)
                            Catch ex As Exception
                                If Debugging Then Zaddtolog("Parse warning >" & Data & "<")
                            End Try
                            j = 0
                            ' Gives the ReceivedData handler up to 100 waits of 100 ms, about 10
                            ' seconds, to queue a reply.
                            While DataToSend2 Is Nothing And j < 100
                                Doevents()
                                System.Threading.Thread.Sleep(100)
                                j += 1
                            End While
                            ' j ends at 100 after a full wait, even if a reply arrives during the
                            ' last pass.
                            If j > 99 Then
                                Zaddtolog("Listener: ct > 99  Raising restart event")
                                Client.Close()
                                If Debugging Then
                                    ' The exception is caught by the outer handler, which raises
                                    ' ReStartThread too, so both paths end in a restart.
                                    Throw New Exception("DatatoSend has been waiting too long")
                                End If
                                RaiseEvent ReStartThread()
                                ' Leaving here still runs Finally, which stops the listener, but
                                ' skips the closing log line.
                                Exit Sub
                            End If

                            ' Each queued reply is written in order with a 40 ms pause after it.
                            For j = 0 To DataToSend2.Length - 1
                                Dim sendBytes As Byte() = Encoding.ASCII.GetBytes(DataToSend2(j))
                                Networkstream.Write(sendBytes, 0, sendBytes.Length)
                                System.Threading.Thread.Sleep(40)
                            Next
                            DataToSend2 = Nothing
                            ' Only data already waiting is read; otherwise blen becomes 0 and
                            ' control returns to the outer DataAvailable check.
                            If Networkstream.DataAvailable Then
                                Try
                                    blen = Networkstream.Read(RecievBuffer, 0, RecievBuffer.Length())
                                Catch ex As Exception
                                    Zaddtolog("Error Reading Stream")
                                End Try
                            Else
                                blen = 0
                            End If
                        End While
                    End While
                    Client.Close()

                End If
            End While
        Catch ex As Exception
            Zaddtolog("ListenerThread Exception:" & ex.Message)
            RaiseEvent ReStartThread() 'This is raised so a refresh of all devices is done in main
        Finally
            ' Lets go of the port on every way out, so a new listener can take it.
            If Not t Is Nothing Then t.Stop()
        End Try
        ' Reached after KillThread ends the polling loop or after a caught exception.
        Zaddtolog("Listener thread finished...")
    End Sub

    ''' <summary>
    ''' A service has no display: under Mono, WinForms then fails to start and DoEvents throws,
    ''' which is passed over here.
    ''' </summary>
    Public Function Doevents() As Object
        ' Pumps the WinForms message queue for the calling thread; the function always returns
        ' Nothing.
        Try
            System.Windows.Forms.Application.DoEvents()
        Catch ex As TypeInitializationException
        End Try
    End Function
End Class
