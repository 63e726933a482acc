' Small local replacement of the exam system's HTTP API (which can't be had here), on 127.0.0.1:
' GET /api/paper/list?subjectId=n lists the papers of a subject, and POST /api/account/open opens the
' exam account of a candidate (username, name, phone, email) once. Answers are JSON {code, msg, data}.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace Exam

    Public Class ExamServer
        Inherits LocalServer.HttpServer
        ''' <summary>The papers the system holds: subjectId, id, name.</summary>
        Public ReadOnly Property Papers As New List(Of JObject)
        ''' <summary>The accounts opened, by user name, as the request bodies received.</summary>
        Public ReadOnly Property Accounts As New Concurrent.ConcurrentDictionary(Of String, JObject)

        Protected Overrides Function Reply(ByVal context As HttpListenerContext) As String
            Dim answer As JObject
            If context.Request.Url.AbsolutePath = "/api/paper/list" Then
                Dim subject As String = context.Request.QueryString("subjectId")
                SyncLock Papers
                    answer = New JObject From {{"code", "200"}, {"msg", "ok"}, {"data", New JArray(Papers.Where(Function(p) CStr(p("subjectId")) = subject).Select(Function(p) New JObject From {{"id", p("id")}, {"name", p("name")}}))}}
                End SyncLock
            ElseIf context.Request.Url.AbsolutePath = "/api/account/open" AndAlso context.Request.HttpMethod = "POST" Then
                Dim account As JObject = JObject.Parse(BodyText(context))
                Dim name As String = CStr(account("username"))
                If String.IsNullOrEmpty(name) Then
                    answer = New JObject From {{"code", "400"}, {"msg", "username不能为空"}}
                ElseIf Not Accounts.TryAdd(name, account) Then
                    answer = New JObject From {{"code", "409"}, {"msg", "账号已存在"}}
                Else
                    answer = New JObject From {{"code", "200"}, {"msg", "ok"}}
                End If
            Else
                answer = New JObject From {{"code", "404"}, {"msg", "not found"}}
            End If
            Return answer.ToString()
        End Function
    End Class

End Namespace
