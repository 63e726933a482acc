' Plain stand-in of the Kettle (Pentaho) Carte ETL server (which can't be had here, and whose jobs move data
' between other systems), on 127.0.0.1: /kettle/executeJob/ takes a job of the repository by name, with
' basic sign-in, keeps the run (job and parameters) and answers the Carte web result with the run's id.
Imports System.Net

Namespace KettleCarte

    Public Class CarteServer
        Implements IDisposable
        Private ReadOnly listener As New HttpListener
        Private ReadOnly account As String
        ''' <summary>The address the application's setting points at, e.g. http://127.0.0.1:port.</summary>
        Public ReadOnly Property Url As String
        ''' <summary>The jobs run: the job's name and its parameters.</summary>
        Public ReadOnly Property Runs As New Concurrent.ConcurrentQueue(Of KeyValuePair(Of String, Dictionary(Of String, String)))

        ''' <summary>A server that signs in the user and password given.</summary>
        Public Sub New(ByVal user As String, ByVal password As String)
            account = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(user & ":" & password))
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
                Dim q = context.Request.QueryString
                Dim answer As String
                If context.Request.Headers("Authorization") <> "Basic " & account Then
                    context.Response.StatusCode = 401
                    answer = "<webresult><result>ERROR</result><message>Unauthorized</message></webresult>"
                ElseIf context.Request.Url.AbsolutePath.TrimEnd("/"c) <> "/kettle/executeJob" OrElse If(q("job"), "") = "" Then
                    answer = "<webresult><result>ERROR</result><message>Unable to find job</message></webresult>"
                Else
                    Dim params As New Dictionary(Of String, String)
                    For Each key As String In q.AllKeys.Where(Function(k) k <> "job" AndAlso k <> "level")
                        params(key) = q(key)
                    Next
                    Runs.Enqueue(New KeyValuePair(Of String, Dictionary(Of String, String))(q("job"), params))
                    answer = "<webresult><result>OK</result><message>Job started</message><id>" & Guid.NewGuid().ToString() & "</id></webresult>"
                End If
                Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(answer)
                context.Response.ContentType = "text/xml; charset=utf-8"
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                context.Response.Close()
            Loop
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            listener.Close()
        End Sub
    End Class

End Namespace
