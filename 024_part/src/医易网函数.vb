Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

''' <summary>The application's 医易网 (online pharmacy) functions, called through Functions.Execute: calls of
''' its open API, signed with the keys YYWClient and YYWSecret.</summary>
Public Module 医易网函数
    '医易网开放接口地址
    Public YYWApiHost As String = "https://open.yyw.example"

    ''' <summary>Posts the JSON body to the API path, signed in the query (client, timestamp, and the MD5 of
    ''' client, timestamp and secret); returns the answer's text.</summary>
    Private Function Post(ByVal path As String, ByVal body As JObject) As String
        Dim stamp As String = CLng((Date.UtcNow - #1/1/1970#).TotalSeconds).ToString()
        Dim url As String = YYWApiHost & path & "?client=" & Uri.EscapeDataString(YYWClient) & "&timestamp=" & stamp & "&sign=" & MD5(YYWClient & stamp & YYWSecret, 32)
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            web.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
            Return web.UploadString(url, body.ToString())
        End Using
    End Function

    ''' <summary>Confirms the receipt of the prescription order Args(0) at 医易网. Returns the answer (code 200
    ''' when confirmed).</summary>
    Public Function 医易网确认收货(ByVal ParamArray Args() As Object) As Object
        Return JObject.Parse(Post("/order/confirmReceive", New JObject From {{"orderNo", CStr(Args(0))}}))
    End Function

    ''' <summary>Confirms the receipt of the mall order Args(0) at 医易网. Returns the answer (code 200 when confirmed).</summary>
    Public Function 医易网确认商城收货(ByVal ParamArray Args() As Object) As Object
        Return JObject.Parse(Post("/mall/order/confirmReceive", New JObject From {{"orderNo", CStr(Args(0))}}))
    End Function

    ''' <summary>Sends a doctor's 易积分 of a month to 医易网: Args(0) holds doctorId, month ("yyyyMM") and
    ''' moneyBeforeCerti. Returns the answer's text.</summary>
    Public Function 医易网同步易积分(ByVal ParamArray Args() As Object) As Object
        Return Post("/doctor/points/sync", CType(Args(0), JObject))
    End Function
End Module
