Imports System.IO
Imports Foxtable
Imports Xunit

''' <summary>023_Foxtable, the handlers of the files in shared/jobs/f023_q01: each job raised through the host as it binds them.</summary>
Public Class Part023Q01Tests

    ''' <summary>
    ''' Every named data source the handlers use is pointed at one data.db file under the part's
    ''' start folder, so tables made by Exec are visible to each handler whatever connection it
    ''' names. The caption table is created empty, and Grant is called with no keys, so each test
    ''' starts with no permissions granted.
    ''' </summary>
    Public Sub New()
        Dim db As String = Path.Combine(Start("023_Foxtable"), "data.db")
        For Each source As String In {"瓜道士数据源", "精武门最高数据源", "hrnew", "测评结果数据源", "官网数据源", "用友数据源", "考试系统数据源"}
            Connections.Add(source, db)
        Next
        Exec("create table lyg_table_caption (tableName text, fieldName text, caption text)")
        Grant()
    End Sub

    ''' <summary>
    ''' Writes the granted keys into the static `_初始加载权限` field of UserCode in part 024_part. Each
    ''' key is wrapped in 【】 and the keys are joined with no separator, so Grant("a", "b") stores
    ''' 【a】【b】. Each call replaces the whole value, so a later Grant drops the keys of an earlier
    ''' one.
    ''' </summary>
    Private Shared Sub Grant(ByVal ParamArray keys() As String)
        Host.LoadPart("024_part").GetType("UserCode").GetField("_初始加载权限").SetValue(Nothing, String.Concat(keys.Select(Function(k) "【" & k & "】")))
    End Sub

    ''' <summary>A form with controls of type T, named and holding the values given as name, value pairs.</summary>
    Private Shared Function FormWith(Of T As {WinForm.Control, New})(ByVal name As String, ByVal ParamArray values() As Object) As WinForm.Form
        Dim f As WinForm.Form = Forms.Add(name)
        ' The arguments are read as name, value pairs. An odd count makes values(i + 1) run past
        ' the end on the last name.
        For i As Integer = 0 To values.Length - 1 Step 2
            Dim c As T = f.Controls.Add(Of T)(CStr(values(i)))
            c.Value = values(i + 1)
            ' String values are also copied to Text, because some handlers read Text and others
            ' read Value. Non-string values such as numbers or dates reach only Value.
            If TypeOf values(i + 1) Is String Then c.Text = CStr(values(i + 1))
        Next
        Return f
    End Function

    ''' <summary>Binds a new control of the form to the handler and raises the event; returns the message texts.</summary>
    Private Shared Function Run(ByVal f As WinForm.Form, ByVal handler As String, Optional ByVal eventName As String = "Click", Optional ByVal answer As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK, Optional ByVal sender As String = "按钮") As List(Of String)
        ' The control named by sender is reused when the form already has it, so events can be
        ' raised on the controls a test set up. Otherwise a new Button is added under that name,
        ' with 按钮 as the default.
        Dim c As WinForm.Control = If(f.Controls.Contains(sender), CType(f.Controls(sender), WinForm.Control), f.Controls.Add(Of WinForm.Button)(sender))
        c.Bind(eventName, handler)
        ' MessageBoxes.Answer raises the event, answers every message box with the given result,
        ' and returns the box texts in order. Tests compare that list to check both which messages
        ' came and how many.
        Return MessageBoxes.Answer(Sub() c.Raise(eventName), answer)
    End Function

    ''' <summary>
    ''' The mail box gets its domain suffix on the first Leave only: a second Leave must not append
    ''' it again. A ten-digit phone number fails Validating with one 格式错误 message, and focus stays
    ''' on the phone box.
    ''' </summary>
    <Fact>
    Public Sub StaffMailGetsItsSuffixOnceAndAShortPhoneIsRefused()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("人员信息", "公司邮箱", "zs", "通讯电话", "1380000000")
        Run(f, "AgHNY877KbfJs7gkY", "Leave", sender:="公司邮箱")
        Run(f, "AgHNY877KbfJs7gkY", "Leave", sender:="公司邮箱")
        Assert.Equal("zs@company.example", f.Controls("公司邮箱").Text)
        Assert.Equal({"格式错误"}, Run(f, "ValidatePhone", "Validating", sender:="通讯电话"))
        Assert.Same(f.Controls("通讯电话"), f.ActiveControl)
    End Sub

    ''' <summary>
    ''' Department 0101 is a child of 01. Employee E2 heads 0101, and the expected superior is E1,
    ''' the head of parent 01, not E2. 架构 joins the parent and child names with a backslash. A sales
    ''' identity shows the fifth tab, and department 02, which is not sales, hides it again.
    ''' </summary>
    <Fact>
    Public Sub DepartmentCodeFillsIdentityChainAndTheSalesTab()
        Exec("create table 基础档案_组织架构 (部门代码 text, 部门名称 text, 职员身份 text, 部门分组 text, 负责人 text, 负责人工号 text)",
             "insert into 基础档案_组织架构 values ('01', '销售中心', '销售', '销售', '王总', 'E1'), ('0101', '华东', '销售', '华东组', 'O''Hara', 'E2'), ('02', '行政部', '非销售', '行政', '李', 'E3')")
        Dim names As String() = {"所属部门代码", "员工编号", "职员身份", "部门名称", "部门分组", "上级编号", "上级姓名", "架构", "销售总监", "销售总监编号", "销售经理", "销售经理编号", "区域经理", "区域经理编号", "销售组长", "销售组长编号", "协调代表", "协调代表编号"}
        ' Every field box starts with an empty string, so the handler fills it from the table
        ' rather than finding a leftover value.
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("人员信息编辑", names.SelectMany(Function(n) New Object() {n, ""}).ToArray())
        Dim tabs As WinForm.TabControl = f.Controls.Add(Of WinForm.TabControl)("TabControl1")
        For i As Integer = 0 To 4
            tabs.TabPages.Add(New WinForm.TabPage With {.Name = "p" & i})
        Next
        ' Setting the code after the form is built lets one handler run see both the department
        ' code and the employee number.
        f.Controls("所属部门代码").Value = "0101"
        f.Controls("员工编号").Value = "E2"
        Run(f, "AbOYqGt1EUuXRRnhJ", "SelectedIndexChanged", sender:="所属部门代码")
        Assert.Equal({"销售", "华东"}, {f.Controls("职员身份").Value, f.Controls("部门名称").Value})
        Assert.Equal({"华东组", "E1", "王总", "销售中心\华东"}, {"部门分组", "上级编号", "上级姓名", "架构"}.Select(Function(n) f.Controls(n).Text))
        Assert.True(tabs.TabPages(4).Visible)
        f.Controls("所属部门代码").Value = "02"
        Run(f, "AbOYqGt1EUuXRRnhJ", "SelectedIndexChanged", sender:="所属部门代码")
        Assert.False(tabs.TabPages(4).Visible)
    End Sub

    ''' <summary>
    ''' Only 条件一 is filled. The expected filter first keeps unselected rows (是否选中 null or not 1),
    ''' then ORs LIKE conditions on 员工编号 and 员工姓名 for 张. 张五 is selected (是否选中 = 1), so only 张三
    ''' remains.
    ''' </summary>
    <Fact>
    Public Sub RosterSearchJoinsTheLikeConditionsAndLeavesEmptyExactOnesOut()
        Exec("create table 员工 (员工编号 text, 员工姓名 text, 公司邮箱 text, 省份 text, 城市 text, 劳动合同类型 text, 人员类别 text, 职员身份 text, 是否选中 integer)",
             "insert into 员工 values ('1', '张三', '', '', '', '', '', '', null), ('2', '李四', '', '', '', '', '', '', null), ('3', '张五', '', '', '', '', '', '', 1)")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("通讯录", "条件一", "张", "条件二", "", "条件三", "", "条件四", "", "条件五", "", "条件六", "", "条件汇总", "")
        Dim t As Table = Grid("通讯录_Table2", "Select * From 员工")
        Run(f, "FilterByConditions")
        Dim text As String = f.Controls("条件汇总").Text
        Assert.StartsWith("(是否选中 is null or 是否选中 <> 1 ) and (员工编号 like '%张%'  or 员工姓名 Like '%张%'", text)
        ' With `<>` removed, no `=` may remain, which proves the empty exact-match conditions
        ' added no clauses.
        Assert.DoesNotContain("=", text.Replace("<>", ""))
        Assert.Equal({"张三"}, t.Rows.Select(Function(r) CStr(r("员工姓名"))))
    End Sub

    ''' <summary>
    ''' Tenure is the day count divided by 365. From 2020-01-01 to 2021-12-31 is 730 days, and 730 /
    ''' 365 = 2.0.
    ''' </summary>
    <Fact>
    Public Sub RosterTenureIsDaysOver365()
        Exec("create table 员工 (入职日期 datetime, 离职日期 datetime, 雇佣状态 text)", "insert into 员工 values ('2020-01-01', '2021-12-31', '离职')")
        Dim f As WinForm.Form = Forms.Add("花名册")
        Dim t As Table = Grid("花名册_Table1", "Select * From 员工")
        Run(f, "AizCuDgOEU8A7KVBA")
        Assert.Equal(2.0, CDbl(t.Rows(0)("在职时长")))
    End Sub

    ''' <summary>
    ''' A start of 2024-03-01 gives a trial end six months later less one day (2024-08-31) and a
    ''' contract end three years later less one day (2027-02-28). An open-ended renewal makes
    ''' endDate read-only.
    ''' </summary>
    <Fact>
    Public Sub ContractStartDateSetsTrialAndEndDates()
        Dim f As WinForm.Form = FormWith(Of WinForm.ComboBox)("合同编辑", "contractType", "劳动合同", "laborContractType", "初签", "personType", "销售")
        For Each n As String In {"startDate", "endDate", "trialEndDate"}
            f.Controls.Add(Of WinForm.DateTimePicker)(n)
        Next
        f.Controls("startDate").Value = #3/1/2024#
        Run(f, "AvSrIURPbnNxuHokn", "ValueChanged", sender:="startDate")
        Assert.Equal(#8/31/2024#, f.Controls("trialEndDate").Value)
        Assert.Equal(#2/28/2027#, f.Controls("endDate").Value)
        f.Controls("laborContractType").Value = "续签无固定期限"
        Run(f, "AvSrIURPbnNxuHokn", "ValueChanged", sender:="startDate")
        Assert.Equal(BooleanEnum.True, f.Controls("endDate").ReadOnly)
        ' A 实习协议 runs one year less a day: a start of 2024-07-01 gives 2025-06-30.
        f.Controls("contractType").Value = "实习协议"
        f.Controls("startDate").Value = #7/1/2024#
        Run(f, "AvSrIURPbnNxuHokn", "ValueChanged", sender:="startDate")
        Assert.Equal(#6/30/2025#, f.Controls("endDate").Value)
    End Sub

    ''' <summary>
    ''' One text box exists for each column name, so the handler has a control for every field it
    ''' reads. The edited year must reach the database, not just the grid.
    ''' </summary>
    <Fact>
    Public Sub ExpenseEditSavesTheTypedValues()
        Dim boxes() As String = ("区域 城市 编号 当月上班天数 当月工作日天数 实际报销年份 实际报销月份 办事处名称 维护费_办事处房租 维护费_办事处押金 维护费_办事处其他费用 维护费_特殊 培训费用 差旅费 " &
            "市内交通 电话费 市内交通标准 电话费标准 餐费补助 维护费_市场维护费 非凭卡消费金额 百分比 其他 合计 上月扣款 原报销金额 原始凭据张数 销售协调专员备注 XX费 一级营销中心审核金额 " &
            "营销中心备注 审核专员备注 财务专员扣款 二级财务专员审核金额 财务专员备注 财务主管扣款 三级财务主管审核金额 财务主管备注 出纳实际支付金额").Split(" "c)
        ' Only 编号 is inserted, so every other column starts null and only the typed values are
        ' expected to change.
        Exec("create table 费用 (_Identify integer primary key, 来源 text, " & String.Join(", ", boxes) & ")", "insert into 费用 (编号) values ('F1')")
        ' The list grid and the edit grid load the same table, because the save path may go
        ' through either of them.
        Grid("G销售协调_W费用管理_Table1", "Select * From 费用")
        Grid("G销售协调_W费用管理_编辑_Table1", "Select * From 费用")
        Dim f As WinForm.Form = Forms.Add("G销售协调_W费用管理_编辑")
        For Each b As String In boxes
            f.Controls.Add(Of WinForm.TextBox)(b)
        Next
        f.Controls("实际报销年份").Text = "2024"
        f.Controls("市内交通标准").Text = "100"
        Assert.Equal({"成功提交修改!"}, Run(f, "AH7AGJgUXXwlfZjKR"))
        Assert.Equal("2024", New SQLCommand With {.CommandText = "select 实际报销年份 from 费用"}.ExecuteScalar() & "")
    End Sub

    ''' <summary>
    ''' A 被动 resignation offers 纪律|业绩|其他, and 其他 offers 连续旷工|其他. Tenure in months from 2024-01-01 to
    ''' 2024-07-01 is 6.
    ''' </summary>
    <Fact>
    Public Sub ResignationReasonsFollowTheKindAndTenureIsInMonths()
        Dim f As WinForm.Form = FormWith(Of WinForm.ComboBox)("离职", "离职类别", "被动", "离职原因", "")
        Run(f, "AZeIYkueoyiclEIw7", "SelectedIndexChanged", sender:="离职类别")
        Assert.Equal("纪律|业绩|其他", f.Controls("离职原因").ComboList)
        f.Controls("离职类别").Text = "其他"
        Run(f, "AZeIYkueoyiclEIw7", "SelectedIndexChanged", sender:="离职类别")
        Assert.Equal("连续旷工|其他", f.Controls("离职原因").ComboList)
        Dim g As WinForm.Form = FormWith(Of WinForm.DateTimePicker)("离职编辑", "入职日期", #1/1/2024#, "离职日期", #7/1/2024#)
        g.Controls.Add(Of WinForm.TextBox)("任职期限")
        Run(g, "A6FY344isXNFpAP11", "ValueChanged", sender:="离职日期")
        Assert.Equal(6.0, CDbl(g.Controls("任职期限").Value))
    End Sub

    ''' <summary>
    ''' The confirmation names the current row, including a name with an apostrophe, which is shown
    ''' as is. Answering No keeps both rows. Answering Yes removes the first row from the grid and
    ''' from the table, leaving only b.
    ''' </summary>
    <Fact>
    Public Sub ResignationDeleteAsksAndNeedsARow()
        Exec("create table 离职 (_Identify integer primary key, 姓名 text)", "insert into 离职 (姓名) values ('O''Hara'), ('b')")
        Dim f As WinForm.Form = Forms.Add("劳资模块_人员离职_离职管理")
        Dim t As Table = Grid("劳资模块_人员离职_离职管理_table1", "Select * From 离职")
        Assert.Equal({"确认删除该O'Hara吗?"}, Run(f, "AMK8aqoNYfRe67xiW", answer:=Windows.Forms.DialogResult.No))
        Assert.Equal(2, t.Rows.Count)
        Run(f, "AMK8aqoNYfRe67xiW", answer:=Windows.Forms.DialogResult.Yes)
        Assert.Equal({"b"}, t.Rows.Select(Function(r) CStr(r("姓名"))))
        Assert.Equal(1L, CLng(New SQLCommand With {.CommandText = "Select Count(*) From 离职"}.ExecuteScalar()))
    End Sub

    ''' <summary>
    ''' The current state 5劳资专员 is saved into 流程退回状态 before 当前状态 becomes 2协调专员, so the earlier node
    ''' can be found again. The form closes afterwards, which is why it is shown first.
    ''' </summary>
    <Fact>
    Public Sub ResignationFlowNodeGoesBackToTheCoordinator()
        Exec("create table 流程 (当前状态 text, 流程退回状态 text)", "insert into 流程 values ('5劳资专员', null)")
        Dim f As WinForm.Form = Forms.Add("退回")
        Dim t As Table = Grid("G劳资模块_销售离职流程表_Table2", "Select * From 流程")
        f.Show()
        Run(f, "ASomOvhA5zolyTNF4")
        Assert.Equal("5劳资专员", t.Current("流程退回状态"))
        Assert.Equal("2协调专员", t.Current("当前状态"))
        Assert.False(f.Opened)
    End Sub

    ''' <summary>
    ''' A node code filters staff by prefix: 01% matches 01 and 0102 but not 02. The 未分配部门人员 node is
    ''' expected to leave the two rows with an empty or null code. With no node selected, the
    ''' add-child handler warns and does not open its form.
    ''' </summary>
    <Fact>
    Public Sub OrganisationNodeFiltersStaffByCodePrefix()
        Exec("create table 员工 (部门代码 text)", "insert into 员工 values ('01'), ('0102'), ('02'), (''), (null)")
        Dim f As WinForm.Form = Forms.Add("组织架构管理")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        Dim staff As Table = Grid("基础档案_员工", "Select * From 员工")
        tree.Bind("NodeClick", "AttJDpTL9EWroMft8")
        tree.SelectedNode = tree.Nodes.Add("01")
        tree.Raise("NodeClick", tree.SelectedNode)
        Assert.Equal("部门代码 like '01%'", staff.Filter)
        Assert.Equal(2, staff.Rows.Count)
        tree.SelectedNode = tree.Nodes.Add("未分配部门人员")
        tree.Raise("NodeClick", tree.SelectedNode)
        Assert.Equal(2, staff.Rows.Count)
        ' The child form is registered first so that its Opened state can be checked after the
        ' refusal.
        Forms.Add("组织架构添加子节点")
        tree.SelectedNode = Nothing
        Assert.Equal({"尚未选择节点!"}, Run(f, "AmcfRVTVRFApDw4D0"))
        Assert.False(Forms("组织架构添加子节点").Opened)
    End Sub

    ''' <summary>
    ''' A node reads code, space and name. The leader is added in brackets only when the row has
    ''' one, so 02 with a null leader shows no brackets.
    ''' </summary>
    <Fact>
    Public Sub DepartmentTreeBracketsOnlyALeaderThereIs()
        Exec("create table 组织 (部门代码 text, 部门名称 text, 负责人 text)", "insert into 组织 values ('01', '销售中心', '王总'), ('02', '人事部', null)")
        Grid("基础档案_组织架构", "Select * From 组织")
        Dim f As WinForm.Form = Forms.Add("组织架构管理")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        f.Bind("AfterLoad", "AZGtJ1iSfT64mT3kd")
        f.Show()
        Assert.Equal({"01 销售中心(王总)", "02 人事部"}, tree.Nodes.Select(Function(n) n.Text))
    End Sub

    ''' <summary>
    ''' S1 has two active changes and one 已作废 change. The warning lists S1 as having repeated
    ''' changes. 数量 is 2 on all three S1 rows and 1 on S2, and S3 (beDel 1) is left out, giving four
    ''' grid rows. The company list is 全部 followed by the distinct companies A and C. Basic pay is
    ''' 3000 + 500 = 3500.
    ''' </summary>
    <Fact>
    Public Sub SalaryChangesCountActiveChangesPerStaffAndSumTheBasicPay()
        Exec("create table lyg_hr_salary_change (staffId text, status text, company text, formerCompany text, beDel integer, belongedYear integer, belongedMonth integer)",
             "insert into lyg_hr_salary_change values ('S1', '已审核', 'A', 'B', 0, 2024, 5), ('S1', '待审', 'A', 'B', 0, 2024, 5), ('S1', '已作废', 'A', 'B', 0, 2024, 5), ('S2', '待审', 'C', 'B', 0, 2024, 5), ('S3', '待审', 'C', 'B', 1, 2024, 5)")
        Dim f As WinForm.Form = FormWith(Of WinForm.ComboBox)("薪资变更", "year", 2024, "month", 5, "company", "", "formerCompany", "")
        f.Controls.Add(Of WinForm.Button)("button13")
        Dim t As Table = Grid("薪资变更_Table1", "Select a.* From lyg_hr_salary_change a")
        Assert.Equal({"以下员工本月有重复薪资变更:S1"}, Run(f, "APHL0PkHOimR3IXMB"))
        Assert.Equal({2, 2, 2, 1}, t.Rows.Select(Function(r) CInt(r("数量"))))
        Assert.Equal("全部|A|C", f.Controls("company").ComboList)
        Dim g As WinForm.Form = FormWith(Of WinForm.NumericComboBox)("薪资编辑", "paymentBasicContract", 3000, "paymentBasicAllowance", 500, "paymentBasic", 0)
        Run(g, "AlHrJfQ3x0znlSJ8H", "ValueChanged")
        Assert.Equal(3500, CInt(g.Controls("paymentBasic").Value))
    End Sub

    ''' <summary>
    ''' 增员 leaves the bases untouched, and 减员 sets both to 0. The removal run first asks 是否确认, then
    ''' reports that the staff member has no entry in lyg_hr_payment_basic. That table is created
    ''' empty for exactly this case.
    ''' </summary>
    <Fact>
    Public Sub SocialSecurityRemovalZeroesTheBasesAndReportsTheFunctionsError()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("社保变更", "SS_basic", 5000, "AF_basic", 3000, "id", 7)
        Dim kind As WinForm.ComboBox = f.Controls.Add(Of WinForm.ComboBox)("changeType")
        kind.Text = "增员"
        Run(f, "AAmRyLTQywdRX8kwq", "SelectedIndexChanged", sender:="changeType")
        Assert.Equal(5000, CInt(f.Controls("SS_basic").Value))
        kind.Text = "减员"
        Run(f, "AAmRyLTQywdRX8kwq", "SelectedIndexChanged", sender:="changeType")
        Assert.Equal({0, 0}, {CInt(f.Controls("SS_basic").Value), CInt(f.Controls("AF_basic").Value)})
        Exec("create table lyg_hr_social_security_change (id integer, staffId text, staffName text, changeType text, statusSS text)",
             "insert into lyg_hr_social_security_change values (7, 'S1', 'O''Hara', '减员', '待处理')",
             "create table lyg_hr_payment_basic (staffId text, socialSecurityType text, SS_basic real)")
        Assert.Equal({"是否确认?", "O'Hara没有参保信息"}, Run(f, "AVE0f702Vdg8e3RiA"))
    End Sub

    ''' <summary>
    ''' Without a granted key the export stops at the permission message and writes no .xls file
    ''' into the project folder.
    ''' </summary>
    <Fact>
    Public Sub PayrollExportNeedsThePermission()
        Dim f As WinForm.Form = Forms.Add("薪资导出")
        Assert.Equal({"你没有权限"}, Run(f, "AUKxe6qofmyeevirU"))
        Assert.Empty(Directory.GetFiles(ProjectPath, "*.xls"))
    End Sub

    ''' <summary>
    ''' Of five rows, three are 已发送, two have a readTime, and one has a confirmTime. This gives the
    ''' counts 5, 3, 2 and 1 in the summary text.
    ''' </summary>
    <Fact>
    Public Sub PayslipCountsAndWithholdingsOfTheMonthBefore()
        Exec("create table 工资条 (员工编号 text, result text, readTime datetime, confirmTime datetime)",
             "insert into 工资条 values ('1', '已发送', '2025-07-02', null), ('2', '已发送', null, null), ('3', '已发送', '2025-07-03', '2025-07-04'), ('4', '未发送', null, null), ('5', '失败', null, null)")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("工资条", "统计", "")
        Grid("工资条_Table1", "Select * From 工资条")
        Run(f, "A8HipBm2x4IFgqRuT")
        Assert.Equal("下表总人数【5】人,已发送【3】人,已阅读【2】人,已确认【1】人", f.Controls("统计").Text)
        ' The withholding and rent rows are dated at the year and month of 17 days ago, and the
        ' 2000 row must not load. The grid is expected to hold one 水电 row and one 办事处租押金 row,
        ' which comes from the dorm-rent table.
        Dim d As Date = Today.AddDays(-17)
        Exec("create table ralrinor_hr_paymentStaff_record_otherWithholding (staffId text, staffName text, withholdingType text, withholdingMoney real, belongedYear integer, belongedMonth integer)",
             "create table ralrinor_sales_dormPerson_rent (staffId text, staffName text, moneyTotal real, rentYear integer, rentMonth integer)",
             "insert into ralrinor_hr_paymentStaff_record_otherWithholding values ('1', 'a', '水电', 20, " & d.Year & ", " & d.Month & "), ('2', 'b', '水电', 30, 2000, 1)",
             "insert into ralrinor_sales_dormPerson_rent values ('3', 'c', 500, " & d.Year & ", " & d.Month & ")")
        Dim g As WinForm.Form = Forms.Add("其他代扣")
        Dim t As Table = Grid("其他代扣_Table1", "Select 1 As x")
        g.Bind("AfterLoad", "AS7UOmhyBxZL2wuf1")
        g.Show()
        Assert.Equal({"水电", "办事处租押金"}, t.Rows.Select(Function(r) CStr(r("其他代扣类型"))).OrderByDescending(Function(x) x = "水电"))
    End Sub

    ''' <summary>
    ''' A scale of 1.5 is outside 0 to 1 and is refused before anything loads. At 0.5, two of the
    ''' four active sales staff are taken, never the one who left or the non-sales one.
    ''' </summary>
    <Fact>
    Public Sub AttendanceSampleTakesTheShareOfSalesStaffAndRefusesABadScale()
        Exec("create table 基础档案_员工 (_Identify integer primary key, 省份 text, 城市 text, 员工姓名 text, 员工编号 text, 入职日期 datetime, 负责内勤 text, 通讯电话 text, 雇佣状态 text, 职员身份 text, 职位 text)",
             "insert into 基础档案_员工 (员工编号, 雇佣状态, 职员身份) values ('1', '在职', '销售'), ('2', '在职', '销售'), ('3', '在职', '销售'), ('4', '在职', '销售'), ('5', '离职', '销售'), ('6', '在职', '非销售')")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("考勤抽查", "scale", 1.5)
        f.Controls.Add(Of WinForm.CheckBox)("checkpeople").Checked = True
        f.Controls.Add(Of WinForm.CheckBox)("checkrange")
        Dim t As Table = Grid("考勤抽查_Table1", "Select * From 基础档案_员工 Where 1 = 0")
        Assert.Equal({"比例范围在0-1,请重新输入"}, Run(f, "AlejQ2XNrSuH9iyS2"))
        Assert.Equal(0, t.Rows.Count)
        f.Controls("scale").Value = 0.5
        Run(f, "AlejQ2XNrSuH9iyS2")
        Assert.Equal(2, t.Rows.Count)
        Assert.All(t.Rows, Sub(r) Assert.Contains(CStr(r("员工编号")), {"1", "2", "3", "4"}))
    End Sub

    ''' <summary>
    ''' The opening month is the month of seven days ago. Working days skip Saturday and Sunday:
    ''' DayOfWeek values 6 and 0 are the only ones where Mod 6 gives 0. A negative reward fails
    ''' Validating with e.Cancel set.
    ''' </summary>
    <Fact>
    Public Sub AttendanceMonthOpensOnTheMonthOfAWeekAgoAndRefusesANegativeReward()
        Dim d As Date = Today.AddDays(-7)
        Exec("create table 考勤 (belongedYear text, belongedMonth integer, staffType text, 在职状态 text, 工资结算建议 text)",
             "insert into 考勤 values ('" & d.Year & "', " & d.Month & ", '销售', '在职', '正常'), ('" & d.Year & "', " & d.Month & ", '非销售', '在职', '正常'), ('2000', 1, '销售', '在职', '正常')")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("销售考勤", "y", "", "m", "", "Label1", "", "Label11", "")
        Dim t As Table = Grid("销售考勤_Table1", "Select a.* From 考勤 a")
        ' Table2 loads the same rows; only Table1 is checked for the month filter.
        Grid("销售考勤_Table2", "Select * From 考勤")
        f.Bind("AfterLoad", "ACcs9Eq5vJVeLnyav")
        f.Show()
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal(d.Year & "年" & d.Month & "月销售考勤数据", f.Controls("Label1").Text)
        Dim first As New Date(d.Year, d.Month, 1)
        Dim workdays As Integer = Enumerable.Range(0, Date.DaysInMonth(d.Year, d.Month)).Count(Function(i) first.AddDays(i).DayOfWeek Mod 6 <> 0)
        Assert.Equal("共" & workdays & "个工作日", f.Controls("Label11").Text)
        Dim reward As WinForm.TextBox = f.Controls.Add(Of WinForm.TextBox)("奖励")
        reward.Value = -3
        reward.Bind("Validating", "AQ17p5tN5nDZ2LWGY")
        Dim e As Object = Nothing
        Assert.Equal({"该处奖励不能为负值"}, MessageBoxes.Answer(Sub() e = reward.Raise("Validating")))
        Assert.True(CBool(e.Cancel))
    End Sub

    ''' <summary>
    ''' Resetting clears the filter boxes and leaves no rows. Each day of the current month keeps
    ''' two visible columns, A and B, next to five fixed columns, so a 30-day month shows 65. The B
    ''' column of the last day is captioned 日期_n_签退, and seven columns are frozen.
    ''' </summary>
    <Fact>
    Public Sub SignInGridGetsTwoCaptionedColumnsADayOfThisMonth()
        Dim cols As String = String.Join(", ", Enumerable.Range(1, 31).Select(Function(i) "day" & i & "A datetime, day" & i & "B datetime"))
        Exec("create table 签到 (区域 text, 员工姓名 text, 工号 text, 年份 integer, 月份 integer, " & cols & ")", "insert into 签到 (工号) values ('1')")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("签到", "userNo", "x", "userName", "y", "sYear", "", "sMonth", "")
        Dim t As Table = Grid("签到_Table3", "Select * From 签到")
        Run(f, "ResetAttendanceFilter")
        Dim days As Integer = Date.DaysInMonth(Today.Year, Today.Month)
        Assert.Equal(0, t.Rows.Count)
        Assert.Null(f.Controls("userNo").Value)
        Assert.Equal(5 + 2 * days, t.Cols.Cast(Of Col)().Count(Function(c) c.Visible))
        Assert.Equal("日期_" & days & "_签退", t.Cols("day" & days & "B").Caption)
        Assert.Equal(7, t.Cols.Frozen)
    End Sub

    ''' <summary>
    ''' Loading with no role uses the fixed startDate filter and offers this year and last year in
    ''' the 年假统计年 list. With the attendance-clerk role only the non-sales row from 2024 loads. The
    ''' negative-balance filter then leaves nothing, because that row's balance is 3.
    ''' </summary>
    <Fact>
    Public Sub LeaveListFiltersNegativeBalancesAndLoadsByRole()
        Exec("create table 年假 (员工编号 text, staffType text, startDate text, 开始日期 text, 年假剩余天数 text, 年假统计年 text)",
             "insert into 年假 values ('1', '销售', '2024-02-01', '2024-02-01', '-1', null), ('2', '非销售', '2024-03-01', '2024-03-01', '3', null), ('3', '非销售', '2023-03-01', '2023-03-01', '2', null)")
        Dim f As WinForm.Form = Forms.Add("年假")
        Dim t As Table = Grid("年假_Table1", "Select * From 年假")
        Run(f, "AdLXXCJV8r2I6u91i")
        Assert.Equal("1=1 and startDate >= '2024-01-01'", t.DataTable.LoadFilter)
        Assert.Equal(Today.Year & "|" & (Today.Year - 1), t.Cols("年假统计年").ComboList)
        Grant("劳资_日常工作_考勤管理_考勤专员")
        Run(f, "AdLXXCJV8r2I6u91i")
        Assert.Equal({"2"}, t.Rows.Select(Function(r) CStr(r("员工编号"))))
        Run(f, "AmyyGLsGa7Oehs0CH")
        Assert.Empty(t.Rows)
    End Sub

    ''' <summary>
    ''' 'a:b:c:d' is split on colons into 我, 武, 生 and 物. 'a:b' has only two parts, so it is refused
    ''' and 我 stays null.
    ''' </summary>
    <Fact>
    Public Sub FourTypeResultIsSplitIntoItsFourColumns()
        Exec("create table 人才 (四型结果 text, 我 text, 武 text, 生 text, 物 text)", "insert into 人才 (四型结果) values ('a:b:c:d'), ('a:b')")
        Dim f As WinForm.Form = Forms.Add("简历卡片")
        Dim t As Table = Grid("V招聘模块_招聘人才库", "Select * From 人才")
        Run(f, "ADDtvnzSi7HDFnCQl")
        Assert.Equal({"a", "b", "c", "d"}, {"我", "武", "生", "物"}.Select(Function(c) CStr(t.Current(c))))
        t.Position = 1
        Assert.Equal({"四型测试结果格式不正确"}, Run(f, "ADDtvnzSi7HDFnCQl"))
        Assert.True(t.Current.IsNull("我"))
    End Sub

    ''' <summary>
    ''' Rows 0 and 1 share the name 代表, so saving row 1 reports a duplicate. Row 2 lacks 岗位分组 and
    ''' row 3 lacks 所属部门, and the checks run in that order. Once the department is filled the row is
    ''' written, editing is turned off and the form closes.
    ''' </summary>
    <Fact>
    Public Sub PostSaveNeedsItsFieldsAndAUniqueName()
        Exec("create table 岗位 (_Identify integer primary key, 岗位分组 text, 岗位名称 text, 所属部门 text)",
             "insert into 岗位 (岗位分组, 岗位名称, 所属部门) values ('销售', '代表', '销售部'), ('销售', '代表', '销售部'), (null, '经理', '销售部'), ('行政', '专员', null)")
        Dim f As WinForm.Form = Forms.Add("岗位编辑")
        Dim t As Table = Grid("V招聘模块_人事管理_岗位管理", "Select * From 岗位")
        f.Show()
        t.Position = 1
        Assert.Equal({"已有该岗位名称,岗位名称不可重复!"}, Run(f, "AyfuqWhaXv8N7k6Cu"))
        t.Position = 2
        Assert.Equal({"岗位分组不可为空!"}, Run(f, "AyfuqWhaXv8N7k6Cu"))
        t.Position = 3
        Assert.Equal({"所属部门不可为空!不然发送录用通知缺字段"}, Run(f, "AyfuqWhaXv8N7k6Cu"))
        t.Current("所属部门") = "行政部"
        Run(f, "AyfuqWhaXv8N7k6Cu")
        Assert.Equal("行政部", New SQLCommand With {.CommandText = "Select 所属部门 From 岗位 Where 岗位名称 = '专员'"}.ExecuteScalar())
        Assert.False(t.AllowEdit)
        Assert.False(f.Opened)
    End Sub

    ''' <summary>
    ''' Opening the schedule sets a Monday-to-Sunday week that contains today. The test search
    ''' refuses a start after the end and leaves the three rows as they were. For March and a name
    ''' with an apostrophe it keeps one row, dropping the April row and the other name.
    ''' </summary>
    <Fact>
    Public Sub InterviewWeekRunsMondayToSundayAndTestSearchChecksTheRange()
        Dim f As WinForm.Form = FormWith(Of WinForm.DateTimePicker)("面试安排", "interviewDateStart", Nothing, "interviewDateEnd", Nothing)
        f.Controls.Add(Of WinForm.Button)("刷新")
        Grid("面试安排_Table1", "Select 1 As x")
        f.Bind("AfterLoad", "AwaLEyQu2PJU2zeMm")
        f.Show()
        Dim monday As Date = CDate(f.Controls("interviewDateStart").Value)
        Assert.Equal(DayOfWeek.Monday, monday.DayOfWeek)
        Assert.InRange(Today, monday, monday.AddDays(6))
        Assert.Equal(monday.AddDays(6), f.Controls("interviewDateEnd").Value)
        Exec("create table 测评 (姓名 text, 手机 text, 招聘地点 text, 开始时间 datetime)",
             "insert into 测评 values ('O''Hara', '1', '杭州', '2025-03-10 09:00:00'), ('O''Hara', '1', '杭州', '2025-04-10 09:00:00'), ('李四', '2', '杭州', '2025-03-11 09:00:00')")
        Dim g As WinForm.Form = FormWith(Of WinForm.DateTimePicker)("测评", "开始日期", #3/12/2025#, "结束日期", #3/1/2025#)
        For Each n As String In {"姓名", "手机", "招聘地点"}
            g.Controls.Add(Of WinForm.TextBox)(n)
        Next
        Dim t As Table = Grid("测评_Table1", "Select * From 测评")
        Assert.Equal({"开始日期不能大于结束日期"}, Run(g, "A64caPLjyB0A08ycK"))
        Assert.Equal(3, t.Rows.Count)
        g.Controls("开始日期").Value = #3/1/2025#
        g.Controls("结束日期").Value = #3/31/2025#
        g.Controls("姓名").Text = "O'Hara"
        Run(g, "A64caPLjyB0A08ycK")
        Assert.Equal(1, t.Rows.Count)
    End Sub

    <Fact>
    Public Sub ResultSyncLeavesTheAnimalOfAResultMatchingNoCase()
        ' Both results are stamped now, so they fall in whatever recent window the sync reads. 甲
        ' gets 猫头鹰 and 乙 keeps 狗, because its result matches no case.
        Dim day As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Exec("create table 九型测试结果 (姓名 text, 手机 text, 结果 text, 开始时间 datetime)", "insert into 九型测试结果 values ('甲', '1', '公同我共', '" & day & "'), ('乙', '2', '公同我我', '" & day & "')",
             "create table V招聘模块_招聘人才库 (_Identify integer primary key, 姓名 text, 联系电话 text, 动物 text)", "insert into V招聘模块_招聘人才库 (姓名, 联系电话, 动物) values ('甲', '1', null), ('乙', '2', '狗')")
        Assert.Equal({"九型结果同步完成"}, Run(Forms.Add("测评"), "AITmBYoxPxAudAW1A"))
        Assert.Equal("猫头鹰|狗", New SQLCommand With {.CommandText = "Select group_concat(动物, '|') From V招聘模块_招聘人才库"}.ExecuteScalar())
    End Sub

    ''' <summary>
    ''' Only known categories are accepted: 其他 is refused. 临时公告 stores SMALLID 17 under 投资者关系 with
    ''' the title, even with an apostrophe in it, adds the new row to the list grid and closes the
    ''' form.
    ''' </summary>
    <Fact>
    Public Sub InvestorNoticeGoesIntoItsCategory()
        Exec("create table cms_news (_Identify integer primary key, bigname text, bigid integer, sortname text, sortid integer, SMALLID integer, SMALLNAME text, title text, about text, addtime datetime)")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("发布公告", "公告分类", "其他", "公告标题", "O'Hara", "公告链接", "http://x")
        f.Controls.Add(Of WinForm.DateTimePicker)("发布日期").Value = #3/1/2025#
        Dim list As Table = Grid("投资者关系_Table1", "Select 1 As x")
        Assert.Equal({"非指定的分类"}, Run(f, "AGnFbtbQ0gpm5Hezy"))
        f.Controls("公告分类").Text = "临时公告"
        f.Show()
        Assert.Equal({"公告已发布!"}, Run(f, "AGnFbtbQ0gpm5Hezy"))
        Assert.Equal("17|投资者关系|O'Hara", New SQLCommand With {.CommandText = "Select SMALLID || '|' || bigname || '|' || title From cms_news"}.ExecuteScalar())
        Assert.Equal("O'Hara", list.Rows(0)("公告标题"))
        Assert.False(f.Opened)
    End Sub

    ''' <summary>
    ''' Packs 1, 4 and 5 are counted (2 + 1 + 1 = 4). The expected date is seven weeks after
    ''' 2024-01-01, which is 2024-02-19.
    ''' </summary>
    <Fact>
    Public Sub PatientMedicationDateAddsTheWeeksOfEachPack()
        Dim f As WinForm.Form = FormWith(Of WinForm.NumericComboBox)("患者档案", "畅迪1号", 2, "畅迪2号", 0, "畅迪3号", 0, "畅迪4号", 1, "畅迪5号", 1, "总数量", 0)
        f.Controls.Add(Of WinForm.DateTimePicker)("日期").Value = #1/1/2024#
        f.Controls.Add(Of WinForm.DateTimePicker)("预计用药时间")
        Run(f, "AnEvJVL5xjMRsu6i6")
        Assert.Equal(#2/19/2024#, f.Controls("预计用药时间").Value)
        Assert.Equal(4, CInt(f.Controls("总数量").Value))
    End Sub

    ''' <summary>
    ''' An empty subordinate list loads with ` _Identify is null`, which matches nothing. With
    ''' 'A1','A2' only those two load, week 2 before week 1, and B is left out.
    ''' </summary>
    <Fact>
    Public Sub SubordinatesPlansLoadOnlyForTheListedStaff()
        Exec("create table 计划 (_Identify integer primary key, 代表工号 text, 工作周 integer)", "insert into 计划 (代表工号, 工作周) values ('A1', 1), ('A2', 2), ('B', 3)")
        Dim f As WinForm.Form = Forms.Add("OA")
        Dim tabs As WinForm.TabControl = f.Controls.Add(Of WinForm.TabControl)("TabControl1")
        tabs.TabPages.Add(New WinForm.TabPage With {.Name = "p", .Text = "下属待审周计划"})
        Dim t As Table = Grid("OA_下属待审计划", "Select * From 计划")
        Vars("直接下属工号数组") = ""
        Run(f, "OaDirectoryTabChanged", "SelectedIndexChanged", sender:="TabControl1")
        Assert.Equal(" _Identify is null", t.DataTable.LoadFilter)
        Assert.Empty(t.Rows)
        Vars("直接下属工号数组") = "'A1','A2'"
        Run(f, "OaDirectoryTabChanged", "SelectedIndexChanged", sender:="TabControl1")
        Assert.Equal({"A2", "A1"}, t.Rows.Select(Function(r) CStr(r("代表工号"))))
    End Sub

    ''' <summary>
    ''' Voiding with nothing checked is refused. Checking a 发送成功 row refuses the whole set and does
    ''' not open the void form. Checking the 未发送 and 发送失败 rows asks for two rows and passes their
    ''' ids as 12,15.
    ''' </summary>
    <Fact>
    Public Sub ReportMailVoidTakesOnlyUnsentRows()
        Exec("create table 邮件 (id integer, status text)", "insert into 邮件 values (12, '未发送'), (15, '发送失败'), (16, '发送成功')")
        Dim f As WinForm.Form = Forms.Add("报量邮件")
        Forms.Add("销售模块_报量邮件作废")
        Dim t As Table = Grid("报量邮件_Table1", "Select * From 邮件")
        Assert.Equal({"请选择需要作废的数据!"}, Run(f, "A6Wx7THm1aZ74YMfR"))
        t.Rows(0).Checked = True
        t.Rows(2).Checked = True
        Assert.Equal({"发送成功的数据无法作废!作废的数据请勿重复作废!"}, Run(f, "A6Wx7THm1aZ74YMfR"))
        Assert.False(Forms("销售模块_报量邮件作废").Opened)
        t.Rows(2).Checked = False
        t.Rows(1).Checked = True
        Assert.Equal({"确认作废选中的2条数据?"}, Run(f, "A6Wx7THm1aZ74YMfR", answer:=Windows.Forms.DialogResult.Yes))
        Assert.Equal("12,15", Vars("窗口传递参数文本"))
        Assert.True(Forms("销售模块_报量邮件作废").Opened)
    End Sub

    ''' <summary>
    ''' Growth from 100000 to 120000 is expected to give 6800.00. With last year at 0 and a plan of
    ''' 100000, 75000 is expected to give 3750. A negative last-year total stops the calculation.
    ''' With ratio 30 and standardDay 20 the commission ratio is 1.5, and under 新老交接 a ratio of 40
    ''' leaves it at 1.5.
    ''' </summary>
    <Fact>
    Public Sub TFeeAndCommissionRatioFollowTheirRules()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("T费", "T费计算模式", "x", "今年纯销总金额", 120000, "去年纯销总金额", 100000, "计划销量", 0, "T费计算结果", "")
        Run(f, "APleMQdMA25jtmMW9")
        Assert.Equal("6800.00", f.Controls("T费计算结果").Value)
        f.Controls("今年纯销总金额").Value = 75000
        f.Controls("去年纯销总金额").Value = 0
        f.Controls("计划销量").Value = 100000
        Run(f, "APleMQdMA25jtmMW9")
        Assert.Equal("3750", f.Controls("T费计算结果").Value)
        f.Controls("去年纯销总金额").Value = -1
        Assert.Equal({"出现了去年纯销总金额为负的异常情况,运算停止!"}, Run(f, "APleMQdMA25jtmMW9"))
        Dim g As WinForm.Form = FormWith(Of WinForm.TextBox)("提成", "method", "", "standardDay", 20, "commissionRatio", Nothing, "ratio", "30")
        Run(g, "AjYxoEx8hmbAjxNH2", "TextChanged", sender:="ratio")
        Assert.Equal(1.5, CDbl(g.Controls("commissionRatio").Value))
        g.Controls("method").Value = "新老交接"
        g.Controls("ratio").Text = "40"
        Run(g, "AjYxoEx8hmbAjxNH2", "TextChanged", sender:="ratio")
        Assert.Equal(1.5, CDbl(g.Controls("commissionRatio").Value))
    End Sub

    ''' <summary>
    ''' m1 stays null because January has no prior month. February over January is (120 − 100) / 100
    ''' = 20.00%. April over a March base of 0 gives new, and June over a May base of −1 gives
    ''' error.
    ''' </summary>
    <Fact>
    Public Sub MonthOverMonthMarksZeroAndNegativeBases()
        Exec("create table 销量 (Jan real, Feb real, Mar real, Apr real, May real, Jun real, Jul real, Aug real, Sep real, Oct real, Nov real, Decs real)",
             "insert into 销量 values (100, 120, 0, 5, -1, 1, 1, 1, 1, 1, 1, 1)")
        Dim f As WinForm.Form = Forms.Add("环比")
        Dim t As Table = Grid("环比_Table1", "Select * From 销量")
        Run(f, "AZgNaXLOAcxthIKCX")
        Dim r As Row = t.Rows(0)
        Assert.True(r.IsNull("m1"))
        Assert.Equal("20.00%", CStr(r("m2")).Replace(" ", ""))
        Assert.Equal("new", r("m4"))
        Assert.Equal("error", r("m6"))
    End Sub

    ''' <summary>
    ''' One storage point is created for each distributor row, in table order. The progress form
    ''' ends on count and name of the last row, 3|丙药房, and then closes.
    ''' </summary>
    <Fact>
    Public Sub StockPointsAreMadeForEveryDistributorWithProgress()
        Using jxc As New JxcApi.JxcServer
            jxcApiHost = jxc.Url
            Exec("create table 纯销 (三级分销 text)", "insert into 纯销 values ('甲药房'), ('乙药房'), ('丙药房')")
            Grid("销售纯销表", "Select * From 纯销")
            Dim bar As WinForm.Form = Forms.Add("进度条")
            bar.Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
            Run(Forms.Add("库存"), "AliEdIb1iw3YQ2cVx")
            Assert.Equal({"甲药房", "乙药房", "丙药房"}, jxc.Storages.Values)
            Assert.Equal("3|丙药房", bar.Text)
            Assert.False(bar.Opened)
        End Using
    End Sub

    ''' <summary>
    ''' Area 5 is registered on the server with manager E1, and area 6 is not. For id 6 the
    ''' confirmation is followed by a second message and the node keeps 李四. For id 5 the node shows
    ''' the name before the slash, and the server stores the part after it, E7.
    ''' </summary>
    <Fact>
    Public Sub ProvinceManagerChangesOnlyOnCode200()
        Using ch As New JxcApi.JxcServer
            chJxcApiHost = ch.Url
            ch.Areas(5) = "E1"
            Exec("create table 区域 (id integer, parentId integer, areaName text)", "insert into 区域 values (5, 0, '浙江'), (6, 5, '杭州')")
            Dim areas As DataTable = Grid("区域", "Select * From 区域").DataTable
            Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("省市管理", "managerName", "张三/E7", "id", 6, "currentManagerName", "")
            Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("treeView1")
            Dim node As WinForm.TreeNode = tree.Nodes.Add("浙江(李四)")
            node.DataRow = areas.DataRows(0)
            tree.SelectedNode = node
            Dim texts As List(Of String) = Run(f, "A8uocjc81eiZXfkTw", answer:=Windows.Forms.DialogResult.OK)
            Assert.Equal("是否确认变更?", texts(0))
            Assert.Equal(2, texts.Count)
            Assert.Equal("浙江(李四)", node.Text)
            f.Controls("id").Value = 5
            Run(f, "A8uocjc81eiZXfkTw", answer:=Windows.Forms.DialogResult.OK)
            Assert.Equal("浙江(张三)", node.Text)
            Assert.Equal("E7", ch.Areas(5))
        End Using
    End Sub

    ''' <summary>
    ''' An empty new department is refused, focus moves to that box, and the reviewer stays null.
    ''' Clearing a default group is refused. Clearing the non-default row removes its staff id, so
    ''' only S1 keeps one.
    ''' </summary>
    <Fact>
    Public Sub TransferNeedsTheNewDepartmentAndDefaultGroupsKeepTheirStaff()
        Exec("create table 调岗 (审核人 text)", "insert into 调岗 values (null)")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("销售模块_调岗申请", "原市场科室", "内科", "原市场是否交接", "是", "新市场科室", "", "交接人", "x")
        Dim t As Table = Grid("销售模块_调岗申请_table1", "Select * From 调岗")
        Assert.Equal({"请填写新市场科室"}, Run(f, "AMhdscYe18x9Awl6s"))
        Assert.Same(f.Controls("新市场科室"), f.ActiveControl)
        Assert.True(t.Current.IsNull("审核人"))
        Exec("create table 分组 (_Identify integer primary key, is_default integer, staff_id text, staff_name text, last_update_time datetime)",
             "insert into 分组 (is_default, staff_id, staff_name) values (1, 'S1', 'a'), (0, 'S2', 'b')")
        Dim g As WinForm.Form = Forms.Add("分组")
        Dim groups As Table = Grid("分组_Table1", "Select * From 分组")
        Assert.Equal({"不能清空默认分组里的人员"}, Run(g, "A7f1kyc9nRnceq52F"))
        groups.Position = 1
        Run(g, "A7f1kyc9nRnceq52F")
        Assert.Equal("S1|", String.Join("|", New SQLCommand With {.CommandText = "Select staff_id From 分组"}.ExecuteReader().DataRows.Select(Function(r) CStr(r("staff_id")))))
    End Sub

    ''' <summary>
    ''' The search starts after the current row, so from row 0 it finds row 2, then row 3. Row
    ''' editing without permission adds nothing. With the key, a 协调代表 row is added that takes 浙江 as
    ''' its province.
    ''' </summary>
    <Fact>
    Public Sub MarketOverviewFindsTheNextMatchAndRowEditsNeedThePermission()
        Exec("create table 总览 (_Identify integer primary key, 省份 text, 区域 text, 人员 text, 促销市场 text, 兼管市场 text, 开发市场 text, 待开发市场 text, 岗位类别 text)",
             "insert into 总览 (省份, 岗位类别) values ('浙江', '代表'), ('江苏', '代表'), ('浙江', '代表'), ('浙江', '代表')")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("市场安排总览", "TextBox1", "浙江")
        Dim t As Table = Grid("市场安排总览_Table1", "Select * From 总览")
        Run(f, "查找下一个市场")
        Assert.Equal(2, t.Position)
        Run(f, "查找下一个市场")
        Assert.Equal(3, t.Position)
        Assert.Equal({"您好,您没有权限"}, Run(f, "AedJ6AD0bVPyOd1D2"))
        Assert.Equal(0L, CLng(New SQLCommand With {.CommandText = "Select Count(*) From 总览 Where 岗位类别 <> '代表'"}.ExecuteScalar()))
        Grant("销售协调_市场_市场安排总览_行编辑")
        Run(f, "AedJ6AD0bVPyOd1D2")
        Assert.Equal("浙江", New SQLCommand With {.CommandText = "Select 省份 From 总览 Where 岗位类别 = '协调代表'"}.ExecuteScalar())
    End Sub

    ''' <summary>
    ''' A plan marked 确认完成 cannot be changed, so the move-in form stays closed. Any other progress
    ''' opens it.
    ''' </summary>
    <Fact>
    Public Sub MoveInIsRefusedOnceTheWholePlanIsConfirmed()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("销量计划数", "整体进度", "确认完成")
        Forms.Add("销量计划数_移入市场")
        Assert.Equal({"已最终完成,无法修改"}, Run(f, "AEHOEbc9U1OVn2K0x"))
        Assert.False(Forms("销量计划数_移入市场").Opened)
        f.Controls("整体进度").Text = "进行中"
        Run(f, "AEHOEbc9U1OVn2K0x")
        Assert.True(Forms("销量计划数_移入市场").Opened)
    End Sub

    ''' <summary>
    ''' For 2024 第一季度 the previous quarter is 2023 第四季度. Office 2 also appears in the current
    ''' quarter, and only office 1 is expected to load. The apostrophe in the staff id must survive
    ''' the filter. 第五季度 is refused when the form opens.
    ''' </summary>
    <Fact>
    Public Sub ManagementBonusCarriesThePreviousQuarterOver()
        Exec("create table lyg_sales_manageBonus_detail (staffId text, officeId integer, belongedYear integer, quarter text)",
             "insert into lyg_sales_manageBonus_detail values ('S''1', 1, 2023, '第四季度'), ('S''1', 2, 2023, '第四季度'), ('S''1', 2, 2024, '第一季度'), ('S''1', 3, 2024, '第一季度')")
        Dim f As WinForm.Form = Forms.Add("管理奖")
        Dim t As Table = Grid("管理奖_Table1", "Select * From lyg_sales_manageBonus_detail")
        f.Bind("AfterLoad", "AZqkWvbhE7U1dqMYR")
        Vars("窗口传递参数文本") = "2024|第一季度|S'1"
        f.Show()
        Assert.StartsWith("belongedYear=2023 and quarter='第四季度'", t.DataTable.LoadFilter)
        Assert.Equal({1}, t.Rows.Select(Function(r) CInt(r("officeId"))))
        f.Close()
        Vars("窗口传递参数文本") = "2024|第五季度|S1"
        Assert.Equal({"季度错误！"}, MessageBoxes.Answer(Sub() f.Show()))
    End Sub

    ''' <summary>
    ''' One archived row blocks clearing. Loading 2024/2 keeps 02-01 and 02-29, the last day of a
    ''' leap February, and skips 01-31 and 03-01. The confirmed clear deletes only the two displayed
    ''' rows, leaving two in the table.
    ''' </summary>
    <Fact>
    Public Sub FlowClearIsBlockedByArchivedRowsAndRawFlowsLoadTheMonth()
        Exec("create table 流向 (_Identify integer primary key, 状态 text, 日期 datetime)",
             "insert into 流向 (状态, 日期) values ('已归档', '2024-01-31 00:00:00'), ('未归档', '2024-02-01 00:00:00'), ('未归档', '2024-02-29 00:00:00'), ('未归档', '2024-03-01 00:00:00')")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("流向_原始数据", "年", "2024", "月", "2")
        Dim t As Table = Grid("流向_原始数据_Table1", "Select * From 流向")
        Assert.Equal({"当前存在已归档数据,无法执行清除操作!"}, Run(f, "A8hIydrMELjyiAV6V"))
        Assert.Equal(4, t.Rows.Count)
        Run(f, "AowQ8hMN1qWKPce5V")
        Assert.Equal({"2024-02-01", "2024-02-29"}, t.Rows.Select(Function(r) CDate(r("日期")).ToString("yyyy-MM-dd")))
        Assert.Equal({"确认删除吗?点击是将删除当前显示的所有数据!", "已删除"}, Run(f, "A8hIydrMELjyiAV6V", answer:=Windows.Forms.DialogResult.Yes))
        Assert.Equal(2L, CLng(New SQLCommand With {.CommandText = "Select Count(*) From 流向"}.ExecuteScalar()))
    End Sub

    ''' <summary>
    ''' Changing the province empties the match name, id and province together.
    ''' </summary>
    <Fact>
    Public Sub ResettingTheProvinceClearsTheMatch()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("流向匹配", "matchName", "一院", "matchId", 5, "province", "浙江")
        Run(f, "ATBQOKhq2AG9D6EVv", "SelectedIndexChanged")
        Assert.Equal({"", Nothing, ""}, {f.Controls("matchName").Text, f.Controls("matchId").Value, f.Controls("province").Text})
    End Sub

    ''' <summary>
    ''' Rows with a blank licence name are skipped. Each kept row is stored as name|date, rows are
    ''' joined by commas, and no time-of-day part is included.
    ''' </summary>
    <Fact>
    Public Sub LicencesAreStoredAsNameDatePairs()
        Exec("create table 客户 (_Identify integer primary key, 证照 text)", "insert into 客户 (证照) values (null)",
             "create table 证照 (证照名称 text, 有效期 datetime)", "insert into 证照 values ('A', '2025-03-01'), ('', '2025-04-01'), ('B', '2026-01-02')")
        Dim f As WinForm.Form = Forms.Add("商务模块_客户管理_编辑客户")
        Grid("商务模块_客户管理_Table1", "Select * From 客户")
        Grid("商务模块_客户管理_编辑客户_Table1", "Select * From 证照")
        Run(f, "AllHdKwBBWZMYHznp")
        Dim stored As String = CStr(New SQLCommand With {.CommandText = "Select 证照 From 客户"}.ExecuteScalar())
        Assert.Matches("^A\|[^,]*2025[^,]*,B\|[^,]*2026[^,]*$", stored)
        Assert.DoesNotContain("00:00:00", stored)
    End Sub

    ''' <summary>
    ''' Delete needs the 商务组 key. Row 0 is in use (isUsed 1) and is refused. Row 1 leaves the grid,
    ''' but its database row stays with beDel set to 1.
    ''' </summary>
    <Fact>
    Public Sub BidPriceDeleteNeedsThePermissionAndAnIdleRow()
        Exec("create table 中标价 (_Identify integer primary key, isUsed integer, beDel integer)", "insert into 中标价 (isUsed, beDel) values (1, 0), (0, 0)")
        Dim f As WinForm.Form = Forms.Add("中标价格")
        Dim t As Table = Grid("中标价格_Table1", "Select * From 中标价")
        Assert.Equal({"你没有权限"}, Run(f, "AvivrAai9X3opM7nd"))
        Grant("商务_销售_商务销售管理_商务组权限")
        Assert.Equal({"选中行正在执行,请先标记为未执行后才可删除"}, Run(f, "AvivrAai9X3opM7nd"))
        Assert.Equal(2, t.Rows.Count)
        t.Position = 1
        Run(f, "AvivrAai9X3opM7nd", answer:=Windows.Forms.DialogResult.OK)
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal(1L, CLng(New SQLCommand With {.CommandText = "Select beDel From 中标价 Where _Identify = 2"}.ExecuteScalar()))
    End Sub

    ''' <summary>
    ''' An address is split at 省, 市 and 区, or at @ when it has no such markers. Only 顺丰快递 has a
    ''' waybill form; other couriers are refused.
    ''' </summary>
    <Fact>
    Public Sub CourierAddressIsSplitAndUnknownCompaniesRefused()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("快递单", "收件地址", "甲省乙市丙区xx路", "收件省", "", "收件市", "", "收件区", "", "快递公司", "韵达")
        Run(f, "AWDDSDmCjpBHDk2la", "Leave")
        Assert.Equal({"甲", "乙", "丙"}, {f.Controls("收件省").Text, f.Controls("收件市").Text, f.Controls("收件区").Text})
        f.Controls("收件地址").Text = "丁@戊@己"
        Run(f, "AWDDSDmCjpBHDk2la", "Leave")
        Assert.Equal({"丁", "戊", "己"}, {f.Controls("收件省").Text, f.Controls("收件市").Text, f.Controls("收件区").Text})
        Forms.Add("常用工具顺丰快递单")
        Assert.Equal({"尚未支持的快递公司!"}, Run(f, "A80lVz5WC8q4KOZ9j"))
        f.Controls("快递公司").Text = "顺丰快递"
        Run(f, "A80lVz5WC8q4KOZ9j")
        Assert.True(Forms("常用工具顺丰快递单").Opened)
    End Sub

    ''' <summary>
    ''' Manual mode needs a note, and an empty mode is refused before the note is checked. A valid
    ''' save closes the form and writes the note, apostrophe included. The same DataTable is
    ''' registered under the name the handler looks up.
    ''' </summary>
    <Fact>
    Public Sub CalculationSettingNeedsANoteForManualMode()
        Exec("create table 设定 (_Identify integer primary key, 终端医院名称 text, 是否按渠道区分库存 text, 计算模式 text, 计算模式备注 text)",
             "insert into 设定 values (1, '一院', '是', '人工计算', null)")
        Dim f As WinForm.Form = Forms.Add("计算设定")
        Dim t As Table = Grid("内勤模块_计算设定", "Select * From 设定")
        Host.AddTable("内勤模块_费用管理_计算设定_Table1", t.DataTable)
        f.Show()
        Assert.Equal({"计算模式备注不可为空!"}, Run(f, "Awjo5leBIoVLaoZCB"))
        Assert.True(f.Opened)
        t.Current("计算模式") = ""
        Assert.Equal({"计算模式不可为空!"}, Run(f, "Awjo5leBIoVLaoZCB"))
        t.Current("计算模式") = "人工计算"
        t.Current("计算模式备注") = "O'Hara"
        Run(f, "Awjo5leBIoVLaoZCB")
        Assert.False(f.Opened)
        Assert.Equal("O'Hara", New SQLCommand With {.CommandText = "Select 计算模式备注 From 设定"}.ExecuteScalar())
    End Sub

    ''' <summary>
    ''' Plans load for the province of the current representative row, with its apostrophe, and only
    ''' for 待审, giving a.
    ''' </summary>
    <Fact>
    Public Sub PendingPlansLoadForTheSelectedProvince()
        Exec("create table 代表 (省份 text)", "insert into 代表 values ('O''省'), ('乙')",
             "create table 计划 (审核状态 text, 省份 text, 名称 text)", "insert into 计划 values ('待审', 'O''省', 'a'), ('已审', 'O''省', 'b'), ('待审', '乙', 'c')")
        Dim f As WinForm.Form = Forms.Add("内勤模块_代表计划管理")
        Grid("内勤模块_代表计划管理_table1", "Select * From 代表")
        Dim plans As Table = Grid("内勤模块_代表计划管理_table3", "Select * From 计划")
        Run(f, "AEUx5QTfN91RHEcNd")
        Assert.Equal({"a"}, plans.Rows.Select(Function(r) CStr(r("名称"))))
    End Sub

    ''' <summary>
    ''' In May, a and b each appear twice, which is reported as two duplicated people. Five rows
    ''' load, with the grand total shown. 全部 loads all six rows and gives no message.
    ''' </summary>
    <Fact>
    Public Sub OfficeRentWarnsOfDuplicatePeopleInOneMonth()
        Exec("create table 房租 (staffId text, belongedYear integer, belongedMonth integer, rent real, deposit real, otherFee real, moneyTotal real)",
             "insert into 房租 values ('a', 2024, 5, 1, 0, 0, 1), ('a', 2024, 5, 1, 0, 0, 1), ('b', 2024, 5, 1, 0, 0, 1), ('b', 2024, 5, 1, 0, 0, 1), ('c', 2024, 5, 1, 0, 0, 1), ('a', 2024, 6, 1, 0, 0, 1)")
        Dim f As WinForm.Form = FormWith(Of WinForm.ComboBox)("房租", "belongedYear", 2024, "belongedMonth", "5")
        Dim t As Table = Grid("房租_Table1", "Select * From 房租")
        Assert.Equal({"存在2条重复的人员数据,请检查"}, Run(f, "AcblDLMTiIgaTpcCs"))
        Assert.Equal(5, t.Rows.Count)
        Assert.True(t.GrandTotal)
        f.Controls("belongedMonth").Text = "全部"
        Assert.Empty(Run(f, "AcblDLMTiIgaTpcCs"))
        Assert.Equal(6, t.Rows.Count)
    End Sub

    ''' <summary>
    ''' A position of 0 is refused and no row moves. With position 7, only the checked rows 0 and 2
    ''' get 7.
    ''' </summary>
    <Fact>
    Public Sub AssetTransferPutsTheCheckedRowsInTheChosenPlace()
        Exec("create table 资产 (cLocationId integer)", "insert into 资产 values (1), (1), (1)")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("资产转仓", "positionId", 0)
        Dim t As Table = Grid("资产转仓_table1", "Select * From 资产")
        t.Rows(0).Checked = True
        t.Rows(2).Checked = True
        Assert.Equal({"请先选择位置"}, Run(f, "AEME3vxU67cfbKk2H"))
        Assert.Equal({1, 1, 1}, t.Rows.Select(Function(r) CInt(r("cLocationId"))))
        f.Controls("positionId").Value = 7
        Run(f, "AEME3vxU67cfbKk2H")
        Assert.Equal({7, 1, 7}, t.Rows.Select(Function(r) CInt(r("cLocationId"))))
    End Sub

    ''' <summary>
    ''' A node without a DataRow is refused and the drop form stays open. A node whose row has tid 5
    ''' writes 钢材(5) into the box and closes the drop-down.
    ''' </summary>
    <Fact>
    Public Sub MaterialCategoryPickerWritesNameAndTid()
        Exec("create table 分类 (tid integer)", "insert into 分类 values (5)")
        Dim box As WinForm.DropDownBox = Forms.Add("物料").Controls.Add(Of WinForm.DropDownBox)("分类")
        box.DropForm = "分类选择"
        Dim f As WinForm.Form = Forms.Add("分类选择")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        tree.Bind("NodeClick", "AnUyCOwdJtl9yM9et")
        box.OpenDropDown()
        Assert.Equal({"请选择明细分类"}, MessageBoxes.Answer(Sub() tree.Raise("NodeClick", tree.Nodes.Add("物料"))))
        Assert.True(f.Opened)
        Dim steel As WinForm.TreeNode = tree.Nodes.Add("钢材")
        steel.DataRow = Grid("分类", "Select * From 分类").DataTable.DataRows(0)
        tree.Raise("NodeClick", steel)
        Assert.Equal("钢材(5)", box.Value)
        Assert.False(f.Opened)
    End Sub

    ''' <summary>
    ''' The archive number joins its four parts with hyphens and keeps an empty part empty, so A,
    ''' blank, C and 1 give A--C-1. 国内专利 copies the type, then clears and hides the entry status.
    ''' PCT专利 shows it again.
    ''' </summary>
    <Fact>
    Public Sub ArchiveNumberJoinsItsPartsAndDomesticPatentsHideTheStatus()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("档案", "一类编号", "A", "二类编号", "", "三类编号", "C", "卷内序号", "1", "档案编号", "")
        Run(f, "A9EbQp55tfQTYEC1D", "TextChanged")
        Assert.Equal("A--C-1", f.Controls("档案编号").Text)
        Dim g As WinForm.Form = FormWith(Of WinForm.TextBox)("专利", "patentType", "国内专利", "patentType1", "", "label04", "", "enterStatus", "已进入")
        Run(g, "AqqEADdvK2vJfiT8W", "SelectedIndexChanged", sender:="patentType")
        Assert.Equal({"国内专利", ""}, {g.Controls("patentType1").Text, g.Controls("enterStatus").Text})
        Assert.False(g.Controls("enterStatus").Visible)
        g.Controls("patentType").Text = "PCT专利"
        Run(g, "AqqEADdvK2vJfiT8W", "SelectedIndexChanged", sender:="patentType")
        Assert.True(g.Controls("enterStatus").Visible)
    End Sub

    ''' <summary>
    ''' Only sales staff without a mailbox may open one. A filled mailbox is refused even after the
    ''' identity check has passed. On success the employee number is passed through 窗口传递参数文本.
    ''' </summary>
    <Fact>
    Public Sub MailboxIsOpenedOnlyForSalesWithoutOne()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("人员档案", "公司邮箱", "", "职员身份", "非销售", "员工编号", "E1")
        Forms.Add("劳资模块_人员档案_开通邮箱")
        Assert.Equal({"仅支持销售开通系统"}, Run(f, "A3SxfbDa7xzH2hRFA"))
        f.Controls("公司邮箱").Text = "a@company.example"
        Assert.Equal({"已开通公司邮箱,无需重复开通,如开通错误,请联系IT管理员"}, Run(f, "A3SxfbDa7xzH2hRFA"))
        Assert.False(Forms("劳资模块_人员档案_开通邮箱").Opened)
        f.Controls("公司邮箱").Text = ""
        f.Controls("职员身份").Text = "销售"
        Run(f, "A3SxfbDa7xzH2hRFA")
        Assert.Equal("E1", Vars("窗口传递参数文本"))
        Assert.True(Forms("劳资模块_人员档案_开通邮箱").Opened)
    End Sub

    ''' <summary>
    ''' 1年 maps to 12 months with ★, and 3个月 maps to 3 with ▲.
    ''' </summary>
    <Fact>
    Public Sub MaintenanceFrequencySetsMonthsAndIcon()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("维护计划", "频率", "1年", "keepFreqMonth", Nothing, "keepFreqIcon", "")
        Run(f, "AN4Ue1Mdci7arLjDt", "SelectedIndexChanged", sender:="频率")
        Assert.Equal({"12", "★"}, {CStr(f.Controls("keepFreqMonth").Value), f.Controls("keepFreqIcon").Text})
        f.Controls("频率").Text = "3个月"
        Run(f, "AN4Ue1Mdci7arLjDt", "SelectedIndexChanged", sender:="频率")
        Assert.Equal({"3", "▲"}, {CStr(f.Controls("keepFreqMonth").Value), f.Controls("keepFreqIcon").Text})
    End Sub

    ''' <summary>
    ''' The receipt view opens from the first of last month to the last day of this month, loads no
    ''' rows, and adds 是否已导入. The price view replaces the 条件 placeholder in its SQL, so only today's
    ''' row with a non-zero difference, C1, loads.
    ''' </summary>
    <Fact>
    Public Sub YonyouViewsOpenOnTheirRangeAndHideZeroPriceDifferences()
        Exec("create table 入库 (单号 text)", "insert into 入库 values ('1')")
        Dim f As WinForm.Form = FormWith(Of WinForm.DateTimePicker)("用友入库", "startDate", Nothing, "endDate", Nothing)
        f.Controls.Add(Of WinForm.TextBox)("数据源")
        Dim t As Table = Grid("用友入库_Table1", "Select * From 入库")
        f.Bind("AfterLoad", "Ar7xSt6aEM9b8zbzE")
        f.Show()
        Dim first As New Date(Today.Year, Today.Month, 1)
        Assert.Equal(first.AddMonths(-1), f.Controls("startDate").Value)
        Assert.Equal(first.AddMonths(1).AddDays(-1), f.Controls("endDate").Value)
        Assert.Empty(t.Rows)
        Assert.True(t.Cols.Contains("是否已导入"))
        Dim d As String = Today.ToString("yyyy-MM-dd")
        Exec("create table DispatchList (cCusCode text, cCusName text, dDate datetime, cInvCode text, cInvName text, iTaxUnitPrice real, iinvnowcost real, priceDifference real)",
             "insert into DispatchList values ('C1', 'a', '" & d & "', 'I', 'x', 10, 8, 2), ('C2', 'b', '" & d & "', 'I', 'x', 10, 10, 0), ('C3', 'c', '2000-01-01', 'I', 'x', 10, 9, 1)")
        Dim g As WinForm.Form = FormWith(Of WinForm.TextBox)("差价", "sql", "Select * From DispatchList Where 条件", "y", "", "m", "")
        Dim prices As Table = Grid("差价_Table1", "Select * From DispatchList Where 1 = 0")
        g.Bind("AfterLoad", "PriceDifferenceForm_AfterLoad")
        g.Show()
        Assert.Equal({"C1"}, prices.Rows.Select(Function(r) CStr(r("cCusCode"))))
        Assert.Equal("差价", prices.Cols("priceDifference").Caption)
    End Sub

    ''' <summary>
    ''' The second row's payer account is not with the required bank, so nothing is written.
    ''' Filtered to the first row, the file gains a 是否交行账号 column, flag cells of 0, and the payee
    ''' name unchanged.
    ''' </summary>
    <Fact>
    Public Sub BankPaymentFileNeedsBoCommPayersAndFlagsTheReceivers()
        Exec("create table 付款 (金额 real, 付款人帐号 text, companyFullName text, 付款帐号开户行 text, 收款帐号开户行 text, 收款人帐号 text, 收款人名称 text, 付款用途 text, 收款银行 text, 收款地区 text)",
             "insert into 付款 values (100, 'P1', '甲', '交行漕河泾支行', '交通银行上海分行', 'R1', 'O''Hara', '货款', '交通银行', '上海'), (50, 'P1', '甲', '工行德清支行', '工行', 'R2', '乙', '货款', '工商银行', '北京')")
        Dim f As WinForm.Form = Forms.Add("交行付款")
        Dim t As Table = Grid("交行付款_Table1", "Select * From 付款")
        Dim file As String = Path.Combine(ProjectPath, "pay.xls")
        Assert.Equal({"存在非交行的付款,请核对"}, Part025Tests.ChoosingFile(file, Sub() Run(f, "AHF4gXZ1voYYAOAKM")))
        Assert.False(IO.File.Exists(file))
        t.Filter = "金额 = 100"
        Part025Tests.ChoosingFile(file, Sub() Run(f, "AHF4gXZ1voYYAOAKM"))
        Dim sheet As XLS.Sheet = New XLS.Book(file).Sheets(0)
        Assert.Equal({"是否交行账号", "0", "0"}, {sheet(0, 8).Text, sheet(1, 8).Text, sheet(1, 9).Text})
        Assert.Equal("O'Hara", sheet(1, 6).Text)
    End Sub

    ''' <summary>
    ''' Prices follow the title: 副主任医师 80, 主任医师 100, 住院医师 50. An unmatched point row is refused, the
    ''' grid moves to it, and the progress form stays closed. After matching, only the row with a
    ''' doctor id is marked 成功.
    ''' </summary>
    <Fact>
    Public Sub DoctorPriceFollowsThePositionAndPointSyncMarksOnlyAcceptedRows()
        Exec("create table 医生 (position text)", "insert into 医生 values ('副主任医师'), ('主任医师'), ('住院医师')")
        Dim f As WinForm.Form = Forms.Add("医易网医生")
        Dim t As Table = Grid("医易网医生_Table1", "Select * From 医生")
        Run(f, "ALdQb6aZmBrJpxZJ5")
        Assert.Equal({80, 100, 50}, t.Rows.Select(Function(r) CInt(r("price"))))
        Exec("create table 积分 (_Identify integer primary key, 匹配结果 text, doctor_id text, belongedYear integer, belongedMonth integer, money real, synStatus text, synTime text)",
             "insert into 积分 (匹配结果, doctor_id, belongedYear, belongedMonth, money) values ('匹配成功', 'D1', 2024, 3, 12.5), ('匹配失败', '', 2024, 3, 1)")
        Dim g As WinForm.Form = Forms.Add("易积分")
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        Dim points As Table = Grid("易积分_Table1", "Select * From 积分")
        Assert.Equal({"存在未匹配成功的数据,请先校验数据"}, Run(g, "AAOUHF8KmVSipZMmF"))
        Assert.Equal(1, points.Position)
        Assert.False(Forms("进度条").Opened)
        points.Rows(1)("匹配结果") = "匹配成功"
        Using yyw As New YywApi.YywServer
            yyw.AddClient(YYWClient, YYWSecret)
            YYWApiHost = yyw.Url
            Run(g, "AAOUHF8KmVSipZMmF")
        End Using
        Dim synced As DataTable = New SQLCommand With {.CommandText = "select * from 积分 where synStatus = '成功'"}.ExecuteReader()
        Assert.Equal({"D1"}, synced.DataRows.Select(Function(r) CStr(r("doctor_id"))))
    End Sub

    ''' <summary>
    ''' A confirmed status blocks the choice, leaving beChosen null. 待确认 sets it to 是. Confirming
    ''' accounts needs checked rows.
    ''' </summary>
    <Fact>
    Public Sub SupplierChoiceIsLockedOnceConfirmedAndConfirmNeedsCheckedRows()
        Exec("create table 供应商 (beChosen text)", "insert into 供应商 values (null)")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("药库", "status", "已确认")
        Dim t As Table = Grid("药库_Table1", "Select * From 供应商")
        Assert.Equal({"当前状态已确认,无法进行修改"}, Run(f, "AaluJ3dbHo4Qgv3Xs"))
        Assert.True(t.Current.IsNull("beChosen"))
        f.Controls("status").Text = "待确认"
        Run(f, "AaluJ3dbHo4Qgv3Xs")
        Assert.Equal("是", t.Current("beChosen"))
        Dim g As WinForm.Form = Forms.Add("客户账密")
        Grid("客户账密_Table1", "Select * From 供应商")
        Assert.Equal({"请选择要确认的数据"}, Run(g, "AGTMNi4xlPGIFi2Dj"))
    End Sub

    ''' <summary>
    ''' Months 5 to 10 give 半年度考评, and every other month gives 年度考评.
    ''' </summary>
    <Fact>
    Public Sub ReviewTypeFollowsTheMonth()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("考评", "类型", "")
        f.Controls.Add(Of WinForm.Button)("button1")
        f.Bind("AfterLoad", "ALPKEmHpD4NaTRd7e")
        f.Show()
        Assert.Equal(If(Today.Month > 4 AndAlso Today.Month < 11, "半年度考评", "年度考评"), f.Controls("类型").Text)
    End Sub

    ''' <summary>
    ''' Only the account's manager ids may set a password: X is refused, M2 is accepted and passes
    ''' id 3 to the new form.
    ''' </summary>
    <Fact>
    Public Sub PasswordFormOpensOnlyForTheAccountsManager()
        Exec("create table 账号 (id integer, accountMainManagerId text, accountManagerId text)", "insert into 账号 values (3, 'M1', 'M2')")
        Grid("账号", "Select * From 账号")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("账号密码管理", "id", 3)
        Forms.Add("系统_账号密码管理_设置新密码")
        Dim code As Type = Host.LoadPart("024_part").GetType("UserCode")
        code.GetField("_UserID").SetValue(Nothing, "X")
        Assert.Equal({"您没有权限"}, Run(f, "AeMwh78XHXSFAz1LY"))
        Assert.False(Forms("系统_账号密码管理_设置新密码").Opened)
        code.GetField("_UserID").SetValue(Nothing, "M2")
        Run(f, "AeMwh78XHXSFAz1LY")
        Assert.Equal(3, CInt(Vars("窗口传递参数数字")))
        Assert.True(Forms("系统_账号密码管理_设置新密码").Opened)
    End Sub

    ''' <summary>
    ''' With no role row the removal is refused. The key is built from the four fields joined by
    ''' underscores, as 【A_B_C_D】, and only that key is removed from the role's set.
    ''' </summary>
    <Fact>
    Public Sub RemovingAPermissionTakesItsKeyOutOfTheRole()
        Exec("create table 权限 (分组 text, 模块 text, 窗口 text, 权限 text)", "insert into 权限 values ('A', 'B', 'C', 'D')",
             "create table 角色 (_Identify integer primary key, 权限集 text)")
        Dim f As WinForm.Form = Forms.Add("角色权限")
        Grid("角色权限_Table1", "Select * From 权限")
        Dim roles As Table = Grid("角色权限_Table2", "Select * From 角色")
        Assert.Equal({"尚未选中角色!"}, Run(f, "AuA1KIfWSKmyYw929"))
        Exec("insert into 角色 values (1, '【X_Y_Z_W】【A_B_C_D】')")
        ' The role was inserted behind the grid, so the grid is reloaded to make it current.
        roles.DataTable.Load()
        Assert.Equal({"成功从该权限中移除该角色!"}, Run(f, "AuA1KIfWSKmyYw929"))
        Assert.Equal("【X_Y_Z_W】", New SQLCommand With {.CommandText = "Select 权限集 From 角色"}.ExecuteScalar())
    End Sub

    ''' <summary>
    ''' Every *员工姓名* is replaced, not just the first, and *公司简称* takes the short company name.
    ''' </summary>
    <Fact>
    Public Sub MailTextGetsTheStaffNameEverywhere()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("邮件", "content", "*员工姓名*您好,*公司简称*欢迎*员工姓名*", "staffName", "O'Hara", "belongedCompanyShort", "甲")
        Run(f, "AqbUD474WEi70GJuq")
        Assert.Equal("O'Hara您好,甲欢迎O'Hara", f.Controls("content").Text)
    End Sub

    ''' <summary>
    ''' The first click loads all bugs (two rows) and relabels the button 显示待处理. The second click
    ''' keeps only the pending bug and restores 显示所有.
    ''' </summary>
    <Fact>
    Public Sub BugListTogglesBetweenAllAndPending()
        Exec("create table 工单 (class text, status text, createTime datetime)", "insert into 工单 values ('bug', '待处理', '2024-01-01'), ('bug', '已处理', '2024-01-02'), ('需求', '待处理', '2024-01-03')")
        Dim f As WinForm.Form = FormWith(Of WinForm.Button)("反馈", "切换", "显示所有")
        Dim t As Table = Grid("反馈_Table2", "Select * From 工单")
        Run(f, "AdA7WO4jPlkaqmz5O", sender:="切换")
        Assert.Equal("class = 'bug' ", t.DataTable.LoadFilter)
        Assert.Equal("显示待处理", f.Controls("切换").Text)
        Assert.Equal(2, t.Rows.Count)
        Run(f, "AdA7WO4jPlkaqmz5O", sender:="切换")
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal("显示所有", f.Controls("切换").Text)
    End Sub

    ''' <summary>
    ''' With no row the log view is refused. With resourceId 5 the log line is minute-precision
    ''' time, staff id and content. Task id 0 is refused and the form closes. Id 6 loads nothing,
    ''' because the only record belongs to 5.
    ''' </summary>
    <Fact>
    Public Sub ChangeLogsNeedARowOrAnId()
        Exec("create table lyg_resourceRecord (id integer, resourceId integer, staffId text, content text, modifyTime datetime)",
             "insert into lyg_resourceRecord values (1, 5, 'E1', '改''名', '2024-05-01 08:30:00')")
        Dim f As WinForm.Form = Forms.Add("考勤主管")
        Dim t As Table = Grid("考勤主管_Table1", "Select 5 As resourceId Where 0")
        Assert.Equal({"未选中要查看的考勤主管"}, Run(f, "A799QNLJFRhLZjMy5"))
        t.DataTable.LoadFilter = ""
        Grid("考勤主管_Table1", "Select 5 As resourceId")
        Assert.Equal({"2024-05-01 08:30 E1 改'名"}, Run(f, "A799QNLJFRhLZjMy5"))
        Dim g As WinForm.Form = Forms.Add("任务日志")
        Dim log As Table = Grid("任务日志_Table1", "Select a.* From lyg_resourceRecord a")
        g.Bind("AfterLoad", "AnjxZvNOPlLEnJ6aY")
        Vars("窗口传递参数数字") = 0
        Assert.Equal({"参数错误"}, MessageBoxes.Answer(Sub() g.Show()))
        Assert.False(g.Opened)
        Vars("窗口传递参数数字") = 6
        g.Show()
        Assert.Empty(log.Rows)
    End Sub

    <Fact>
    Public Sub BlackBoxLoadsLiveRowsAndTheSplitImportGuardsItsFolder()
        ' The blackbox source is the test's own file, left without its captions table for the other tests.
        Connections.Add("黑匣子数据源", Path.Combine(ProjectPath, "bbox.db"))
        Dim blackbox = Sub(sql As String) Call New SQLCommand With {.ConnectionName = "黑匣子数据源", .CommandText = sql}.ExecuteNonQuery()
        blackbox("create table lyg_table_caption (tableName text, fieldName text, caption text)")
        blackbox("create table yyw_mb_split_order (isdelete integer, order_no text)")
        blackbox("insert into yyw_mb_split_order values (0, 'a'), (1, 'b')")
        Try
            BlackBoxLoadsAndGuards()
        Finally
            blackbox("drop table lyg_table_caption")
        End Try
    End Sub

    ''' <summary>
    ''' Loading hides the deleted order (isdelete 1). The split import refuses the non-hf table name
    ''' and leaves the grid alone.
    ''' </summary>
    Private Sub BlackBoxLoadsAndGuards()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("黑匣子", "table_name", "yyw_mb_split_order")
        Dim t As Table = Grid("黑匣子_Table1", "Select 1 As x")
        Run(f, "加载黑匣子数据")
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("order_no"))))
        Assert.Equal({"右侧类型选择错误,请选择【yyw_mb_hf_split_order】"}, Run(f, "AFppQ4pQ2fvrlCsXC"))
        Assert.Equal(1, t.Rows.Count)
        ' IsInsideFolder must not treat a sibling folder that shares the prefix as inside, nor a
        ' path that climbs out through `..`. Only a direct child counts as inside.
        Dim inside As Reflection.MethodInfo = Host.LoadPart("023_Foxtable").GetType("UserCode").GetMethod("IsInsideFolder", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim dir As String = ProjectPath & "x\解析"
        Assert.False(CBool(inside.Invoke(Nothing, {dir, dir & "2\a.txt"})))
        Assert.False(CBool(inside.Invoke(Nothing, {dir, dir & "\..\a.txt"})))
        Assert.True(CBool(inside.Invoke(Nothing, {dir, dir & "\a.txt"})))
    End Sub

    ''' <summary>
    ''' A4H1ylsFJY24EpnJo closes the form of the control that raised it. The forwarding test below
    ''' relies on this to see that a click went through.
    ''' </summary>
    <Fact>
    Public Sub CloseButtonsCloseTheirForm()
        Dim f As WinForm.Form = Forms.Add("任意")
        f.Show()
        Run(f, "A4H1ylsFJY24EpnJo")
        Assert.False(f.Opened)
    End Sub

    ''' <summary>
    ''' The 询问 button's value names the control to click. No leaves the form open. Yes clicks 查询,
    ''' whose bound handler closes the form. A menu item named 删除 forwards the click to the 删除
    ''' control in the same way.
    ''' </summary>
    <Fact>
    Public Sub ForwardingClicksTheNamedControlOnceAndOnlyWhenConfirmed()
        Dim f As WinForm.Form = FormWith(Of WinForm.Button)("转发", "查询", "", "删除", "", "询问", "查询")
        f.Controls("查询").Bind("Click", "A4H1ylsFJY24EpnJo")
        f.Show()
        Assert.Equal({"是否要【查询】？"}, Run(f, "ADVI9frSgXWghZhd0", answer:=Windows.Forms.DialogResult.No, sender:="询问"))
        Assert.True(f.Opened)
        Run(f, "ADVI9frSgXWghZhd0", answer:=Windows.Forms.DialogResult.Yes, sender:="询问")
        Assert.False(f.Opened)
        f.Controls("删除").Bind("Click", "A4H1ylsFJY24EpnJo")
        f.Show()
        Dim menu As WinForm.Button = f.Controls("询问")
        menu.Bind("ItemClick", "A4lh32C29KPC6PbyO")
        menu.Raise("ItemClick", New WinForm.StripItem With {.Name = "删除"})
        Assert.False(f.Opened)
    End Sub

    ''' <summary>
    ''' The mobile filter drops its leading or, leaving a leading space. Comma-separated statuses
    ''' become an IN list. An empty status gives 1=1, so all three rows show.
    ''' </summary>
    <Fact>
    Public Sub KeywordFiltersTrimTheLeadingOrAndTurnCommasIntoAnInList()
        Exec("create table 人员 (mobile text, status text, createTime datetime)", "insert into 人员 values ('13800', 'a', null), ('15900', 'b', null), ('13100', 'c', null)")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("人员", "手机", "13", "sStatus", "a,b")
        Dim t As Table = Grid("人员_Table1", "Select * From 人员")
        Run(f, "FilterMobile_TextChanged", "TextChanged", sender:="手机")
        Assert.Equal(" mobile like '%13%'", t.Filter)
        Assert.Equal(2, t.Rows.Count)
        Run(f, "AUECOZSohjqdjTrbc", "TextChanged", sender:="sStatus")
        Assert.Equal("status in ('a','b')", t.Filter)
        f.Controls("sStatus").Text = ""
        Run(f, "AUECOZSohjqdjTrbc", "TextChanged", sender:="sStatus")
        Assert.Equal("1=1", t.Filter)
        Assert.Equal(3, t.Rows.Count)
    End Sub

    <Fact>
    Public Sub PreviousPageStopsAtTheFirst()
        ' Fourteen rows in pages of two make seven pages. From LoadPage 2 one step back shows rows
        ' 3 and 4 and the label 2/7. At the first page a further step changes neither the label
        ' nor LoadPage 0.
        Exec("create table 页 (n integer)", "insert into 页 values " & String.Join(", ", Enumerable.Range(1, 14).Select(Function(i) "(" & i & ")")))
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("分页", "Label1", "")
        Dim t As Table = Host.AddTable("分页_table4", "", "Select * From 页")
        t.DataTable.LoadTop = 2
        t.DataTable.LoadPage = 2
        t.DataTable.Load()
        Run(f, "A8fGYTwpynk9vOZhI")
        Assert.Equal("2/7", f.Controls("Label1").Text)
        Assert.Equal({3, 4}, t.Rows.Select(Function(r) CInt(r("n"))))
        Run(f, "A8fGYTwpynk9vOZhI")
        f.Controls("Label1").Text = ""
        Run(f, "A8fGYTwpynk9vOZhI")
        Assert.Equal("", f.Controls("Label1").Text)
        Assert.Equal(0, t.DataTable.LoadPage)
    End Sub

    ''' <summary>
    ''' A cancelled file choice writes nothing. Otherwise only visible columns and filtered rows are
    ''' written: 名称 and the apostrophe row, with no second data row and no 密码 column. The file is
    ''' then opened with Process.Start.
    ''' </summary>
    <Fact>
    Public Sub GridExportWritesTheVisibleRowsAndColumnsOrNothingOnCancel()
        Exec("create table 导出 (名称 text, 密码 text)", "insert into 导出 values ('O''Hara', 'x'), ('b', 'y')")
        Dim f As WinForm.Form = Forms.Add("导出")
        Dim t As Table = Grid("导出_Table1", "Select * From 导出")
        t.Cols("密码").Visible = False
        t.Filter = "名称 = 'O''Hara'"
        Dim file As String = Path.Combine(ProjectPath, "grid.xls")
        Part025Tests.ChoosingFile(Nothing, Sub() Run(f, "ASVPXJIqCE9BYfEMK"))
        Assert.False(IO.File.Exists(file))
        Part025Tests.ChoosingFile(file, Sub() Run(f, "ASVPXJIqCE9BYfEMK"))
        Dim sheet As XLS.Sheet = New XLS.Book(file).Sheets(0)
        Assert.Equal({"名称", "O'Hara", ""}, {sheet(0, 1).Text, sheet(1, 1).Text, sheet(2, 1).Text})
        Assert.Equal("", sheet(0, 2).Text)
        Assert.Contains("Process.Start(" & file & ")", Host.Ran)
    End Sub

    ''' <summary>
    ''' Row 4 is left out, so the import stops at the first blank row and row 5 is not read. The
    ''' header row becomes the column names, and the columns are typed as text.
    ''' </summary>
    <Fact>
    Public Sub SpreadsheetImportTakesHeadersAndRowsUpToTheFirstBlank()
        Dim file As String = Path.Combine(ProjectPath, "in.xls")
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim sheet As NPOI.SS.UserModel.ISheet = book.CreateSheet("S")
        For Each r As Object() In {New Object() {0, "A", "B"}, New Object() {1, "1", "x"}, New Object() {2, "2", "y"}, New Object() {3, "3", "z"}, New Object() {5, "5", "w"}}
            sheet.CreateRow(CInt(r(0))).CreateCell(0).SetCellValue(CStr(r(1)))
            sheet.GetRow(CInt(r(0))).CreateCell(1).SetCellValue(CStr(r(2)))
        Next
        Using s As New FileStream(file, FileMode.Create)
            book.Write(s)
        End Using
        Exec("create table 旧 (c integer)", "insert into 旧 values (1)")
        Dim f As WinForm.Form = Forms.Add("导入")
        Dim t As Table = Grid("导入_Table1", "Select * From 旧")
        Part025Tests.ChoosingFile(file, Sub() Run(f, "AxnGMrXI6Rh0glMbD"))
        Assert.Equal({"A", "B"}, t.Cols.Cast(Of Col)().Select(Function(c) c.Name))
        Assert.Equal({"1x", "2y", "3z"}, t.Rows.Select(Function(r) CStr(r("A")) & CStr(r("B"))))
        Assert.Equal(GetType(String), t.DataTable.BaseTable.Columns("A").DataType)
    End Sub

    ''' <summary>
    ''' `="007"` keeps the leading zeros, and a quoted field keeps its inner comma.
    ''' </summary>
    <Fact>
    Public Sub CsvImportOfSubordinatesKeepsACommaInsideQuotes()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("导入下属", "当前数据", "")
        f.Controls.Add(Of WinForm.Button)("button6")
        Exec("create table 下属 (id integer)")
        Dim t As Table = Grid("导入下属_Table1", "Select * From 下属 Where 1 = 0")
        Dim file As String = Path.Combine(ProjectPath, "下属.csv")
        IO.File.WriteAllText(file, "工号,姓名,备注" & vbLf & "=""007"",张三,""甲,乙""")
        Part025Tests.ChoosingFile(file, Sub() Run(f, "AV2KeanWObfskfpnQ"))
        Assert.Equal({"007", "张三", "甲,乙"}, {"工号", "姓名", "备注"}.Select(Function(c) CStr(t.Rows(0)(c))))
    End Sub

    ''' <summary>
    ''' The year list runs from this year down to 2023, each entry prefixed with |. 2024-05-17 moves
    ''' to the first of its month. 2024-02-10 moves to the leap-day month end. 1999-06-01 is already
    ''' a first and stays. The address is trimmed, and 省 and 市 are removed.
    ''' </summary>
    <Fact>
    Public Sub InputHelpersGiveYearListsMonthEndsAndBareProvinceNames()
        Dim f As WinForm.Form = FormWith(Of WinForm.DateTimePicker)("输入", "月初", #5/17/2024#, "月末", #2/10/2024#, "旧", #6/1/1999#)
        Dim years As WinForm.ComboBox = f.Controls.Add(Of WinForm.ComboBox)("年份")
        Run(f, "AE2638F5fzkpb9Dg9", "DropDown", sender:="年份")
        Assert.Equal(String.Concat(Enumerable.Range(2023, Today.Year - 2022).Reverse().Select(Function(y) "|" & y)), years.ComboList)
        Run(f, "FirstOfMonth_ValueChanged", "ValueChanged", sender:="月初")
        Run(f, "A0OXAVMJEJkSJFEyz", "ValueChanged", sender:="月末")
        Run(f, "FirstOfMonth_ValueChanged", "ValueChanged", sender:="旧")
        Assert.Equal({#5/1/2024#, #2/29/2024#, #6/1/1999#}, {f.Controls("月初").Value, f.Controls("月末").Value, f.Controls("旧").Value})
        Dim place As WinForm.TextBox = f.Controls.Add(Of WinForm.TextBox)("地址")
        place.Text = " 浙江省杭州市 "
        Run(f, "AVkRCnHrVHowgPvaG", "Leave", sender:="地址")
        Assert.Equal("浙江杭州", place.Text)
    End Sub

    ''' <summary>
    ''' The staff picker learns the caller's form name, source fields and target boxes through Vars.
    ''' A double-clicked tree node fills both boxes, clears the target list and closes the picker.
    ''' The intake form refuses id 0 and closes, and takes id 12 otherwise.
    ''' </summary>
    <Fact>
    Public Sub PickersPassTheirFieldsAndIntakeRefusesAMissingId()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("主窗口", "staffId", "", "staffName", "")
        Forms.Add("通用模块_人员信息_快速查询")
        Run(f, "PickStaffFromMain")
        Assert.Equal({"主窗口", "员工编号|员工姓名", "staffId|staffName"}, {Vars("通用模块_传递窗口名称"), Vars("通用模块_传递数据来源字段"), Vars("通用模块_传递控件接收字段")})
        Assert.True(Forms("通用模块_人员信息_快速查询").Opened)
        Dim picker As WinForm.Form = Forms.Add("组织架构选择")
        Dim tree As WinForm.TreeView = picker.Controls.Add(Of WinForm.TreeView)("TreeView1")
        tree.Bind("NodeDoubleClick", "AciviX7l9zyHIiATF")
        picker.Show()
        tree.SelectedNode = tree.Nodes.Add("销售部")
        tree.Raise("NodeDoubleClick", tree.SelectedNode)
        Assert.Equal({"销售部", "销售部"}, {f.Controls("staffId").Text, f.Controls("staffName").Text})
        Assert.Equal("", Vars("通用模块_传递控件接收字段"))
        Assert.False(picker.Opened)
        Dim g As WinForm.Form = FormWith(Of WinForm.TextBox)("编辑", "id", Nothing)
        g.Bind("AfterLoad", "AnUmmBUYOfRLMyrsN")
        Vars("窗口传递参数数字") = 0
        Assert.Equal({"找不到对应的数据！"}, MessageBoxes.Answer(Sub() g.Show()))
        Assert.False(g.Opened)
        Vars("窗口传递参数数字") = 12
        g.Show()
        Assert.Equal(12, CInt(g.Controls("id").Value))
    End Sub

    ''' <summary>
    ''' Moving up row 0 is refused. Moving up d swaps it with c, rewrites qOrder to keep 1 to 4 in
    ''' row order, and keeps d current. A cancelled delete keeps four rows, and OK removes one from
    ''' the table.
    ''' </summary>
    <Fact>
    Public Sub RowOperationsDeleteOnConfirmAndMoveUpSwapsTheOrder()
        Exec("create table 排序 (_Identify integer primary key, 名称 text, qOrder integer)", "insert into 排序 (名称, qOrder) values ('a', 1), ('b', 2), ('c', 3), ('d', 4)")
        Dim f As WinForm.Form = Forms.Add("排序")
        Dim t As Table = Grid("排序_Table1", "Select * From 排序")
        Assert.Equal({"该行已经是最上层了"}, Run(f, "A5CycG6wGOX7qjKQr"))
        t.Position = 3
        Run(f, "A5CycG6wGOX7qjKQr")
        Assert.Equal({"a", "b", "d", "c"}, t.Rows.Select(Function(r) CStr(r("名称"))))
        Assert.Equal({1, 2, 3, 4}, t.Rows.Select(Function(r) CInt(r("qOrder"))))
        Assert.Equal("d", t.Current("名称"))
        Dim g As WinForm.Form = Forms.Add("删除")
        Dim rows As Table = Grid("删除_table1", "Select * From 排序")
        Run(g, "AlS32r8lhAVdccpL9", answer:=Windows.Forms.DialogResult.Cancel)
        Assert.Equal(4, rows.Rows.Count)
        Run(g, "AlS32r8lhAVdccpL9", answer:=Windows.Forms.DialogResult.OK)
        Assert.Equal(3L, CLng(New SQLCommand With {.CommandText = "Select Count(*) From 排序"}.ExecuteScalar()))
    End Sub

    ''' <summary>
    ''' Without an address the tick does nothing and the flag stays 0. The first tick with a page
    ''' writes 内容 into the editor frame and sets the flag to 1. Later ticks read the frame body back
    ''' into 内容.
    ''' </summary>
    <Fact>
    Public Sub EditorTimerWritesTheTextOnceThenReadsTheFrameBack()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("编辑器", "内容", "<p>x</p>")
        Dim browser As WinForm.WebBrowser = f.Controls.Add(Of WinForm.WebBrowser)("WebBrowser1")
        f.Bind("TimerTick", "AvV6IRYx4NpSCoK39")
        Vars("编辑器校验") = 0
        f.Raise("TimerTick")
        Assert.Equal(0, CInt(Vars("编辑器校验")))
        browser.Address = "http://editor.example/default.html"
        f.Raise("TimerTick")
        Dim body As Object = CType(browser.BaseControl, WinForm.BrowserPage).Document.Window.Frames(0).Document.Body
        Assert.Equal("<p>x</p>", body.InnerHtml)
        Assert.Equal(1, CInt(Vars("编辑器校验")))
        body.InnerHtml = "<p>y</p>"
        f.Raise("TimerTick")
        Assert.Equal("<p>y</p>", f.Controls("内容").Text)
    End Sub

    ''' <summary>
    ''' Each click flips both the label and the form timer. MouseDown on a text box leaves it an
    ''' empty context menu and turns off shortcuts.
    ''' </summary>
    <Fact>
    Public Sub AutoRefreshToggleDrivesTheTimerAndRightClickMenusAreDisabled()
        Dim f As WinForm.Form = FormWith(Of WinForm.Button)("刷新", "自动刷新", "已关闭自动刷新")
        Run(f, "AhsVc2AhgC9WZHRJP", sender:="自动刷新")
        Assert.Equal("已开启自动刷新", f.Controls("自动刷新").Text)
        Assert.True(f.TimerEnabled)
        Run(f, "AhsVc2AhgC9WZHRJP", sender:="自动刷新")
        Assert.Equal("已关闭自动刷新", f.Controls("自动刷新").Text)
        Assert.False(f.TimerEnabled)
        Dim box As WinForm.TextBox = f.Controls.Add(Of WinForm.TextBox)("备注")
        Run(f, "DisableContextMenu_MouseDown", "MouseDown", sender:="备注")
        Dim native As Windows.Forms.TextBox = CType(box.BaseControl, Windows.Forms.TextBox)
        Assert.Empty(native.ContextMenu.MenuItems)
        Assert.False(native.ShortcutsEnabled)
    End Sub

    ''' <summary>
    ''' An empty date picker makes the handler show 1.
    ''' </summary>
    <Fact>
    Public Sub EmptyDatePickerShowsOne()
        Dim f As WinForm.Form = FormWith(Of WinForm.DateTimePicker)("测试", "DateTimePicker1", Nothing)
        Assert.Equal({"1"}, Run(f, "AZvH6DoPJZJabCoLv"))
    End Sub

    ''' <summary>
    ''' Week numbers 0 and 53 are refused with one message and e.Cancel set, and 52 passes silently.
    ''' Validated removes every space in the name, not only the outer ones. The year list starts at
    ''' 2024.
    ''' </summary>
    <Fact>
    Public Sub InputChecksFollowTheirMessages()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("参考周", "周数", 53, "姓名", " 张 三 ")
        Dim week As WinForm.Control = f.Controls("周数")
        week.Bind("Validating", "AA7vcEeb1HRZ4KcP5")
        For Each v As Integer In {0, 53, 52}
            week.Value = v
            Dim e As Object = Nothing
            Dim texts As List(Of String) = MessageBoxes.Answer(Sub() e = week.Raise("Validating"))
            Assert.Equal(v <> 52, CBool(e.Cancel))
            Assert.Equal(If(v = 52, 0, 1), texts.Count)
        Next
        Run(f, "AtoVqcvrSe4WuSdbu", "Validated", sender:="姓名")
        Assert.Equal("张三", f.Controls("姓名").Value)
        Dim years As WinForm.ComboBox = f.Controls.Add(Of WinForm.ComboBox)("年")
        Run(f, "AfV0QsIONXFQUmxzG", "DropDown", sender:="年")
        Assert.StartsWith("2024|", years.ComboList & "|")
    End Sub

    ''' <summary>
    ''' The first handler keeps only the hospital containing 杭州. The second handler, run after the
    ''' filter is cleared, keeps only 乙.
    ''' </summary>
    <Fact>
    Public Sub FiltersTakeEmptyDatesAndPartOfAHospitalName()
        Exec("create table 请求 (doctorName text, hospital text, beLocked integer, transTime datetime, createTime datetime)",
             "insert into 请求 values ('甲', '杭州第一医院', 0, '2024-05-01', null), ('乙', '宁波医院', 0, '2024-06-01', null)")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("医易网请求", "parm", "杭州", "ComboBox1", "全部", "y", "", "m", "")
        f.Controls.Add(Of WinForm.DateTimePicker)("beginDate").Value = #5/15/2024#
        f.Controls.Add(Of WinForm.DateTimePicker)("endDate")
        Dim t As Table = Grid("医易网请求_Table1", "Select * From 请求")
        Run(f, "A7pMhWsm9oRC8YRHo")
        Assert.Equal({"甲"}, t.Rows.Select(Function(r) CStr(r("doctorName"))))
        t.Filter = ""
        Run(f, "A6lyldu9TNVWguUKp")
        Assert.Equal({"乙"}, t.Rows.Select(Function(r) CStr(r("doctorName"))))
    End Sub

    ''' <summary>
    ''' The map parameter is longitude, then latitude, and the URL puts lat before lng. An intake id
    ''' with an apostrophe is copied unchanged.
    ''' </summary>
    <Fact>
    Public Sub MapAndIntakeFormsUseWhatTheCallerPassed()
        Dim f As WinForm.Form = Forms.Add("地图")
        f.Controls.Add(Of WinForm.WebBrowser)("WebBrowser1")
        f.Bind("AfterLoad", "AiYFmlAzUsvW0TP27")
        Vars("窗口传递参数文本") = "120.1|30.2"
        f.Show()
        Assert.EndsWith("?lat=30.2&lng=120.1", CType(f.Controls("WebBrowser1"), WinForm.WebBrowser).Address)
        Dim g As WinForm.Form = FormWith(Of WinForm.TextBox)("人员", "staffId", "")
        g.Bind("AfterLoad", "A3y3p4if8CIN8V0d9")
        Vars("窗口传递参数文本") = "E'9"
        g.Show()
        Assert.Equal("E'9", g.Controls("staffId").Text)
    End Sub
    <Fact>
    Public Sub EditorHtmlIsMailedToTheReceiverUnderTheTitle()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("通用邮件模板", "TextBox2", "zs@company.example", "TextBox1", "Offer")
        Dim browser As WinForm.WebBrowser = f.Controls.Add(Of WinForm.WebBrowser)("WebBrowser1")
        browser.Address = "http://editor.example/default.html"
        CType(browser.BaseControl, WinForm.BrowserPage).Document.Window.Frames(0).Document.Body.InnerHtml = "<p>Dear Li</p>"
        Using smtp As New Smtp.SmtpServer
            companyMailHost = "127.0.0.1"
            Assert.Equal({"发送完毕"}, Run(f, "AmBRs3tYFBddTG5Az"))
            Dim mail As Smtp.ReceivedMail = smtp.Messages.Take()
            Assert.Equal({"msg@company.example", "zs@company.example"}, {mail.From, mail.Recipients.Single()})
            Assert.Contains("Subject: Offer", mail.Data)
            Assert.Contains("<p>Dear Li</p>", mail.Data)
        End Using
    End Sub

    <Fact>
    Public Sub CollaborationNoticeGoesToTheStaffsMailboxAndClosesTheForm()
        Exec("create table 开通 (公司邮箱 text)", "insert into 开通 values ('ls@company.example')")
        Grid("行政模块_协作系统开通_Table1", "Select * From 开通")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("行政模块_协作系统开通_邮件", "邮件标题", "Account", "TextBox1", "<p>OA E2</p>")
        f.Show()
        Using smtp As New Smtp.SmtpServer
            companyMailHost = "127.0.0.1"
            Assert.Equal({"协作系统开通通知发送成功!"}, Run(f, "SendCollaborationNoticeMail"))
            Dim mail As Smtp.ReceivedMail = smtp.Messages.Take()
            Assert.Equal({"ls@company.example", "notice@company.example"}, mail.Recipients)
            Assert.Contains("Subject: Account", mail.Data)
            Assert.Contains("<p>OA E2</p>", mail.Data)
        End Using
        Assert.False(f.Opened)
    End Sub

    ''' <summary>
    ''' Without the row-edit key nothing is inserted. With it, a row with no unit name is inserted
    ''' at position 1, taking M2 and 广东 from the row that was current. That row moves down to index
    ''' 2.
    ''' </summary>
    <Fact>
    Public Sub NewRecipientIsInsertedAtTheCurrentRowWithTheNextRowsArea()
        Exec("create table 收件人 (_Identify integer primary key, 单位名称 text, 经理 text, 省份 text, 区域 text)",
             "insert into 收件人 (单位名称, 经理, 省份, 区域) values ('甲', 'M1', '浙江', '华东'), ('乙', 'M2', '广东', '华南'), ('丙', 'M3', '四川', '西南')")
        Dim t As Table = Grid("选择商务收件人_Table1", "Select * From 收件人")
        t.Position = 1
        Dim f As WinForm.Form = Forms.Add("选择商务收件人")
        Assert.Equal({"您好,您没有权限"}, Run(f, "选择商务收件人_Button4_Click"))
        Grant("销售协调_市场_市场安排总览_行编辑")
        Run(f, "选择商务收件人_Button4_Click")
        Assert.Equal({"甲|M1|浙江", "|M2|广东", "乙|M2|广东", "丙|M3|四川"}, t.Rows.Select(Function(r) r("单位名称") & "|" & r("经理") & "|" & r("省份")))
    End Sub

    ' J023.sys.6
    <Fact>
    Public Sub BlackBoxImportFillsTheFirstTenColumnsOfEachLine()
        Exec("create table 拆单 (order_no text, a text, b text, c text, d text, e text, f text, g text, h text, is_charge text)")
        Dim t As Table = Grid("黑匣子_Table1", "Select * From 拆单")
        Dim zip As String = Path.Combine(ProjectPath, "hf.zip")
        Using archive As New IO.Compression.ZipArchive(File.Create(zip), IO.Compression.ZipArchiveMode.Create), w As New StreamWriter(archive.CreateEntry("Div_1.txt").Open())
            ' The header line and the #---合计 line are skipped. Of each data line, ten fields are
            ' read, the ninth going to h, and Y and N become 是 and 否.
            w.Write("订单号,手续费金额" & vbLf & "O1,1,2,3,4,5,6,7,8,Y" & vbLf & "O2,1,2,3,4,5,6,7,8,N" & vbLf & "#---合计")
        End Using
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("黑匣子", "table_name", "yyw_mb_hf_split_order")
        Part025Tests.ChoosingFile(zip, Sub() Run(f, "AFppQ4pQ2fvrlCsXC"))
        Assert.Equal({"O1|8|是", "O2|8|否"}, t.Rows.Select(Function(r) r("order_no") & "|" & r("h") & "|" & r("is_charge")))
        ' A cancelled file choice adds nothing, so the two rows remain.
        Part025Tests.ChoosingFile(Nothing, Sub() Run(f, "AFppQ4pQ2fvrlCsXC"))
        Assert.Equal(2, t.Rows.Count)
    End Sub

    ''' <summary>
    ''' Year and month reach the detail form when it loads. The import passes its target table name.
    ''' The staff picker learns its fields. The location editor gets the node's key 3 and the
    ''' caller's name.
    ''' </summary>
    <Fact>
    Public Sub SalesFlowFormsPassTheirValuesThroughVars()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("商务模块_流向数据新", "belongedYear", "2024", "belongedMonth", "5")
        Dim detail As WinForm.Form = FormWith(Of WinForm.TextBox)("商务模块_流向数据新_导入流向明细", "saleYear", "", "saleMonth", "")
        detail.Bind("AfterLoad", "AhBhcVMGEtlDEJJxu")
        Grid(detail.Name & "_Table1", "Select 1 As x")
        Grid(detail.Name & "_Table2", "Select 1 As x")
        Run(f, "Au6l0Rhp10OlAfAiO")
        Assert.Equal({"2024", "5"}, {detail.Controls("saleYear").Text, detail.Controls("saleMonth").Text})
        Forms.Add("通用模块_数据导入")
        Run(f, "APKn8JQRWvnahM2kI")
        Assert.Equal("内部_商务流向_原始流向", Vars("通用模块_数据导入_表名"))
        Assert.True(Forms("通用模块_数据导入").Opened)
        Forms.Add("通用模块_人员信息_快速查询")
        Run(f, "AzTTKg5FEkWcTZsGh")
        Assert.Equal({f.Name, "员工姓名|员工编号", "outStaffName|outStaffId"}, {Vars("通用模块_传递窗口名称"), Vars("通用模块_传递数据来源字段"), Vars("通用模块_传递控件接收字段")})
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("treeview1")
        tree.SelectedNode = tree.Nodes.Add("3", "仓库")
        Forms.Add("固定资产管理_存放位置管理_编辑")
        Run(f, "AtpFDsRMIhef4RyMd")
        Assert.Equal({"1", f.Name}, {Vars("窗口传递参数文本"), Vars("传递窗口名称")})
        Assert.True(Forms("固定资产管理_存放位置管理_编辑").Opened)
    End Sub

    ''' <summary>
    ''' With only-matched checked, each sheet column goes to the target column of the same header:
    ''' 姓名 to 姓名, 工号 to 工号, and 无关 is ignored.
    ''' </summary>
    <Fact>
    Public Sub HeaderMatchingImportWritesEachSheetColumnToTheColumnOfItsName()
        Exec("create table 导入 (_Identify integer primary key, 工号 text, 姓名 text)")
        Grid("导入", "Select * From 导入")
        Vars("通用模块_数据导入_表名") = "导入"
        Dim book As New XLS.Book()
        For Each c In {"0|0|姓名", "0|1|无关", "0|2|工号", "1|0|张三", "1|1|x", "1|2|E1"}
            book.Sheets(0)(CInt(c.Split("|"c)(0)), CInt(c.Split("|"c)(1))).Value = c.Split("|"c)(2)
        Next
        book.Save(Path.Combine(ProjectPath, "导入.xls"))
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("数据导入", "TextBox1", Path.Combine(ProjectPath, "导入.xls"), "ComboBox1", "Sheet1")
        f.Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        f.Controls.Add(Of WinForm.CheckBox)("CheckBox1").Checked = True
        f.Controls.Add(Of WinForm.TableControl)("Table1")
        Grid("数据导入_Table1", "Select '缺失' As 来源字段, '工号' As 接收字段")
        Assert.Equal({"是否只导入匹配字段?", "数据导入完毕!"}, Run(f, "A3SFu0d9cbfBpRhEG", answer:=Windows.Forms.DialogResult.Yes))
        Assert.Equal("E1|张三", New SQLCommand With {.CommandText = "Select 工号 || '|' || 姓名 From 导入"}.ExecuteScalar())
        ' A mapping row whose source header the sheet lacks stops the import with the message.
        f.Controls("CheckBox1").Checked = False
        ' The table name is set again so the second run does not depend on what the first run left
        ' in it.
        Vars("通用模块_数据导入_表名") = "导入"
        Assert.Equal({"字段匹配未完成!"}, Run(f, "A3SFu0d9cbfBpRhEG"))
    End Sub

    ''' <summary>
    ''' The mapping has no target for 工号. The import stops with 字段匹配未完成 before touching the target,
    ''' so E0 remains the only row.
    ''' </summary>
    <Fact>
    Public Sub MappedImportWithAnUnfinishedMappingKeepsTheTargetRows()
        Exec("create table 导入 (_Identify integer primary key, 工号 text)", "insert into 导入 (工号) values ('E0')",
             "create table 映射 (来源字段 text, 接收字段 text)", "insert into 映射 values ('工号', null)")
        Grid("导入", "Select * From 导入")
        Vars("通用模块_数据导入_表名") = "导入"
        Dim book As New XLS.Book()
        book.Sheets(0)(0, 0).Value = "工号"
        book.Save(Path.Combine(ProjectPath, "导入.xls"))
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("通用模块_数据导入", "TextBox1", Path.Combine(ProjectPath, "导入.xls"), "ComboBox1", "Sheet1")
        f.Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        f.Controls.Add(Of WinForm.CheckBox)("CheckBox1")
        f.Controls.Add(Of WinForm.TableControl)("Table1")
        Grid("通用模块_数据导入_Table1", "Select * From 映射")
        Assert.Equal({"字段匹配未完成!"}, Run(f, "A7k6IZF9uVSYPYyHj"))
        Assert.Equal(1L, New SQLCommand With {.CommandText = "Select count(*) From 导入"}.ExecuteScalar())
    End Sub

    ''' <summary>
    ''' The report is saved to the chosen file with the grid's single row under the header.
    ''' </summary>
    <Fact>
    Public Sub RecruitmentReportIsSavedUnderASheetNamedAfterItsDates()
        Exec("create table 招聘 (渠道 text)", "insert into 招聘 values ('网络')")
        Grid("网络招聘_Table1", "Select * From 招聘")
        Dim f As WinForm.Form = FormWith(Of WinForm.DateTimePicker)("网络招聘", "startDate", #3/1/2024#, "endDate", #3/31/2024#)
        Dim file As String = Path.Combine(ProjectPath, "招聘.xls")
        Part025Tests.ChoosingFile(file, Sub() Run(f, "AXxBztbLLJ1xrSdkI"))
        Dim sheet As XLS.Sheet = New XLS.Book(file).Sheets(0)
        Assert.Equal("网络", sheet(1, 1).Text)
    End Sub

    ''' <summary>
    ''' The second click recounts from the changed leave date: 2023-01-01 to 2023-07-01 is 181 days,
    ''' which is expected to give 6.03.
    ''' </summary>
    <Fact>
    Public Sub TenureIsCountedAgainOnASecondClick()
        Exec("create table 离职 (入职日期 date, 离职日期 date)", "insert into 离职 values ('2023-01-01', '2024-01-01')")
        Dim f As WinForm.Form = Forms.Add("离职分析")
        Dim t As Table = Grid("离职分析_Table1", "Select * From 离职")
        Run(f, "AWwSj7K9ttQQDKr4B")
        t.Rows(0)("离职日期") = #7/1/2023#
        Run(f, "AWwSj7K9ttQQDKr4B")
        Assert.Equal(6.03, CDbl(t.Rows(0)("在职时长")))
    End Sub

    ''' <summary>
    ''' Both handlers move the current row from 1 to 0 without reordering the rows.
    ''' </summary>
    <Fact>
    Public Sub PreviousButtonsSelectTheRowAboveAndKeepTheOrder()
        Exec("create table 记录 (_Identify integer primary key, 名称 text)", "insert into 记录 (名称) values ('a'), ('b')")
        For Each handler As String In {"Aco5H3oudecaq96Fm", "AXPf39OoqEYDMU4yU"}
            Dim f As WinForm.Form = Forms.Add("记录" & handler)
            Dim t As Table = Grid(f.Name & "_Table1", "Select * From 记录")
            t.Position = 1
            Run(f, handler)
            Assert.Equal({"a", "b"}, t.Rows.Select(Function(r) CStr(r("名称"))))
            Assert.Equal(0, t.Position)
        Next
    End Sub
End Class
