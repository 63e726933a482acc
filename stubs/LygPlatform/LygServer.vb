' Small local replacement of the 琅琊阁 platform's HTTP API (which can't be had here), on 127.0.0.1:
' /oauth/token gives a registered client an access token, /file/upload keeps a file sent with a valid
' token and answers its uuid, /message/send keeps a 站内信 whose attachments were uploaded.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace LygPlatform

    Public Class LygServer
        Inherits LocalServer.HttpServer
        Private ReadOnly clients As New Dictionary(Of String, String)
        Private ReadOnly tokens As New Concurrent.ConcurrentDictionary(Of String, Boolean)
        ''' <summary>The uploaded files: uuid, then file name and content.</summary>
        Public ReadOnly Property Files As New Concurrent.ConcurrentDictionary(Of String, KeyValuePair(Of String, Byte()))
        ''' <summary>The messages sent, as the JSON bodies received.</summary>
        Public ReadOnly Property Messages As New Concurrent.ConcurrentQueue(Of JObject)

        ''' <summary>Registers a client: its id and secret.</summary>
        Public Sub AddClient(ByVal clientId As String, ByVal secret As String)
            clients(clientId) = secret
        End Sub

        Protected Overrides Function Reply(ByVal context As HttpListenerContext) As String
            Dim body() As Byte
            Using buffer As New MemoryStream
                context.Request.InputStream.CopyTo(buffer)
                body = buffer.ToArray()
            End Using
            Dim status As Integer = 200
            Dim answer As JObject
            Dim auth As String = If(context.Request.Headers("Authorization"), "")
            Dim authorized As Boolean = auth.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase) AndAlso tokens.ContainsKey(auth.Substring(7))
            Dim path As String = context.Request.Url.AbsolutePath
            If path = "/oauth/token" Then
                Dim form As New Dictionary(Of String, String)
                For Each pair As String In Text.Encoding.UTF8.GetString(body).Split("&"c)
                    Dim kv() As String = pair.Split({"="c}, 2)
                    If kv.Length = 2 Then form(Uri.UnescapeDataString(kv(0).Replace("+", " "))) = Uri.UnescapeDataString(kv(1).Replace("+", " "))
                Next
                Dim secret As String = Nothing
                ' Client credentials are read only from the form body, and a missing or wrong
                ' grant_type gets invalid_client with 401. An OAuth 2.0 token endpoint also
                ' accepts client credentials by HTTP Basic, and answers a grant type it does not
                ' support with unsupported_grant_type and 400.
                If form.ContainsKey("client_id") AndAlso form.ContainsKey("client_secret") AndAlso form.ContainsKey("grant_type") AndAlso form("grant_type") = "client_credentials" AndAlso clients.TryGetValue(form("client_id"), secret) AndAlso secret = form("client_secret") Then
                    Dim token As String = Guid.NewGuid().ToString("N")
                    ' Tokens are kept as long as the server runs, so they stay valid after the
                    ' 7200 seconds given as expires_in, unlike OAuth 2.0 access tokens, which
                    ' expire then.
                    tokens(token) = True
                    answer = New JObject From {{"access_token", token}, {"token_type", "Bearer"}, {"expires_in", 7200}}
                Else
                    status = 401
                    answer = New JObject From {{"error", "invalid_client"}}
                End If
            ElseIf path <> "/file/upload" AndAlso path <> "/message/send" Then
                status = 404
                answer = New JObject From {{"success", False}, {"msg", "not found"}}
            ElseIf Not authorized Then
                status = 401
                answer = New JObject From {{"success", False}, {"msg", "invalid token"}}
            ElseIf path = "/file/upload" Then
                answer = Upload(context.Request.ContentType, body)
            Else
                answer = Send(JObject.Parse(Text.Encoding.UTF8.GetString(body)))
            End If
            context.Response.StatusCode = status
            Return answer.ToString()
        End Function

        ''' <summary>Keeps the part named "file" of a multipart body.</summary>
        Private Function Upload(ByVal contentType As String, ByVal body() As Byte) As JObject
            Dim latin As Text.Encoding = Text.Encoding.GetEncoding(28591)
            Dim raw As String = latin.GetString(body)
            Dim boundary As String = "--" & contentType.Substring(contentType.IndexOf("boundary=", StringComparison.OrdinalIgnoreCase) + 9).Trim(""""c)
            For Each part As String In raw.Split({boundary}, StringSplitOptions.None)
                Dim headEnd As Integer = part.IndexOf(vbCrLf & vbCrLf, StringComparison.Ordinal)
                If headEnd < 0 Then Continue For
                Dim head As String = Text.Encoding.UTF8.GetString(latin.GetBytes(part.Substring(0, headEnd)))
                Dim name = Text.RegularExpressions.Regex.Match(head, "filename=""([^""]*)""")
                If Not head.Contains("name=""file""") OrElse Not name.Success Then Continue For
                Dim content As String = part.Substring(headEnd + 4)
                If content.EndsWith(vbCrLf) Then content = content.Substring(0, content.Length - 2)
                Dim uuid As String = Guid.NewGuid().ToString()
                Files(uuid) = New KeyValuePair(Of String, Byte())(name.Groups(1).Value, latin.GetBytes(content))
                Return New JObject From {{"success", True}, {"data", New JObject From {{"uuid", uuid}}}}
            Next
            Return New JObject From {{"success", False}, {"msg", "no file"}}
        End Function

        ''' <summary>Keeps a message that has a sender, receivers and a title, and whose attachments were uploaded.</summary>
        Private Function Send(ByVal message As JObject) As JObject
            If CStr(message("senderId")) = "" OrElse Not message("toIds").HasValues OrElse CStr(message("title")) = "" Then
                Return New JObject From {{"success", False}, {"msg", "发件人、收件人和标题不能为空"}}
            End If
            For Each a As JToken In If(message("attachments"), New JArray)
                If Not Files.ContainsKey(CStr(a("uuid"))) Then Return New JObject From {{"success", False}, {"msg", "附件不存在: " & CStr(a("uuid"))}}
            Next
            Messages.Enqueue(message)
            Return New JObject From {{"success", True}, {"msg", "发送成功"}}
        End Function
    End Class

End Namespace
