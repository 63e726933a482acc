' The small HTTP server on 127.0.0.1 that the local replacements of outside servers (stubs/WeCom, Exam, Sms,
' JxcApi, YywApi, LygPlatform, KettleCarte) stand on: a free port, one request at a time, each answered with
' the text the replacement gives.
Imports System.IO
Imports System.Net

Namespace LocalServer

    Public MustInherit Class HttpServer
        Implements IDisposable
        Private ReadOnly listener As New HttpListener
        Private ReadOnly contentType As String
        ''' <summary>The host and port the application's setting points at, e.g. 127.0.0.1:port.</summary>
        Public ReadOnly Property HostAndPort As String

        Protected Sub New(Optional ByVal contentType As String = "application/json; charset=utf-8")
            Me.contentType = contentType
            Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            HostAndPort = "127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            listener.Prefixes.Add(Url & "/")
            listener.Start()
            Threading.Tasks.Task.Run(AddressOf Serve)
        End Sub

        ''' <summary>The address the application's setting points at, e.g. http://127.0.0.1:port.</summary>
        Public ReadOnly Property Url As String
            Get
                Return "http://" & HostAndPort
            End Get
        End Property

        ''' <summary>The text answering a request; the replacement may set the status on context.Response.</summary>
        Protected MustOverride Function Reply(ByVal context As HttpListenerContext) As String

        ''' <summary>The request's body as UTF-8 text.</summary>
        Protected Shared Function BodyText(ByVal context As HttpListenerContext) As String
            Using reader As New StreamReader(context.Request.InputStream, Text.Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Function

        Private Sub Serve()
            Do While listener.IsListening
                Dim context As HttpListenerContext
                Try
                    context = listener.GetContext()
                Catch ex As HttpListenerException
                    Exit Do
                End Try
                Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(Reply(context))
                context.Response.ContentType = contentType
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                context.Response.Close()
            Loop
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            listener.Close()
        End Sub
    End Class

End Namespace
