' Stand-in for the JMail COM component (jmail.Message), which is not to be had here. Send really
' mails the HTML message over SMTP (System.Net.Mail) to the server named as "host" or "host:port".
Imports System.Net.Mail

Namespace jmail

    Public Class Message
        Public Logging As Boolean
        Public Silent As Boolean
        Public MailServerUserName As String
        Public MailServerPassWord As String
        Public From As String
        Public Subject As String
        Public HTMLBody As String
        Private ReadOnly recipients As New System.Collections.Generic.List(Of String)

        Public Sub AddRecipient(ByVal emailAddress As String)
            recipients.Add(emailAddress)
        End Sub

        ' With Silent on, a failure gives False instead of raising the error.
        Public Function Send(ByVal mailServer As String, ByVal enque As Boolean) As Boolean
            Try
                Dim hostAndPort() As String = mailServer.Split(":"c)
                Dim client As New SmtpClient(hostAndPort(0), If(hostAndPort.Length > 1, CInt(hostAndPort(1)), 25))
                If MailServerPassWord <> "" Then
                    client.Credentials = New System.Net.NetworkCredential(MailServerUserName, MailServerPassWord)
                End If
                Using mail As New MailMessage()
                    mail.From = New MailAddress(From)
                    For Each recipient As String In recipients
                        mail.To.Add(recipient)
                    Next
                    mail.Subject = Subject
                    mail.Body = HTMLBody
                    mail.IsBodyHtml = True
                    mail.BodyEncoding = System.Text.Encoding.UTF8
                    mail.SubjectEncoding = System.Text.Encoding.UTF8
                    client.Send(mail)
                End Using
                Return True
            Catch ex As Exception When Silent
                Return False
            End Try
        End Function
    End Class

End Namespace
