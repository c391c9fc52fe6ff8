Imports System.Web.Mail
Public Class EmailSend
    Public Shared SMTPServer As String
    Public Shared emailto As String
    Public Shared emailfrom As String
    Public Shared emailsubj As String
    Public Shared emailbody As String

    Public Shared Sub SendStuff()
        Dim msg As MailMessage
        Try

            msg = New MailMessage()

            With msg
                .To = emailto
                If Not MailStuff._mEmailDisplayName Is Nothing Then
                    .From = MailStuff._mEmailDisplayName & "<" & emailfrom & ">"
                Else
                    .From = emailfrom
                End If
                .Subject = emailsubj
                .Body = emailbody
            End With

            ' parameter is 0=text/1=html 
            msg.BodyFormat = MailFormat.Text

            'specify the smtp Server 
            SmtpMail.SmtpServer = SMTPServer

            SmtpMail.Send(msg)
        Catch ex As Exception
            Zaddtolog("Error sending email message " & emailsubj & "  " & ex.Message)
        End Try


    End Sub

End Class
