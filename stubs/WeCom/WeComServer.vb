' Small local replacement of the WeCom (企业微信) message API (which can't be had here): on 127.0.0.1,
' /cgi-bin/gettoken gives an access token to a registered app's corp id and secret, and
' /cgi-bin/message/send takes a text message with a valid token and keeps it, and
' /cgi-bin/checkin/getcheckindata gives the clock-ins kept of at most 100 users in at most 30 days.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace WeCom

    Public Class WeComServer
        Implements IDisposable
        Private ReadOnly listener As New HttpListener
        Private ReadOnly secrets As New Dictionary(Of String, Integer)
        Private ReadOnly tokens As New Concurrent.ConcurrentDictionary(Of String, Integer)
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

        ''' <summary>The clock-ins the service holds: userid, checkin_type, exception_type, checkin_time (Unix seconds).</summary>
        Public ReadOnly Property Checkins As New List(Of JObject)
        ''' <summary>The clock-in requests received, as their JSON bodies.</summary>
        Public ReadOnly Property CheckinRequests As New Concurrent.ConcurrentQueue(Of JObject)

        ''' <summary>Registers an app: its corp id and secret, and its agent id.</summary>
        Public Sub AddApp(ByVal corpId As String, ByVal secret As String, ByVal agentId As Integer)
            secrets(corpId & vbTab & secret) = agentId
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
                Dim answer As JObject
                Dim agentId As Integer
                If context.Request.Url.AbsolutePath = "/cgi-bin/gettoken" Then
                    If secrets.TryGetValue(q("corpid") & vbTab & q("corpsecret"), agentId) Then
                        Dim token As String = Guid.NewGuid().ToString("N")
                        tokens(token) = agentId
                        answer = New JObject From {{"errcode", 0}, {"errmsg", "ok"}, {"access_token", token}, {"expires_in", 7200}}
                    Else
                        answer = New JObject From {{"errcode", 40001}, {"errmsg", "invalid credential"}}
                    End If
                ElseIf context.Request.Url.AbsolutePath = "/cgi-bin/message/send" AndAlso tokens.TryGetValue(If(q("access_token"), ""), agentId) Then
                    Dim message As JObject
                    Using reader As New StreamReader(context.Request.InputStream, Text.Encoding.UTF8)
                        message = JObject.Parse(reader.ReadToEnd())
                    End Using
                    If CInt(message("agentid")) = agentId Then
                        Messages.Enqueue(message)
                        answer = New JObject From {{"errcode", 0}, {"errmsg", "ok"}}
                    Else
                        answer = New JObject From {{"errcode", 60020}, {"errmsg", "invalid agentid"}}
                    End If
                ElseIf context.Request.Url.AbsolutePath = "/cgi-bin/checkin/getcheckindata" AndAlso tokens.TryGetValue(If(q("access_token"), ""), agentId) Then
                    Dim request As JObject
                    Using reader As New StreamReader(context.Request.InputStream, Text.Encoding.UTF8)
                        request = JObject.Parse(reader.ReadToEnd())
                    End Using
                    CheckinRequests.Enqueue(request)
                    Dim users = request("useridlist").Values(Of String)().ToList()
                    Dim first As Long = CLng(request("starttime")), last As Long = CLng(request("endtime"))
                    If users.Count > 100 OrElse last < first OrElse last - first > 30 * 86400 Then
                        answer = New JObject From {{"errcode", 301023}, {"errmsg", "invalid useridlist or time span"}}
                    Else
                        SyncLock Checkins
                            answer = New JObject From {{"errcode", 0}, {"errmsg", "ok"}, {"checkindata", New JArray(Checkins.Where(Function(c) users.Contains(CStr(c("userid"))) AndAlso CLng(c("checkin_time")) >= first AndAlso CLng(c("checkin_time")) <= last))}}
                        End SyncLock
                    End If
                Else
                    answer = New JObject From {{"errcode", 40014}, {"errmsg", "invalid access_token"}}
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
