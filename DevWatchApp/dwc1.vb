Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Diagnostics.FileVersionInfo
Imports System.Data.SqlClient
Imports System.Threading

Public Class dwc1
    Public Event ReStartThread()
    Private Shared ListenerPort As Integer = 8080
    Private Shared SenderPort As Integer = 8080
    Private m_Done As Boolean = False ' each server's own, so a new one starts and an old one stops on its own flag

    Public Event ReceivedData(ByVal S As String)
    Private Shared m_Client As TcpClient
    Private Shared LocalPort, RemotePort As Integer
    Private Shared m_szHostName As String
    Private Shared m_LocalHost As IPHostEntry
    Private Shared m_RemoteEP As IPEndPoint
    Public DataToSend As String = String.Empty
    Public DataToSend2() As String

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Only sets the flag; the listener sees it at its next poll, within about 100 ms, or once it
    ''' finishes the client it is serving.
    ''' </summary>
    Public Sub KillThread()
        m_Done = True
    End Sub
    Public Sub Serv_Load()
        m_szHostName = Dns.GetHostName
        m_LocalHost = Dns.GetHostByName(m_szHostName)

        LocalPort = SenderPort
        RemotePort = ListenerPort

        StartStuff()
    End Sub

    Private Sub StartStuff()
        m_Client = New TcpClient

        Dim ListenThread As New Thread(AddressOf Listener)
        ListenThread.Start()
    End Sub

    Private Sub ParseInput(ByVal S As String)
        RaiseEvent ReceivedData(S)
    End Sub

    ''' <summary>
    ''' Appends s to DataToSend2, creating the array on first use; the listener sends and then
    ''' clears the whole queue after each chunk it receives. DataToSend keeps only the latest value.
    ''' </summary>
    Public Sub SendData(ByVal s As String)

        Dim i As Integer

        If DataToSend2 Is Nothing Then
            ReDim Me.DataToSend2(0)
            Me.DataToSend2(0) = s
        Else
            i = DataToSend2.Length
            ReDim Preserve DataToSend2(i)
            DataToSend2(i) = s
        End If

        Me.DataToSend = s
    End Sub

    Private Sub Listener()
        Dim ServerAddress As IPAddress
        Dim ServerPort As Int32

        Dim TcpListen As TcpListener
        Dim i As Integer, j As Integer
        Dim stream As NetworkStream

        Try
            ServerPort = 13000
            ServerAddress = IPAddress.Parse("127.0.0.1")
            TcpListen = New TcpListener(ServerAddress, ServerPort)
            TcpListen.Start()
            ' Bounds 0 to 2048 give a 2049-byte buffer; a longer message is read in several
            ' chunks, each raising ReceivedData on its own.
            Dim arr(2048) As Byte
            Dim buffer As String = Nothing
            ' This local hides the shared m_Client inside Listener, so accepted clients never
            ' replace the one StartStuff created.
            Dim m_Client As TcpClient
            Dim k As Integer

            Zaddtolog("Waiting for a connection")
            While m_Done = False
                Thread.Sleep(100)
                If TcpListen.Pending Then
                    m_Client = TcpListen.AcceptTcpClient()

                    buffer = Nothing
                    stream = m_Client.GetStream()
                    i = 0

                    ' Waits up to 30 polls of 40 ms, about 1.2 s, for the client to send; if
                    ' nothing arrives the client is closed without a reply.
                    While stream.DataAvailable = False
                        Thread.Sleep(40)
                        i += 1
                        If i > 30 Then Exit While
                    End While
                    While stream.DataAvailable
                        j = stream.Read(arr, 0, arr.Length)
                        While j <> 0
                            buffer = System.Text.Encoding.ASCII.GetString(arr, 0, j)
                            ParseInput(buffer)
                            buffer = buffer.ToUpper
                            If True Then
                                k = 0
                                ' Allows up to 100 polls of 100 ms, about 10 s, for a reply to be
                                ' queued through SendData. Without one, ReStartThread is raised
                                ' and this thread ends, and Finally still stops the listener.
                                While (DataToSend2 Is Nothing OrElse DataToSend2.Length = 0) And k < 100
                                    Thread.Sleep(100)
                                    k += 1
                                End While
                                If k > 99 Then
                                    RaiseEvent ReStartThread()
                                    Exit Sub
                                End If

                                For k = 0 To DataToSend2.Length - 1
                                    Dim arr3() As Byte
                                    arr3 = System.Text.Encoding.ASCII.GetBytes(DataToSend2(k))
                                    stream.Write(arr3, 0, arr3.Length)
                                    System.Threading.Thread.Sleep(40)
                                Next
                                ' Clearing the queue makes the next chunk wait for fresh replies;
                                ' j is then refilled from any further data, or set to 0 to leave
                                ' the loop.
                                DataToSend2 = Nothing
                                If Debugging Then Zaddtolog(buffer)
                                If stream.DataAvailable Then
                                    Try
                                        j = stream.Read(arr, 0, arr.Length)
                                    Catch ex As Exception
                                        Zaddtolog("Listener: Error Reading Stream. " & ex.Message)
                                    End Try
                                Else
                                    j = 0
                                End If
                            End If
                        End While
                    End While
                    m_Client.Close()

                End If

            End While

        Catch ex As Exception
            Zaddtolog("Error: " + ex.Message)
            RaiseEvent ReStartThread()
        Finally
            ' Frees the port, so a restarted listener can bind it again.
            If TcpListen IsNot Nothing Then TcpListen.Stop()
        End Try

        Zaddtolog("Listener thread finished...")
    End Sub

End Class
