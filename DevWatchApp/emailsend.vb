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
                ' A server that requires authentication gets the account of the mail settings
                ' (smtpauthenticate 1 is basic authentication).
                If MailStuff._mReqAuth Then
                    .Fields("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = 1
                    .Fields("http://schemas.microsoft.com/cdo/configuration/sendusername") = MailStuff._mUserName
                    .Fields("http://schemas.microsoft.com/cdo/configuration/sendpassword") = MailStuff._mPassword
                End If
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
