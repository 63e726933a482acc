' Small local replacement of the WeCom (企业微信) message API (which can't be had here): on 127.0.0.1,
' /cgi-bin/gettoken gives an access token to a registered app's corp id and secret, and
' /cgi-bin/message/send takes a text message with a valid token and keeps it, and
' /cgi-bin/checkin/getcheckindata gives the clock-ins kept of at most 100 users in at most 30 days.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace WeCom

    Public Class WeComServer
        Inherits LocalServer.HttpServer
        Private ReadOnly secrets As New Dictionary(Of String, Integer)
        Private ReadOnly tokens As New Concurrent.ConcurrentDictionary(Of String, Integer)
        ''' <summary>The messages sent, as the JSON bodies received.</summary>
        Public ReadOnly Property Messages As New Concurrent.ConcurrentQueue(Of JObject)

        ''' <summary>The clock-ins the service holds: userid, checkin_type, exception_type, checkin_time (Unix seconds).</summary>
        Public ReadOnly Property Checkins As New List(Of JObject)
        ''' <summary>The clock-in requests received, as their JSON bodies.</summary>
        Public ReadOnly Property CheckinRequests As New Concurrent.ConcurrentQueue(Of JObject)

        ''' <summary>Registers an app: its corp id and secret, and its agent id.</summary>
        Public Sub AddApp(ByVal corpId As String, ByVal secret As String, ByVal agentId As Integer)
            secrets(corpId & vbTab & secret) = agentId
        End Sub

        Protected Overrides Function Reply(ByVal context As HttpListenerContext) As String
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
                Dim message As JObject = JObject.Parse(BodyText(context))
                If CInt(message("agentid")) = agentId Then
                    Messages.Enqueue(message)
                    answer = New JObject From {{"errcode", 0}, {"errmsg", "ok"}}
                Else
                    answer = New JObject From {{"errcode", 60020}, {"errmsg", "invalid agentid"}}
                End If
            ElseIf context.Request.Url.AbsolutePath = "/cgi-bin/checkin/getcheckindata" AndAlso tokens.TryGetValue(If(q("access_token"), ""), agentId) Then
                Dim request As JObject = JObject.Parse(BodyText(context))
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
            Return answer.ToString()
        End Function
    End Class

End Namespace
