Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

''' <summary>The application's 琅琊阁 platform and mail functions, called through Functions.Execute.</summary>
Public Module 琅琊阁函数
    '新琅琊阁应用的客户端凭据
    Public newLygClientId As String = "YOUR_LYG_CLIENT_ID"
    Public newLygClientSecret As String = "YOUR_LYG_CLIENT_SECRET"

    ''' <summary>The platform's address: newLygIp when the last argument is "pro", else newLygDevIp.</summary>
    Private Function LygHost(ByVal Args() As Object, ByVal index As Integer) As String
        Return "http://" & If(Args.Length > index AndAlso CStr(Args(index)) = "pro", newLygIp, newLygDevIp)
    End Function

    ''' <summary>The Authorization header of a token answer (JSON text): "token_type access_token".</summary>
    Private Function Authorization(ByVal token As Object) As String
        Dim json As JObject = JObject.Parse(CStr(token))
        Return CStr(json("token_type")) & " " & CStr(json("access_token"))
    End Function

    ''' <summary>Gets an app access token of the new 琅琊阁 platform (Args(0) "pro": the production
    ''' server): the answer's JSON text, with access_token and token_type when granted.</summary>
    Public Function 获取新琅琊阁token(ByVal ParamArray Args() As Object) As Object
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            Dim form As New Specialized.NameValueCollection From {{"grant_type", "client_credentials"}, {"client_id", newLygClientId}, {"client_secret", newLygClientSecret}}
            Try
                Return System.Text.Encoding.UTF8.GetString(web.UploadValues(LygHost(Args, 0) & "/oauth/token", form))
            Catch ex As System.Net.WebException When ex.Response IsNot Nothing
                Using reader As New IO.StreamReader(ex.Response.GetResponseStream())
                    Return reader.ReadToEnd()
                End Using
            End Try
        End Using
    End Function

    ''' <summary>Uploads the file Args(1) to the platform with the token Args(0) (Args(2) "pro": the
    ''' production server). Returns the file's uuid, "" when the upload failed.</summary>
    Public Function 新琅琊阁上传文件_HttpWebRequest(ByVal ParamArray Args() As Object) As Object
        Try
            Dim boundary As String = "----" & Guid.NewGuid().ToString("N")
            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(LygHost(Args, 2) & "/file/upload")
            request.Method = "POST"
            request.Timeout = 30000
            request.ContentType = "multipart/form-data; boundary=" & boundary
            request.Headers.Add("Authorization", Authorization(Args(0)))
            Dim head() As Byte = System.Text.Encoding.UTF8.GetBytes("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""file""; filename=""" & IO.Path.GetFileName(CStr(Args(1))) & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
            Dim tail() As Byte = System.Text.Encoding.UTF8.GetBytes(vbCrLf & "--" & boundary & "--" & vbCrLf)
            Dim content() As Byte = IO.File.ReadAllBytes(CStr(Args(1)))
            Using stream As IO.Stream = request.GetRequestStream()
                stream.Write(head, 0, head.Length)
                stream.Write(content, 0, content.Length)
                stream.Write(tail, 0, tail.Length)
            End Using
            Using response As System.Net.WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream())
                Dim answer As JObject = JObject.Parse(reader.ReadToEnd())
                Return If(CBool(answer("success")), CStr(answer("data")("uuid")), "")
            End Using
        Catch ex As Exception When TypeOf ex Is System.Net.WebException OrElse TypeOf ex Is IO.IOException
            Return ""
        End Try
    End Function

    ''' <summary>Sends a 站内信 through the platform: Args = token, sender id, sender name, from the public
    ''' account, receivers, title, content, cc, bcc (ids comma-separated), encrypted, kept in the sent box,
    ''' "pro" (the production server), has attachments, the attachments (JArray of name, size, suffix,
    ''' uuid). Returns the answer: success and msg.</summary>
    Public Function 发送站内信(ByVal ParamArray Args() As Object) As Object
        Dim ids = Function(v As Object) New JArray(CStr(v & "").Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()))
        Dim message As New JObject From {
            {"senderId", CStr(Args(1) & "")}, {"senderName", CStr(Args(2) & "")}, {"isPublicAccount", CBool(Args(3))},
            {"toIds", ids(Args(4))}, {"title", CStr(Args(5) & "")}, {"content", CStr(Args(6) & "")},
            {"ccIds", ids(Args(7))}, {"bccIds", ids(Args(8))}, {"isEncrypt", CBool(Args(9))}, {"keepInSent", CBool(Args(10))},
            {"hasAttachment", CBool(Args(12))}, {"attachments", If(CBool(Args(12)), CType(Args(13), JArray), New JArray)}}
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            web.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
            web.Headers(System.Net.HttpRequestHeader.Authorization) = Authorization(Args(0))
            Try
                Return JObject.Parse(web.UploadString(LygHost(Args, 11) & "/message/send", message.ToString()))
            Catch ex As System.Net.WebException When ex.Response IsNot Nothing
                Using reader As New IO.StreamReader(ex.Response.GetResponseStream())
                    Return JObject.Parse(reader.ReadToEnd())
                End Using
            End Try
        End Using
    End Function

    ''' <summary>Sends the HTML mail Args(1) with the subject Args(0) from Args(2) (shown as Args(4)) to
    ''' Args(3), with the file Args(5) attached when given. True when the mail server took it.</summary>
    Public Function sendMailAuto(ByVal ParamArray Args() As Object) As Object
        Try
            Using smtp As New System.Net.Mail.SmtpClient(mailHost), mail As New System.Net.Mail.MailMessage
                smtp.Credentials = New System.Net.NetworkCredential(mailAccount, mailPassword)
                mail.From = New System.Net.Mail.MailAddress(CStr(Args(2)), CStr(Args(4) & ""))
                mail.To.Add(CStr(Args(3) & ""))
                mail.Subject = CStr(Args(0))
                mail.Body = CStr(Args(1))
                mail.IsBodyHtml = True
                If CStr(Args(5) & "") <> "" Then mail.Attachments.Add(New System.Net.Mail.Attachment(CStr(Args(5))))
                smtp.Send(mail)
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is System.Net.Mail.SmtpException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is IO.IOException
            Return False
        End Try
    End Function

    ''' <summary>Sends the notice Args(2) with the title Args(0) to the receivers Args(1) (comma-separated) as a
    ''' plain-text mail from the message box msg@ (shown as 通知).</summary>
    Public Function sendboxfrommsg(ByVal ParamArray Args() As Object) As Object
        Using smtp As New System.Net.Mail.SmtpClient(mailHost), mail As New System.Net.Mail.MailMessage("msg@company.example", CStr(Args(1)))
            mail.From = New System.Net.Mail.MailAddress("msg@company.example", "通知")
            mail.Subject = CStr(Args(0))
            mail.Body = CStr(Args(2))
            smtp.UseDefaultCredentials = False
            smtp.Credentials = New System.Net.NetworkCredential(mailAccount, mailPassword)
            smtp.Send(mail)
        End Using
        Return Nothing
    End Function
End Module
