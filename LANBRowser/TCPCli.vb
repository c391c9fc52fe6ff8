Imports System.Net.Sockets
Imports System.Text


Friend Class TCPCli
    Public Event Addevents(ByVal s As String)
    Public Event EventMsg(ByVal s As String)

    Private Ending As Boolean = False

    Private MyEv As ListView
    Sub SendTCP(ByVal Message As String)
        Dim clientmsg As String = String.Empty 'buffered
        Dim client As TcpClient = Nothing

        Try
            ' Translate the passed message into ASCII and store it as a Byte array.
            Dim port As Int32 = 13000
            Dim MyCount As Int32
            Dim StringRead As String

            Dim UnicodeChar As Byte() 'byte array to store data
            Dim server As String = "127.0.0.1"
            client = New TcpClient(server, port)
            UnicodeChar = System.Text.Encoding.ASCII.GetBytes(Message)
            Dim stream As NetworkStream = client.GetStream()
            stream.Write(UnicodeChar, 0, UnicodeChar.Length)
            MyCount = -1
            UnicodeChar = New [Byte](2048) {}
            Dim TimedOut As Int32 = 30000 ' 30 second timeout
            StringRead = "" ' begin with empty string
            ' Polls every 100 ms and pumps the message loop so the form stays responsive; 30000 /
            ' 100 gives at most 300 polls, about 30 seconds.
            While Not stream.DataAvailable And Not Ending
                GLobals.DWEventForm.Text = "Waiting in Stream.datavailable"
                System.Windows.Forms.Application.DoEvents()

                TimedOut -= 100
                If TimedOut <= 0 Then Ending = True
                System.Threading.Thread.Sleep(100)

            End While
            ' Ending is a field, so it stays True after a timeout.
            If Ending Then
                client.Close()
                RaiseEvent EventMsg("Timed out waiting for response")
                Exit Sub
            End If
            ' Reading goes on until the service closes the connection, which it does once the whole
            ' reply is written, so a pause between two chunks does not cut the reply short.
            While MyCount <> 0

                Try
                    MyCount = stream.Read(UnicodeChar, 0, UnicodeChar.Length) 'read byte buffer
                    StringRead = Encoding.ASCII.GetString(UnicodeChar, 0, MyCount) ' convert byte buffer to ascii bytes
                    clientmsg += StringRead ' append buffer to string buffer
                    System.Threading.Thread.Sleep(50)
                Catch ex As Exception
                    RaiseEvent EventMsg("Exception during receive " & ex.Message)
                    MyCount = 0

                End Try
            End While

            ' Process the data sent by the client.
            Dim EscChar As Char = ChrW(27)
            While clientmsg.Length > 0 'for each string buffer..
                Dim Mypos As Int32
                Dim strCmd As String
                ' Records are separated by ChrW(27); InStr is 1-based, so Mid(…, 1, Mypos - 1)
                ' takes the text before the separator.
                Mypos = InStr(clientmsg, EscChar) ' is there an ESC character in the string buffer?
                If Mypos > 0 Then
                    strCmd = Mid(clientmsg, 1, Mypos - 1) 'yes trim it out
                    If Mypos = clientmsg.Length Then
                        clientmsg = String.Empty
                    Else
                        clientmsg = Mid(clientmsg, Mypos + 1, clientmsg.Length)
                    End If
                Else
                    strCmd = clientmsg
                    clientmsg = String.Empty
                End If
                If InStr(strCmd.ToUpper, "SENDEVENTS:") = 1 Then

                    ' Passes text from character 13 on, which is after the 11-character
                    ' "SENDEVENTS:" prefix and the character that follows it.
                    RaiseEvent Addevents(Mid(strCmd, 13, strCmd.Length))

                Else
                    ' A record without the prefix clears the buffer and ends the loop, so later
                    ' records are dropped.
                    clientmsg = String.Empty
                End If
                strCmd = String.Empty
                System.Windows.Forms.Application.DoEvents()
            End While

            client.Close()
            clientmsg = String.Empty

            GLobals.DWEventForm.Text = "DevWatch Events"

        Catch ex As ArgumentNullException
            GLobals.DWEventForm.Text = String.Format("ArgumentNullException: {0}", ex.Message)
        Catch ex As SocketException
            GLobals.DWEventForm.Text = String.Format("SocketException: {0}", ex.Message)
        Finally
            If client IsNot Nothing Then client.Close()
        End Try

    End Sub


End Class
