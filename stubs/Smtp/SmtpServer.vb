' Small local replacement of the application's SMTP mail server (which can't be had): listens on
' 127.0.0.1, takes the sign-in (AUTH LOGIN) and each message, and keeps what it received.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace Smtp

    ''' <summary>A message as the server received it: the envelope and the raw message text.</summary>
    Public Class ReceivedMail
        Public Property Account As String
        Public Property From As String
        Public ReadOnly Property Recipients As New List(Of String)
        Public Property Data As String
    End Class

    Public Class SmtpServer
        Implements IDisposable
        Private ReadOnly listener As TcpListener
        ''' <summary>The messages received, in order.</summary>
        Public ReadOnly Property Messages As New Concurrent.BlockingCollection(Of ReceivedMail)

        Public Sub New(Optional ByVal port As Integer = 25)
            listener = New TcpListener(IPAddress.Loopback, port)
            listener.Start()
            Threading.Tasks.Task.Run(AddressOf Accept)
        End Sub

        Private Sub Accept()
            Try
                Do
                    Dim client As TcpClient = listener.AcceptTcpClient()
                    Threading.Tasks.Task.Run(Sub() Serve(client))
                Loop
            Catch ex As SocketException
            Catch ex As ObjectDisposedException
            End Try
        End Sub

        Private Sub Serve(ByVal client As TcpClient)
            Using stream As NetworkStream = client.GetStream(), reader As New StreamReader(stream, Encoding.UTF8), writer As New StreamWriter(stream, New UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbCrLf}
                writer.WriteLine("220 localhost SMTP ready")
                Dim mail As New ReceivedMail
                Dim line As String = reader.ReadLine()
                Do While line IsNot Nothing
                    Select Case line.Split(" "c)(0).ToUpperInvariant()
                        Case "EHLO"
                            writer.WriteLine("250-localhost")
                            writer.WriteLine("250 AUTH LOGIN")
                        ' Every AUTH command gets the two-prompt LOGIN exchange, whatever
                        ' mechanism it names. The password line is read but never checked, so
                        ' every sign-in succeeds. An SMTP server checks the credentials and
                        ' answers 535 when they fail.
                        Case "AUTH"
                            writer.WriteLine("334 VXNlcm5hbWU6")
                            mail.Account = Encoding.UTF8.GetString(Convert.FromBase64String(reader.ReadLine()))
                            writer.WriteLine("334 UGFzc3dvcmQ6")
                            reader.ReadLine()
                            writer.WriteLine("235 Authentication successful")
                        ' MAIL, RCPT and DATA are taken in any order and without an EHLO first,
                        ' whereas SMTP answers 503 to a bad sequence of commands.
                        Case "MAIL"
                            mail.From = Address(line)
                            writer.WriteLine("250 OK")
                        Case "RCPT"
                            mail.Recipients.Add(Address(line))
                            writer.WriteLine("250 OK")
                        Case "DATA"
                            writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                            Dim data As New StringBuilder
                            line = reader.ReadLine()
                            Do Until line Is Nothing OrElse line = "."
                                data.Append(If(line.StartsWith(".."), line.Substring(1), line)).Append(vbCrLf)
                                line = reader.ReadLine()
                            Loop
                            mail.Data = data.ToString()
                            Messages.Add(mail)
                            mail = New ReceivedMail With {.Account = mail.Account}
                            writer.WriteLine("250 OK")
                        Case "QUIT"
                            writer.WriteLine("221 Bye")
                            Exit Do
                        Case "HELO", "RSET", "NOOP"
                            writer.WriteLine("250 OK")
                        Case Else
                            writer.WriteLine("502 Command not implemented")
                    End Select
                    line = reader.ReadLine()
                Loop
            End Using
            client.Close()
        End Sub

        ''' <summary>The address of a MAIL FROM:&lt;a&gt; or RCPT TO:&lt;a&gt; line.</summary>
        Private Shared Function Address(ByVal line As String) As String
            Return line.Substring(line.IndexOf(":"c) + 1).Trim().Split(" "c)(0).Trim("<"c, ">"c)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            listener.Stop()
        End Sub
    End Class

End Namespace
