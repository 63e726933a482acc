Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

''' <summary>The application's notice functions, called through Functions.Execute.</summary>
Public Module 消息函数
    '企业微信接口地址
    Public WXApiHost As String = "https://qyapi.weixin.qq.com"

    ''' <summary>Pushes the text Args(1) to the staff Args(0) ("a|b" for several) through the WeCom app 琅琊阁:
    ''' gets the app's access token, then sends a text message. Returns the service's answer.</summary>
    Public Function 企业微信琅琊阁推送消息(ByVal ParamArray Args() As Object) As Object
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            Dim token As JObject = JObject.Parse(web.DownloadString(WXApiHost & "/cgi-bin/gettoken?corpid=" & Uri.EscapeDataString(WXCorpID) & "&corpsecret=" & Uri.EscapeDataString(WXSecret_lyg)))
            If CInt(token("errcode")) <> 0 Then Return token
            Dim message As New JObject From {{"touser", CStr(Args(0))}, {"msgtype", "text"}, {"agentid", WXAgentID_lyg}, {"text", New JObject From {{"content", CStr(Args(1))}}}}
            web.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
            Return JObject.Parse(web.UploadString(WXApiHost & "/cgi-bin/message/send?access_token=" & Uri.EscapeDataString(token("access_token")), message.ToString()))
        End Using
    End Function
End Module
