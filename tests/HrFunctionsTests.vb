Imports Foxtable
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>The project functions of HR (recruitment, staff, attendance, payroll, social insurance),
''' called as the parts call them, on a session whose data source 瓜道士数据源 is the session's SQLite file.</summary>
Public Class HrFunctionsTests

    ''' <summary>
    ''' Start loads only 024_part, and the test's named data source is pointed at the same SQLite
    ''' file, so tables made through Exec are the ones the project functions read and write.
    ''' </summary>
    Public Sub New()
        Dim dir As String = Start()
        Connections.Add(DtSourceOne, IO.Path.Combine(dir, "data.db"))
    End Sub

    ''' <summary>
    ''' Reads one value through the named source, the same way the functions read it. SQLite gives
    ''' integers back as Long, and it writes doubles joined into text with a trailing ".0", such as
    ''' 5000.0, which is why the expected strings below look that way.
    ''' </summary>
    Private Shared Function Value(ByVal sql As String) As Object
        Return getScalar(DtSourceOne, sql)
    End Function

    ''' <summary>
    ''' These functions answer with a JSON text whose "code" field is 1 on success and 0 on refusal,
    ''' so a test can compare just that number.
    ''' </summary>
    Private Shared Function Code(ByVal json As Object) As Integer
        Return CInt(JObject.Parse(CStr(json))("code"))
    End Function

    ''' <summary>
    ''' Creates only the change, payroll-basics and staff tables, with no rows. Each insurance test
    ''' then inserts the rows it needs.
    ''' </summary>
    Private Shared Sub InsuranceTables()
        Exec("create table lyg_hr_social_security_change (id integer primary key, belongedYear integer, belongedMonth integer, staffId text, staffName text, belongedCompany text, changeType text, statusSS text, statusAF text, socialSecurityType text, SS_basic double, accumulateFundType text, AF_basic double, beDel integer)",
             "create table lyg_hr_payment_basic (id integer primary key, staffId text, belongedCompany text, socialSecurityType text, SS_basic double, accumulateFundType text, AF_basic double)",
             "create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 入职日期 datetime, 离职日期 datetime, enabledContractId integer)")
    End Sub

    <Fact>
    Public Sub PositionsAreSalesOrNot()
        ' The position with a trailing space still counts as sales, and Nothing falls to non-sales
        ' rather than failing.
        Assert.Equal({"销售", "销售", "非销售", "非销售"}, {"医药代表", "营销管培生 ", "会计", Nothing}.Select(Function(p) CStr(Functions.Execute("简历库判断销售非销售", p))))
    End Sub

    <Fact>
    Public Sub StandardWageTakesTheJobsRowElseTheRowWithoutJob()
        Exec("create table lyg_hr_standard_wage (id integer primary key, personType text, education text, contractType text, job text, wage1 double, wage2 double)",
             "insert into lyg_hr_standard_wage (personType, education, contractType, job, wage1, wage2) values ('销售', '本科', '实习协议', '医药代表', 4000, 500), ('销售', '本科', '实习协议', null, 3000, 300), ('销售', '本科', '劳动合同', '', 6000, 800)")
        ' The row whose job matches wins over the row without a job for the same person type,
        ' education and contract.
        Assert.Equal(4000.0, Functions.Execute("简历库返回标准薪资", "销售", "本科", "wage1", "实习协议", "医药代表"))
        ' No row has this job, so the row with a null job gives its wage2 of 300.
        Assert.Equal(300.0, Functions.Execute("简历库返回标准薪资", "销售", "本科", "wage2", "实习协议", "销售经理"))
        ' With no job passed, the row whose job is the empty string is chosen, so empty and null
        ' both act as "without job".
        Assert.Equal(800.0, Functions.Execute("简历库返回标准薪资", "销售", "本科", "wage2", "劳动合同"))
        ' No row matches the education, and the expected result is 0 rather than Nothing or an
        ' error.
        Assert.Equal(0, Functions.Execute("简历库返回标准薪资", "销售", "硕士", "wage1", "劳动合同"))
    End Sub

    <Fact>
    Public Sub RetirementComesLaterByTheReformAndKeepsToTheMonthsEnd()
        ' The expected dates come out as plain arithmetic. 1960-03-15 plus 60 years gives
        ' 2020-03-15. 1965-01-31 plus 60 years and one month lands on 31 February, which is held
        ' to 2025-02-28. 1968-02-29 plus 55 years gives 2023-02-28. 1980-06-01 plus 57 years 8
        ' months gives 2038-02-01. 1990-01-01 plus 63 years gives 2053-01-01.
        Dim retire = Function(sex As String, birthday As Date) CDate(Functions.Execute("计算退休日期", sex, birthday))
        Assert.Equal(#3/15/2020#, retire("男", #3/15/1960#))
        Assert.Equal(#2/28/2025#, retire("男", #1/31/1965#))
        Assert.Equal(#2/28/2023#, retire("女", #2/29/1968#))
        Assert.Equal(#2/1/2038#, retire("女", #6/1/1980#))
        Assert.Equal(#1/1/2053#, retire("男", #1/1/1990#))
    End Sub

    <Fact>
    Public Sub EvaluationRelationIsMadeOncePerRound()
        Exec("create table lyg_hr_evaluate_relation (id integer primary key, evaluateStaffId text, evaluatedStaffId text, selfEvaluateTempleteId integer, detailId integer, 架构 text)")
        ' The same evaluator, evaluated staff, template and detail id is refused the second time.
        ' A new detailId, 8, makes a new round and is accepted again.
        Assert.True(Functions.Execute("创建绩效评估关系", "E1", "E2", 3, 7, "华东"))
        Assert.False(Functions.Execute("创建绩效评估关系", "E1", "E2", 3, 7, "华东"))
        Assert.True(Functions.Execute("创建绩效评估关系", "E1", "E2", 3, 8, "华东"))
        ' The first row keeps every argument in its own column, in the order given.
        Assert.Equal("E1>E2:3:7:华东", Value("select evaluateStaffId || '>' || evaluatedStaffId || ':' || selfEvaluateTempleteId || ':' || detailId || ':' || 架构 from lyg_hr_evaluate_relation order by id limit 1"))
    End Sub

    <Fact>
    Public Sub ChangeRecordsMoveIntoThePayrollBasicsOnce()
        InsuranceTables()
        ' Row 1 is a new joiner with both statuses pending. Row 2 is a base change needing only
        ' social insurance. Row 3 is a leaver. Rows 2 and 3 carry empty company and types, so the
        ' later asserts show what a removal clears.
        Exec("insert into lyg_hr_social_security_change (id, staffId, staffName, belongedCompany, changeType, statusSS, statusAF, socialSecurityType, SS_basic, accumulateFundType, AF_basic) values " &
             "(1, 'A', '甲', '上海公司', '新入职增员', '待处理', '待处理', '上海', 5000, '上海', 6000), (2, 'A', '甲', '', '基数调整', '待处理', '无需操作', '', 7000, '', 0), (3, 'A', '甲', '', '离职减员', '待处理', '待处理', '', 0, '', 0)")
        Assert.Equal(1, Code(Functions.Execute("社保增员", 1)))
        Assert.Equal(1, Code(Functions.Execute("公积金增员", 1)))
        ' Both additions on row 1 fill the staff's payroll basics with row 1's company, type and
        ' bases.
        Assert.Equal("上海公司|上海|5000.0|6000.0", Value("select belongedCompany || '|' || socialSecurityType || '|' || SS_basic || '|' || AF_basic from lyg_hr_payment_basic where staffId = 'A'"))
        Assert.Equal(1, Code(Functions.Execute("社保基数调整", 2)))
        ' Row 2's fund status is 无需操作, so the fund base change is refused with code 0.
        Assert.Equal(0, Code(Functions.Execute("公积金基数调整", 2)))
        ' Row 1 was already done, so a second addition is refused. Row 3 is a removal, not an
        ' addition, and an unknown id, 99, is refused as well.
        Assert.Equal(0, Code(Functions.Execute("社保增员", 1)))
        Assert.Equal(0, Code(Functions.Execute("社保增员", 3)))
        Assert.Equal(0, Code(Functions.Execute("社保减员", 99)))
        ' The optional third argument becomes the status written, 封存, in place of the default 已操作
        ' seen for the fund.
        Assert.Equal(1, Code(Functions.Execute("社保减员", 3, "封存")))
        Assert.Equal(1, Code(Functions.Execute("公积金减员", 3)))
        ' After both removals the basics keep their row, but both types are emptied and both bases
        ' are 0.
        Assert.Equal("|0.0||0.0", Value("select ifnull(socialSecurityType, '') || '|' || SS_basic || '|' || ifnull(accumulateFundType, '') || '|' || AF_basic from lyg_hr_payment_basic"))
        ' Each change row ends with the status its function wrote. The 无需操作 on row 2 was left as
        ' it was.
        Assert.Equal("已操作,已操作|已操作,无需操作|封存,已操作", Value("select group_concat(statusSS || ',' || statusAF, '|') from lyg_hr_social_security_change"))
    End Sub

    <Fact>
    Public Sub RemovalOfAStaffWithoutBasicsFails()
        InsuranceTables()
        Exec("insert into lyg_hr_social_security_change (id, staffId, staffName, changeType, statusSS) values (1, 'B', '乙', '减员', '待处理')")
        ' The staff has no payroll-basics row, so the removal fails with code 0 and an error
        ' naming the staff.
        Dim json As JObject = JObject.Parse(CStr(Functions.Execute("社保减员", 1, "已发送第三方")))
        Assert.Equal({"0", "乙没有参保信息"}, {CStr(json("code")), CStr(json("error"))})
        ' A failed removal leaves the change row's status untouched.
        Assert.Equal("待处理", Value("select statusSS from lyg_hr_social_security_change"))
    End Sub

    <Fact>
    Public Sub LeaverIsRemovedFromWhatHeIsInsuredInOnceAMonth()
        InsuranceTables()
        Exec("insert into 基础档案_员工 (员工编号, 员工姓名, 离职日期) values ('A', '甲', '2024-05-31 00:00:00'), ('B', '乙', null)",
             "insert into lyg_hr_payment_basic (staffId, belongedCompany, socialSecurityType, SS_basic, AF_basic) values ('A', '上海公司', '上海', 5000, 0)")
        ' With no year and month given, A's row is filed under A's leaving date, 2024-05. It takes
        ' the company and social base from A's basics, and the fund needs no action because
        ' AF_basic is 0.
        Assert.True(Functions.Execute("离职社保公积金减员", "A"))
        ' A second removal for the same staff and month is refused.
        Assert.False(Functions.Execute("离职社保公积金减员", "A", 2024, 5))
        ' B has no basics row, yet a row is still made, with both statuses 无需操作 and a base of 0. C
        ' is not in the staff table and is refused.
        Assert.True(Functions.Execute("离职社保公积金减员", "B", 2024, 6))
        Assert.False(Functions.Execute("离职社保公积金减员", "C", 2024, 6))
        Assert.Equal("A,2024-5,上海公司,待处理,无需操作,5000.0|B,2024-6,,无需操作,无需操作,0.0", Value("select group_concat(staffId || ',' || belongedYear || '-' || belongedMonth || ',' || ifnull(belongedCompany, '') || ',' || statusSS || ',' || statusAF || ',' || SS_basic, '|') from lyg_hr_social_security_change"))
    End Sub

    <Fact>
    Public Sub MonthsInsuranceDataCountsWhoWorkedOnAnyDayOfIt()
        InsuranceTables()
        Exec("create table lyg_hr_social_security_data (id integer primary key, belongedYear integer, belongedMonth integer, staffId text, staffName text, belongedCompany text, socialSecurityType text, SS_basic double, accumulateFundType text, AF_basic double)",
             "insert into 基础档案_员工 (员工编号, 员工姓名, 入职日期, 离职日期) values ('A', '甲', '2024-02-29 00:00:00', null), ('B', '乙', '2020-01-01 00:00:00', '2024-02-01 00:00:00'), ('C', '丙', '2024-03-01 00:00:00', null), ('D', '丁', '2020-01-01 00:00:00', '2024-01-31 00:00:00'), ('E', '戊', '2020-01-01 00:00:00', null)",
             "insert into lyg_hr_payment_basic (staffId, socialSecurityType, SS_basic, AF_basic) values ('A', '上海', 5000, 0), ('B', '上海', 0, 3000), ('C', '上海', 5000, 0), ('D', '上海', 5000, 0), ('E', '', 0, 0)",
             "insert into lyg_hr_social_security_data (belongedYear, belongedMonth, staffId) values (2024, 2, 'X'), (2024, 1, 'Y')")
        ' For February 2024, A joined on the 29th and B left on the 1st, so both count. C joined
        ' in March, D left on 31 January, and E has an empty type with zero bases. The count of 2
        ' is only A and B.
        Assert.Equal(2, Functions.Execute("生成社保数据", 2024, 2))
        ' The old February row for X is gone while January's Y stays, so generating a month
        ' replaces only that month's rows.
        Assert.Equal("1:Y|2:A|2:B", Value("select group_concat(belongedMonth || ':' || staffId, '|') from (select * from lyg_hr_social_security_data order by belongedMonth, staffId)"))
        Assert.Equal("甲|上海|5000.0", Value("select staffName || '|' || socialSecurityType || '|' || SS_basic from lyg_hr_social_security_data where staffId = 'A'"))
        ' Nobody was employed in December 2019, so nothing is made and the count is 0.
        Assert.Equal(0, Functions.Execute("生成社保数据", 2019, 12))
    End Sub

    <Fact>
    Public Sub AuditedContractTakesEffectAndBringsOneSalaryChange()
        InsuranceTables()
        Exec("create table lyg_hr_contract_new (id integer primary key, staffId text, staffName text, contractType text, personType text, belongedCompany text, startDate datetime, status text, isEnabled text)",
             "create table lyg_hr_salary_change (id integer primary key, belongedYear integer, belongedMonth integer, staffId text, staffName text, personType text, changeType text, formerCompany text, company text, relateId integer, status text, beDel integer)",
             "insert into 基础档案_员工 (员工编号, 员工姓名) values ('A', '甲')",
             "insert into lyg_hr_payment_basic (staffId, belongedCompany) values ('A', '旧公司')",
             "insert into lyg_hr_contract_new (id, staffId, staffName, contractType, personType, belongedCompany, startDate, status, isEnabled) values " &
             "(1, 'A', '甲', '实习协议', '销售', '旧公司', '2023-01-01 00:00:00', '已审核', '是'), (2, 'A', '甲', '劳动合同', '销售', '新公司', '2024-03-31 00:00:00', '已审核', null), (3, 'A', '甲', '劳动合同', '销售', '新公司', null, '提交', null)")
        ' Contract 3 is only submitted, not audited, so it cannot take effect. A salary change
        ' from contract 2 is refused while the contract is not yet enabled.
        Assert.False(Functions.Execute("合同生效", 3))
        Assert.False(Functions.Execute("通过合同生成薪资变更", 2))
        Assert.True(Functions.Execute("合同生效", 2))
        ' Enabling contract 2 turns off contract 1, the staff's other enabled contract, and
        ' contract 3's null becomes 否.
        Assert.Equal("否|是|否", Value("select group_concat(ifnull(isEnabled, ''), '|') from lyg_hr_contract_new"))
        ' The staff record points at the contract now in force, read back as Long.
        Assert.Equal(2L, Value("select enabledContractId from 基础档案_员工"))
        ' The change is made only once, filed under the contract's start month, 2024-3. It takes
        ' the old company from the payroll basics and the new one from the contract, and it links
        ' the contract id with status 提交.
        Assert.True(Functions.Execute("通过合同生成薪资变更", 2))
        Assert.False(Functions.Execute("通过合同生成薪资变更", 2))
        Assert.Equal("2024-3,A,劳动合同,旧公司>新公司,2,提交", Value("select belongedYear || '-' || belongedMonth || ',' || staffId || ',' || changeType || ',' || formerCompany || '>' || company || ',' || relateId || ',' || status from lyg_hr_salary_change"))
    End Sub

    <Fact>
    Public Sub DuplicateSalaryChangesOfTheMonthAreNamed()
        Exec("create table lyg_hr_salary_change (id integer primary key, belongedYear integer, belongedMonth integer, staffId text, status text, beDel integer)",
             "insert into lyg_hr_salary_change (belongedYear, belongedMonth, staffId, status, beDel) values (2024, 3, 'A', '提交', 0), (2024, 3, 'A', '已审核', 0), (2024, 3, 'B', '提交', 0), (2024, 3, 'B', '已作废', 0), (2024, 3, 'C', '提交', 0), (2024, 3, 'C', '提交', 1), (2024, 4, 'B', '提交', 0)")
        Dim result As Object = Nothing
        ' MessageBoxes.Answer runs the call and returns the messages it showed. A duplicate shows
        ' one message naming A, and the function returns the same names.
        Assert.Equal({"以下员工本月有重复薪资变更:A"}, MessageBoxes.Answer(Sub() result = Functions.Execute("验证是否有重复薪资变更", 2024, 3)))
        Assert.Equal("A", result)
        ' A month without duplicates shows nothing and returns an empty string.
        Assert.Empty(MessageBoxes.Answer(Sub() result = Functions.Execute("验证是否有重复薪资变更", 2024, 4)))
        Assert.Equal("", result)
    End Sub

    <Fact>
    Public Sub InsuranceAmountsComeFromTheTypesRates()
        Exec("create table lyg_hr_payment_basic (id integer primary key, staffId text, socialSecurityType text, SS_basic double, SS_basic_medical double, SS_old_company double, SS_old_person double, SS_job_company double, SS_job_person double, SS_med_company double, SS_med_person double, SS_born_company double, SS_damage_company double, SS_total_company double, SS_total_person double, SS_total double, accumulateFundType text, AF_basic double, AF_company double, AF_person double, AF_total double)",
             "create table lyg_hr_social_security_type (id integer primary key, socialSecurityType text, old_company double, old_person double, job_company double, job_person double, med_company double, med_person double, born_company double, damage_company double)",
             "create table lyg_hr_accumulate_fund_type (id integer primary key, accumulateFundType text, company double, person double)",
             "insert into lyg_hr_social_security_type (socialSecurityType, old_company, old_person, job_company, job_person, med_company, med_person, born_company, damage_company) values ('上海', 0.16, 0.08, 0.005, 0.005, 0.1, 0.02, 0, 0.002)",
             "insert into lyg_hr_accumulate_fund_type (accumulateFundType, company, person) values ('上海', 0.07, 0.07)",
             "insert into lyg_hr_payment_basic (staffId, socialSecurityType, SS_basic, SS_basic_medical, accumulateFundType, AF_basic) values ('A', '上海', 3333.33, 6000, '上海', 3333), ('B', '外地', 5000, 0, '', 5000)")
        ' Each amount is the base times the type's rate, rounded to cents before the totals add
        ' them up. For A: 3333.33 × 0.16 = 533.33; job 3333.33 × 0.005 = 16.67; medical uses
        ' SS_basic_medical, 6000 × 0.1 = 600. The person total is 266.67 + 16.67 + 120 = 403.34.
        ' The fund 3333 × 0.07 = 233.31 shows as 233.0, so fund amounts go to whole units. B's
        ' types match no rate row, so its amounts are 0. Each call returns the rows it touched, 2.
        Assert.Equal(2, Functions.Execute("计算社保基础数据"))
        Assert.Equal(2, Functions.Execute("计算公积金基础数据"))
        Assert.Equal("533.33|16.67|600.0|6.67|1156.67|403.34|1560.01|233.0|233.0|466.0", Value("select SS_old_company || '|' || SS_job_person || '|' || SS_med_company || '|' || SS_damage_company || '|' || SS_total_company || '|' || SS_total_person || '|' || SS_total || '|' || AF_company || '|' || AF_person || '|' || AF_total from lyg_hr_payment_basic where staffId = 'A'"))
        Assert.Equal("0.0|0.0|0.0", Value("select SS_total || '|' || SS_old_company || '|' || AF_total from lyg_hr_payment_basic where staffId = 'B'"))
    End Sub

    <Fact>
    Public Sub AnnualLeaveRowsAreMadeForStaffInServiceAndRefreshed()
        Dim y As Integer = Date.Today.Year
        Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 雇佣状态 text, 开始工作日期 datetime, 入职日期 datetime)",
             "create table lyg_hr_annual_leave (id integer primary key, 员工编号 text, 员工姓名 text, 年度 text, 开始工作日期 datetime, 入职日期 datetime, 年假天数 integer)",
             "insert into 基础档案_员工 (员工编号, 员工姓名, 雇佣状态, 开始工作日期, 入职日期) values ('A', '甲', '在职', '" & (y - 15) & "-03-01 00:00:00', '" & (y - 15) & "-03-01 00:00:00'), ('B', '乙', '在职', null, '2020-01-01 00:00:00'), ('C', '丙', '离职', '2000-01-01 00:00:00', '2000-01-01 00:00:00')",
             "insert into lyg_hr_annual_leave (员工编号, 年度, 年假天数) values ('A', '" & y & "', 0)")
        ' Before March the expected count rises from 1 to 3, so in January and February rows for
        ' the previous year are counted too.
        Dim years As Integer = If(Date.Today.Month > 2, 1, 2)
        Assert.Equal(2 * years - 1, Functions.Execute("初始化年假数据"))
        ' A has fifteen years of work, counted from March 1, and gets 10 days whether or not that
        ' day has passed this year. The existing row is refreshed from 0. B has no work start date
        ' and gets -1. C has left, so no row is made.
        Assert.Equal("A:10|B:-1", Value("select group_concat(员工编号 || ':' || 年假天数, '|') from (select * from lyg_hr_annual_leave where 年度 = '" & y & "' order by 员工编号)"))
        ' A second run makes no new rows, so the count is 0.
        Assert.Equal(0, Functions.Execute("初始化年假数据"))
    End Sub

    ''' <summary>A WeCom service with the clock-in app and clock-ins (user, time) of its own.</summary>
    Private Shared Function ClockIns(ByVal ParamArray checkins() As Tuple(Of String, Date)) As WeCom.WeComServer
        ' The fake WeCom service must be running and WXApiHost pointed at its Url before any sync,
        ' or calls would go elsewhere. Clock-ins are handed over as the Unix timestamps the API
        ' uses.
        Dim wecom As New WeCom.WeComServer
        wecom.AddApp(WXCorpID, WXSecret, 3010011)
        WXApiHost = wecom.Url
        For Each c In checkins
            wecom.Checkins.Add(New JObject From {{"userid", c.Item1}, {"checkin_type", "上班打卡"}, {"exception_type", ""}, {"checkin_time", CLng(timeStamp(c.Item2))}})
        Next
        ' Both tables are created empty here. Each test adds its own staff rows after the service
        ' is set up.
        Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 离职日期 datetime)",
             "create table lyg_hr_wechat_checkin (id integer primary key, staffId text, checkinTime datetime, checkinType text, exceptionType text)")
        Return wecom
    End Function

    <Fact>
    Public Sub MonthsClockInsReachTheMonthsLastSecondForStaffNotGoneBefore()
        ' A's clock-ins are at the first second of January, the last second of January and the
        ' first second of February. B left the day before January, and C left on January 1.
        Using wecom = ClockIns(Tuple.Create("A", #1/1/2024#), Tuple.Create("A", #1/31/2024 11:59:59 PM#), Tuple.Create("A", #2/1/2024#), Tuple.Create("B", #1/2/2024#), Tuple.Create("C", #1/3/2024#))
            Exec("insert into 基础档案_员工 (员工编号, 离职日期) values ('A', null), ('B', '2023-12-31 00:00:00'), ('C', '2024-01-01 00:00:00')")
            ' Three clock-ins land: A's two in January and C's on January 3. C's leaving day is
            ' inside the month, so C still counts, while B had already gone and February's
            ' clock-in is outside the month.
            Assert.Equal(3, Functions.Execute("同步微信打卡时间", 2024, 1))
            ' Syncing the same month again adds nothing, so clock-ins already kept are not stored
            ' twice.
            Assert.Equal(0, Functions.Execute("同步微信打卡时间", 2024, 1))
            Assert.Equal("A 2024-01-01 00:00:00|A 2024-01-31 23:59:59|C 2024-01-03 00:00:00", Value("select group_concat(staffId || ' ' || strftime('%Y-%m-%d %H:%M:%S', checkinTime), '|') from (select * from lyg_hr_wechat_checkin order by staffId, checkinTime)"))
        End Using
    End Sub

    <Fact>
    Public Sub BatchesAreADayAndAHundredUsersEach()
        Using wecom = ClockIns(Tuple.Create("S101", #2/29/2024 8:00:00 AM#))
            ' Makes 101 staff, S1 to S101, so the user list needs two batches of at most 100.
            Exec("with recursive n(i) as (select 1 union all select i + 1 from n where i < 101) insert into 基础档案_员工 (员工编号) select 'S' || i from n")
            Assert.Equal(1, Functions.Execute("同步微信打卡时间分批次", 2024, 2))
            ' February 2024 has 29 days and each day needs 2 batches, so there are 58 requests.
            ' Each spans one day, 86399 seconds from its first second to its last.
            Assert.Equal(58, wecom.CheckinRequests.Count)
            Assert.True(wecom.CheckinRequests.All(Function(r) CLng(r("endtime")) - CLng(r("starttime")) = 86399 AndAlso r("useridlist").Count() <= 100))
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticSyncGoesOnFromTheLastClockInKept()
        Dim last As Date = Date.Now.AddMinutes(-2)
        ' Truncated to whole seconds, because the kept row is stored as text with seconds. The
        ' clock-in a minute later must stay strictly after it.
        last = last.AddTicks(-(last.Ticks Mod TimeSpan.TicksPerSecond))
        Using wecom = ClockIns(Tuple.Create("A", last.AddMinutes(-1)), Tuple.Create("A", last.AddMinutes(1)))
            Exec("insert into 基础档案_员工 (员工编号) values ('A')", "insert into lyg_hr_wechat_checkin (staffId, checkinTime) values ('A', '" & last.ToString("yyyy-MM-dd HH:mm:ss") & "')")
            ' Only the clock-in after the last kept one is fetched, giving 1 new and 2 rows in
            ' all.
            Assert.Equal(1, Functions.Execute("自动同步打卡数据"))
            Assert.Equal(2L, Value("select count(*) from lyg_hr_wechat_checkin"))
            Dim secret As String = WXSecret
            WXSecret = "wrong"
            ' With a secret the service rejects, the automatic sync raises
            ' InvalidOperationException instead of returning a count.
            Assert.Throws(Of InvalidOperationException)(Sub() Functions.Execute("自动同步打卡数据"))
            WXSecret = secret
        End Using
    End Sub

    <Fact>
    Public Sub PreJobExamListAndAccountsGoThroughTheExamSystem()
        Using exam As New Exam.ExamServer
            ExamApiHost = exam.Url
            ' Two papers under different subjects. The list for subject 39 must hold only its own
            ' paper.
            exam.Papers.Add(New JObject From {{"subjectId", 39}, {"id", 7}, {"name", "上岗考试A"}})
            exam.Papers.Add(New JObject From {{"subjectId", 40}, {"id", 8}, {"name", "其他"}})
            Dim papers As JArray = JObject.Parse(CStr(Functions.Execute("获取指定科目的试卷列表", 39)))("data")
            Assert.Equal({"上岗考试A:7"}, papers.Select(Function(p) p("name").ToString() & ":" & p("id").ToString()))
            Exec("create table lyg_hr_pre_job_exam (id integer primary key, resumeId integer, username text, name text, phone text, email text, exam_status text)")
            ' The phone with a trailing space is trimmed. The same person added again is refused,
            ' and the phone becomes the username with status 未开启.
            Assert.True(Functions.Execute("添加到预上岗考试列表中", 5, "张三", "13800000000 ", "z@x.cn"))
            Assert.False(Functions.Execute("添加到预上岗考试列表中", 5, "张三", "13800000000", "z@x.cn"))
            Assert.Equal("13800000000|未开启", Value("select username || '|' || exam_status from lyg_hr_pre_job_exam"))
            ' Opening an account returns code "200", and the service records the name and email
            ' from the list. Opening it again does not return "200".
            Assert.Equal("200", CStr(JObject.Parse(CStr(Functions.Execute("开通预上岗考试账号", "13800000000")))("code")))
            Assert.Equal("张三|z@x.cn", exam.Accounts("13800000000")("name").ToString() & "|" & exam.Accounts("13800000000")("email").ToString())
            Assert.NotEqual("200", CStr(JObject.Parse(CStr(Functions.Execute("开通预上岗考试账号", "13800000000")))("code")))
        End Using
    End Sub

    <Fact>
    Public Sub OnboardingTextGoesToTheStaffsMobileSignedWithTheCompany()
        Using sms As New Sms.SmsServer
            SmsApiHost = sms.Url
            Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 通讯电话 text, 公司邮箱 text, 劳动合同类型 text)",
                 "create table lyg_basic_company (id integer primary key, companyName text, companyShortName text)",
                 "insert into lyg_basic_company (companyName, companyShortName) values ('示例医药有限公司', '示例医药'), ('无简称公司', '')",
                 "insert into 基础档案_员工 (员工编号, 员工姓名, 通讯电话, 公司邮箱, 劳动合同类型) values ('A1', '张三', '13800000000', 'zs@corp.example', '示例医药有限公司'), ('A2', '李四', '1380000', '', '示例医药有限公司'), ('A3', '王五', '13900000000', '', '无简称公司')")
            ' A1 has an 11-digit phone and a company with a short name, so the text is sent,
            ' signed with the short name and holding the company mail.
            Assert.True(Functions.Execute("发送入职短信", "A1"))
            ' A2's phone is too short, A3's company has an empty short name, and A9 does not
            ' exist. All three return False and send nothing.
            Assert.Equal({False, False, False}, {Functions.Execute("发送入职短信", "A2"), Functions.Execute("发送入职短信", "A3"), Functions.Execute("发送入职短信", "A9")})
            Dim sent As JObject = Nothing
            ' Only one message was queued, the one for A1.
            Assert.True(sms.Messages.TryDequeue(sent))
            Assert.Equal("13800000000", CStr(sent("mobile")))
            Assert.StartsWith("【示例医药】张三您好", CStr(sent("content")))
            Assert.Contains("zs@corp.example", CStr(sent("content")))
            Assert.Empty(sms.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ResumeLibrarySignOnIsSignedForTheUser()
        ' The user id holds a quote, which checks that it comes back unchanged after URL escaping.
        _UserID = "E'1"
        Dim url As New Uri(CStr(Functions.Execute("生成简历库单点登录")))
        ' Splits the query on & and =, then unescapes each value. Values are assumed to hold no
        ' bare = sign.
        Dim q As Dictionary(Of String, String) = url.Query.TrimStart("?"c).Split("&"c).ToDictionary(Function(p) p.Split("="c)(0), Function(p) Uri.UnescapeDataString(p.Split("="c)(1)))
        ' The sign is the 32-character MD5 of user id, timestamp and keyEncrypt1 joined in that
        ' order. The timestamp must fall within the five seconds before the check.
        Assert.Equal({"E'1", MD5("E'1" & q("timestamp") & keyEncrypt1, 32)}, {q("staffId"), q("sign")})
        Assert.InRange(CLng(q("timestamp")), CLng(timeStamp(Now)) - 5, CLng(timeStamp(Now)))
    End Sub

    <Fact>
    Public Sub ThisMonthsServiceFeesFollowTheCompany()
        Exec("create table lyg_hr_social_security_data (id integer primary key, belongedYear integer, belongedMonth integer, staffId text, belongedCompany text, payment_service double)",
             "create table lyg_hr_third_party_service_fee (id integer primary key, belongedCompany text, fee double)",
             "insert into lyg_hr_third_party_service_fee (belongedCompany, fee) values ('上海公司', 60)",
             "insert into lyg_hr_social_security_data (belongedYear, belongedMonth, staffId, belongedCompany, payment_service) values (" & Date.Today.Year & ", " & Date.Today.Month & ", 'A', '上海公司', null), (" & Date.Today.Year & ", " & Date.Today.Month & ", 'B', '北京公司', 9), (2000, 1, 'C', '上海公司', null)")
        ' Only this month's rows are touched. A gets its company's fee of 60, B's company has no
        ' fee so its 9 becomes 0, and C in 2000 stays null. The return is 1.
        Assert.Equal(1, Functions.Execute("导入当月社保公积金第三方服务费"))
        Assert.Equal("A:60.0|B:0.0|C:-", Value("select group_concat(staffId || ':' || ifnull(payment_service, '-'), '|') from lyg_hr_social_security_data"))
    End Sub

    <Fact>
    Public Sub AuditedSalaryChangesAreImportedOnce()
        Exec("create table lyg_hr_payment_basic (id integer primary key, staffId text, belongedCompany text, paymentBasic double)",
             "create table lyg_hr_salary_change (id integer primary key, belongedYear integer, belongedMonth integer, staffId text, company text, paymentBasicChange double, status text, beDel integer)",
             "insert into lyg_hr_payment_basic (staffId, belongedCompany, paymentBasic) values ('A', '旧公司', 5000)",
             "insert into lyg_hr_salary_change (belongedYear, belongedMonth, staffId, company, paymentBasicChange, status, beDel) values (2024, 3, 'A', '新公司', 500, '已审核', 0), (2024, 3, 'B', '', 4000, '已审核', 0), (2024, 3, 'A', '', 100, '提交', 0), (2024, 3, 'A', '', 100, '已审核', 1), (2024, 4, 'A', '', 100, '已审核', 0)")
        ' Only audited, non-deleted changes of March are imported. A's base goes from 5000 to 5500
        ' and its company follows the change. B has no basics row and gets one with 4000. The
        ' submitted, deleted and April rows are skipped.
        Assert.Equal(2, Functions.Execute("导入工资调整", 2024, 3))
        ' A second import of the same month finds nothing left to apply and returns 0.
        Assert.Equal(0, Functions.Execute("导入工资调整", 2024, 3))
        Assert.Equal("A:新公司:5500.0|B::4000.0", Value("select group_concat(staffId || ':' || ifnull(belongedCompany, '') || ':' || paymentBasic, '|') from lyg_hr_payment_basic"))
    End Sub

    <Fact>
    Public Sub PayrollMonthHoldsWhoWorkedInItAndTheirAllowances()
        Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 劳动合同类型 text, 部门名称 text, 职员身份 text, 入职日期 datetime, 离职日期 datetime)",
             "create table lyg_hr_payment_month (id integer primary key, belongedYear integer, belongedMonth integer, staffId text, staffName text, belongedCompany text, 部门名称 text, 职员身份 text, 入职日期 datetime, 离职日期 datetime, allowance double)",
             "create table lyg_hr_allowance (id integer primary key, belongedYear integer, belongedMonth integer, staffId text, amount double, 状态 text)",
             "insert into 基础档案_员工 (员工编号, 员工姓名, 劳动合同类型, 入职日期, 离职日期) values ('A', '甲', '上海公司', '2024-02-29 00:00:00', null), ('B', '乙', '上海公司', '2020-01-01 00:00:00', '2024-02-01 00:00:00'), ('C', '丙', '', '2020-01-01 00:00:00', '2024-01-31 00:00:00'), ('D', '丁', '', '2024-03-01 00:00:00', null)",
             "insert into lyg_hr_allowance (belongedYear, belongedMonth, staffId, amount, 状态) values (2024, 2, 'A', 100, '已审核'), (2024, 2, 'A', 50.5, '已审核'), (2024, 2, 'A', 70, '待审核'), (2024, 3, 'B', 80, '已审核')")
        ' A joined on 29 February and B left on 1 February, so both worked in it. C left in
        ' January and D joined in March. The company is taken from the staff's 劳动合同类型.
        Assert.Equal(2, Functions.Execute("同步个人信息", 2024, 2))
        Exec("update 基础档案_员工 set 员工姓名 = '甲二' where 员工编号 = 'A'")
        ' Rerunning adds no rows and returns 0, yet the renamed staff still reaches the month's
        ' row, as the later assert shows.
        Assert.Equal(0, Functions.Execute("同步个人信息", 2024, 2))
        ' Arguments passed as one object array give the same result as separate ones. A's audited
        ' allowances add up to 100 + 50.5 = 150.5, the pending 70 is left out, and B's March
        ' allowance does not count in February.
        Assert.Equal(150.5, Functions.Execute("导入补贴数据", New Object() {2024, 2}))
        Assert.Equal("A:甲二:上海公司:150.5|B:乙:上海公司:0.0", Value("select group_concat(staffId || ':' || staffName || ':' || belongedCompany || ':' || allowance, '|') from lyg_hr_payment_month"))
        ' A month with no allowances returns 0.0.
        Assert.Equal(0.0, Functions.Execute("导入补贴数据", 2024, 5))
    End Sub

    <Fact>
    Public Sub AttendanceSheetTakesEachDaysFirstAndLastClockInAndNonSalesStatusFollowsIt()
        Dim days As String = String.Join(", ", Enumerable.Range(1, 31).Select(Function(d) "day" & d & "A datetime, day" & d & "B datetime"))
        Exec("create table lyg_hr_attendance_month (id integer primary key, staffId text, staffName text, belongedYear integer, belongedMonth integer, checkDays integer, checkDaysStandard integer, lateTimes integer, earlyTimes integer, absentDays integer, " & days & ")",
             "create table lyg_hr_wechat_checkin (id integer primary key, staffId text, checkinTime datetime)",
             "create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 职员身份 text, 入职日期 datetime, 离职日期 datetime)",
             "insert into 基础档案_员工 (员工编号, 员工姓名, 职员身份, 入职日期) values ('A', '甲', '非销售', '2024-02-01 00:00:00'), ('C', '丙', '销售', '2020-01-01 00:00:00'), ('D', '丁', '非销售', '2024-02-29 00:00:00')",
             "insert into lyg_hr_wechat_checkin (staffId, checkinTime) values ('A', '2024-02-01 18:05:00'), ('A', '2024-02-01 08:55:00'), ('A', '2024-02-01 12:00:00'), ('A', '2024-02-29 09:10:00'), ('A', '2024-03-01 08:00:00'), ('C', '2024-01-31 08:00:00'), ('C', '2024-02-02 08:00:00'), ('D', '2024-02-29 08:00:00'), ('D', '2024-02-29 18:00:00')",
             "insert into lyg_hr_attendance_month (staffId, belongedYear, belongedMonth, day5A) values ('A', 2024, 2, '2024-02-05 08:00:00')")
        ' A, C and D each get a row. C's only February clock-in is on the 2nd, and its January one
        ' is ignored.
        Assert.Equal(3, Functions.Execute("同步考勤数据", 2024, 2))
        ' The earliest and latest clock-ins of day 1 are kept whatever their order in the table.
        ' Day 29 has one clock-in, so only its A slot is filled. The old day5A is cleared, so the
        ' month's row is rebuilt. 21 is the number of weekdays in February 2024.
        Assert.Equal("甲|08:55|18:05|09:10|-|-|2|21", Value("select staffName || '|' || strftime('%H:%M', day1A) || '|' || strftime('%H:%M', day1B) || '|' || strftime('%H:%M', day29A) || '|' || ifnull(day29B, '-') || '|' || ifnull(day5A, '-') || '|' || checkDays || '|' || checkDaysStandard from lyg_hr_attendance_month where staffId = 'A'"))
        ' The existing row for A was reused rather than a second one added.
        Assert.Equal(3L, Value("select count(*) from lyg_hr_attendance_month"))
        ' Only the non-sales staff, A and D, get statuses. A counts 1 late arrival and 1 early
        ' leave over its two days, and 19 absences, that is 21 - 2. D's one day is complete and
        ' counts none.
        Assert.Equal(2, Functions.Execute("按照年月计算非销考勤状态", 2024, 2))
        Assert.Equal("A:1,1,19|C:-|D:0,0,0", Value("select group_concat(staffId || ':' || ifnull(lateTimes || ',' || earlyTimes || ',' || absentDays, '-'), '|') from (select * from lyg_hr_attendance_month order by staffId)"))
        ' A month with no clock-ins makes no rows.
        Assert.Equal(0, Functions.Execute("同步考勤数据", 2024, 4))
    End Sub

    <Fact>
    Public Sub CandidateJoinsTheWaitingStaffOnce()
        Exec("create table V招聘模块_招聘人才库 (_Identify integer primary key, 姓名 text, 职位 text, 联系电话 text, 个人邮箱 text)",
             "create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 职位 text, 通讯电话 text, 个人邮箱 text, 职员身份 text, 雇佣状态 text)",
             "insert into V招聘模块_招聘人才库 (_Identify, 姓名, 职位, 联系电话, 个人邮箱) values (42, '张三', '医药代表', '13800000000', 'z@x.cn')")
        ' The candidate's id 42 becomes staff code 100042. The sales position makes the staff 销售,
        ' and the staff is 在职 with the candidate's phone. A second add is refused, as is an id
        ' with no candidate.
        Assert.True(Functions.Execute("添加到待入职", 42))
        Assert.False(Functions.Execute("添加到待入职", 42))
        Assert.False(Functions.Execute("添加到待入职", 43))
        Assert.Equal("100042|张三|销售|在职|13800000000", Value("select 员工编号 || '|' || 员工姓名 || '|' || 职员身份 || '|' || 雇佣状态 || '|' || 通讯电话 from 基础档案_员工"))
    End Sub

    <Fact>
    Public Sub CompensatoryHoursComeFromWeekendsAndEveningsOfNonSalesStaff()
        Dim days As String = String.Join(", ", Enumerable.Range(1, 31).Select(Function(d) "day" & d & "A datetime, day" & d & "B datetime"))
        Exec("create table lyg_hr_attendance_month (id integer primary key, staffId text, belongedYear integer, belongedMonth integer, " & days & ")",
             "create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 职员身份 text)",
             "create table lyg_hr_rest_hours (id integer primary key, 员工编号 text, 员工姓名 text, 加班时长 double, 已调休时长 double, 可调休时长 double)",
             "insert into 基础档案_员工 (员工编号, 员工姓名, 职员身份) values ('A', '甲', '非销售'), ('C', '丙', '销售')",
             "insert into lyg_hr_rest_hours (员工编号, 员工姓名, 已调休时长) values ('A', '甲', 2)",
             "insert into lyg_hr_attendance_month (staffId, belongedYear, belongedMonth, day2A, day2B, day3A, day3B, day5A) values " &
             "('A', 2024, 3, '2024-03-02 09:00:00', '2024-03-02 13:20:00', '2024-03-03 10:00:00', '2024-03-03 09:00:00', '2024-03-05 09:00:00'), ('C', 2024, 3, '2024-03-02 09:00:00', '2024-03-02 18:00:00', null, null, null)",
             "insert into lyg_hr_attendance_month (staffId, belongedYear, belongedMonth, day29A, day29B) values ('A', 2024, 2, '2024-02-29 08:30:00', '2024-02-29 20:45:00')")
        ' Only non-sales staff count, so C's Saturday gives nothing. A's month pairs, which
        ' include a reversed Sunday pair and a lone Tuesday clock-in, add up to 6.5 hours of
        ' overtime.
        Assert.True(Functions.Execute("计算非销可调休时长"))
        ' 可调休时长 is the overtime less the 2 hours already taken, 6.5 - 2 = 4.5, written onto A's
        ' existing row.
        Assert.Equal("A:6.5:4.5", Value("select group_concat(员工编号 || ':' || 加班时长 || ':' || 可调休时长, '|') from lyg_hr_rest_hours"))
    End Sub
End Class
