Imports System.IO
Imports Foxtable
Imports Xunit

''' <summary>The jobs of 023's files in shared/jobs/f023_q03, raised through the handlers bound as the host binds them.</summary>
Public Class Part023Q03Tests

    ''' <summary>A new session with 023 loaded, the rights given, and a form with the text boxes named.</summary>
    Private Shared Function Session(ByVal form As String, ByVal rights As String, ByVal ParamArray boxes() As String) As WinForm.Form
        Connections.Add(DtSourceOne, Path.Combine(Start("023_Foxtable"), "data.db"))
        _初始加载权限 = rights
        Dim f As WinForm.Form = Forms.Add(form)
        For Each b As String In boxes
            f.Controls.Add(Of WinForm.TextBox)(b)
        Next
        Return f
    End Function

    ''' <summary>A control of the form with one event bound to a handler.</summary>
    Private Shared Function Bound(Of T As {WinForm.Control, New})(ByVal f As WinForm.Form, ByVal name As String, ByVal evt As String, ByVal handler As String) As T
        Dim c As T = f.Controls.Add(Of T)(name)
        c.Bind(evt, handler)
        Return c
    End Function

    Private Shared Function Texts(ByVal t As Table, ByVal col As String) As String()
        Return t.Rows.Select(Function(r) CStr(r(col) & "")).ToArray()
    End Function

    <Fact>
    Public Sub NewEmployeeNeedsTheEditRightAndTheCertificateIsNamedAfterTheEmployee()
        Dim f As WinForm.Form = Session("劳资模块_人员档案", "")
        Forms.Add("劳资模块_人员档案_新增员工new")
        Dim add As WinForm.Button = Bound(Of WinForm.Button)(f, "新增员工", "Click", "A6MplhMjxTweXQoeK")
        Assert.Equal({"您好,您没有权限"}, MessageBoxes.Answer(Sub() add.PerformClick()))
        Assert.False(Forms("劳资模块_人员档案_新增员工new").Opened)
        _初始加载权限 = "【劳资_日常工作_人员档案_人员信息编辑】"
        add.PerformClick()
        Assert.True(Forms("劳资模块_人员档案_新增员工new").Opened)

        Exec("create table 员工 (员工编号 text, 员工姓名 text)", "insert into 员工 values ('E1', '张三')")
        Grid("劳资模块_人员档案_员工管理_Table1", "Select * From 员工")
        Host.Ran.Clear()
        Bound(Of WinForm.Button)(f, "在职证明", "Click", "AQFub5PkEgYogmq5K").PerformClick()
        Assert.Contains(Host.Ran, Function(s) s.StartsWith("WordReport.Build(") AndAlso s.EndsWith("Reports\在职证明_张三.doc)"))
        Assert.Equal("WordReport.Show(" & ProjectPath & "Reports\在职证明_张三.doc)", Host.Ran.Last())
    End Sub

    <Fact>
    Public Sub ContractEndIsStartPlusTermMonthsAndTheTypeTogglesItsFields()
        Dim f As WinForm.Form = Session("劳资模块_劳动合同", "", "合同开始日期", "合同到期日期", "劳动合同签订类别", "劳动合同续签次数",
                                        "劳动合同期限类别", "试用到期日期", "试用期限")
        Dim term As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "合同期限", "TextChanged", "A76CXpoGUIR9JRv3E")
        f.Controls("合同开始日期").Text = "2024-01-31"
        term.Text = "1"
        term.Raise("TextChanged")
        Assert.Equal(#2/29/2024#, CDate(f.Controls("合同到期日期").Text))

        Dim type As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "合同类型", "ValueChanged", "合同类型_ValueChanged")
        type.Text = "试用合同"
        type.Raise("ValueChanged")
        Assert.False(term.Enabled)
        Assert.True(f.Controls("试用期限").Enabled)
        type.Text = "劳动合同"
        type.Raise("ValueChanged")
        Assert.True(term.Enabled)
        Assert.False(f.Controls("试用期限").Enabled)
    End Sub

    <Fact>
    Public Sub ReturningAResignationKeepsTheOldStateAndTheCategoryPicksTheReasons()
        Dim f As WinForm.Form = Session("G劳资模块_销售离职流程表", "")
        Exec("create table 流程 (当前状态 text, 流程退回状态 text)", "insert into 流程 values ('3劳资专员', null)")
        Dim t As Table = Grid("G劳资模块_销售离职流程表_Table2", "Select * From 流程")
        f.Show()
        Bound(Of WinForm.Button)(f, "退回", "Click", "AQWDuPnhxNmjPxUXy").PerformClick()
        Assert.Equal({"3劳资专员", "12协调专员"}, {t.Current("流程退回状态"), t.Current("当前状态")})
        Assert.False(f.Opened)

        Dim leave As WinForm.Form = Forms.Add("劳资模块_人员离职_新增离职")
        Dim reason As WinForm.ComboBox = leave.Controls.Add(Of WinForm.ComboBox)("离职原因")
        Dim kind As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(leave, "离职类别", "TextChanged", "AZ0GP0tsj1rcH6fW4")
        For Each c In {({"被动", "纪律|业绩|其他"}), ({"主动", "招聘|管理|薪资/发展|其他"}), ({"", "连续矿工|其他"})}
            kind.Text = c(0)
            kind.Raise("TextChanged")
            Assert.Equal(c(1), reason.ComboList)
        Next
    End Sub

    <Fact>
    Public Sub AppointmentNoticeFillsThePlaceholdersAndTemplatesNeedTheRight()
        Dim f As WinForm.Form = Session("劳资模块_任命通知", "", "操作类型", "基础模板", "上级编号", "生效日期", "职务", "上级姓名", "TextBox1")
        Exec("create table 员工 (员工编号 text, 员工姓名 text)", "insert into 员工 values ('7', '李四')")
        Grid("劳资模块_任命通知_Table1", "Select * From 员工")
        Dim list As WinForm.ListBox = f.Controls.Add(Of WinForm.ListBox)("协调下属列表")
        f.Controls("基础模板").Text = "[上级姓名]任命[下属姓名列表]为[职务],[生效日期]起"
        f.Controls("职务").Value = "组长"
        f.Controls("生效日期").Value = #3/1/2024#
        f.Controls("上级编号").Value = "M1"
        Dim pick As WinForm.Button = Bound(Of WinForm.Button)(f, "添加", "Click", "AEIk0O4LZmzRRoSTt")
        pick.PerformClick()
        Assert.Equal({"7|李四"}, list.Items.Cast(Of String)())
        Assert.Equal("营销中心任命,李四为组长,2024年03月01日起", f.Controls("TextBox1").Text)
        Assert.Equal({"该员工已选取"}, MessageBoxes.Answer(Sub() pick.PerformClick()))
        Assert.Single(list.Items)

        Forms.Add("通用邮件模板新")
        Dim edit As WinForm.Button = Bound(Of WinForm.Button)(f, "编辑模板", "Click", "EditResignationMailTemplateButton_Click")
        Assert.Equal({"你没有权限"}, MessageBoxes.Answer(Sub() edit.PerformClick()))
        Assert.False(Forms("通用邮件模板新").Opened)
        _初始加载权限 = "【劳资_日常工作_人员档案_非销入职通知模板编辑】"
        edit.PerformClick()
        Assert.Equal("销售离职通知邮件模板", Vars("窗口传递参数文本"))
        Assert.True(Forms("通用邮件模板新").Opened)
    End Sub

    <Fact>
    Public Sub SalarySheetLoadsTheMonthBeforeLastWeekAndPayrollNeedsTheRight()
        Dim f As WinForm.Form = Session("管理模块_薪资数据表超市", "", "y", "m", "应出勤天数", "Label1")
        Dim bar As WinForm.NavBar = f.Controls.Add(Of WinForm.NavBar)("NavBar1")
        bar.NavPages.Add("p1")
        Dim month As Date = Date.Now.AddDays(-7).AddMonths(-1)
        Exec("create table 薪资 (员工编号 text, beDel integer, belongedYear text, belongedMonth text)",
             "insert into 薪资 values ('E1', 0, '" & month.Year & "', '" & month.Month & "'), ('E2', 1, '" & month.Year & "', '" & month.Month & "'), ('E3', 0, '2001', '1')")
        Dim t As Table = Grid("管理模块_薪资数据表超市_Table1", "Select * From 薪资 a")
        f.Bind("AfterLoad", "AquIVzBVzWjTrKK0L")
        f.Show()
        Assert.Equal(month.Year & "年" & month.Month & "月薪资", f.Text)
        Assert.Equal({"E1"}, Texts(t, "员工编号"))
        Assert.Equal(2, t.Cols.Frozen)

        Forms.Add("薪资模块_生成薪资")
        Dim make As WinForm.Button = Bound(Of WinForm.Button)(f, "生成薪资", "Click", "A9cU2DjpNjDEOc6OI")
        Assert.Equal({"你没有权限"}, MessageBoxes.Answer(Sub() make.PerformClick()))
        Assert.False(Forms("薪资模块_生成薪资").Opened)
    End Sub

    <Fact>
    Public Sub BatchInsuranceRemovesFirstAndTheBaseDataKeepsTheRights()
        Dim f As WinForm.Form = Session("薪资模块_社保处理", "【劳资_日常工作_薪资模块_薪资管理】", "belongedCompany", "socialSecurityType", "keyWord")
        Exec("create table lyg_hr_social_security_change (id integer primary key, staffId text, staffName text, belongedCompany text, changeType text, statusSS text, statusAF text, socialSecurityType text, SS_basic double, accumulateFundType text, AF_basic double)",
             "create table lyg_hr_payment_basic (id integer primary key, staffId text, belongedCompany text, socialSecurityType text, SS_basic double, accumulateFundType text, AF_basic double)",
             "insert into lyg_hr_payment_basic (staffId, socialSecurityType, SS_basic) values ('A', '旧', 100)",
             "insert into lyg_hr_social_security_change values (1, 'A', '甲', '', '增员', '待处理', '无需操作', '上海', 5000, '', 0), (2, 'A', '甲', '', '减员', '待处理', '无需操作', '', 0, '', 0)")
        Grid("薪资模块_社保处理_Table1", "Select * From lyg_hr_social_security_change")
        Bound(Of WinForm.Button)(f, "批量处理", "Click", "A5vzg5pMVu9Iy1WEp").PerformClick()
        Assert.Equal("上海", getScalar(DtSourceOne, "select socialSecurityType from lyg_hr_payment_basic"))

        Exec("create table lyg_data_permission (id integer primary key, staffId text, domain text, condition text)",
             "create table 基础 (enabled integer, belongedCompany text, socialSecurityType text, staffName text, staffId text)")
        Dim t As Table = Grid("薪资模块_基础数据_Table1", "Select * From 基础 a")
        Dim query As WinForm.Button = Bound(Of WinForm.Button)(Forms.Add("薪资模块_基础数据"), "查询", "Click", "AsioWoXUDyG3oSIhp")
        For Each c As String In {"belongedCompany", "socialSecurityType", "keyWord"}
            Forms("薪资模块_基础数据").Controls.Add(Of WinForm.TextBox)(c)
        Next
        Forms("薪资模块_基础数据").Controls("keyWord").Text = "O'B"
        query.PerformClick()
        Assert.Equal("enabled=1 AND (a.staffName like '%O''B%' or a.staffId like '%O''B%') and (1=1)", t.DataTable.LoadFilter)
        _初始加载权限 = ""
        query.PerformClick()
        Assert.EndsWith("and (1=0)", t.DataTable.LoadFilter)
    End Sub

    <Fact>
    Public Sub DayColumnsAreCaptionedAndEscortLeaveNeedsAnOnlyChildWithAnAgedParent()
        Dim f As WinForm.Form = Session("考勤管理_非销考勤历史", "", "belongedYear", "belongedMonth")
        Exec("create table 考勤 (staffId text, staffName text, belongedYear integer, belongedMonth integer, " &
             String.Join(", ", Enumerable.Range(1, 31).Select(Function(i) "add_" & i & " text")) & ")")
        Dim t As Table = Grid("考勤管理_非销考勤历史_Table1", "Select * From 考勤")
        f.Controls("belongedYear").Value = "2024"
        f.Controls("belongedMonth").Value = "2"
        Bound(Of WinForm.Button)(f, "刷新", "Click", "AUjESECzPl7bi2saP").PerformClick()
        Assert.Equal({"02-01", "02-29"}, {t.Cols("add_1").Caption, t.Cols("add_29").Caption})
        Assert.Equal(4, t.Cols.Frozen)

        Dim g As WinForm.Form = Forms.Add("考勤管理_陪护假")
        g.Controls.Add(Of WinForm.TextBox)("雇佣状态")
        g.Controls.Add(Of WinForm.TextBox)("职员身份")
        Exec("create table 员工 (_Identify integer primary key, 员工编号 text, 雇佣状态 text, 职员身份 text, area text, pDate datetime, 人员类别 text, beSingleChild integer, " &
             "当前周期_是否有陪护假 text, 当前周期_开始日期 datetime, 当前周期_结束日期 datetime, 当前周期_总天数 integer, 当前周期_已请天数 double)",
             "insert into 员工 (员工编号, area, pDate, 人员类别, beSingleChild) values ('A', '非上海', '1950-01-01', '劳动合同', 1), ('B', '非上海', '1950-01-01', '劳动合同', 0), ('C', '上海', '1950-01-01', '劳动合同', 1)",
             "create table 假期 (id integer primary key, type text, beDel integer, ensured integer, staffType text, staffId text, startDate datetime, totalDays double)")
        Dim staff As Table = Grid("考勤管理_陪护假_Table1", "Select * From 员工 a")
        Grid("考勤管理_陪护假_Table2", "Select * From 假期")
        Bound(Of WinForm.Button)(g, "查询", "Click", "AsyO7gwT3c4eIiX3D").PerformClick()
        Assert.Equal({"是", "否", "否"}, Texts(staff, "当前周期_是否有陪护假"))
        Assert.Equal(5, staff.Rows(0)("当前周期_总天数"))
    End Sub

    <Fact>
    Public Sub CheckInExportPadsTheNumberAndNeedsRowsAndSupervisorsAloneEdit()
        Dim f As WinForm.Form = Session("考勤管理_销售打卡", "", "表单日期")
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        Exec("create table 打卡 (员工编号 text, 员工姓名 text, 性别 text, 部门分组 text, inImgPath text, inCreateTime datetime, inHospitalName text, inAddress text, inRemark text, outImgPath text, outCreateTime datetime, outRemark text)",
             "create table 协调 (协调人员 text)", "insert into 协调 values ('王五')")
        Dim t As Table = Grid("考勤管理_销售打卡_Table1", "Select * From 打卡")
        Grid("考勤管理_销售打卡_Table2", "Select * From 协调")
        f.Controls("表单日期").Value = #3/4/2024#
        Dim export As WinForm.Button = Bound(Of WinForm.Button)(f, "导出", "Click", "AOu36OqjHb2KImz2J")
        Assert.Equal({"没有数据"}, MessageBoxes.Answer(Sub() export.PerformClick()))
        Assert.False(Forms("进度条").Opened)

        Exec("insert into 打卡 (员工编号, 员工姓名, outImgPath, outCreateTime, outRemark) values ('42', '张三', '', null, null)")
        t.DataTable.Load()
        Dim file As String = Path.Combine(ProjectPath, "check.xls")
        Part025Tests.ChoosingFile(file, Sub() export.PerformClick())
        Using book As New NPOI.HSSF.UserModel.HSSFWorkbook(IO.File.OpenRead(file))
            Assert.Equal({"2024-03-04", "00042", "张三"}, Enumerable.Range(0, 3).Select(Function(c) book.GetSheet("销售考勤报表").GetRow(1).GetCell(c).StringCellValue))
        End Using
        Assert.False(Forms("进度条").Opened)

        Dim box As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "备注", "Enter", "AbDjpTu0OZ0HcLq0x")
        box.Raise("Enter")
        Assert.Equal(BooleanEnum.True, box.ReadOnly)
    End Sub

    <Fact>
    Public Sub EvaluationGuidanceFollowsTheCategoryAndGeneratingNeedsEitherRight()
        Dim f As WinForm.Form = Session("人员评估", "", "填写要求", "Label15")
        Dim category As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "类别", "ValueChanged", "AwzRxqg1DrJ5EYIoS")
        category.Text = "人员基本素质"
        category.Raise("ValueChanged")
        Assert.StartsWith("抗压能力", f.Controls("填写要求").Text)
        Assert.True(f.Controls("Label15").Visible)
        category.Text = "其他"
        category.Raise("ValueChanged")
        Assert.Equal("填写要求", f.Controls("填写要求").Text)
        Assert.False(f.Controls("Label15").Visible)

        Forms.Add("生成年度考评")
        Dim make As WinForm.Button = Bound(Of WinForm.Button)(f, "生成年度考评", "Click", "A5aKNycZ0AvoKdp7Y")
        Threading.Thread.Sleep(1000)
        Assert.Equal({"你没有权限"}, MessageBoxes.Answer(Sub() make.PerformClick()))
        _初始加载权限 = "【劳资_评估_考评管理_BP】"
        make.PerformClick()
        Assert.False(Forms("生成年度考评").Opened)
        Threading.Thread.Sleep(1000)
        make.PerformClick()
        Assert.True(Forms("生成年度考评").Opened)
    End Sub

    <Fact>
    Public Sub ClassTraineesLeaveOutThoseEnrolled()
        Dim f As WinForm.Form = Session("培训班", "")
        Exec("create table 班 (id integer, 培训时间 datetime)", "insert into 班 values (1, '2024-01-01')",
             "create table 学员 (classId integer, 员工编号 text)", "insert into 学员 values (1, 'A'), (2, 'B')",
             "create table 员工 (员工编号 text, 雇佣状态 text, 职员身份 text)",
             "insert into 员工 values ('A', '在职', '非销售'), ('B', '在职', '非销售'), ('C', '离职', '非销售'), ('D', '在职', '销售')")
        Grid("培训班_Table1", "Select * From 班")
        Grid("培训班_Table2", "Select * From 学员")
        Dim staff As Table = Grid("培训班_Table3", "Select * From 员工")
        f.Bind("AfterLoad", "AE8fDzmywsslpIBao")
        f.Show()
        Assert.Equal({"B"}, Texts(staff, "员工编号"))
    End Sub

    <Fact>
    Public Sub NineTypeResultFillsItsColumnsAndARegionCodeArrangesProvinceAndCity()
        Dim f As WinForm.Form = Session("招聘模块_人才库", "")
        Exec("create table 人才 (九型结果 text, 长 text, 成 text, 来 text, 同 text, 共 text, 司 text, 公 text, 和 text, 我9 text, 安排省份 text, 安排城市 text)",
             "insert into 人才 (九型结果) values ('1:2:3:4:5:6:7:8:9'), ('1:2')",
             "create table 区域 (地区编码 text, 地区名称 text)", "insert into 区域 values ('3301', '浙江'), ('330102', '杭州')")
        Dim t As Table = Grid("V招聘模块_招聘人才库", "Select * From 人才")
        Dim split As WinForm.Button = Bound(Of WinForm.Button)(f, "拆分", "Click", "A72LCcjhziTOb2JD4")
        split.PerformClick()
        Assert.Equal({"1", "5", "9"}, {t.Current("长"), t.Current("共"), t.Current("我9")})
        t.Position = 1
        Assert.Equal({"九型测试结果格式不正确"}, MessageBoxes.Answer(Sub() split.PerformClick()))
        Assert.Equal("", t.Current("长") & "")

        Grid("基础档案_行政区域", "Select * From 区域")
        Dim resumes As Table = Grid("招聘培训_简历库", "Select * From 人才")
        Dim code As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "地区编码", "TextChanged", "ALa6LuUuR7wXXXoiD")
        code.Text = "330102"
        Assert.Equal({"成功安排地点"}, MessageBoxes.Answer(Sub() code.Raise("TextChanged")))
        Assert.Equal({"浙江", "杭州"}, {resumes.Current("安排省份"), resumes.Current("安排城市")})
    End Sub

    <Fact>
    Public Sub WebsiteJobEditorNeedsItsModuleAndLoadsTheJobText()
        Dim f As WinForm.Form = Session("官网招聘编辑", "", "Label1", "Label2", "TextBox1", "部门", "职位", "发布时间")
        f.Controls.Add(Of WinForm.WebBrowser)("WebBrowser1")
        f.Controls.Add(Of WinForm.CheckBox)("启用")
        f.Bind("AfterLoad", "AyTrfc1ZVTrkSm9wU")
        Forms.Add("官网招聘模块")
        Assert.Equal({"参数错误,请联系管理员"}, MessageBoxes.Answer(Sub() f.Show()))
        Assert.False(f.Opened)

        Connections.Add("官网数据源", Path.Combine(ProjectPath, "web.db"))
        Call New SQLCommand With {.ConnectionName = "官网数据源", .CommandText = "create table jobs (_Identify integer, 岗位介绍 text, 启用 bit, 部门 text, 职位 text, 发布时间 text)"}.ExecuteNonQuery()
        Call New SQLCommand With {.ConnectionName = "官网数据源", .CommandText = "insert into jobs values (5, '<p>招聘</p>', 1, '销售部', '代表', '2024-01-02')"}.ExecuteNonQuery()
        Vars("官网招聘编辑传递ID") = 5
        Vars("官网招聘编辑传递表名") = "jobs"
        Forms("官网招聘模块").Show()
        f.Show()
        Assert.Equal({"<p>招聘</p>", "代表"}, {f.Controls("TextBox1").Text, f.Controls("职位").Text})
        Assert.True(f.Controls("启用").Checked)
        Assert.True(f.TimerEnabled)
    End Sub

    <Fact>
    Public Sub WeeklyPlanSavesOnlyWhenOpenAndCompleteAndWeeksStayInRange()
        Dim f As WinForm.Form = Session("销售模块_周计划编辑", "", "weekReportStart")
        Exec("create table 计划 (_Identify integer primary key, 审核状态 text, 上月实际新增 integer, 上月实际销量 integer, 本月计划新增 integer, 本月计划销量 integer, 本月至今新增 integer)",
             "insert into 计划 values (1, '已审核', 1, 1, 1, 1, 1), (2, '待审', null, 1, 1, 1, 1), (3, '待审', 1, 1, 1, 1, 1)")
        Dim plans As Table = Grid("销售模块_周计划表", "Select * From 计划")
        Dim details As Table = Grid("销售模块_周计划明细表", "Select * From 计划")
        Dim save As WinForm.Button = Bound(Of WinForm.Button)(f, "保存", "Click", "AtPdp7jNYFrRUZbvB")
        f.Show()
        plans.Current("本月计划新增") = 9
        Assert.Equal({"已审核计划无法编辑保存!"}, MessageBoxes.Answer(Sub() save.PerformClick()))
        plans.Position = 1
        Assert.Equal({"上月实际新增必填项!"}, MessageBoxes.Answer(Sub() save.PerformClick()))
        Assert.True(f.Opened)
        plans.Position = 2
        plans.Current("本月计划新增") = 7
        save.PerformClick()
        Assert.Equal("7", getScalar("", "select group_concat(本月计划新增) from 计划 where 本月计划新增 > 1"))
        Assert.Equal(7, details.Rows(2)("本月计划新增"))
        Assert.False(f.Opened)

        Dim last As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "weekReportEnd", "Validating", "ArLgUWdquUmhqfreM")
        Dim week As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "周数", "Validating", "Al7Mv2kHfCzHnXBwQ")
        f.Controls("weekReportStart").Value = 10
        For Each c In {({last, 9, "结束周不能小于开始周"}), ({last, 16, "统计的周数不能超过5周"}), ({last, 53, "周数要在1到52之间"}), ({week, 0, "周数要在1到52之间"}), ({week, 53, "周数要在1到52之间"})}
            c(0).Value = c(1)
            Dim e As Object = Nothing
            Assert.Equal({CStr(c(2))}, MessageBoxes.Answer(Sub() e = c(0).Raise("Validating")))
            Assert.True(e.Cancel)
        Next
        last.Value = 15
        Assert.False(last.Raise("Validating").Cancel)
    End Sub

    <Fact>
    Public Sub NewCustomerNeedsADepartmentAndMarketRowsTakeAColourWithTheRight()
        Dim f As WinForm.Form = Session("销售模块_工作台", "")
        Exec("create table 市场 (_Identify integer primary key, 终端医院名称 text, 科室名称 text, 人员类别 text)", "insert into 市场 (终端医院名称, 科室名称) values ('甲院', ''), ('甲院', '内科')")
        Dim market As Table = Grid("销售模块_工作台_我的市场", "Select * From 市场")
        Forms.Add("销售模块_工作台_新增客户信息")
        Dim add As WinForm.Button = Bound(Of WinForm.Button)(f, "新增客户信息", "Click", "AbwZMV26Dmb4FZzDL")
        Assert.Equal({"添加客户信息必须先选择对应的科室!"}, MessageBoxes.Answer(Sub() add.PerformClick()))
        Assert.False(Forms("销售模块_工作台_新增客户信息").Opened)
        market.Position = 1
        add.PerformClick()
        Assert.True(Forms("销售模块_工作台_新增客户信息").Opened)

        Dim g As WinForm.Form = Forms.Add("市场安排总览")
        Dim overview As Table = Grid("市场安排总览_Table1", "Select * From 市场")
        Dim yellow As WinForm.Button = Bound(Of WinForm.Button)(g, "黄色", "Click", "A9AQQSoFdjp6bdnil")
        Assert.Equal({"您好,您没有权限"}, MessageBoxes.Answer(Sub() yellow.PerformClick()))
        Assert.True(overview.Current.IsNull("人员类别"))
        _初始加载权限 = "【销售协调_市场_市场安排总览_行编辑】"
        yellow.PerformClick()
        Assert.Equal("黄色", getScalar("", "select group_concat(人员类别) from 市场"))
    End Sub

    <Fact>
    Public Sub GrowthRatesSkipAnEmptyLastYear()
        Dim f As WinForm.Form = Session("市场营销部_销售统计表", "", "今年合计", "上年同期", "汇总增长率", "去年销量", "合计", "增长率", "月增长30需发货", "月增长30还需发货")
        Dim total As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "汇总", "ValueChanged", "AUS2khVbyKM2h42dB")
        f.Controls("今年合计").Value = 120
        f.Controls("上年同期").Value = 100
        total.Raise("ValueChanged")
        Assert.Equal(0.2, CDbl(f.Controls("汇总增长率").Value), 6)
        f.Controls("上年同期").Value = 0
        total.Raise("ValueChanged")
        Assert.Equal(0.2, CDbl(f.Controls("汇总增长率").Value), 6)

        Dim month As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "月", "ValueChanged", "Aplx0tr56sEhWfmzL")
        f.Controls("去年销量").Value = 100
        f.Controls("合计").Value = 120
        month.Raise("ValueChanged")
        Assert.Equal({130.0, 10.0}, {CDbl(f.Controls("月增长30需发货").Value), CDbl(f.Controls("月增长30还需发货").Value)}.Select(Function(v) Math.Round(v, 6)))
    End Sub

    <Fact>
    Public Sub CardTypeFillsTheBankAndFeeBudgetComputesUsableAndSurplus()
        Dim f As WinForm.Form = Session("销售模块_银行卡管理_新增", "", "银行类型")
        Dim card As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "卡类型", "TextChanged", "Ar7ZVoVmTRs0j4fFg")
        card.Text = "工行卡"
        card.Raise("TextChanged")
        Assert.Equal("中国工商银行", f.Controls("银行类型").Text)
        Assert.False(f.Controls("银行类型").Enabled)
        card.Text = "消费卡"
        card.Raise("TextChanged")
        Assert.Equal("", f.Controls("银行类型").Text)
        Assert.True(f.Controls("银行类型").Enabled)

        Dim g As WinForm.Form = Forms.Add("费用预算")
        For Each n As String In {"salesMoney", "standard_ratio", "usable", "actual_sc", "actual_kh", "actual_tf", "actual_ll", "actual_fz", "blance", "surplus", "actual_ratio", "surplus_ratio"}
            g.Controls.Add(Of WinForm.TextBox)(n).Text = ""
        Next
        For Each v In {({"salesMoney", "10000"}), ({"standard_ratio", "0.05"}), ({"actual_sc", "100"}), ({"actual_kh", "200"}), ({"blance", "20"})}
            g.Controls(v(0)).Text = v(1)
        Next
        Dim change As WinForm.TextBox = Bound(Of WinForm.TextBox)(g, "valuechange", "ValueChanged", "A79vNnJO1NbU8LD2I")
        change.Value = 1
        change.Raise("ValueChanged")
        Assert.Equal(500.0, CDbl(g.Controls("usable").Value))
        Assert.Equal({220.0, 0.6, 0.44}, {"surplus", "actual_ratio", "surplus_ratio"}.Select(Function(n) CDbl(g.Controls(n).Text)))
        Assert.Equal(0, change.Value)
    End Sub

    <Fact>
    Public Sub FlowNoticesFindTheMailboxesAndSendOneMailARow()
        Dim f As WinForm.Form = Session("直销系统_流转单", "", "Button2")
        Exec("create table 流转 (工号 text, 报销人 text, 年 integer, 月 integer, 邮箱 text, 发送状态 bit, " &
             "内勤 text, 报销单据张数 integer, 报销金额 double, 一级营销中心审核金额 double, 营销中心备注 text, 财务专员备注 text, 出纳实际支付或汇出金额 double, 区域 text)", "insert into 流转 (工号, 报销人, 年, 月) values ('O''1', '张三', 2024, 3)",
             "create table 通讯录 (工号 text, 公司邮箱 text)", "insert into 通讯录 values ('O''1', ' zs@corp.example ')")
        Dim t As Table = Grid("直销系统_流转单", "Select * From 流转")
        Grid("直销系统_销售通讯录", "Select * From 通讯录")
        Assert.Equal({"完成!"}, MessageBoxes.Answer(Sub() Bound(Of WinForm.Button)(f, "查询", "Click", "AuJicbEmLOx65kkUL").PerformClick()))
        Assert.Equal("zs@corp.example", t.Rows(0)("邮箱"))
        Using smtp As New Smtp.SmtpServer
            mailHost = "127.0.0.1"
            Assert.Equal({"发送完毕!"}, MessageBoxes.Answer(Sub() Bound(Of WinForm.Button)(f, "发送", "Click", "AVRmf3O9aBsIjHrjB").PerformClick()))
            Dim mail As Smtp.ReceivedMail = Nothing
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            Assert.Equal({"zs@corp.example", "hr.notice@company.example"}, mail.Recipients)
        End Using
        Assert.True(CBool(t.Rows(0)("发送状态")))
        Assert.Equal("4.正在发送(1/1)", f.Controls("Button2").Text)
    End Sub

    <Fact>
    Public Sub FlowMatchExportWritesTheChosenFieldsAndNothingOnCancel()
        Dim f As WinForm.Form = Session("商务模块_流向匹配", "")
        Dim fields As String = "省,多流向,是否直供,是否生效,一级,二级,三级,终端,代码,价格1号,价格2号,价格3号,价格4号,价格5号,返利1号,返利2号,返利3号,返利4号,返利5号,再返1号,再返2号,再返3号,再返4号,再返5号,假流向"
        Exec("create table 匹配 (_Identify integer primary key, " & String.Join(", ", fields.Split(","c).Select(Function(c) c & " text")) & ", 备注 text)",
             "insert into 匹配 (省, 终端, 备注) values ('浙江', '甲院', 'x')")
        Host.AddTable("外部_商务流向_流向匹配", "", "Select * From 匹配")
        Dim export As WinForm.Button = Bound(Of WinForm.Button)(f, "导出", "Click", "AhrstceUS3BqVYFS4")
        Dim file As String = Path.Combine(ProjectPath, "match.xls")
        Assert.Equal({"导出成功"}, Part025Tests.ChoosingFile(Nothing, Sub() export.PerformClick()))
        Assert.False(IO.File.Exists(file))
        Part025Tests.ChoosingFile(file, Sub() export.PerformClick())
        Using book As New NPOI.HSSF.UserModel.HSSFWorkbook(IO.File.OpenRead(file))
            Dim sheet = book.GetSheetAt(0)
            Assert.Equal(25, sheet.GetRow(0).LastCellNum)
            Assert.Equal({"省", "浙江"}, {sheet.GetRow(0).GetCell(0).StringCellValue, sheet.GetRow(1).GetCell(0).StringCellValue})
        End Using
    End Sub

    <Fact>
    Public Sub NewRebateNeedsOneOfThreeRights()
        Dim f As WinForm.Form = Session("商务模块_流向管理新", "")
        Forms.Add("商务模块_流向管理新_返利管理")
        Dim add As WinForm.Button = Bound(Of WinForm.Button)(f, "新增返利", "Click", "AtE8PKHcpuV4wi2vp")
        Assert.Equal({"你没有权限"}, MessageBoxes.Answer(Sub() add.PerformClick()))
        Assert.False(Forms("商务模块_流向管理新_返利管理").Opened)
        _初始加载权限 = "【商务_销售_商务销售管理_协调主管】"
        Threading.Thread.Sleep(1000)
        add.PerformClick()
        Assert.True(Forms("商务模块_流向管理新_返利管理").Opened)
    End Sub

    <Fact>
    Public Sub CustomerUploadNeedsANumberAndTheKeepingTermSetsTheDate()
        Dim f As WinForm.Form = Session("商务模块_客户档案编辑", "")
        Exec("create table 客户 (客户编号 text, 附件 text)", "insert into 客户 values ('', null)")
        Grid("商务模块_客户档案", "Select * From 客户")
        Host.Ran.Clear()
        Assert.Equal({"尚未填写客户档案编号!"}, MessageBoxes.Answer(Sub() Bound(Of WinForm.Button)(f, "上传", "Click", "A71Vh7B3V47AhFRmz").PerformClick()))
        Assert.Empty(Host.Ran)

        Dim term As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "保存有效期", "ValueChanged", "AFD3RIFCIShjnlmEc")
        term.ComboList = "5年|15年|永久"
        term.Value = "5年"
        term.Raise("ValueChanged")
        Assert.Equal(Date.Today.AddYears(5), term.Value)
        term.Value = "永久"
        term.Raise("ValueChanged")
        Assert.Null(term.Value)
    End Sub

    <Fact>
    Public Sub RequisitionStatusSetsItsButtonsAndCourierSaveChecksTheRecipient()
        Dim f As WinForm.Form = Session("商务模块_畅点领料", "", "applyDate", "remarks")
        For i As Integer = 1 To 9
            f.Controls.Add(Of WinForm.Button)("button" & i)
        Next
        Dim status As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "status", "TextChanged", "AS4AowxCIhq7dRvft")
        status.Text = "已提交"
        status.Raise("TextChanged")
        Assert.Equal({False, False, False, False, False, False, True, True, True}, Enumerable.Range(1, 9).Select(Function(i) CBool(f.Controls("button" & i).Enabled)))
        Assert.True(CBool(f.Controls("applyDate").ReadOnly))

        Dim g As WinForm.Form = Forms.Add("直销系统_快递编辑")
        Exec("create table 快递 (快递公司 text, 收件人 text, 收件人联系电话 text)", "insert into 快递 values ('顺丰', '', '1')")
        Dim t As Table = Grid("直销系统_快递管理", "Select * From 快递")
        g.Show()
        Dim save As WinForm.Button = Bound(Of WinForm.Button)(g, "保存", "Click", "ADsKCJxo2zmKLqPLJ")
        t.Current("收件人联系电话") = "139"
        Assert.Equal({"没有填写收件人!"}, MessageBoxes.Answer(Sub() save.PerformClick()))
        Assert.Equal("顺丰||1", getScalar("", "select 快递公司 || '|' || 收件人 || '|' || 收件人联系电话 from 快递"))
        t.Current("收件人") = "O'Hara"
        save.PerformClick()
        Assert.Equal("O'Hara|139", getScalar("", "select 收件人 || '|' || 收件人联系电话 from 快递"))
        Assert.False(g.Opened)
    End Sub

    <Fact>
    Public Sub StockPointsAreMadeForEveryPureSalesRow()
        Dim f As WinForm.Form = Session("进销存_库存管理", "")
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        Exec("create table 纯销 (三级分销 text)", "insert into 纯销 values ('甲药房'), ('乙药房')")
        Grid("销售纯销表", "Select * From 纯销")
        Using jxc As New JxcApi.JxcServer
            jxcApiHost = jxc.Url
            Bound(Of WinForm.Button)(f, "创建库存点", "Click", "AH9JiEub0pdGa1mXx").PerformClick()
            Assert.Equal({"甲药房", "乙药房"}, jxc.Storages.Values)
        End Using
        Assert.Equal({"2|乙药房", "2"}, {Forms("进度条").Text, CStr(Forms("进度条").Controls("ProgressBar1").Value)})
        Assert.False(Forms("进度条").Opened)
    End Sub
End Class
