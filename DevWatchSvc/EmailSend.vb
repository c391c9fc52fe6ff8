' Sends one plain-text email through System.Web.Mail using shared fields the caller sets
' beforehand, and adds basic SMTP authentication from the MailStuff settings when they require it.
Imports System.Web.Mail

Public Class EmailSend
    Public Shared SMTPServer As String
    Public Shared emailto As String
    Public Shared emailfrom As String
    Public Shared emailsubj As String
    Public Shared emailbody As String
    ''' <summary>
    ''' Reads all five shared fields at call time, so each must be assigned before calling.
    ''' </summary>
    Public Shared Sub SendStuff()
        Dim mm As MailMessage
        Try
            mm = New MailMessage()
            With mm
                .To = emailto
                If Not (MailStuff._mEmailDisplayName Is Nothing) Then
                    ' With a display name, the sender takes the form DisplayName<emailfrom>.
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
            mm.BodyFormat = MailFormat.Text
            SmtpMail.SmtpServer = SMTPServer
            SmtpMail.Send(mm)
        Catch err As Exception
            Zaddtolog("Error sending email message " & emailsubj & "  " & err.Message)
        End Try


    End Sub
End Class
