Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

''' <summary>The application's attendance functions, called through Functions.Execute. Clock-ins come from the
''' WeCom clock-in service (WXApiHost, the app WXCorpID/WXSecret; a staff's WeCom user id is the 员工编号) into
''' lyg_hr_wechat_checkin (id, staffId, checkinTime, checkinType, exceptionType).</summary>
Public Module 考勤函数
    Private Const 打卡表 As String = "lyg_hr_wechat_checkin"

    ''' <summary>Fetches the clock-ins from first to last (at most 30 days a request, 100 users a request, one
    ''' day a request when byDay) of the staff not gone before first, and adds those not kept yet, saving
    ''' after each request. Returns the number added.</summary>
    Private Function 同步打卡(ByVal first As Date, ByVal last As Date, ByVal byDay As Boolean) As Integer
        Dim users As List(Of String) = 全表("基础档案_员工").DataRows.FindAll(Function(s) s.IsNull("离职日期") OrElse CDate(s("离职日期")) >= first.Date).ConvertAll(Function(s) CStr(s("员工编号")))
        Dim checkins As Foxtable.DataTable = 全表(打卡表)
        Dim kept As New HashSet(Of String)(checkins.DataRows.Select(Function(r) CStr(r("staffId")) & "|" & CDate(r("checkinTime")).ToString("s")))
        Dim added As Integer = 0
        Using web As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
            Dim token As JObject = JObject.Parse(web.DownloadString(WXApiHost & "/cgi-bin/gettoken?corpid=" & Uri.EscapeDataString(WXCorpID) & "&corpsecret=" & Uri.EscapeDataString(WXSecret)))
            If CInt(token("errcode")) <> 0 Then Throw New InvalidOperationException("企业微信:" & CStr(token("errmsg")))
            Dim spanStart As Date = first
            Do While spanStart <= last
                Dim spanEnd As Date = If(byDay, spanStart.Date.AddDays(1).AddSeconds(-1), spanStart.AddDays(30))
                If spanEnd > last Then spanEnd = last
                For i As Integer = 0 To users.Count - 1 Step 100
                    Dim request As New JObject From {{"opencheckindatatype", 3}, {"starttime", CLng(timeStamp(spanStart))}, {"endtime", CLng(timeStamp(spanEnd))}, {"useridlist", New JArray(users.Skip(i).Take(100))}}
                    web.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
                    Dim answer As JObject = JObject.Parse(web.UploadString(WXApiHost & "/cgi-bin/checkin/getcheckindata?access_token=" & Uri.EscapeDataString(token("access_token")), request.ToString()))
                    If CInt(answer("errcode")) <> 0 Then Throw New InvalidOperationException("企业微信:" & CStr(answer("errmsg")))
                    For Each c As JToken In answer("checkindata")
                        Dim time As Date = timeStampToDate(CInt(c("checkin_time")))
                        If Not kept.Add(CStr(c("userid")) & "|" & time.ToString("s")) Then Continue For
                        Dim r As Foxtable.DataRow = checkins.AddNew()
                        r("staffId") = CStr(c("userid"))
                        r("checkinTime") = time
                        r("checkinType") = CStr(c("checkin_type"))
                        r("exceptionType") = CStr(c("exception_type"))
                        added += 1
                    Next
                    checkins.Save()
                Next
                spanStart = spanEnd.AddSeconds(1)
            Loop
        End Using
        Return added
    End Function

    ''' <summary>The first and last moment of the month Args(0)/Args(1).</summary>
    Private Function 月份(ByVal year As Object, ByVal month As Object) As Date()
        Dim first As New Date(CInt(year), CInt(month), 1)
        Return {first, first.AddMonths(1).AddSeconds(-1)}
    End Function

    ''' <summary>Syncs the WeCom clock-ins of the month Args(0)/Args(1) of all staff not gone before it.
    ''' Returns the number of clock-ins added.</summary>
    Public Function 同步微信打卡时间(ByVal ParamArray Args() As Object) As Object
        Dim m() As Date = 月份(Args(0), Args(1))
        Return 同步打卡(m(0), m(1), False)
    End Function

    ''' <summary>The same as 同步微信打卡时间, in batches of one day, each kept as it comes.</summary>
    Public Function 同步微信打卡时间分批次(ByVal ParamArray Args() As Object) As Object
        Dim m() As Date = 月份(Args(0), Args(1))
        Return 同步打卡(m(0), m(1), True)
    End Function

    ''' <summary>Syncs the WeCom clock-ins since the last one kept (the first of this month when none is kept)
    ''' up to now. Returns the number added.</summary>
    Public Function 自动同步打卡数据(ByVal ParamArray Args() As Object) As Object
        Dim checkins As Foxtable.DataTable = 全表(打卡表)
        Dim since As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
        For Each r As Foxtable.DataRow In checkins.DataRows
            If CDate(r("checkinTime")) > since Then since = CDate(r("checkinTime"))
        Next
        Return 同步打卡(since, Date.Now, False)
    End Function
End Module
