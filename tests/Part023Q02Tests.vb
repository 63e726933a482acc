Imports System.IO
Imports Foxtable
Imports Xunit

''' <summary>023_Foxtable, the jobs of shared/jobs/jobs-023-q02.md: each raised through its handler as the host binds it.</summary>
Public Class Part023Q02Tests

    ''' <summary>A session with 023 loaded; with grants, the user E001 holding those permission tokens is signed in.</summary>
    Private Shared Function Begin(Optional ByVal grants As String = Nothing, Optional ByVal role As String = "专员") As String
        Dim dir As String = Start("023_Foxtable")
        If grants IsNot Nothing Then
            Connections.Add(DtSourceOne, Path.Combine(dir, "data.db"))
            Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 角色 text, 授权 text)",
                 "insert into 基础档案_员工 (员工编号, 员工姓名, 角色, 授权) values ('E001', '张三', '" & role & "', '" & grants & "')")
            Host.OpenApplication("E001")
        End If
        Return dir
    End Function

    ''' <summary>A control of the form, its event bound to a handler (the designer's work).</summary>
    Private Shared Function Ctl(Of T As {WinForm.Control, New})(ByVal f As WinForm.Form, ByVal name As String, Optional ByVal handler As String = Nothing, Optional ByVal eventName As String = "Click") As T
        Dim c As T = f.Controls.Add(Of T)(name)
        If handler IsNot Nothing Then c.Bind(eventName, handler)
        Return c
    End Function

    Private Shared Function Msgs(ByVal action As Action, Optional ByVal result As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK) As List(Of String)
        Return MessageBoxes.Answer(action, result)
    End Function

    Private Shared Function Col(ByVal t As Table, ByVal name As String) As String()
        Return t.Rows.Select(Function(r) CStr(r(name) & "")).ToArray()
    End Function

    ' J023.RECR.1
    <Fact>
    Public Sub TalentSearchLoadsTheTenNewestMatchesAndNeedsACriterion()
        Begin()
        Exec("create table 人才 (_Identify integer primary key, 姓名 text, 联系电话 text)")
        For i As Integer = 1 To 12
            Exec("insert into 人才 (姓名, 联系电话) values ('张" & i & "', '13" & i & "')")
        Next
        Exec("insert into 人才 (姓名, 联系电话) values ('O''Neil', '1')")
        Dim f As WinForm.Form = Forms.Add("V招聘模块_招聘人才库")
        Dim name As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "姓名")
        Ctl(Of WinForm.TextBox)(f, "联系电话")
        Dim search As WinForm.Button = Ctl(Of WinForm.Button)(f, "检索", "AjIHF4ia1128HRrco")
        Dim t As Table = Host.AddTable("V招聘模块_招聘人才库_Table1", "", "Select * From 人才")
        Assert.Equal({"请数据检索信息"}, Msgs(Sub() search.PerformClick()))
        Assert.Equal(0, t.Rows.Count)
        name.Text = "张"
        search.PerformClick()
        Assert.Equal(10, t.Rows.Count)
        Assert.Equal("张12", t.Rows(0)("姓名"))
        name.Text = "O'N"
        search.PerformClick()
        Assert.Equal({"O'Neil"}, Col(t, "姓名"))
    End Sub

    <Fact>
    Public Sub TalentPrevPageLoadsTheNewerPageAndShowsItsNumber()
        Begin()
        Exec("create table 人才 (_Identify integer primary key, 姓名 text)")
        For i As Integer = 1 To 5
            Exec("insert into 人才 (姓名) values ('p" & i & "')")
        Next
        Dim f As WinForm.Form = Forms.Add("V招聘模块_招聘人才库")
        Dim box As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "TextBox1")
        Dim prev As WinForm.Button = Ctl(Of WinForm.Button)(f, "上一页", "Ajq4KCkkrk0ezvuhi")
        Dim t As Table = Host.AddTable("V招聘模块_招聘人才库_Table1", "", "Select * From 人才")
        t.DataTable.LoadTop = 2
        t.DataTable.LoadPage = 2
        prev.PerformClick()
        Assert.Equal(1, t.DataTable.LoadPage)
        Assert.Equal("2/3", box.Value)
        Assert.Equal({"p3", "p2"}, Col(t, "姓名"))
    End Sub

    <Fact>
    Public Sub ForeignMobileUncheckedClearsAnInvalidNumber()
        Begin()
        Exec("create table 人才 (_Identify integer primary key, isForeignMobile integer, 联系电话 text)", "insert into 人才 (联系电话) values ('12ab')")
        Dim f As WinForm.Form = Forms.Add("简历")
        Dim box As WinForm.CheckBox = Ctl(Of WinForm.CheckBox)(f, "国外", "AfK1EclQEQOKkuLxV", "CheckedChanged")
        Dim t As Table = Grid("V招聘模块_招聘人才库", "Select * From 人才")
        box.Checked = True
        box.Raise("CheckedChanged")
        Assert.Equal(1, CInt(t.Current("isForeignMobile")))
        box.Checked = False
        box.Raise("CheckedChanged")
        Assert.Equal(0, CInt(t.Current("isForeignMobile")))
        Assert.Equal("", t.Current("联系电话") & "")
        t.Current("联系电话") = "13800000000"
        box.Raise("CheckedChanged")
        Assert.Equal("13800000000", t.Current("联系电话"))
    End Sub

    ' J023.RECR.3
    <Fact>
    Public Sub OfferTemplateOpensOnlyWithThePermission()
        Begin("【招聘_人才中心_简历库_录用通知模板编辑】")
        Dim f As WinForm.Form = Forms.Add("简历库")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "模板", "AQ4O6QIZ8xUDQ1aZs")
        Forms.Add("通用邮件模板新")
        b.PerformClick()
        Assert.Equal("销售录用通知模板", Vars("窗口传递参数文本"))
        Assert.True(Forms("通用邮件模板新").Opened)
        Forms("通用邮件模板新").Close()
        _初始加载权限 = ""
        Assert.Equal({"您没有权限"}, Msgs(Sub() b.PerformClick()))
        Assert.False(Forms("通用邮件模板新").Opened)
    End Sub
    ' J023.RECR.2
    <Fact>
    Public Sub AssignMarketingInsertsOnceAndListsTheDepartment()
        Dim dir As String = Begin()
        Connections.Add("hrnew", Path.Combine(dir, "data.db"))
        Exec("create table 人才 (_Identify integer primary key, 工号 integer, 姓名 text)", "insert into 人才 values (7, 1001, 'O''Neil')",
             "create table 基础档案_销售人员分配市场表 (ID integer, 工号 integer, 姓名 text, 科室编号 integer, 医院编号 integer)")
        Grid("V招聘模块_招聘人才库", "Select * From 人才")
        Dim f As WinForm.Form = Forms.Add("AssignMarketing")
        Ctl(Of WinForm.TextBox)(f, "txtHospital").Value = "12.A"
        Ctl(Of WinForm.ComboBox)(f, "comboK").Value = "5.B"
        Dim list As WinForm.ListBox = Ctl(Of WinForm.ListBox)(f, "lbHK")
        Dim add As WinForm.Button = Ctl(Of WinForm.Button)(f, "添加", "AKQfBIHHX4cHS9YUV")
        add.PerformClick()
        add.PerformClick()
        Assert.Equal({"5.B|A"}, list.Items.Cast(Of String)())
        Dim rows As DataTable = New SQLCommand With {.ConnectionName = "hrnew", .CommandText = "select * from 基础档案_销售人员分配市场表"}.ExecuteReader()
        Assert.Equal(1, rows.DataRows.Count)
        Assert.Equal({"7", "1001", "O'Neil", "5", "12"}, {"ID", "工号", "姓名", "科室编号", "医院编号"}.Select(Function(c) CStr(rows.DataRows(0)(c))))
    End Sub

    <Fact>
    Public Sub DropoutNeedsTheHireNodeAndTheRecruitersStage()
        Begin("【招聘_人才中心_简历库_销售招聘专员】")
        Exec("create table 人才 (_Identify integer primary key, 状态 integer, 职位 text, 节点统计_已录用待安排 text)",
             "insert into 人才 (状态, 职位) values (10, '销售代表')", "insert into 人才 (状态, 职位, 节点统计_已录用待安排) values (11, '销售代表', '2024-01-01')")
        Dim t As Table = Grid("V招聘模块_招聘人才库", "Select * From 人才")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(Forms.Add("V招聘模块_简历查看new"), "脱落", "A9oYr4ALbNuQfg7vt")
        Assert.Equal({"当前人员尚未经过录用节点,无法标记为脱落"}, Msgs(Sub() b.PerformClick()))
        t.Position = 1
        Assert.Equal({"销售招聘专员仅能从【已录用通知待安排】【建议安排预上岗】【可通知预上岗】【已通知预上岗】环节将销售标记为脱落"}, Msgs(Sub() b.PerformClick()))
    End Sub

    ' J023.RECR.4
    <Fact>
    Public Sub RequestHrJoinsChiefAndAssistantUnlessContained()
        Begin()
        Dim f As WinForm.Form = Forms.Add("个人模块_用人申请")
        Dim chief As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "requestChiefHr"), assist As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "requestAssitHr")
        Dim hr As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "requestHr")
        chief.Bind("TextChanged", "AvpoUk1MYqzp4h6rI")
        chief.Text = "A"
        assist.Text = ""
        chief.Raise("TextChanged")
        Assert.Equal("A", hr.Text)
        assist.Text = "A,B"
        chief.Raise("TextChanged")
        Assert.Equal("A,B", hr.Text)
        chief.Text = "C"
        chief.Raise("TextChanged")
        Assert.Equal("C,A,B", hr.Text)
    End Sub

    ' J023.RECR.5
    <Fact>
    Public Sub SchoolTreeFiltersByProvinceOrShowsAll()
        Begin()
        Exec("create table 学校 (名称 text, 省份 text)", "insert into 学校 values ('a', '浙江'), ('b', '江苏')")
        Dim f As WinForm.Form = Forms.Add("学校档案")
        Dim tree As WinForm.TreeView = Ctl(Of WinForm.TreeView)(f, "TreeView1", "AzOraduOHmHVX8iBp", "NodeMouseClick")
        Dim t As Table = Grid("学校档案_Table1", "Select * From 学校")
        tree.Raise("NodeMouseClick", tree.Nodes.Add("浙江"))
        Assert.Equal({"a"}, Col(t, "名称"))
        tree.Raise("NodeMouseClick", tree.Nodes.Add("全部学校"))
        Assert.Equal(2, t.Rows.Count)
    End Sub

    ' J023.RECR.6
    <Fact>
    Public Sub PostingToggleSwitchesBetweenAllAndEnabled()
        Begin()
        Exec("create table 岗位 (职位 text, 启用 text, 发布时间 text)", "insert into 岗位 values ('a', 'true', '2024-01-01'), ('b', 'false', '2024-02-01')")
        Dim f As WinForm.Form = Forms.Add("官网招聘模块")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "切换", "AgX5qVyD3MLDHZnEX")
        Dim t As Table = Grid("官网招聘模块_Table3", "Select * From 岗位")
        b.Text = "显示启用"
        b.PerformClick()
        Assert.Equal({"a"}, Col(t, "职位"))
        Assert.Equal("显示所有", b.Text)
        b.PerformClick()
        Assert.Equal({"b", "a"}, Col(t, "职位"))
        Assert.Equal("显示启用", b.Text)
    End Sub

    ' J023.HR.1
    <Fact>
    Public Sub StaffIdentityShowsAllowancesAndContractEndIsComputed()
        Begin()
        Dim f As WinForm.Form = Forms.Add("人员档案_编辑")
        Dim names As String() = {"试用期津贴", "试用期满后津贴", "岗位津贴", "Label002", "Label103", "Label104"}
        For Each n As String In names
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Dim identity As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "职员身份", "职员身份_ValueChanged", "ValueChanged")
        identity.Value = "非销售"
        identity.Raise("ValueChanged")
        Assert.All(names, Sub(n) Assert.False(f.Controls(n).Visible))
        identity.Value = "销售"
        identity.Raise("ValueChanged")
        Assert.All(names, Sub(n) Assert.True(f.Controls(n).Visible))
        Dim start As WinForm.DateTimePicker = Ctl(Of WinForm.DateTimePicker)(f, "合同开始日期", "计算到期日期_ValueChanged", "ValueChanged")
        Dim term As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "合同期限"), ends As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "合同到期日期")
        start.Raise("ValueChanged")
        Assert.Equal("", ends.Text)
        start.Text = "2024-01-31"
        term.Text = "1"
        start.Raise("ValueChanged")
        Assert.Equal(#2/29/2024#, CDate(ends.Text))
    End Sub

    ' J023.HR.2
    <Fact>
    Public Sub DepartedStaffAndDepartmentTreeLoads()
        Begin()
        Exec("create table 员工 (姓名 text, 雇佣状态 text, 到职日期 text, 部门代码 text, 销售职位 text)",
             "insert into 员工 values ('a', '离职', '2024-02-01', '01100103', ''), ('b', '离职', '2023-01-01', '02', ''), ('c', '在职', '2023-01-01', '01100103', ''), ('d', '在职', '2023-01-01', '02', '')")
        Dim f As WinForm.Form = Forms.Add("人员档案")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "离职", "AHbOYTyV3y1e8R2QL")
        Dim t As Table = Host.AddTable("人员档案_table1", "", "Select * From 员工")
        b.PerformClick()
        Assert.Equal({"b", "a"}, Col(t, "姓名"))
        Dim tree As WinForm.TreeView = Ctl(Of WinForm.TreeView)(f, "TreeView1", "A18l7e6rIBWsEWWuX")
        tree.SelectedNode = tree.Nodes.Add("01100103")
        tree.PerformClick()
        Assert.Equal({"c"}, Col(t, "姓名"))
        Assert.True(t.Cols("销售职位").Visible)
        tree.SelectedNode = tree.Nodes.Add("02")
        tree.PerformClick()
        Assert.Equal({"d"}, Col(t, "姓名"))
        Assert.False(t.Cols("销售职位").Visible)
    End Sub

    ' J023.HR.3
    <Fact>
    Public Sub AppointmentNoticeOpensForSales()
        Begin()
        Forms.Add("劳资模块_人员档案_任命通知管理")
        Ctl(Of WinForm.Button)(Forms.Add("人员档案"), "任命", "增加任命通知_Click").PerformClick()
        Assert.Equal("销售", Vars("窗口传递参数文本"))
        Assert.True(Forms("劳资模块_人员档案_任命通知管理").Opened)
    End Sub

    ' J023.HR.4
    <Fact>
    Public Sub ResignationReturnKeepsTheStageItLeaves()
        Begin()
        Exec("create table 流程 (当前状态 text, 流程退回状态 text)", "insert into 流程 values ('15出纳', '')")
        Dim t As Table = Grid("G劳资模块_销售离职流程表_Table2", "Select * From 流程")
        Dim f As WinForm.Form = Forms.Add("退回")
        f.Open()
        Ctl(Of WinForm.Button)(f, "退回", "AJKhbOnpA8NMDv74A").PerformClick()
        Assert.Equal({"15出纳", "14薪资专员"}, {t.Current("流程退回状态"), t.Current("当前状态")})
        Assert.False(f.Opened)
        Ctl(Of WinForm.Button)(f, "退回2", "AJ5gVDRp8Nl422T1m").PerformClick()
        Assert.Equal({"14薪资专员", "2劳资"}, {t.Current("流程退回状态"), t.Current("当前状态")})
    End Sub

    ' J023.HR.5
    <Fact>
    Public Sub CentreClassificationFirstRuleWinsAndKeepsSetRows()
        Begin()
        Exec("create table 部门 (_Identify integer primary key, staffId text, departmentName text, departmentClass text, departmentZQ text)",
             "insert into 部门 (staffId, departmentName, departmentClass, departmentZQ) values ('1', '财务审计部', '', ''), ('2', '审计部', '', ''), ('3', '财务部', '', '合规中心'), ('4', '无名', '', '')")
        Grid("研发2025", "Select * From 部门")
        Dim f As WinForm.Form = Forms.Add("中心分类")
        Dim t As Table = Grid("中心分类_Table1", "Select * From 部门")
        Ctl(Of WinForm.Button)(f, "分类", "审计部_AfterRowSelect").PerformClick()
        Dim saved As DataTable = New SQLCommand With {.CommandText = "select departmentZQ from 部门 order by staffId"}.ExecuteReader()
        Assert.Equal({"财务中心", "审计部", "合规中心", ""}, saved.DataRows.Select(Function(r) CStr(r("departmentZQ") & "")))
    End Sub
End Class
