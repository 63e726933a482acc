' Stand-in for the host program's mail sender: hands the message to an SMTP server through
' System.Net.Mail (a setting points the mail host at this machine).
Namespace Foxtable

    Public Class MailSender
        Public Property Host As String
        Public Property Port As Integer = 25
        Public Property Account As String
        Public Property Password As String
        Public Property From As String
        Public Property [To] As String
        Public Property Title As String
        Public Property Content As String

        Public Sub Send()
            Using smtp As New System.Net.Mail.SmtpClient(Host, Port), mail As New System.Net.Mail.MailMessage(From, [To], Title, Content)
                smtp.Credentials = New System.Net.NetworkCredential(Account, Password)
                mail.IsBodyHtml = True
                smtp.Send(mail)
            End Using
        End Sub

        Public Sub SendAsync()
            Threading.Tasks.Task.Run(AddressOf Send)
        End Sub
    End Class

End Namespace
