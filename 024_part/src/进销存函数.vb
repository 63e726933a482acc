Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

''' <summary>The application's 进销存 (purchase-sales-stock) functions, called through Functions.Execute: calls
''' of the API of the main 进销存 system (jxcApiHost) or of 畅皓's (chJxcApiHost).</summary>
Public Module 进销存函数
    '进销存系统接口地址(主进销存、畅皓进销存)
    Public jxcApiHost As String = "http://jxc.corp.example"
    Public chJxcApiHost As String = "http://chjxc.corp.example"

    ''' <summary>Posts the JSON body to the API path of the system at host; returns the answer's text.</summary>
    Private Function Post(ByVal host As String, ByVal path As String, ByVal body As JObject) As String
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            web.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
            Return web.UploadString(host & path, body.ToString())
        End Using
    End Function

    ''' <summary>The text shown for a stock point's hospitals: their number, or the system's message.</summary>
    Private Function HospitalCount(ByVal host As String, ByVal storageId As Object) As String
        Dim answer As JObject = JObject.Parse(Post(host, "/storage/hospitalCount", New JObject From {{"storageId", CInt(storageId)}}))
        If CInt(answer("code")) <> 200 Then Return CStr(answer("errmsg"))
        Return If(CInt(answer("data")) = 0, "未关联医院", "关联医院数:" & CInt(answer("data")))
    End Function

    ''' <summary>Creates in the main 进销存 the stock point of the third-level distributor Args(0), unless it
    ''' has one; a blank name is skipped. Returns the answer (data: the point's id, whether it was created).</summary>
    Public Function 进销存通过三级分销创建库存点(ByVal ParamArray Args() As Object) As Object
        If CStr(Args(0) & "").Trim() = "" Then Return Nothing
        Return JObject.Parse(Post(jxcApiHost, "/storage/createByThirdSalor", New JObject From {{"thirdSalor", CStr(Args(0)).Trim()}}))
    End Function

    ''' <summary>Deletes the market match Args(0) in the main 进销存. Returns the answer.</summary>
    Public Function 进销存删除市场匹配(ByVal ParamArray Args() As Object) As Object
        Return JObject.Parse(Post(jxcApiHost, "/market/delete", New JObject From {{"id", CInt(Args(0))}}))
    End Function

    ''' <summary>The hospitals still matched to the stock point Args(0) in the main 进销存, as text.</summary>
    Public Function 进销存检测库存关联医院数(ByVal ParamArray Args() As Object) As Object
        Return HospitalCount(jxcApiHost, Args(0))
    End Function

    ''' <summary>Sets the manager of a province or city node in the main 进销存: Args(0) the JSON text {id,
    ''' managerStaffId}. Returns the answer's JSON text {code, errmsg}.</summary>
    Public Function 进销存设置省市管理人员(ByVal ParamArray Args() As Object) As Object
        Return Post(jxcApiHost, "/area/setManager", JObject.Parse(CStr(Args(0))))
    End Function

    ''' <summary>Deletes the market match Args(0) in 畅皓's 进销存. Returns the answer.</summary>
    Public Function 畅皓进销存删除市场匹配(ByVal ParamArray Args() As Object) As Object
        Return JObject.Parse(Post(chJxcApiHost, "/market/delete", New JObject From {{"id", CInt(Args(0))}}))
    End Function

    ''' <summary>The hospitals still matched to the stock point Args(0) in 畅皓's 进销存, as text.</summary>
    Public Function 畅皓进销存检测库存关联医院数(ByVal ParamArray Args() As Object) As Object
        Return HospitalCount(chJxcApiHost, Args(0))
    End Function

    ''' <summary>Sets the manager of a province or city node in 畅皓's 进销存: Args(0) the JSON text {id,
    ''' managerStaffId}. Returns the answer's JSON text {code, errmsg}.</summary>
    Public Function 畅皓进销存设置省市管理人员(ByVal ParamArray Args() As Object) As Object
        Return Post(chJxcApiHost, "/area/setManager", JObject.Parse(CStr(Args(0))))
    End Function
End Module
