' Small local replacement of the SMS gateway (which can't be had here), on 127.0.0.1: POST /sms/send takes
' JSON {mobile, content}, keeps a message to an 11-digit mobile and answers {code 0, msg}; any other
' mobile or an empty text is refused with code 1.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace Sms

    Public Class SmsServer
        Inherits LocalServer.HttpServer
        ''' <summary>The messages sent, as the JSON bodies received.</summary>
        Public ReadOnly Property Messages As New Concurrent.ConcurrentQueue(Of JObject)

        Protected Overrides Function Reply(ByVal context As HttpListenerContext) As String
            Dim answer As JObject
            If context.Request.Url.AbsolutePath = "/sms/send" AndAlso context.Request.HttpMethod = "POST" Then
                Dim message As JObject = JObject.Parse(BodyText(context))
                If Not Text.RegularExpressions.Regex.IsMatch(CStr(message("mobile")), "^1[0-9]{10}$") OrElse String.IsNullOrEmpty(CStr(message("content"))) Then
                    answer = New JObject From {{"code", 1}, {"msg", "invalid mobile or content"}}
                Else
                    Messages.Enqueue(message)
                    answer = New JObject From {{"code", 0}, {"msg", "ok"}}
                End If
            Else
                answer = New JObject From {{"code", 404}, {"msg", "not found"}}
            End If
            Return answer.ToString()
        End Function
    End Class

End Namespace
