Imports Foxtable
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>The application's functions of group 3 (024_part), called as the application calls them:
''' Functions.Execute, on a session whose data source 瓜道士数据源 is the session's SQLite file.</summary>
Public Class Functions15Tests
    Private ReadOnly dir As String

    Public Sub New()
        dir = Start()
        Connections.Add(DtSourceOne, IO.Path.Combine(dir, "data.db"))
        _UserID = "E1"
    End Sub

    <Fact>
    Public Sub LygTokenUploadAndMessageGoToTheServerTheSettingNames()
        Using lyg As New LygPlatform.LygServer
            lyg.AddClient(newLygClientId, newLygClientSecret)
            newLygIp = lyg.HostAndPort
            newLygDevIp = "127.0.0.1:9"
            Dim token As String = Functions.Execute("获取新琅琊阁token", "pro")
            Assert.Equal("Bearer", CStr(JObject.Parse(token)("token_type")))
            Dim file As String = IO.Path.Combine(dir, "附件.txt")
            IO.File.WriteAllText(file, "内容")
            Dim uuid As String = Functions.Execute("新琅琊阁上传文件_HttpWebRequest", token, file, "pro")
            Assert.Equal({"附件.txt", "内容"}, {lyg.Files(uuid).Key, Text.Encoding.UTF8.GetString(lyg.Files(uuid).Value)})
            Dim attachments As New JArray From {New JObject From {{"name", "附件.txt"}, {"uuid", uuid}}}
            Dim answer As JObject = Functions.Execute("发送站内信", token, "E1", "张三", False, "E2, E3", "标题", "正文", "", "E4", False, True, "pro", True, attachments)
            Assert.True(CBool(answer("success")))
            Dim sent As JObject = Nothing
            Assert.True(lyg.Messages.TryDequeue(sent))
            Assert.Equal({"E2", "E3"}, sent("toIds").Values(Of String)())
            Assert.Equal({0, 1}, {sent("ccIds").Count(), sent("bccIds").Count()})
            Assert.Equal(uuid, CStr(sent("attachments")(0)("uuid")))
        End Using
    End Sub

    <Fact>
    Public Sub LygRefusalsReachTheCaller()
        Using lyg As New LygPlatform.LygServer
            newLygDevIp = lyg.HostAndPort
            ' no "pro": the other server; an unknown client gets no token
            Assert.Null(JObject.Parse(Functions.Execute("获取新琅琊阁token"))("access_token"))
            lyg.AddClient(newLygClientId, newLygClientSecret)
            Dim token As String = Functions.Execute("获取新琅琊阁token")
            Dim bad As String = "{""token_type"":""Bearer"",""access_token"":""x""}"
            Dim file As String = IO.Path.Combine(dir, "a.txt")
            IO.File.WriteAllText(file, "a")
            Assert.Equal({"", ""}, {Functions.Execute("新琅琊阁上传文件_HttpWebRequest", bad, file, ""), Functions.Execute("新琅琊阁上传文件_HttpWebRequest", token, IO.Path.Combine(dir, "none.txt"), "")})
            Dim unknown As New JArray From {New JObject From {{"uuid", "u1"}}}
            Dim answer As JObject = Functions.Execute("发送站内信", token, "E1", "张三", False, "E2", "标题", "正文", "", "", False, True, "", True, unknown)
            Assert.False(CBool(answer("success")))
            Assert.Contains("u1", CStr(answer("msg")))
            Assert.False(CBool(Functions.Execute("发送站内信", bad, "E1", "张三", False, "E2", "标题", "正文", "", "", False, True, "", False, New JArray)("success")))
            Assert.True(lyg.Messages.IsEmpty)
        End Using
    End Sub

    <Fact>
    Public Sub MailsGoToTheMailServerAndAFailureIsReported()
        Using smtp As New Smtp.SmtpServer
            mailHost = "127.0.0.1"
            Assert.True(Functions.Execute("sendMailAuto", "工资条", "<b>实发</b>", "hr@mail.example", "a@corp.example", "工资条", ""))
            Dim mail As Smtp.ReceivedMail = Nothing
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            Assert.Equal({"hr@mail.example", "a@corp.example"}, {mail.From, mail.Recipients(0)})
            Assert.Contains("text/html", mail.Data)
            Assert.False(Functions.Execute("sendMailAuto", "工资条", "x", "hr@mail.example", "", "工资条", ""))
            Functions.Execute("sendboxfrommsg", "报销流转", "b@corp.example,hr.notice@company.example", "年:2024")
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            Assert.Equal({"b@corp.example", "hr.notice@company.example", "admin@corp.example"}, mail.Recipients)
        End Using
        mailHost = "127.0.0.1"
        Assert.False(Functions.Execute("sendMailAuto", "工资条", "x", "hr@mail.example", "a@corp.example", "工资条", ""))
    End Sub
End Class
