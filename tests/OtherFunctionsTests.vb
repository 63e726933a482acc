Imports Foxtable
Imports Xunit

''' <summary>The other project functions (data sources, resume library, staff, attendance,
''' payroll, special fees, 医易网), called as the parts call them, on a session whose data source 瓜道士数据源 is the
''' session's SQLite file; 023 is loaded for the jobs raised through its own handlers.</summary>
Public Class OtherFunctionsTests
    Private ReadOnly dir As String

    Public Sub New()
        ' dir is the folder Start returns; data.db there backs DtSourceOne, and the extra SQLite
        ' files these tests create are placed beside it.
        dir = Start("023_Foxtable")
        Connections.Add(DtSourceOne, IO.Path.Combine(dir, "data.db"))
    End Sub

    ''' <summary>
    ''' Reads through getScalar on DtSourceOne, so assertions see what the functions wrote to the
    ''' database itself rather than what a grid shows.
    ''' </summary>
    Private Shared Function Value(ByVal sql As String) As Object
        Return getScalar(DtSourceOne, sql)
    End Function

    ''' <summary>The working days (Monday to Friday) from first to last, both included.</summary>
    Private Shared Function WorkDays(ByVal first As Date, ByVal last As Date) As Integer
        ' Counts every date from first to last inclusive and keeps the weekdays: from a Monday to
        ' the Sunday six days later, 7 dates give 5. No holidays are taken out.
        Return Enumerable.Range(0, (last - first).Days + 1).Count(Function(i) first.AddDays(i).DayOfWeek <> DayOfWeek.Saturday AndAlso first.AddDays(i).DayOfWeek <> DayOfWeek.Sunday)
    End Function

    <Fact>
    Public Sub JiahuaAndTraceCodeSourcesRegisterOnceOnTheirServersSetting()
        ' Each server setting is pointed at its own SQLite file in dir, so the two sources can be
        ' told apart by file.
        Dim servers() As String = {"jiahua.corp.example", "tracecode.corp.example"}
        Dim names() As String = {"嘉华数据源", "电子监管码"}
        For i As Integer = 0 To 1
            ConnectionCollection.Servers(servers(i)) = IO.Path.Combine(dir, "source" & i & ".db")
        Next
        Try
            ' A source already registered earlier in the session is expected to keep its file,
            ' since the functions register it only once; otherwise it should take the file of its
            ' server setting.
            Dim expected = names.Select(Function(n, i) If(Connections.Contains(n), Connections(n).File, IO.Path.Combine(dir, "source" & i & ".db"))).ToArray()
            Functions.Execute("连接嘉华数据源")
            Functions.Execute("连接追溯码数据源")
            ' Re-pointing the first server and connecting again must not change the registration,
            ' which the next assertion checks against the files captured before.
            ConnectionCollection.Servers(servers(0)) = IO.Path.Combine(dir, "other.db")
            Functions.Execute("连接嘉华数据源")
            Assert.Equal(expected, names.Select(Function(n) Connections(n).File))
            For Each s As String In {"create table if not exists TRC_TrackCode_Export (JCode text, ParentJCode text)", "insert into TRC_TrackCode_Export values ('J1', 'P1')"}
                ' The trace table is created in the first source only, so the lookup below shows
                ' that SQLGetValue runs on the connection it is given.
                Call New SQLCommand With {.ConnectionName = "嘉华数据源", .CommandText = s}.ExecuteNonQuery()
            Next
            Assert.Equal("P1", Functions.Execute("SQLGetValue", "嘉华数据源", "select ParentJCode from TRC_TrackCode_Export where JCode = 'J1'"))
            ' 1L matches the 64-bit integer SQLite gives back for the literal.
            Assert.Equal(1L, CType(Functions.Execute("DataTableSQLSelect", "电子监管码", "select 1 as n", False), Foxtable.DataTable).DataRows(0)("n"))
        Finally
            ' Server settings are shared across tests, so they are removed even when an assertion
            ' fails.
            For Each s As String In servers
                ConnectionCollection.Servers.Remove(s)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub RefreshButtonRebuildsTheResumeStatusTreeWithCounts()
        ' Status 10 occurs twice, 3 and 19 once each, one status is null, and two rows carry the
        ' 优秀人才集 flag.
        Exec("create table V招聘模块_招聘人才库 (_Identify integer primary key, 状态 integer, 优秀人才集 integer)",
             "insert into V招聘模块_招聘人才库 (状态, 优秀人才集) values (10, 0), (10, 1), (3, 1), (null, 0), (19, 0)")
        Dim tree As WinForm.TreeView = Forms.Add("V招聘模块_招聘人才库").Controls.Add(Of WinForm.TreeView)("TreeView1")
        ' The old node must not survive: the rebuild clears the tree before adding its nodes.
        tree.Nodes.Add("旧", "旧")
        Dim refresh As WinForm.Button = Forms.Add("招聘模块_工作台").Controls.Add(Of WinForm.Button)("刷新")
        refresh.Bind("Click", "刷新简历库_Click")
        refresh.PerformClick()
        ' The root counts 4 of the 5 rows, leaving out the one whose status is null.
        Assert.Equal({"0:全部(4)"}, tree.Nodes.Select(Function(n) n.Name & ":" & n.Text))
        Dim statuses = tree.Nodes(0).Nodes
        Assert.Equal(Enumerable.Range(1, 28).Select(Function(i) CStr(i)), statuses.Select(Function(n) n.Name))
        ' Each count is shown in brackets: status 3 has 1, status 10 has 2, status 19 has 1, node
        ' 22 counts the two flagged rows, and node 21, with no rows, still shows 0.
        Assert.Equal({"已沟通不合适(1)", "已录用通知待安排(2)", "正式上岗(1)", "优秀人才集(2)", "离职(0)"}, {3, 10, 19, 22, 21}.Select(Function(i) statuses(i - 1).Text))
        Assert.True(tree.AllNodes.All(Function(n) n.Expanded))
    End Sub

    <Fact>
    Public Sub DirectManagersGetTodaysCountsOfTheirStaffInServiceAndNewcomers()
        Dim today As String = Date.Today.ToString("yyyy-MM-dd 00:00:00")
        ' Under M1, A has served for years, B joins today and C joins today but has left; D is
        ' M2's only staff and E has no manager. A stale row for M1 today and one for an older day
        ' are already stored.
        Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 上级编号 text, 上级姓名 text, 入职日期 datetime, 雇佣状态 text)",
             "create table lyg_hr_direct_manager_stat (id integer primary key, statDate datetime, managerId text, managerName text, staffCount integer, newCount integer)",
             "insert into 基础档案_员工 (员工编号, 上级编号, 上级姓名, 入职日期, 雇佣状态) values ('A', 'M1', '甲', '2020-01-01 00:00:00', '在职'), ('B', 'M1', '甲', '" & today & "', '在职'), ('C', 'M1', '甲', '" & today & "', '离职'), ('D', 'M2', '乙', '2021-01-01 00:00:00', '在职'), ('E', '', '', '" & today & "', '在职')",
             "insert into lyg_hr_direct_manager_stat (statDate, managerId, staffCount, newCount) values ('" & today & "', 'M1', 9, 9), ('2000-01-01 00:00:00', 'M1', 5, 5)")
        ' Both runs return 2, for M1 and M2; the second run replaces today's rows instead of
        ' adding more.
        Assert.Equal(2, Functions.Execute("更新直管干部当日新增统计情况"))
        Assert.Equal(2, Functions.Execute("更新直管干部当日新增统计情况"))
        ' M1 today has 2 in service (A, B) and 1 newcomer (B), C being gone; the older M1 row
        ' keeps 5 and 5 and no name; M2 has 1 and 0; E adds no row.
        Assert.Equal("M1:甲:2:1|M1::5:5|M2:乙:1:0", Value("select group_concat(managerId || ':' || ifnull(managerName, '') || ':' || staffCount || ':' || newCount, '|') from (select * from lyg_hr_direct_manager_stat order by managerId, statDate desc)"))
    End Sub

    <Fact>
    Public Sub ClosingTheMembersPopupWritesTheProjectsParticipants()
        ' Project 1 has two members not flagged beDel and one flagged; project 2 has its own
        ' member but an old 参与人员 value.
        Exec("create table 实验记录本_研发项目 (_Identify integer primary key, id integer, 参与人员 text)",
             "create table 实验记录本_研发项目_参与人员 (_Identify integer primary key, projectId integer, 员工姓名 text, beDel integer)",
             "insert into 实验记录本_研发项目 (id, 参与人员) values (1, '旧'), (2, '乙')",
             "insert into 实验记录本_研发项目_参与人员 (projectId, 员工姓名, beDel) values (1, '张三', 0), (1, '李四', 1), (1, '王五', 0), (2, '赵六', 0)")
        Dim projects As Table = Grid("实验记录本_研发项目", "Select * From 实验记录本_研发项目")
        Dim f As WinForm.Form = Forms.Add("实验记录本_研发项目_新增编辑")
        f.Controls.Add(Of WinForm.TextBox)("id").Value = 1
        Dim members As WinForm.TextBox = f.Controls.Add(Of WinForm.TextBox)("参与人员")
        members.Bind("DropDownClosed", "AV9aTRoYcB6MJSrmD")
        ' The handler takes the project id from the id box and writes the unflagged names of
        ' project 1, comma-joined in insertion order.
        members.Raise("DropDownClosed")
        ' Project 2 keeps its old value, so only the project in the id box is updated.
        Assert.Equal("张三,王五|乙", Value("select group_concat(参与人员, '|') from 实验记录本_研发项目"))
        ' The grid row shows the new value as well, with no reload in the test.
        Assert.Equal("张三,王五", projects.Rows(0)("参与人员"))
        ' A project with no member rows gives an empty string.
        Assert.Equal("", Functions.Execute("更新项目成员", 3))
    End Sub

    <Fact>
    Public Sub SalesAttendanceOfThePayrollMonthComesFromTheStaffAndTheirClockIns()
        ' The payroll month is always the current one; d renders a date as a quoted SQL literal.
        Dim first As New Date(Date.Today.Year, Date.Today.Month, 1)
        Dim last As Date = first.AddMonths(1).AddDays(-1)
        Dim d = Function(day As Date) "'" & day.ToString("yyyy-MM-dd HH:mm:ss") & "'"
        ' A has served for years, B joins on day 10, C leaves on day 15, D is not sales, E left
        ' before the month and F joins after it, so only A, B and C belong to the month. A already
        ' has a row with 在职状态 产假 and 3 paid days that must survive the fill.
        Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 部门名称 text, 省份 text, 职员身份 text, 入职日期 datetime, 离职日期 datetime)",
             "create table lyg_hr_wechat_checkin (id integer primary key, staffId text, checkinTime datetime)",
             "create table lyg_hr_sales_attendance (id integer primary key, belongedYear integer, belongedMonth integer, staffType text, 员工编号 text, 员工姓名 text, 部门名称 text, 省份 text, 入职日期 datetime, 离职日期 datetime, 起始日 datetime, 截止日 datetime, 出勤天数 integer, 在职状态 text, 计薪天数 double)",
             "insert into 基础档案_员工 (员工编号, 员工姓名, 职员身份, 省份, 入职日期, 离职日期) values ('A', '甲', '销售', '浙江', '2020-01-01 00:00:00', null), ('B', '乙', '销售', '上海', " & d(first.AddDays(9)) & ", null), " &
             "('C', '丙', '销售', '', '2020-01-01 00:00:00', " & d(first.AddDays(14)) & "), ('D', '丁', '非销售', '', '2020-01-01 00:00:00', null), ('E', '戊', '销售', '', '2020-01-01 00:00:00', " & d(first.AddDays(-1)) & "), ('F', '己', '销售', '', " & d(last.AddDays(1)) & ", null)",
             "insert into lyg_hr_wechat_checkin (staffId, checkinTime) values ('A', " & d(first.AddHours(9)) & "), ('A', " & d(first.AddHours(18)) & "), ('A', " & d(first.AddDays(2)) & "), ('A', " & d(first.AddDays(-1)) & "), ('C', " & d(first.AddDays(20)) & ")",
             "insert into lyg_hr_sales_attendance (belongedYear, belongedMonth, staffType, 员工编号, 在职状态, 计薪天数) values (" & first.Year & ", " & first.Month & ", '销售', 'A', '产假', 3)")
        ' The first run adds B and C and returns 2; the second adds nothing and returns 0, so the
        ' result counts rows added.
        Assert.Equal(2, Functions.Execute("按指定年月获取销售考勤数据"))
        Assert.Equal(0, Functions.Execute("按指定年月获取销售考勤数据"))
        ' A's two clock-ins on day 1 and one on day 3 make 2 attendance days, the one before the
        ' month not counting; C's clock-in after leaving counts for nothing. A keeps 产假 and 3.0; B
        ' is 新入职, paid the weekdays from joining to month end; C is 离职, paid from the first to the
        ' leaving day.
        Assert.Equal($"A:甲:浙江:2:产假:3.0|B:乙:上海:0:新入职:{WorkDays(first.AddDays(9), last)}.0|C:丙::0:离职:{WorkDays(first, first.AddDays(14))}.0",
                     Value("select group_concat(员工编号 || ':' || 员工姓名 || ':' || 省份 || ':' || 出勤天数 || ':' || 在职状态 || ':' || 计薪天数, '|') from (select * from lyg_hr_sales_attendance order by 员工编号)"))
        ' B's period starts on the joining day and ends on the last day of the month.
        Assert.Equal(first.AddDays(9).ToString("yyyy-MM-dd") & "|" & last.ToString("yyyy-MM-dd"), Value("select substr(起始日, 1, 10) || '|' || substr(截止日, 1, 10) from lyg_hr_sales_attendance where 员工编号 = 'B'"))
    End Sub

    <Fact>
    Public Sub PayrollTakesAbsenceSickLeaveAndOvertimeFromTheAttendanceSheetsAndLeaves()
        ' Thirty-one pairs of A/B columns, one pair per day, hold the clock-in and clock-out
        ' times.
        Dim days As String = String.Join(", ", Enumerable.Range(1, 31).Select(Function(i) "day" & i & "A datetime, day" & i & "B datetime"))
        ' Of A's leaves only the confirmed, undeleted 病假 in the month counts; the 事假, the
        ' unconfirmed one, the deleted one and the April one are left out, so A's sick days are 2.
        Exec("create table lyg_hr_payment_month (id integer primary key, belongedYear integer, belongedMonth integer, staffId text, 职员身份 text, 入职日期 datetime, 离职日期 datetime, calWorkDaysNum double, sickDaysNum double, overtimeHoursNum double, overtime2HoursNum double)",
             "create table lyg_hr_attendance_month (id integer primary key, staffId text, belongedYear integer, belongedMonth integer, absentDays integer, " & days & ")",
             "create table lyg_hr_leave (id integer primary key, staffId text, type text, startDate datetime, totalDays double, ensured integer, beDel integer)",
             "create table lyg_hr_sales_attendance (id integer primary key, belongedYear integer, belongedMonth integer, 员工编号 text, 计薪天数 double, 病假天数 double)",
             "insert into lyg_hr_payment_month (belongedYear, belongedMonth, staffId, 职员身份, 入职日期) values (2024, 3, 'A', '非销售', '2020-01-01 00:00:00'), (2024, 3, 'B', '非销售', '2024-03-18 00:00:00'), (2024, 3, 'N', '非销售', '2020-01-01 00:00:00'), (2024, 3, 'S', '销售', '2020-01-01 00:00:00'), (2024, 3, 'T', '销售', '2020-01-01 00:00:00'), (2024, 4, 'A', '非销售', '2020-01-01 00:00:00')",
             "insert into lyg_hr_attendance_month (staffId, belongedYear, belongedMonth, absentDays, day4A, day4B, day9A, day9B, day11A) values ('A', 2024, 3, 5, '2024-03-04 09:00:00', '2024-03-04 20:40:00', '2024-03-09 10:00:00', '2024-03-09 13:10:00', '2024-03-11 08:00:00'), ('B', 2024, 3, 0, null, null, null, null, null)",
             "insert into lyg_hr_leave (staffId, type, startDate, totalDays, ensured, beDel) values ('A', '病假', '2024-03-11 00:00:00', 2, 1, 0), ('A', '事假', '2024-03-12 00:00:00', 1, 1, 0), ('A', '病假', '2024-03-13 00:00:00', 3, 0, 0), ('A', '病假', '2024-03-14 00:00:00', 3, 1, 1), ('A', '病假', '2024-04-01 00:00:00', 3, 1, 0)",
             "insert into lyg_hr_sales_attendance (belongedYear, belongedMonth, 员工编号, 计薪天数, 病假天数) values (2024, 3, 'S', 19, 1), (2024, 4, 'T', 20, 0)")
        ' A, B and S are updated; N has no attendance row and T's sales figures are for another
        ' month, so neither counts.
        Assert.Equal(3, Functions.Execute("计算缺勤病假加班", 2024, 3))
        ' The month has 21 weekdays: A's 5 absent days leave 16, and B, joining on the 18th, has
        ' 10. A's weekday stay until 20:40 on day 4 gives 2.5 in overtimeHoursNum; the Saturday
        ' stay of 3h10m on day 9 gives 3.0 in overtime2HoursNum. S takes 19 and 1 from the sales
        ' attendance and no overtime.
        Assert.Equal("A:16.0:2.0:2.5:3.0|B:10.0:0.0:0.0:0.0|N:-|S:19.0:1.0:-|T:-", Value("select group_concat(staffId || ':' || ifnull(calWorkDaysNum || ':' || sickDaysNum || ':' || ifnull(overtimeHoursNum || ':' || overtime2HoursNum, '-'), '-'), '|') from lyg_hr_payment_month where belongedMonth = 3"))
        Assert.Equal("-", Value("select ifnull(calWorkDaysNum, '-') from lyg_hr_payment_month where belongedMonth = 4"))
    End Sub

    Private Shared Function SalesRows() As Table
        ' In force are a formula for hospital 11 and a fixed 5 for office 21; the pending rule,
        ' the deleted rule and the 库存点匹配 rule never apply to these rows.
        Exec("create table lyg_sales_special_fee (id integer primary key, matchType text, matchId text, matchName text, rule text, status text, beDel integer)",
             "create table 销量 (_Identify integer primary key, hospitalId integer, officeId integer, cd1Num integer, cd2Num integer, price double, tsFee double)",
             "insert into lyg_sales_special_fee (matchType, matchId, rule, status, beDel) values ('医院匹配', '11', 'cd1Num*price*0.1+cd2Num*2', '生效中', 0), ('科室匹配', '21', '5', '生效中', 0), ('医院匹配', '11', '100', '待审核', 0), ('医院匹配', '11', '100', '生效中', 1), ('库存点匹配', '11', '100', '生效中', 0)",
             "insert into 销量 (hospitalId, officeId, cd1Num, cd2Num, price) values (11, 21, 10, 3, 20), (12, 22, 10, 3, 20), (11, 29, null, 3, 20)")
        Return Grid("内勤模块_特殊单据_Table1", "Select * From 销量")
    End Function

    <Fact>
    Public Sub MatchingButtonSetsEachRowsSpecialFeeFromTheRulesInForce()
        Dim rows As Table = SalesRows()
        Forms.Add("内勤模块_特殊单据")
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        Dim match As WinForm.Button = Forms("内勤模块_特殊单据").Controls.Add(Of WinForm.Button)("匹配")
        match.Bind("Click", "Axg5nR99x1OsKUyWc")
        ' The handler asks for confirmation first; the box is answered OK and its text captured.
        Dim asked As List(Of String) = MessageBoxes.Answer(Sub() match.PerformClick())
        Assert.Equal({"该功能将匹配下方表格中的特殊费用数据,耗时较久,是否确认继续"}, asked)
        ' Row 1 matches both rules: 10 × 20 × 0.1 + 3 × 2 = 26, plus 5 makes 31. Row 2 matches
        ' nothing, 0. Row 3 is hospital 11 with a null cd1Num taken as 0, giving 6; its office 29
        ' has no rule.
        Assert.Equal({31.0, 0.0, 6.0}, rows.Rows.Select(Function(r) CDbl(r("tsFee"))))
        ' The progress bar ends at the number of rows, 3.
        Assert.Equal(3, CType(Forms("进度条").Controls("ProgressBar1"), WinForm.ProgressBar).Value)
    End Sub

    <Fact>
    Public Sub ChanghaoFeesFollowChanghaosRulesAndABadNameInARuleIsAnError()
        Dim rows As Table = SalesRows()
        Exec("create table lyg_sales_special_fee_changhao (id integer primary key, matchType text, matchId text, rule text, status text, beDel integer)",
             "insert into lyg_sales_special_fee_changhao (matchType, matchId, rule, status, beDel) values ('医院匹配', '12', '(cd1Num-cd2Num)*price', '生效中', 0)")
        ' Only row 2, hospital 12, has a rule: (10 - 3) × 20 = 140; the others give 0.
        Assert.Equal({0.0, 140.0, 0.0}, rows.Rows.Select(Function(r) CDbl(Functions.Execute("匹配与计算畅皓特殊费用", r.DataRow))))
        Exec("update lyg_sales_special_fee_changhao set rule = 'cd9Num*2'")
        ' A rule naming an unknown column raises InvalidOperationException instead of giving 0.
        Assert.Throws(Of InvalidOperationException)(Sub() Functions.Execute("匹配与计算畅皓特殊费用", rows.Rows(1).DataRow))
    End Sub

    <Fact>
    Public Sub OrdersDfComesFromTheirHospitalsDfAndTheMonthsSummaryAddsThemUp()
        Exec("create table yyw_order (id integer primary key, hospitalId integer, drug1 integer, drug2 integer, drug3 integer, drug4 integer, drug5 integer, df double, createTime datetime)",
             "create table lyg_hospital_df (id integer primary key, hospitalId integer, df_1 double, df_2 double, df_3 double, df_4 double, df_5 double)",
             "create table lyg_sales_declare_summary (id integer primary key, belongedYear integer, belongedMonth integer, hospitalId integer, yywDf double)",
             "insert into lyg_hospital_df (hospitalId, df_1, df_2, df_3) values (1, 10, 20, 5)",
             "insert into yyw_order (hospitalId, drug1, drug2, drug3, createTime) values (1, 2, null, 1, '2024-03-05 10:00:00'), (1, null, 1, null, '2024-03-31 23:00:00'), (1, 1, null, null, '2024-04-01 00:00:00'), (2, 5, null, null, '2024-03-06 00:00:00')",
             "insert into lyg_sales_declare_summary (belongedYear, belongedMonth, hospitalId) values (2024, 3, 1), (2024, 3, 2), (2024, 4, 1), (2024, 3, 3)")
        Assert.Equal(4, Functions.Execute("计算yyw订单df值"))
        ' Hospital 1 prices drugs 1 to 3 at 10, 20 and 5: 2 × 10 + 1 × 5 = 25, 1 × 20 = 20, 1 × 10
        ' = 10; hospital 2 has no prices, so 0.
        Assert.Equal("25.0|20.0|10.0|0.0", Value("select group_concat(df, '|') from yyw_order"))
        Assert.Equal(3, Functions.Execute("按月更新销量申报汇总医易网df值", New Object() {"2024", "3"}))
        ' March for hospital 1 sums the two March orders to 45, the one at 23:00 on the last day
        ' included and the April order not; hospitals 2 and 3 get 0, and the April summary row is
        ' not touched.
        Assert.Equal("45.0|0.0|-|0.0", Value("select group_concat(ifnull(yywDf, '-'), '|') from lyg_sales_declare_summary"))
    End Sub

    <Fact>
    Public Sub DoctorTakesTheStaffAndTypeOfItsDefaultGroup()
        Exec("create table yyw_doctor_group (id integer primary key, doctor_id integer, staff_id text, staff_name text, is_default integer)",
             "create table yyw_doctor (id integer primary key, doctor_id integer, staffId text, staffName text, doctor_type text)",
             "create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 职员身份 text)",
             "insert into 基础档案_员工 (员工编号, 职员身份) values ('S1', '销售'), ('S2', '非销售')",
             "insert into yyw_doctor_group (doctor_id, staff_id, staff_name, is_default) values (7, 'S1', '甲', 1), (7, 'S2', '乙', 0), (8, '', '', 1)",
             "insert into yyw_doctor (doctor_id, staffId, doctor_type) values (7, null, null), (8, 'S9', '销售'), (9, 'S9', '销售')")
        Assert.Equal("销售", Functions.Execute("更新医生类型", 7))
        ' Doctor 8's default group has an empty staff, so its staff, name and type are all emptied
        ' and the result is an empty string.
        Assert.Equal("", Functions.Execute("更新医生类型", 8))
        Exec("update yyw_doctor_group set is_default = 1 - is_default where doctor_id = 7")
        ' Flipping is_default makes the other group of doctor 7 the default; the id may also be
        ' given as text.
        Assert.Equal("非销售", Functions.Execute("更新医生类型", "7"))
        ' Doctor 9 has no group and keeps what it had.
        Assert.Equal("7:S2:乙:非销售|8:::|9:S9::销售", Value("select group_concat(doctor_id || ':' || ifnull(staffId, '') || ':' || ifnull(staffName, '') || ':' || ifnull(doctor_type, ''), '|') from yyw_doctor"))
    End Sub
End Class
