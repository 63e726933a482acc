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

    ''' <summary>The working days (Monday to Friday) of the month that starts on first.</summary>
    Private Function 工作日(ByVal first As Date) As List(Of Date)
        Return Enumerable.Range(0, Date.DaysInMonth(first.Year, first.Month)).Select(Function(i) first.AddDays(i)).Where(Function(d) d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday).ToList()
    End Function

    ''' <summary>Syncs the clock-ins kept of the month Args(0)/Args(1) into its attendance sheet
    ''' (lyg_hr_attendance_month: staffId, staffName, belongedYear, belongedMonth, checkDays, checkDaysStandard,
    ''' day1A/day1B ... day31A/day31B): for each staff who clocked in that month, a row (made when missing)
    ''' whose dayNA is the day's first clock-in and dayNB its last (when there are two or more), checkDays the
    ''' days clocked in and checkDaysStandard the month's working days. Returns the number of rows synced.</summary>
    Public Function 同步考勤数据(ByVal ParamArray Args() As Object) As Object
        Dim year As Integer = CInt(Args(0)), month As Integer = CInt(Args(1))
        Dim first As New Date(year, month, 1)
        Dim sheet As Foxtable.DataTable = 全表("lyg_hr_attendance_month")
        Dim staffs As Foxtable.DataTable = 全表("基础档案_员工")
        Dim checks = 全表(打卡表).DataRows.Where(Function(c) CDate(c("checkinTime")) >= first AndAlso CDate(c("checkinTime")) < first.AddMonths(1)).GroupBy(Function(c) CStr(c("staffId")))
        For Each staff In checks
            Dim r As Foxtable.DataRow = sheet.Find("staffId = " & 文本值(staff.Key) & " And belongedYear = " & year & " And belongedMonth = " & month)
            If r Is Nothing Then
                r = sheet.AddNew()
                r("staffId") = staff.Key
                r("belongedYear") = year
                r("belongedMonth") = month
            End If
            Dim person As Foxtable.DataRow = staffs.Find("员工编号 = " & 文本值(staff.Key))
            If person IsNot Nothing Then r("staffName") = person("员工姓名")
            For d As Integer = 1 To 31
                r("day" & d & "A") = Nothing
                r("day" & d & "B") = Nothing
            Next
            Dim days = staff.Select(Function(c) CDate(c("checkinTime"))).GroupBy(Function(t) t.Day)
            For Each day In days
                r("day" & day.Key & "A") = day.Min()
                If day.Count() > 1 Then r("day" & day.Key & "B") = day.Max()
            Next
            r("checkDays") = days.Count()
            r("checkDaysStandard") = 工作日(first).Count
        Next
        sheet.Save()
        Return checks.Count()
    End Function

    ''' <summary>Computes the attendance status of the non-sales staff (职员身份 非销售) in the attendance sheet of
    ''' the month Args(0)/Args(1): on each working day of their employment (from 入职日期 to 离职日期) a day
    ''' without clock-in is an absence (absentDays), a first clock-in after 9:00 a late arrival (lateTimes) and
    ''' a last clock-in before 18:00, or none, an early leave (earlyTimes). Returns the number of rows computed.</summary>
    Public Function 按照年月计算非销考勤状态(ByVal ParamArray Args() As Object) As Object
        Dim first As New Date(CInt(Args(0)), CInt(Args(1)), 1)
        Dim sheet As Foxtable.DataTable = 全表("lyg_hr_attendance_month")
        Dim staffs As Foxtable.DataTable = 全表("基础档案_员工")
        Dim count As Integer = 0
        For Each r As Foxtable.DataRow In sheet.DataRows
            If r("belongedYear") <> first.Year OrElse r("belongedMonth") <> first.Month Then Continue For
            Dim person As Foxtable.DataRow = staffs.Find("员工编号 = " & 文本值(r("staffId")))
            If person Is Nothing OrElse person("职员身份") <> "非销售" Then Continue For
            Dim late As Integer = 0, early As Integer = 0, absent As Integer = 0
            For Each d As Date In 工作日(first)
                If Not person.IsNull("入职日期") AndAlso d < CDate(person("入职日期")).Date Then Continue For
                If Not person.IsNull("离职日期") AndAlso d > CDate(person("离职日期")).Date Then Continue For
                If r.IsNull("day" & d.Day & "A") Then
                    absent += 1
                    Continue For
                End If
                If CDate(r("day" & d.Day & "A")).TimeOfDay > New TimeSpan(9, 0, 0) Then late += 1
                If r.IsNull("day" & d.Day & "B") OrElse CDate(r("day" & d.Day & "B")).TimeOfDay < New TimeSpan(18, 0, 0) Then early += 1
            Next
            r("lateTimes") = late
            r("earlyTimes") = early
            r("absentDays") = absent
            count += 1
        Next
        sheet.Save()
        Return count
    End Function

    ''' <summary>The overtime hours of the day d of an attendance sheet's row, rounded down to the half hour: on a
    ''' weekend day the hours between its first and last clock-in, on a working day those after 18:00. 0 when
    ''' the day has not both, or is not of the kind asked (weekend or not); Nothing asks for either.</summary>
    Private Function 加班小时(ByVal r As Foxtable.DataRow, ByVal d As Integer, ByVal weekendOnly As Boolean?) As Double
        If r.IsNull("day" & d & "A") OrElse r.IsNull("day" & d & "B") Then Return 0
        Dim a As Date = r("day" & d & "A"), b As Date = r("day" & d & "B")
        Dim weekend As Boolean = a.DayOfWeek = DayOfWeek.Saturday OrElse a.DayOfWeek = DayOfWeek.Sunday
        If weekendOnly.HasValue AndAlso weekendOnly.Value <> weekend Then Return 0
        Dim span As TimeSpan = If(weekend, b - a, b - b.Date.AddHours(18))
        Return If(span > TimeSpan.Zero, Math.Floor(span.TotalHours * 2) / 2, 0)
    End Function

    ''' <summary>Computes the compensatory leave (调休) the non-sales staff have earned, from all their attendance
    ''' sheets: the hours between the first and last clock-in of a weekend day, and those after 18:00 of a
    ''' working day, rounded down to the half hour each day. Each staff's row of lyg_hr_rest_hours (员工编号,
    ''' 员工姓名, 加班时长, 已调休时长, 可调休时长) is made when missing and takes the hours earned, and what is left
    ''' after the hours taken (已调休时长). True when done.</summary>
    Public Function 计算非销可调休时长(ByVal ParamArray Args() As Object) As Object
        Dim hours As New Dictionary(Of String, Double)
        Dim staffs As Foxtable.DataTable = 全表("基础档案_员工")
        For Each r As Foxtable.DataRow In 全表("lyg_hr_attendance_month").DataRows
            Dim person As Foxtable.DataRow = staffs.Find("员工编号 = " & 文本值(r("staffId")))
            If person Is Nothing OrElse person("职员身份") <> "非销售" Then Continue For
            Dim earned As Double = 0
            For d As Integer = 1 To Date.DaysInMonth(r("belongedYear"), r("belongedMonth"))
                earned += 加班小时(r, d, Nothing)
            Next
            hours(CStr(r("staffId"))) = If(hours.ContainsKey(CStr(r("staffId"))), hours(CStr(r("staffId"))), 0) + earned
        Next
        Dim rest As Foxtable.DataTable = 全表("lyg_hr_rest_hours")
        For Each staff As KeyValuePair(Of String, Double) In hours
            Dim row As Foxtable.DataRow = rest.Find("员工编号 = " & 文本值(staff.Key))
            If row Is Nothing Then
                row = rest.AddNew()
                row("员工编号") = staff.Key
                row("员工姓名") = staffs.Find("员工编号 = " & 文本值(staff.Key))("员工姓名")
            End If
            row("加班时长") = staff.Value
            row("可调休时长") = staff.Value - row("已调休时长")
        Next
        rest.Save()
        Return True
    End Function

    ''' <summary>The working days of the month that starts on first within the employment from joined to left
    ''' (either no date: no bound).</summary>
    Private Function 在职工作日(ByVal first As Date, ByVal joined As Object, ByVal left As Object) As List(Of Date)
        Return 工作日(first).Where(Function(d) (Not IsDate(joined) OrElse d >= CDate(joined).Date) AndAlso (Not IsDate(left) OrElse d <= CDate(left).Date)).ToList()
    End Function

    ''' <summary>Fetches the sales staff's attendance of the payroll month (返回当前薪资年月) into the sales attendance
    ''' sheet (lyg_hr_sales_attendance: belongedYear, belongedMonth, staffType, 员工编号, 员工姓名, 部门名称, 省份,
    ''' 入职日期, 离职日期, 起始日, 截止日, 出勤天数, 在职状态, 计薪天数): a row for each sales staff (职员身份 销售)
    ''' employed in the month, made when missing; each takes afresh the staff's information, the first and last
    ''' day of the employment in the month (起始日, 截止日) and the days clocked in between them (出勤天数). A row
    ''' made now also gets its 在职状态 (新入职, 离职, 入离职 or 在职, by the dates in the month) and as 计薪天数 the
    ''' working days between 起始日 and 截止日; the coordinators set those two afterwards. Returns the number of rows made.</summary>
    Public Function 按指定年月获取销售考勤数据(ByVal ParamArray Args() As Object) As Object
        Dim first As Date = 返回当前薪资年月()
        Dim last As Date = first.AddMonths(1).AddDays(-1)
        Dim sheet As Foxtable.DataTable = 全表("lyg_hr_sales_attendance")
        Dim days As ILookup(Of String, Date) = 全表(打卡表).DataRows.ToLookup(Function(c) CStr(c("staffId")), Function(c) CDate(c("checkinTime")).Date)
        Dim made As Integer = 0
        For Each staff As Foxtable.DataRow In 全表("基础档案_员工").DataRows
            If staff("职员身份") <> "销售" OrElse staff.IsNull("入职日期") OrElse CDate(staff("入职日期")).Date > last Then Continue For
            If Not staff.IsNull("离职日期") AndAlso CDate(staff("离职日期")).Date < first Then Continue For
            Dim startDay As Date = If(CDate(staff("入职日期")).Date > first, CDate(staff("入职日期")).Date, first)
            Dim endDay As Date = If(Not staff.IsNull("离职日期") AndAlso CDate(staff("离职日期")).Date < last, CDate(staff("离职日期")).Date, last)
            Dim r As Foxtable.DataRow = sheet.Find("员工编号 = " & 文本值(staff("员工编号")) & " And belongedYear = " & first.Year & " And belongedMonth = " & first.Month)
            If r Is Nothing Then
                r = sheet.AddNew()
                r("belongedYear") = first.Year
                r("belongedMonth") = first.Month
                r("staffType") = "销售"
                r("员工编号") = staff("员工编号")
                Dim joins As Boolean = startDay > first, leaves As Boolean = endDay < last
                r("在职状态") = If(joins AndAlso leaves, "入离职", If(joins, "新入职", If(leaves, "离职", "在职")))
                r("计薪天数") = 在职工作日(first, startDay, endDay).Count
                made += 1
            End If
            For Each col As String In {"员工姓名", "部门名称", "省份", "入职日期", "离职日期"}
                r(col) = staff(col)
            Next
            r("起始日") = startDay
            r("截止日") = endDay
            r("出勤天数") = days(CStr(staff("员工编号"))).Where(Function(d) d >= startDay AndAlso d <= endDay).Distinct().Count()
        Next
        sheet.Save()
        Return made
    End Function

    ''' <summary>Computes the absence, sick leave and overtime of the payroll of the month Args(0)/Args(1)
    ''' (lyg_hr_payment_month: staffId, 职员身份, 入职日期, 离职日期, calWorkDaysNum, sickDaysNum, overtimeHoursNum,
    ''' overtime2HoursNum). A sales row takes its paid and sick days (计薪天数, 病假天数) from the sales attendance
    ''' sheet (lyg_hr_sales_attendance). A non-sales row takes them from its attendance sheet (lyg_hr_attendance_month)
    ''' and the confirmed leaves (lyg_hr_leave: staffId, type, startDate, totalDays, ensured 1, beDel 0) that start
    ''' in the month: the sick days are its 病假; the days without clock-in (absentDays) that no leave covers are
    ''' absence, unpaid as 事假 is, so the paid days are the working days of its employment in the month less
    ''' absence, 事假 and sick days; its overtime is the hours after 18:00 of working days (overtimeHoursNum) and
    ''' those of weekends (overtime2HoursNum). A row without its sheet is left as it is. Returns the rows computed.</summary>
    Public Function 计算缺勤病假加班(ByVal ParamArray Args() As Object) As Object
        Dim year As Integer = CInt(Args(0)), month As Integer = CInt(Args(1))
        Dim first As New Date(year, month, 1)
        Dim salesSheet As Foxtable.DataTable = 全表("lyg_hr_sales_attendance")
        Dim sheet As Foxtable.DataTable = 全表("lyg_hr_attendance_month")
        Dim leaves = 全表("lyg_hr_leave").DataRows.Where(Function(l) l("ensured") = 1 AndAlso l("beDel") = 0 AndAlso Not l.IsNull("startDate") AndAlso CDate(l("startDate")) >= first AndAlso CDate(l("startDate")) < first.AddMonths(1)).ToList()
        Dim leaveDays = Function(staffId As Object, type As String) leaves.Where(Function(l) l("staffId") = staffId AndAlso (type Is Nothing OrElse l("type") = type)).Sum(Function(l) CDbl(l("totalDays")))
        Dim payroll As Foxtable.DataTable = 全表("lyg_hr_payment_month")
        Dim count As Integer = 0
        For Each r As Foxtable.DataRow In payroll.DataRows
            If r("belongedYear") <> year OrElse r("belongedMonth") <> month Then Continue For
            Dim filter As String = " = " & 文本值(r("staffId")) & " And belongedYear = " & year & " And belongedMonth = " & month
            If r("职员身份") = "销售" Then
                Dim sales As Foxtable.DataRow = salesSheet.Find("员工编号" & filter)
                If sales Is Nothing Then Continue For
                r("calWorkDaysNum") = sales("计薪天数")
                r("sickDaysNum") = sales("病假天数")
            Else
                Dim a As Foxtable.DataRow = sheet.Find("staffId" & filter)
                If a Is Nothing Then Continue For
                Dim sick As Double = leaveDays(r("staffId"), "病假")
                Dim absence As Double = Math.Max(0, a("absentDays") - leaveDays(r("staffId"), Nothing))
                r("calWorkDaysNum") = Math.Max(0, 在职工作日(first, r("入职日期"), r("离职日期")).Count - absence - leaveDays(r("staffId"), "事假") - sick)
                r("sickDaysNum") = sick
                r("overtimeHoursNum") = Enumerable.Range(1, Date.DaysInMonth(year, month)).Sum(Function(d) 加班小时(a, d, False))
                r("overtime2HoursNum") = Enumerable.Range(1, Date.DaysInMonth(year, month)).Sum(Function(d) 加班小时(a, d, True))
            End If
            count += 1
        Next
        payroll.Save()
        Return count
    End Function
End Module
