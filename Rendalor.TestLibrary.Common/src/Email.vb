' Sends one message to one recipient through the given SMTP host, and disposes of the message and
' the client even when sending throws.
Imports System.Net.Mail

Public Class Email

    Public Sub SendMail(ByVal smtpServer As String, ByVal senderEmailAddress As String, ByVal senderDisplayName As String, ByVal recipientEmailAddress As String, ByVal messageSubject As String, ByVal messageBody As String)
        Dim emailClient As New SmtpClient(smtpServer)
        Try
            ' A null, empty or malformed address throws here, before anything is sent, and the
            ' outer Finally still releases the client.
            Dim MainAddress As MailAddress = New MailAddress(senderEmailAddress, senderDisplayName)
            Dim toAddress As MailAddress = New MailAddress(recipientEmailAddress)
            Dim mailer As MailMessage = New MailMessage(MainAddress, toAddress)
            Try
                mailer.Body = messageBody
                mailer.Subject = messageSubject
                emailClient.Send(mailer)
            Finally
                mailer.Dispose()
            End Try
        Finally
            emailClient.Dispose()
        End Try
    End Sub
End Class
