' Small local replacement of the SMS gateway (which can't be had here), on 127.0.0.1: POST /sms/send takes
' JSON {mobile, content}, keeps a message to an 11-digit mobile and answers {code 0, msg}; any other
' mobile or an empty text is refused with code 1.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace Sms

    Public Class SmsServer
        Implements IDisposable
        Private ReadOnly listener As New HttpListener
        ''' <summary>The address the application's setting points at, e.g. http://127.0.0.1:port.</summary>
        Public ReadOnly Property Url As String
        ''' <summary>The messages sent, as the JSON bodies received.</summary>
        Public ReadOnly Property Messages As New Concurrent.ConcurrentQueue(Of JObject)

        Public Sub New()
            Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            Url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            listener.Prefixes.Add(Url & "/")
            listener.Start()
            Threading.Tasks.Task.Run(AddressOf Serve)
        End Sub

        Private Sub Serve()
            Do While listener.IsListening
                Dim context As HttpListenerContext
                Try
                    context = listener.GetContext()
                Catch ex As HttpListenerException
                    Exit Do
                End Try
                Dim answer As JObject
                If context.Request.Url.AbsolutePath = "/sms/send" AndAlso context.Request.HttpMethod = "POST" Then
                    Dim message As JObject
                    Using reader As New StreamReader(context.Request.InputStream, Text.Encoding.UTF8)
                        message = JObject.Parse(reader.ReadToEnd())
                    End Using
                    If Not Text.RegularExpressions.Regex.IsMatch(CStr(message("mobile")), "^1[0-9]{10}$") OrElse String.IsNullOrEmpty(CStr(message("content"))) Then
                        answer = New JObject From {{"code", 1}, {"msg", "invalid mobile or content"}}
                    Else
                        Messages.Enqueue(message)
                        answer = New JObject From {{"code", 0}, {"msg", "ok"}}
                    End If
                Else
                    answer = New JObject From {{"code", 404}, {"msg", "not found"}}
                End If
                Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(answer.ToString())
                context.Response.ContentType = "application/json; charset=utf-8"
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                context.Response.Close()
            Loop
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            listener.Close()
        End Sub
    End Class

End Namespace
