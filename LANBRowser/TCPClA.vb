Imports System.Net.Sockets
Imports System.Text
''' <summary>
''' This is a single-request client. It sends one command to the local service on port 13000, reads
''' the reply, and raises AddAlarms for each matching record.
''' </summary>
Friend Class TCPClA
    Public Event AddAlarms(ByVal s As String)
    Public Event Eventmsg(ByVal s As String)
    ''' <summary>
    ''' Once set by a timeout this flag is never cleared, so an instance is not reused.
    ''' </summary>
    Private Ending As Boolean = False
    Private MyEv As ListView
    Public Sub New()
    End Sub

    Public Sub SendTCP(ByVal Message As String)
        Dim readbuf As String = String.Empty
        Dim client As TcpClient = Nothing
        Try
            ' Create a TcpClient.
            ' Note, for this client to work you need to have a TcpServer 
            ' connected to the same address as specified by the server, port
            ' combination.
            Dim port As Int32 = 13000
            Dim server As String = "127.0.0.1"
            client = New TcpClient(server, port)

            ' Translate the passed message into ASCII and store it as a Byte array.
            Dim data As [Byte]() = System.Text.Encoding.ASCII.GetBytes(Message)

            ' Get a client stream for reading and writing. 
            Dim stream As NetworkStream = client.GetStream()

            ' Send the message to the connected TcpServer. 
            stream.Write(data, 0, data.Length)
            Dim bytes As Int32 = -1
            ' VB array bounds are upper indexes, so this buffer holds 2049 bytes.
            data = New [Byte](2048) {}

            ' String to store the response ASCII representation.
            Dim responseData As String = String.Empty
            ' Read the first batch of the TcpServer response bytes.
            Dim timeout As Int32 = 30000
            ' This polls every 100 ms for up to 30000 ms, which is 300 polls. DoEvents keeps the
            ' window responsive, so other handlers can run meanwhile.
            While stream.DataAvailable = False And Ending = False
                GLobals.DWAlarmForm.Text = "Waiting in Stream.datavailable"
                Application.DoEvents()
                timeout -= 100
                If timeout <= 0 Then Ending = True
                System.Threading.Thread.Sleep(100)
            End While
            If Ending = True Then
                client.Close()
                RaiseEvent Eventmsg("Timed out waiting for response")
                Exit Sub
            End If
            ' Reading goes on until the service closes the connection, which it does once the whole
            ' reply is written, so a pause between two chunks does not cut the reply short.
            While bytes <> 0
                Try
                    bytes = stream.Read(data, 0, data.Length)
                    responseData = System.Text.Encoding.ASCII.GetString(data, 0, bytes)
                    readbuf = readbuf & responseData
                    System.Threading.Thread.Sleep(50)
                Catch ex As Exception
                    RaiseEvent Eventmsg("Exception during receive " & ex.Message())
                    bytes = 0
                End Try
            End While
            ' Records in the reply are separated by ESC (character 27).
            Dim targ As Char = Chr(27)
            While readbuf.Length > 0
                Dim p As Int32 = InStr(readbuf, targ)
                Dim cline As String
                If p > 0 Then
                    cline = Mid(readbuf, 1, p - 1)
                    If p = readbuf.Length Then
                        readbuf = String.Empty
                    Else
                        readbuf = Mid(readbuf, p + 1, readbuf.Length)
                    End If
                Else
                    cline = readbuf
                    readbuf = String.Empty
                End If
                ' The match is case-insensitive. Mid from 13 skips the 11-character prefix plus
                ' one more character, so "SENDALARMS: C:\a.txt" yields "C:\a.txt".
                If InStr(cline.ToUpper, "SENDALARMS:") = 1 Then
                    RaiseEvent AddAlarms(Mid(cline, 13, cline.Length))
                Else
                    ' Any other record discards the rest of the reply.
                    readbuf = String.Empty
                End If
                cline = String.Empty
                Application.DoEvents()
            End While
            ' Close everything.
            client.Close()
            readbuf = String.Empty
            GLobals.DWAlarmForm.Text = "DEVWatch Alarms"
        Catch e As ArgumentNullException
            GLobals.DWAlarmForm.Text = String.Format("Communication Error: {0}", e.Message)
        Catch e As SocketException
            GLobals.DWAlarmForm.Text = String.Format("Communication Error: {0}", e.Message)
        Finally
            If client IsNot Nothing Then client.Close()
        End Try
    End Sub
End Class
