Imports System.IO
Imports Foxtable
Imports Xunit

''' <summary>023_Foxtable, the jobs of shared/jobs/jobs-023-q02.md: each raised through its handler as the host binds it.</summary>
Public Class Part023Q02Tests
    ''' <summary>
    ''' Read once, when the class is first used, so that every Begin can put back the culture the
    ''' thread had before any test called IsoDates. A test that switches to sv-SE therefore cannot
    ''' leak its date format into the next test run on that thread.
    ''' </summary>
    Private Shared ReadOnly culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    ''' <summary>A session with 023 loaded; with grants, the user E001 holding those permission tokens is signed in.</summary>
    Private Shared Function Begin(Optional ByVal grants As String = Nothing) As String
        ' The culture is restored before anything else, so the session starts with the original
        ' date format whatever the previous test left set.
        Threading.Thread.CurrentThread.CurrentCulture = culture
        ' The folder returned here is the one later tests combine with "data.db" when they
        ' register their own named connections.
        Dim dir As String = Start("023_Foxtable")
        ' Only Nothing skips the sign-in. An empty string still creates the employee row and opens
        ' the application as E001 with no tokens, which is how MyRecordsLoadTheSignedInUsersRows
        ' gets a signed-in user holding no rights.
        If grants IsNot Nothing Then
            ' The grants path registers DtSourceOne itself. Tests that call Begin without grants
            ' but need that source add it again on the same data.db.
            Connections.Add(DtSourceOne, Path.Combine(dir, "data.db"))
            ' The single employee row is E001, and grants is joined into the insert as a literal.
            ' The permission tokens therefore reach the 授权 column exactly as the caller wrote
            ' them, brackets included.
            Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 角色 text, 授权 text)",
                 "insert into 基础档案_员工 (员工编号, 员工姓名, 角色, 授权) values ('E001', '张三', '专员', '" & grants & "')")
            ' Signing in as E001 is what makes the row above the current user, so the permission
            ' checks in the handlers see its 授权 text.
            Host.OpenApplication("E001")
            ' The main window the sign-in shows is not wanted open beside the tests' dialogs.
            BaseMainForm.Hide()
        End If
        Return dir
    End Function

    ''' <summary>A control of the form, its event bound to a handler (the designer's work).</summary>
    Private Shared Function Ctl(Of T As {WinForm.Control, New})(ByVal f As WinForm.Form, ByVal name As String, Optional ByVal handler As String = Nothing, Optional ByVal eventName As String = "Click") As T
        ' The control is created on the form under the given name, because the handlers find
        ' controls by name. The optional binding comes second, so a control without a handler
        ' exists only for the handler of another control to read or set.
        Dim c As T = f.Controls.Add(Of T)(name)
        ' eventName defaults to Click, so button tests pass only the handler. Controls driven by
        ' other events (ValueChanged, TextChanged, NodeMouseClick and so on) name the event
        ' explicitly.
        If handler IsNot Nothing Then c.Bind(eventName, handler)
        Return c
    End Function

    ''' <summary>
    ''' The result is the answer MessageBoxes gives to each prompt raised inside action, so a test
    ''' picks the branch of a confirmation by passing Yes, No or Cancel. The default OK makes plain
    ''' notices and OK/Cancel confirmations go ahead.
    ''' </summary>
    Private Shared Function Msgs(ByVal action As Action, Optional ByVal result As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK) As List(Of String)
        ' The returned list is the text of the boxes shown while action ran. Tests compare it with
        ' the full expected list, so an extra or missing prompt fails the assertion just as a
        ' wrong wording would.
        Return MessageBoxes.Answer(action, result)
    End Function

    ''' <summary>The values of a column in the rows the grid shows, as text.</summary>
    Private Shared Function Col(ByVal t As Table, ByVal name As String) As String()
        ' Concatenating with "" before CStr turns a null cell into an empty string instead of
        ' failing the conversion. Row order follows the grid's current sort, which is how the
        ' tests check newest-first loads.
        Return t.Rows.Select(Function(r) CStr(r(name) & "")).ToArray()
    End Function

    ' J023.RECR.1
    <Fact>
    Public Sub TalentSearchLoadsTheTenNewestMatchesAndNeedsACriterion()
        ' Begin without grants: this handler needs no permission, only the talent table and the
        ' form's boxes.
        Begin()
        Exec("create table 人才 (_Identify integer primary key, 姓名 text, 联系电话 text)")
        ' Twelve rows named 张1 to 张12 are inserted, so a search on 张 has more matches than the ten
        ' the handler loads.
        For i As Integer = 1 To 12
            Exec("insert into 人才 (姓名, 联系电话) values ('张" & i & "', '13" & i & "')")
        Next
        ' The doubled apostrophe stores a name that itself contains a quote. The search on "O'N"
        ' further down only finds it if the handler escapes the quote before joining it into its
        ' filter.
        Exec("insert into 人才 (姓名, 联系电话) values ('O''Neil', '1')")
        Dim f As WinForm.Form = Forms.Add("V招聘模块_招聘人才库")
        Dim name As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "姓名")
        Ctl(Of WinForm.TextBox)(f, "联系电话")
        Dim search As WinForm.Button = Ctl(Of WinForm.Button)(f, "检索", "AjIHF4ia1128HRrco")
        Dim t As Table = Host.AddTable("V招聘模块_招聘人才库_Table1", "", "Select * From 人才")
        ' With both boxes empty the click must raise exactly one message and load nothing. The
        ' zero row count on the next line shows the handler stops before touching the grid.
        Assert.Equal({"请数据检索信息"}, Msgs(Sub() search.PerformClick()))
        Assert.Equal(0, t.Rows.Count)
        name.Text = "张"
        search.PerformClick()
        ' Twelve rows match 张, but only ten arrive, and the first is 张12, the last one inserted.
        ' The load is therefore limited to the ten newest matches.
        Assert.Equal(10, t.Rows.Count)
        Assert.Equal("张12", t.Rows(0)("姓名"))
        name.Text = "O'N"
        search.PerformClick()
        ' Only the apostrophe row matches, so the quote in the typed text survived into the filter
        ' without breaking the query or widening it.
        Assert.Equal({"O'Neil"}, Col(t, "姓名"))
    End Sub

    <Fact>
    Public Sub TalentPrevPageLoadsTheNewerPageAndShowsItsNumber()
        Begin()
        Exec("create table 人才 (_Identify integer primary key, 姓名 text)")
        ' Five rows loaded two per page give three pages. In newest-first order, page index 0
        ' holds p5 and p4, index 1 holds p3 and p2, and index 2 holds p1.
        For i As Integer = 1 To 5
            Exec("insert into 人才 (姓名) values ('p" & i & "')")
        Next
        Dim f As WinForm.Form = Forms.Add("V招聘模块_招聘人才库")
        Dim box As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "TextBox1")
        Dim prev As WinForm.Button = Ctl(Of WinForm.Button)(f, "上一页", "Ajq4KCkkrk0ezvuhi")
        Dim t As Table = Host.AddTable("V招聘模块_招聘人才库_Table1", "", "Select * From 人才")
        ' LoadTop and LoadPage are set directly, putting the table on page index 2 (the oldest
        ' page) before the button is pressed.
        t.DataTable.LoadTop = 2
        t.DataTable.LoadPage = 2
        ' Going back one page moves LoadPage from 2 to 1. The box then shows the one-based page 2
        ' over the three pages that 5 rows at 2 per page make, written "2/3".
        prev.PerformClick()
        Assert.Equal(1, t.DataTable.LoadPage)
        Assert.Equal("2/3", box.Value)
        ' The rows of page index 1 in newest-first order are p3 then p2, which confirms the reload
        ' used the new page rather than only changing the number.
        Assert.Equal({"p3", "p2"}, Col(t, "姓名"))
    End Sub

    <Fact>
    Public Sub ForeignMobileUncheckedClearsAnInvalidNumber()
        Begin()
        ' The stored phone "12ab" is not a usable number, which is the case the unchecking branch
        ' must clear.
        Exec("create table 人才 (_Identify integer primary key, isForeignMobile integer, 联系电话 text)", "insert into 人才 (联系电话) values ('12ab')")
        Dim f As WinForm.Form = Forms.Add("简历")
        Dim box As WinForm.CheckBox = Ctl(Of WinForm.CheckBox)(f, "国外", "AfK1EclQEQOKkuLxV", "CheckedChanged")
        Dim t As Table = Grid("V招聘模块_招聘人才库", "Select * From 人才")
        box.Checked = True
        ' The test raises CheckedChanged itself after each change, so the handler runs exactly
        ' once for each state being checked.
        box.Raise("CheckedChanged")
        ' Ticking the box must store 1 in isForeignMobile on the current row and leave the phone
        ' alone at that point.
        Assert.Equal(1, CInt(t.Current("isForeignMobile")))
        box.Checked = False
        box.Raise("CheckedChanged")
        Assert.Equal(0, CInt(t.Current("isForeignMobile")))
        ' Unticking stores 0 and, because "12ab" fails the check, empties 联系电话. The & "" lets a
        ' null cell compare equal to the empty string.
        Assert.Equal("", t.Current("联系电话") & "")
        t.Current("联系电话") = "13800000000"
        box.Raise("CheckedChanged")
        ' An eleven-digit number survives another unticked event, so only an invalid number is
        ' cleared, not every number.
        Assert.Equal("13800000000", t.Current("联系电话"))
    End Sub

    ' J023.RECR.3
    <Fact>
    Public Sub OfferTemplateOpensOnlyWithThePermission()
        ' The grant is the bracketed token the button checks. Begin writes it into E001's row and
        ' signs in, so the first click has the right.
        Begin("【招聘_人才中心_简历库_录用通知模板编辑】")
        Dim f As WinForm.Form = Forms.Add("简历库")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "模板", "AQ4O6QIZ8xUDQ1aZs")
        ' The target form must already be registered, because the handler opens it by name and the
        ' test then checks Opened on it.
        Forms.Add("通用邮件模板新")
        b.PerformClick()
        ' Before opening the form, the click passes the template name through Vars("窗口传递参数文本"),
        ' which the opened form can read.
        Assert.Equal("销售录用通知模板", Vars("窗口传递参数文本"))
        Assert.True(Forms("通用邮件模板新").Opened)
        ' Closing the form first lets the no-right click below show that it opens nothing, rather
        ' than finding the form still open.
        Forms("通用邮件模板新").Close()
        ' Emptying _初始加载权限, which the test treats as the signed-in user's loaded permission text,
        ' withdraws the grant without a new sign-in. The next click must refuse.
        _初始加载权限 = ""
        Assert.Equal({"您没有权限"}, Msgs(Sub() b.PerformClick()))
        Assert.False(Forms("通用邮件模板新").Opened)
    End Sub
    ' J023.RECR.2
    <Fact>
    Public Sub AssignMarketingInsertsOnceAndListsTheDepartment()
        Dim dir As String = Begin()
        ' The handler writes through a connection named hrnew. It points at the same data.db, so
        ' the SQLCommand below can read back what the handler inserted.
        Connections.Add("hrnew", Path.Combine(dir, "data.db"))
        ' The talent row has _Identify 7 and 工号 1001, and its name contains a quote. These are the
        ' values the inserted assignment row must copy, with the quote kept.
        Exec("create table 人才 (_Identify integer primary key, 工号 integer, 姓名 text)", "insert into 人才 values (7, 1001, 'O''Neil')",
             "create table 基础档案_销售人员分配市场表 (ID integer, 工号 integer, 姓名 text, 科室编号 integer, 医院编号 integer)")
        Grid("V招聘模块_招聘人才库", "Select * From 人才")
        Dim f As WinForm.Form = Forms.Add("AssignMarketing")
        ' Both boxes hold "number.text" values. The expected row keeps the part before the dot of
        ' each (12 and 5), and the expected list entry combines the combo's full value with the
        ' hospital's part after the dot ("5.B|A").
        Ctl(Of WinForm.TextBox)(f, "txtHospital").Value = "12.A"
        Ctl(Of WinForm.ComboBox)(f, "comboK").Value = "5.B"
        Dim list As WinForm.ListBox = Ctl(Of WinForm.ListBox)(f, "lbHK")
        Dim add As WinForm.Button = Ctl(Of WinForm.Button)(f, "添加", "AKQfBIHHX4cHS9YUV")
        ' A department value with no dot-separated part is tried first. The final single list
        ' entry and single row show that this click adds nothing.
        f.Controls("comboK").Value = "5"
        add.PerformClick()
        f.Controls("comboK").Value = "5.B"
        add.PerformClick()
        ' The same hospital and department pair is clicked a second time. The handler must
        ' recognise the existing pair, leaving one row and one list entry.
        add.PerformClick()
        Assert.Equal({"5.B|A"}, list.Items.Cast(Of String)())
        Dim rows As DataTable = New SQLCommand With {.ConnectionName = "hrnew", .CommandText = "select * from 基础档案_销售人员分配市场表"}.ExecuteReader()
        Assert.Equal(1, rows.DataRows.Count)
        ' The inserted row must hold, in order, the talent's identity 7, its 工号, its quoted name,
        ' department 5 from "5.B" and hospital 12 from "12.A".
        Assert.Equal({"7", "1001", "O'Neil", "5", "12"}, {"ID", "工号", "姓名", "科室编号", "医院编号"}.Select(Function(c) CStr(rows.DataRows(0)(c))))
    End Sub

    <Fact>
    Public Sub DropoutNeedsTheHireNodeAndTheRecruitersStage()
        Begin("【招聘_人才中心_简历库_销售招聘专员】")
        ' The first row (状态 10) has no date in 节点统计_已录用待安排. The second (状态 11) has one, so they
        ' fall on either side of the hire-node check.
        Exec("create table 人才 (_Identify integer primary key, 状态 integer, 职位 text, 节点统计_已录用待安排 text)",
             "insert into 人才 (状态, 职位) values (10, '销售代表')", "insert into 人才 (状态, 职位, 节点统计_已录用待安排) values (11, '销售代表', '2024-01-01')")
        Dim t As Table = Grid("V招聘模块_招聘人才库", "Select * From 人才")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(Forms.Add("V招聘模块_简历查看new"), "脱落", "A9oYr4ALbNuQfg7vt")
        ' The grid starts on the first row, which lacks the hire-node date. That check comes first
        ' and yields its own single message.
        Assert.Equal({"当前人员尚未经过录用节点,无法标记为脱落"}, Msgs(Sub() b.PerformClick()))
        t.Position = 1
        ' On the second row the hire-node date is present, so the refusal now comes from the
        ' recruiter-stage rule. A user holding only the recruiter token may not mark the dropout
        ' from 状态 11.
        Assert.Equal({"销售招聘专员仅能从【已录用通知待安排】【建议安排预上岗】【可通知预上岗】【已通知预上岗】环节将销售标记为脱落"}, Msgs(Sub() b.PerformClick()))
    End Sub

    ' J023.RECR.4
    <Fact>
    Public Sub RequestHrJoinsChiefAndAssistantUnlessContained()
        Begin()
        Dim f As WinForm.Form = Forms.Add("个人模块_用人申请")
        Dim chief As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "requestChiefHr"), assist As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "requestAssitHr")
        Dim hr As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "requestHr")
        ' Only the chief box's TextChanged is bound, so each case raises that event after changing
        ' either box.
        chief.Bind("TextChanged", "AvpoUk1MYqzp4h6rI")
        chief.Text = "A"
        assist.Text = ""
        chief.Raise("TextChanged")
        ' With an empty assistant box the result is the chief alone, with no stray separator.
        Assert.Equal("A", hr.Text)
        assist.Text = "A,B"
        chief.Raise("TextChanged")
        ' When the assistant list "A,B" already holds the chief "A", the chief is not added again
        ' and the result is the assistant list as is.
        Assert.Equal("A,B", hr.Text)
        chief.Text = "C"
        chief.Raise("TextChanged")
        ' A chief "C" not in the list goes in front: "C" + "," + "A,B" gives "C,A,B".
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
        ' Raise passes the new node as the event's node, so the handler reads the province from
        ' the clicked node's text. Clicking 浙江 leaves only school a.
        tree.Raise("NodeMouseClick", tree.Nodes.Add("浙江"))
        Assert.Equal({"a"}, Col(t, "名称"))
        ' The node named 全部学校 removes the province filter, bringing both schools back.
        tree.Raise("NodeMouseClick", tree.Nodes.Add("全部学校"))
        Assert.Equal(2, t.Rows.Count)
    End Sub

    ' J023.RECR.6
    <Fact>
    Public Sub PostingToggleSwitchesBetweenAllAndEnabled()
        Begin()
        ' Row a is enabled and older, and row b is disabled and newer, so the two views differ
        ' both in which rows appear and in their order.
        Exec("create table 岗位 (职位 text, 启用 text, 发布时间 text)", "insert into 岗位 values ('a', 'true', '2024-01-01'), ('b', 'false', '2024-02-01')")
        Dim f As WinForm.Form = Forms.Add("官网招聘模块")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "切换", "AgX5qVyD3MLDHZnEX")
        Dim t As Table = Grid("官网招聘模块_Table3", "Select * From 岗位")
        ' The caption is set by hand because the handler decides which view to load from the
        ' button's current text.
        b.Text = "显示启用"
        b.PerformClick()
        ' From the 显示启用 caption, the click shows only the enabled posting and relabels the button
        ' to offer the other view.
        Assert.Equal({"a"}, Col(t, "职位"))
        Assert.Equal("显示所有", b.Text)
        b.PerformClick()
        ' The all-postings view lists the newer b before a, so it is ordered by 发布时间 newest first,
        ' and the caption returns to 显示启用.
        Assert.Equal({"b", "a"}, Col(t, "职位"))
        Assert.Equal("显示启用", b.Text)
    End Sub

    ' J023.HR.1
    <Fact>
    Public Sub StaffIdentityShowsAllowancesAndContractEndIsComputed()
        Begin()
        Dim f As WinForm.Form = Forms.Add("人员档案_编辑")
        ' These six controls are the ones the identity handler shows or hides together.
        Dim names As String() = {"试用期津贴", "试用期满后津贴", "岗位津贴", "Label002", "Label103", "Label104"}
        For Each n As String In names
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Dim identity As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "职员身份", "职员身份_ValueChanged", "ValueChanged")
        identity.Value = "非销售"
        identity.Raise("ValueChanged")
        ' Any identity other than 销售 hides all six controls. Assert.All reports which name failed
        ' if one is left visible.
        Assert.All(names, Sub(n) Assert.False(f.Controls(n).Visible))
        identity.Value = "销售"
        identity.Raise("ValueChanged")
        Assert.All(names, Sub(n) Assert.True(f.Controls(n).Visible))
        Dim start As WinForm.DateTimePicker = Ctl(Of WinForm.DateTimePicker)(f, "合同开始日期", "计算到期日期_ValueChanged", "ValueChanged")
        Dim term As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "合同期限"), ends As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "合同到期日期")
        ' Raised with no start date and no term, the handler must leave the end date empty instead
        ' of failing or writing a default.
        start.Raise("ValueChanged")
        Assert.Equal("", ends.Text)
        start.Text = "2024-01-31"
        term.Text = "1"
        start.Raise("ValueChanged")
        ' A January 31 start with a term of 1 must end on the leap-year February 29. That is where
        ' adding one month to a month-end day lands, so the term is counted in months and the day
        ' is clamped to the shorter month.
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
        ' The departed button must load only 离职 rows, b then a, which is the earlier 到职日期 first.
        b.PerformClick()
        Assert.Equal({"b", "a"}, Col(t, "姓名"))
        Dim tree As WinForm.TreeView = Ctl(Of WinForm.TreeView)(f, "TreeView1", "A18l7e6rIBWsEWWuX")
        tree.SelectedNode = tree.Nodes.Add("01100103")
        ' The node's text is read as a department code. Department 01100103 yields only c, because
        ' the departed a in that department is left out, so the tree load keeps in-service staff
        ' only.
        tree.PerformClick()
        Assert.Equal({"c"}, Col(t, "姓名"))
        ' The 销售职位 column is shown for department 01100103 and hidden for 02, so its visibility
        ' follows the selected code.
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
        ' The form and its button are created and clicked in one expression. The handler still
        ' needs the management form registered beforehand to open it.
        Ctl(Of WinForm.Button)(Forms.Add("人员档案"), "任命", "增加任命通知_Click").PerformClick()
        ' The handler passes 销售 through the shared parameter variable for the opened form to read.
        Assert.Equal("销售", Vars("窗口传递参数文本"))
        Assert.True(Forms("劳资模块_人员档案_任命通知管理").Opened)
    End Sub

    ' J023.HR.4
    <Fact>
    Public Sub ResignationReturnKeepsTheStageItLeaves()
        Begin()
        ' The row starts at stage 15出纳 with an empty return stage, so the first button's effect on
        ' both columns is visible.
        Exec("create table 流程 (当前状态 text, 流程退回状态 text)", "insert into 流程 values ('15出纳', '')")
        Dim t As Table = Grid("G劳资模块_销售离职流程表_Table2", "Select * From 流程")
        Dim f As WinForm.Form = Forms.Add("退回")
        ' The form is opened first so the test can check that the return handler closes it.
        f.Open()
        Ctl(Of WinForm.Button)(f, "退回", "AJKhbOnpA8NMDv74A").PerformClick()
        ' Returning from 15出纳 records that stage in 流程退回状态 and moves 当前状态 to 14薪资专员, the stage the
        ' row was sent back to.
        Assert.Equal({"15出纳", "14薪资专员"}, {t.Current("流程退回状态"), t.Current("当前状态")})
        Assert.False(f.Opened)
        ' The second return button works from the new current stage, recording 14薪资专员 and moving
        ' the row on to 2劳资.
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
        ' The handler is bound to a plain button click here, so the classification runs once over
        ' every row of the form's grid.
        Ctl(Of WinForm.Button)(f, "分类", "审计部_AfterRowSelect").PerformClick()
        ' The values are read back from the database ordered by staffId, so the assertion checks
        ' what the handler saved, not only what the grid shows.
        Dim saved As DataTable = New SQLCommand With {.CommandText = "select departmentZQ from 部门 order by staffId"}.ExecuteReader()
        ' 财务审计部 gets 财务中心, so the first matching rule decides even though 审计 also matches. The
        ' preset 合规中心 is kept, and an unmatched name stays empty.
        Assert.Equal({"财务中心", "审计部", "合规中心", ""}, saved.DataRows.Select(Function(r) CStr(r("departmentZQ") & "")))
    End Sub

    ''' <summary>The handlers join dates into SQL as the culture writes them; these tests' data sources keep
    ''' ISO dates, so the thread's culture writes dates that way (restored by the next Begin).</summary>
    Private Shared Sub IsoDates()
        ' sv-SE is used because its date pattern is year-month-day. Only the current thread's
        ' culture changes, and the captured culture comes back at the next Begin.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("sv-SE")
    End Sub

    ''' <summary>Waits out the one-second guard against repeated clicks (ZM禁止连击).</summary>
    Private Shared Sub Rest()
        ' 1100 ms passes the one-second guard with 100 ms to spare, so the click that follows is
        ' not taken as a repeat.
        Threading.Thread.Sleep(1100)
    End Sub

    ''' <summary>A button that opens a form behind a permission and the repeat-click guard: with the right it opens, a
    ''' second click at once opens nothing, and without the right it says 你没有权限 and opens nothing.</summary>
    Private Shared Sub OpensOnceWithTheRight(ByVal grant As String, ByVal target As String, ByVal handler As String)
        ' The grant given by each caller is one of the tokens the button accepts. Begin writes it
        ' into E001's row before signing in.
        Begin(grant)
        Forms.Add(target)
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(Forms.Add("入口"), "打开", handler)
        ' Resting before the first click keeps a click from an earlier test within the guard's
        ' second from blocking this one.
        Rest()
        b.PerformClick()
        Assert.True(Forms(target).Opened)
        Forms(target).Close()
        ' Clicked again at once, the guard must swallow the click. The form is checked as still
        ' closed rather than reopened.
        b.PerformClick()
        Assert.False(Forms(target).Opened)
        ' The grant is swapped for an unrelated token, so the refusal below is caused by the
        ' missing right and not by the empty permission text.
        _初始加载权限 = "【其他】"
        ' The pause lets the guard expire, so the message that follows comes from the permission
        ' check.
        Rest()
        Assert.Equal({"你没有权限"}, Msgs(Sub() b.PerformClick()))
        Assert.False(Forms(target).Opened)
    End Sub

    ' J023.PAY.1
    <Fact>
    Public Sub SocialInsuranceTreeFiltersByTheNodesPath()
        Begin()
        Exec("create table 社保 (_Identify integer primary key, moneyBeClear integer, 社保类型 text, 职员身份 text, 所属公司 text, 员工编号 text)",
             "insert into 社保 (moneyBeClear, 社保类型, 职员身份, 所属公司, 员工编号) values (0, null, '销售', null, 'a'), (0, '城镇', '销售', null, 'b'), (1, null, '销售', null, 'c'), (0, null, '销售', '甲', 'd')")
        Dim f As WinForm.Form = Forms.Add("社保公积金")
        Dim tree As WinForm.TreeView = Ctl(Of WinForm.TreeView)(f, "TreeView1", "AefZjMb0NDl1lZoh3", "NodeMouseClick")
        Dim t As Table = Grid("社保公积金_Table1", "Select * From 社保")
        ' The clicked node is the leaf of the path 无 / 销售 / 无数据, and the handler reads its levels
        ' from the leaf's ancestors. Only a fits the null company, the 销售 identity and the null
        ' insurance type, among uncleared rows.
        tree.Raise("NodeMouseClick", tree.Nodes.Add("无").Nodes.Add("销售").Nodes.Add("无数据"))
        Assert.Equal({"a"}, Col(t, "员工编号"))
        ' A top-level node named after a company filters on 所属公司 alone, which leaves d.
        tree.Raise("NodeMouseClick", tree.Nodes.Add("甲"))
        Assert.Equal({"d"}, Col(t, "员工编号"))
    End Sub

    <Fact>
    Public Sub DifferenceRowCopiesThePersonUnlessLocked()
        Begin()
        ' Both rows share the same month and company. The first has a quote in its staff number
        ' and is unlocked, and the second is locked, so one button covers both branches.
        Exec("create table 社保 (_Identify integer primary key, 员工编号 text, 员工姓名 text, 年 text, 月 text, 所属公司 text, 社保基数 integer, 社保类型 text, 是否计入工资 text, id integer, beLocked integer)",
             "insert into 社保 (员工编号, 员工姓名, 年, 月, 所属公司, 社保基数, 社保类型, beLocked) values ('O''1', '张', '2024', '3', '甲', 5000, '城镇', 0), ('2', '李', '2024', '3', '甲', 4000, '城镇', 1)")
        Dim f As WinForm.Form = Forms.Add("社保公积金")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "差额", "AGkcoOODttts7BTdX")
        Dim t As Table = Grid("社保公积金_Table1", "Select * From 社保")
        t.Position = 1
        ' On the locked row the click raises only the locked message, and the grid keeps its two
        ' rows.
        Assert.Equal({"已锁定,无法新增差额"}, Msgs(Sub() b.PerformClick()))
        Assert.Equal(2, t.Rows.Count)
        t.Position = 0
        b.PerformClick()
        ' After the copy the grid shows two rows, and its second is the new one, so the copied
        ' values are read from t.Rows(1).
        Assert.Equal(2, t.Rows.Count)
        ' Every identifying field of the selected row, the quoted staff number included, must be
        ' copied unchanged into the new row, with 是否计入工资 set to 是.
        Assert.Equal({"O'1", "张", "2024", "3", "甲", "5000", "城镇", "是"}, {"员工编号", "员工姓名", "年", "月", "所属公司", "社保基数", "社保类型", "是否计入工资"}.Select(Function(c) CStr(t.Rows(1)(c))))
    End Sub

    ' J023.PAY.2
    <Fact>
    Public Sub OtherWithholdingFillsFromThePassedStaffAndPeriod()
        Dim dir As String = Begin()
        ' The handler reads through the connection named here, pointed at the session's data.db,
        ' where the withholding table is created.
        Connections.Add("精武门最高数据源", Path.Combine(dir, "data.db"))
        Exec("create table ralrinor_hr_paymentStaff_record_otherWithholding (staffId text, staffName text, withholdingType text, withholdingMoney real, belongedYear text, belongedMonth text)",
             "insert into ralrinor_hr_paymentStaff_record_otherWithholding values ('1001', '张', '房租', 300, '2024', '3'), ('1001', '张', '房租', 200, '2024', '4'), ('1002', '李', '水电', 50, '2024', '3')")
        Dim f As WinForm.Form = Forms.Add("其他代扣明细")
        f.Bind("AfterLoad", "其他代扣明细_Load")
        ' The grid starts with a one-column query. The columns asserted afterwards come from the
        ' load the AfterLoad handler performs.
        Dim t As Table = Grid("其他代扣明细_Table1", "Select 1 As x")
        ' The parameter packs staff, year and month separated by "|", in that order.
        Vars("窗口传递参数文本") = "1001|2024|3"
        f.Open()
        ' The handler empties the parameter after reading it, so a later open of any form cannot
        ' pick up this staff and period.
        Assert.Equal("", Vars("窗口传递参数文本"))
        ' Only the March entry of staff 1001 comes back, with its amount in a column named 其他代扣金额,
        ' and its type follows in 其他代扣类型.
        Assert.Equal({"300"}, Col(t, "其他代扣金额"))
        Assert.Equal("房租", t.Rows(0)("其他代扣类型"))
    End Sub

    ' J023.PAY.3
    <Fact>
    Public Sub PaySlipsMailEachUnsentRowAndSaveItsResult()
        Begin()
        ' Only the columns the handler filters or sets are typed. The remaining pay-slip columns
        ' exist so the mail body can read them.
        Exec("create table 工资条 (_Identify integer primary key, 工号 integer, 姓名 text, 个人邮箱 text, 发送状态 integer, 发送结果 text, 实发工资 real, " &
             "出勤天数, 基本工资, 岗位津贴, 缺勤应扣, 病假小时, 病假工资, 考勤扣罚, 工资调整, 加班工资, 考核工资, 奖金, 其他, 工资总额, 社保, 公积金, 个调税, 其他代扣, 其他补贴)",
             "insert into 工资条 (工号, 姓名, 个人邮箱, 发送结果, 实发工资) values (1, '甲', 'a@x.example', '发送成功', 1), (2, '乙', 'b@x.example', '', 3456.5)",
             "create table 说明 (销售员工资条说明 text)", "insert into 说明 values ('说明')")
        Dim t As Table = Grid("劳资人事_工资条", "Select * From 工资条")
        Grid("劳资人事_工资说明", "Select * From 说明")
        Dim bar As WinForm.ProgressBar = Ctl(Of WinForm.ProgressBar)(Forms.Add("进度条"), "ProgressBar1")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(Forms.Add("工资条"), "发送", "AsF6U2Id68NzcLawf")
        Using smtp As New Smtp.SmtpServer
            ' Pointing mailHost at the loopback address sends the handler's mail to the SmtpServer
            ' created just above.
            mailHost = "127.0.0.1"
            Assert.Equal({"销售员工资条发送完毕!"}, Msgs(Sub() b.PerformClick()))
            ' Take waits for the one message the run sent. The zero count after it shows the
            ' already-sent row produced no second mail.
            Dim mail As Smtp.ReceivedMail = smtp.Messages.Take()
            Assert.Equal({"b@x.example"}, mail.Recipients)
            Assert.Equal(0, smtp.Messages.Count)
        End Using
        ' The progress bar ends at 2, one step for each of the two slips, though only one was
        ' mailed.
        Assert.Equal(2, bar.Value)
        Dim saved As DataTable = New SQLCommand With {.CommandText = "select 发送结果 from 工资条 order by 工号"}.ExecuteReader()
        ' Both slips read 发送成功 in the database afterwards: the skipped one keeps its value and the
        ' mailed one is saved with it.
        Assert.Equal({"发送成功", "发送成功"}, saved.DataRows.Select(Function(r) CStr(r("发送结果"))))
        ' The progress form is closed once the run has finished.
        Assert.False(Forms("进度条").Opened)
    End Sub

    ' J023.PAY.4
    <Fact>
    Public Sub CardTypeSetsAndLocksTheBankOrFreesIt()
        Begin()
        Dim f As WinForm.Form = Forms.Add("个人工具_银行卡录入")
        Dim kind As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "卡类型", "ACIAUpzD4qWm9CFBy", "ValueChanged")
        Dim bank As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "银行类型")
        ' The combo's Text is set and its ValueChanged raised by hand, so the handler reads the
        ' card type from the text.
        kind.Text = "建行卡"
        kind.Raise("ValueChanged")
        Assert.Equal("中国建设银行", bank.Text)
        ' A card type tied to a bank fills in that bank and disables the bank box, so it cannot be
        ' changed by hand.
        Assert.False(bank.Enabled)
        kind.Text = "消费卡"
        kind.Raise("ValueChanged")
        ' A card type with no fixed bank clears the box and enables it again. The & "" lets a
        ' Nothing text compare equal to the empty string.
        Assert.Equal("", bank.Text & "")
        Assert.True(bank.Enabled)
    End Sub

    <Fact>
    Public Sub RentFormLoadsTheConfirmedMonthAndHidesRowsWithThePermission()
        ' With this token the handler hides rows whose lzNotSee is 1, which is why row b must not
        ' appear.
        Begin("【销售协调_人员_办事处_劳资不可见】")
        ' Fifteen days back gives the year and month the form is expected to open on. The test
        ' data is keyed to that month, whichever day the test runs.
        Dim shifted As Date = Now.AddDays(-15)
        Exec("create table 房租 (staffName text, status1 text, rentYear integer, rentMonth integer, lzNotSee integer, staffId, dormName, rent, deposit, moneyTotal, department, startTime, endTime datetime, type, days, daysTotal, rentTotal, city, company, xtName, dormChief, workStatus, remark)",
             "insert into 房租 (staffName, status1, rentYear, rentMonth, lzNotSee, endTime) values ('a', '已确认', " & shifted.Year & ", " & shifted.Month & ", null, '2024-03-05'), ('b', '已确认', " & shifted.Year & ", " & shifted.Month & ", 1, null), ('c', '未确认', " & shifted.Year & ", " & shifted.Month & ", 0, null)")
        Dim f As WinForm.Form = Forms.Add("办事处房租")
        f.Bind("AfterLoad", "A9ceiqy1QJznsicJ8")
        Dim month As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "rentMonth")
        Ctl(Of WinForm.TextBox)(f, "rentYear")
        Ctl(Of WinForm.TextBox)(f, "Label1")
        Dim t As Table = Host.AddTable("办事处房租_Table1", "", "Select * From 房租")
        ' Opening runs the AfterLoad handler, which fills the month box and loads the grid without
        ' any button being pressed.
        f.Open()
        Assert.Equal(shifted.Month, CInt(month.Value))
        Assert.Equal({"a"}, Col(t, "staffName"))
        ' Selecting the endTime cell of the first row lets t.Text return that cell's displayed
        ' text.
        t.Select(0, t.Cols("endTime").Index, 0, t.Cols("endTime").Index)
        ' A full timestamp is shown only to the month, as "yyyy-MM".
        Assert.Equal("2024-03", t.Text)
        ' The query button repeats the load with the same filters, so the same single row must
        ' come back.
        Ctl(Of WinForm.Button)(f, "查询", "查询销售员房租情况").PerformClick()
        Assert.Equal({"a"}, Col(t, "staffName"))
    End Sub

    <Fact>
    Public Sub MonthlyReportOpensOnLastMonth()
        Begin()
        ' One month back handles the year change as well. In January the last-month row is written
        ' with the previous year.
        Dim last As Date = Now.AddMonths(-1)
        Exec("create table 月报 (belongedYear integer, belongedMonth integer, 名称 text)",
             "insert into 月报 values (" & last.Year & ", " & last.Month & ", 'a'), (" & Now.Year & ", " & Now.Month & ", 'b')")
        Dim f As WinForm.Form = Forms.Add("月报")
        f.Bind("AfterLoad", "A4f2TD6EjiIKdoqdl")
        Ctl(Of WinForm.TextBox)(f, "y")
        Ctl(Of WinForm.ComboBox)(f, "m")
        Ctl(Of WinForm.Button)(f, "Button1", "AMgjK6pE13nql8wlp")
        Dim t As Table = Host.AddTable("月报_Table1", "", "Select * From 月报")
        f.Open()
        ' Only the row of the previous month loads, not the current month's b.
        Assert.Equal({"a"}, Col(t, "名称"))
    End Sub

    <Fact>
    Public Sub EvaluationEditUnlocksBothFields()
        Begin()
        Dim f As WinForm.Form = Forms.Add("评估")
        Dim total As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "totalEvaluation")
        ' Both fields start read-only and the submit button disabled, so the edit button's effect
        ' on each can be seen.
        total.ReadOnly = BooleanEnum.True
        Ctl(Of WinForm.TextBox)(f, "evaluationDetail").ReadOnly = BooleanEnum.True
        Ctl(Of WinForm.Button)(f, "提交评估意见").Enabled = False
        Ctl(Of WinForm.Button)(f, "修改", "AjALU8lWQSBRIbWKS").PerformClick()
        Assert.Equal(BooleanEnum.False, total.ReadOnly)
        Assert.Equal(BooleanEnum.False, f.Controls("evaluationDetail").ReadOnly)
        ' The one click must unlock both text fields and enable the submit button.
        Assert.True(f.Controls("提交评估意见").Enabled)
    End Sub

    <Fact>
    Public Sub KeyCustomerPrintRepeatsItsHeaderRow()
        Begin()
        Exec("create table 员工 (员工编号 text, 员工姓名 text, 部门代码 text, 性别 text, 雇佣状态 text, 人员类别 text)", "insert into 员工 values ('E1', '张三', '01', '男', '在职', 'a')")
        Grid("基础档案_员工", "Select * From 员工")
        ' Clearing the print output first leaves only this click's document to inspect.
        PrintDoc.Output.Clear()
        Ctl(Of WinForm.Button)(Forms.Add("重点访问客户库"), "打印", "重点访问客户库_打印_Click_1").PerformClick()
        ' Single fails unless exactly one document was printed and its body holds exactly one
        ' render table.
        Dim rt As C1.C1Preview.RenderTable = PrintDoc.Output.Single().Value.Body.Children.Cast(Of C1.C1Preview.RenderTable)().Single()
        ' The first row of the table, as a one-row group, is marked as a header on all pages, so
        ' it repeats on each printed page.
        Assert.Equal(C1.C1Preview.TableHeaderEnum.All, rt.RowGroups(0, 1).Header)
    End Sub

    ' J023.ATT.1
    <Fact>
    Public Sub ClockInLoadHidesTheDaysTheMonthLacks()
        Begin()
        ' Each day of the month has an A and a B column, 62 in all. The handler hides those past
        ' the month's last day.
        Dim cols As String = String.Join(", ", Enumerable.Range(1, 31).Select(Function(d) "day" & d & "A text, day" & d & "B text"))
        Exec("create table 打卡 (staffId text, 部门分组 text, belongedYear text, belongedMonth text, " & cols & ")", "insert into 打卡 (staffId, 部门分组, belongedYear, belongedMonth) values ('1', 'X', '2023', '2')")
        Dim f As WinForm.Form = Forms.Add("考勤表")
        Dim y As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "年"), m As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "月份")
        Ctl(Of WinForm.TextBox)(f, "y")
        Ctl(Of WinForm.TextBox)(f, "m")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "加载", "AKm5bpm7CvjCi6F7b")
        Dim t As Table = Host.AddTable("考勤表_Table2", "", "Select * From 打卡 a")
        ' A day counts as shown only when both of its columns are visible. The array lists days
        ' 29, 30 and 31.
        Dim shown = Function() {29, 30, 31}.Select(Function(d) t.Cols("day" & d & "A").Visible AndAlso t.Cols("day" & d & "B").Visible).ToArray()
        y.Value = 2023
        m.Value = 2
        b.PerformClick()
        ' A 28-day February hides all three late days, and the one row for that month loads.
        Assert.Equal({False, False, False}, shown())
        Assert.Equal(1, t.Rows.Count)
        y.Value = 2024
        b.PerformClick()
        ' A leap-year February shows day 29 only.
        Assert.Equal({True, False, False}, shown())
        m.Value = 4
        b.PerformClick()
        ' April's 30 days show days 29 and 30 and hide day 31.
        Assert.Equal({True, True, False}, shown())
    End Sub

    ' J023.ATT.2
    <Fact>
    Public Sub SignInQueryRefusesAFutureDateAndLoadsTheDay()
        Begin()
        ' The handler joins the chosen date into its SQL in the culture's format. ISO dates in
        ' this culture match the stored text.
        IsoDates()
        Dim d1 As String = Today.AddDays(-1).ToString("yyyy-MM-dd")
        Exec("create table 签到 (id integer, createTime text, status integer, sType text)", "create table 员工 (id integer, 职员身份 text)",
             "insert into 签到 values (1, '" & d1 & " 09:00:00', 0, 'signin'), (2, '" & d1 & " 10:00:00', 1, 'signin'), (3, '" & Today.AddDays(-3).ToString("yyyy-MM-dd") & " 10:00:00', 0, 'signin')",
             "insert into 员工 values (1, '销售'), (2, '销售'), (3, '销售')")
        Dim f As WinForm.Form = Forms.Add("代表管理_考勤签到管理")
        Dim day As WinForm.DateTimePicker = Ctl(Of WinForm.DateTimePicker)(f, "选择日期")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "查询", "A5mGj8l4VlvZhUVGp")
        Dim t As Table = Host.AddTable("代表管理_考勤签到管理_Table2", "", "Select a.* From 签到 a join 员工 b on a.id = b.id")
        day.Value = Today.AddDays(1)
        ' A date after today is refused with a message before any load.
        Assert.Equal({"日期错误"}, Msgs(Sub() b.PerformClick()))
        day.Value = Today.AddDays(-1)
        b.PerformClick()
        ' Yesterday yields only id 1. Id 2 is excluded by its status 1 and id 3 by its date three
        ' days back.
        Assert.Equal({"1"}, Col(t, "id"))
    End Sub

    <Fact>
    Public Sub SpotCheckResendNeedsEndedChecksAndPassesTheIds()
        Begin()
        ' Ids 3 and 7 ended long ago, and id 9 ends far in the future, so the check on unfinished
        ' spot checks has a row to catch.
        Exec("create table 抽查 (id integer, endTime text)", "insert into 抽查 values (3, '2020-01-01'), (7, '2020-01-02'), (9, '2999-01-01')")
        Dim f As WinForm.Form = Forms.Add("考勤抽查")
        Forms.Add("考勤抽查_重新发送")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "重新发送", "Am0KwabTiTC1Py8RH")
        Dim t As Table = Grid("考勤抽查_Table1", "Select * From 抽查")
        ' With nothing ticked the click gives only the choose-a-row message.
        Assert.Equal({"请选择需要重新发送的条目！"}, Msgs(Sub() b.PerformClick()))
        t.Rows(0).Checked = True
        t.Rows(2).Checked = True
        ' One unfinished row among the ticked ones is enough to refuse the whole resend.
        Assert.Equal({"当前考勤抽查还未结束，无法重新发送"}, Msgs(Sub() b.PerformClick()))
        t.Rows(2).Checked = False
        t.Rows(1).Checked = True
        ' Yes answers the confirmation. The ticked ids are then joined with commas and passed on
        ' before the resend form opens.
        Msgs(Sub() b.PerformClick(), Windows.Forms.DialogResult.Yes)
        Assert.Equal("3,7", Vars("窗口传递参数文本"))
        Assert.True(Forms("考勤抽查_重新发送").Opened)
    End Sub

    ' J023.ATT.3
    <Fact>
    Public Sub SuperiorConfigurationNeedsEitherPermission()
        ' This grant is one of the permissions the button accepts. The shared helper then checks
        ' the open, the repeat-click guard and the refusal.
        OpensOnceWithTheRight("【劳资_日常工作_考勤管理_考勤架构管理】", "考勤管理_非销考勤上级配置", "AQdoKUT7YkQJdmiuM")
    End Sub

    ' J023.PERF.1
    <Fact>
    Public Sub BatchEvaluationLinksEveryPairOfCheckedStaff()
        Dim dir As String = Begin()
        ' This handler writes through DtSourceOne, which Begin without grants does not register,
        ' so it is added here on the session's data.db.
        Connections.Add(DtSourceOne, Path.Combine(dir, "data.db"))
        Exec("create table 人员 (_Identify integer primary key, 工号 text, 姓名 text, selfEvaluateTempleteId integer, 架构 text)",
             "insert into 人员 (工号, 姓名, selfEvaluateTempleteId, 架构) values ('a', '甲', 1, 'x'), ('b', '乙', 2, 'y'), ('c', '丙', 0, 'z')",
             "create table lyg_hr_evaluate_relation (_Identify integer primary key, evaluateStaffId text, evaluatedStaffId text, selfEvaluateTempleteId integer, detailId integer, 架构 text)")
        Dim f As WinForm.Form = Forms.Add("考评管理")
        Ctl(Of WinForm.ProgressBar)(Forms.Add("进度条"), "ProgressBar1")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "批量", "AfiAAA8oqg9AIVfMO")
        Dim t As Table = Grid("考评管理_Table1", "Select * From 人员")
        t.Rows(0).Checked = True
        ' A single ticked person is refused: at least two are needed.
        Assert.Equal({"请至少选择两人及以上"}, Msgs(Sub() b.PerformClick()))
        t.Rows(2).Checked = True
        ' Including someone without a template names that person in the message and writes
        ' nothing, as the zero count below confirms.
        Assert.Equal({"丙尚未选择自评模板,请先选择自评模板"}, Msgs(Sub() b.PerformClick()))
        Dim count = Function() New SQLCommand With {.CommandText = "select count(*) from lyg_hr_evaluate_relation"}.ExecuteScalar()
        Assert.Equal(0L, CLng(count()))
        t.Rows(2).Checked = False
        t.Rows(1).Checked = True
        b.PerformClick()
        ' Two ticked people with templates yield four relation rows.
        Assert.Equal(4L, CLng(count()))
        ' The progress form is closed once the batch has finished.
        Assert.False(Forms("进度条").Opened)
    End Sub

    ' J023.PERF.2
    <Fact>
    Public Sub CompetencySubmitNeedsEveryFieldThenSavesTheStage()
        Begin()
        ' The six fields carry the suffix 1 of the first stage. They are filled one by one by the
        ' handler's required-field check.
        Dim fields As String() = {"积极性1", "学习能力1", "沟通能力1", "执行力1", "并发能力1", "特殊关注1"}
        Exec("create table 评估 (_Identify integer primary key, " & String.Join(", ", fields) & ")", "insert into 评估 (积极性1) values (null)",
             "create table 员工 (_Identify integer primary key, 一阶段状态 integer)", "insert into 员工 (一阶段状态) values (1)")
        Grid("MK006_新员工胜任度评估_Table1", "Select * From 员工")
        Grid("MK006_新员工胜任度评估_Table2", "Select * From 评估")
        Dim f As WinForm.Form = Forms.Add("MK006_评估")
        For Each n As String In fields
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "提交", "A1ZzMcg2VYc4R5BlC")
        ' The stage variable tells the form which stage it is scoring. 一阶段 selects the 一阶段状态
        ' column and the fields ending in 1.
        Vars("MK006_阶段") = "一阶段"
        f.Open()
        ' With every field empty, the first required field, 积极性1, is the one reported, and nothing
        ' is saved.
        Assert.Equal({"尚未填写工作积极性"}, Msgs(Sub() b.PerformClick()))
        For Each n As String In fields
            f.Controls(n).Text = "好"
        Next
        ' With all six filled, the submit reports success once.
        Assert.Equal({"提交成功"}, Msgs(Sub() b.PerformClick()))
        ' The employee's first-stage status goes from 1 to 4. The last field's text is saved to
        ' the evaluation row, and the form closes.
        Assert.Equal(4L, CLng(New SQLCommand With {.CommandText = "select 一阶段状态 from 员工"}.ExecuteScalar()))
        Assert.Equal("好", New SQLCommand With {.CommandText = "select 特殊关注1 from 评估"}.ExecuteScalar())
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub ProbationAttitudeShowsTheRejectionReasonOnlyWhenRefused()
        Begin()
        Dim f As WinForm.Form = Forms.Add("转正评估")
        Dim attitude As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "现有态度", "AQzwDTFDUpQNBrKwy", "ValueChanged")
        Dim reason As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "驳回理由")
        For Each v As String In {"同意转正", "暂缓"}
            attitude.Value = v
            attitude.Raise("ValueChanged")
            ' Only 暂缓 shows the reason box. Visibility and the negated ReadOnly flag are checked
            ' together, so the box is hidden and locked for 同意转正 and shown and editable for 暂缓.
            Assert.Equal(v = "暂缓", reason.Visible)
            Assert.Equal(v <> "暂缓", CBool(reason.ReadOnly))
        Next
    End Sub

    ' J023.SC.1
    <Fact>
    Public Sub OfficeMovesToIdleOnlyWithTheRightAndConfirmation()
        Begin("【销售协调_人员_办事处_编辑】")
        Exec("create table 办事处 (_Identify integer primary key, officeId integer)", "insert into 办事处 (officeId) values (5)")
        Dim f As WinForm.Form = Forms.Add("办事处管理")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "移入闲置区", "AJsrVCqMAsfTcspnK")
        Dim t As Table = Grid("办事处管理_Table1", "Select * From 办事处")
        ' Cancel on the confirmation leaves officeId at 5.
        Msgs(Sub() b.PerformClick(), Windows.Forms.DialogResult.Cancel)
        Assert.Equal(5L, CLng(New SQLCommand With {.CommandText = "select officeId from 办事处"}.ExecuteScalar()))
        ' OK confirms, and the office's officeId becomes 0.
        Msgs(Sub() b.PerformClick())
        Assert.Equal(0L, CLng(New SQLCommand With {.CommandText = "select officeId from 办事处"}.ExecuteScalar()))
        ' With the permission text emptied, the same button refuses before asking anything.
        _初始加载权限 = ""
        Assert.Equal({"你没有权限"}, Msgs(Sub() b.PerformClick()))
    End Sub

    ' J023.SC.2
    <Fact>
    Public Sub MarketRowIsDeletedOnlyWhenItsMarketsAreCleared()
        Begin("【销售协调_市场_市场安排总览_行编辑】")
        Exec("create table 安排 (_Identify integer primary key, 促销市场 text, 开发市场 text, 兼管市场 text, 待开发市场 text)",
             "insert into 安排 (促销市场, 开发市场, 兼管市场, 待开发市场) values ('', '', '', ''), ('', 'A', '', '')")
        Dim f As WinForm.Form = Forms.Add("市场安排总览")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "删除", "AgH6915NuoO3jpBpp")
        Dim t As Table = Grid("市场安排总览_Table1", "Select * From 安排")
        t.Position = 1
        ' The row holding market A is refused with a message, and nothing is deleted.
        Assert.Equal({"清除前必须先清除该条目分配的市场"}, Msgs(Sub() b.PerformClick()))
        t.Position = 0
        ' The empty row is deleted once confirmed, leaving one row in the table.
        b.PerformClick()
        Assert.Equal(1L, CLng(New SQLCommand With {.CommandText = "select count(*) from 安排"}.ExecuteScalar()))
        _初始加载权限 = ""
        Assert.Equal({"您好,您没有权限"}, Msgs(Sub() b.PerformClick()))
    End Sub

    ' J023.SC.3
    <Fact>
    Public Sub PlanDeleteFollowsTheStageAndTheRole()
        Begin("【销售协调_市场_销量计划数_直管干部】")
        Exec("create table 计划 (_Identify integer primary key, bemarked integer)", "insert into 计划 (bemarked) values (1), (0)")
        Dim f As WinForm.Form = Forms.Add("销量计划数")
        Dim stage As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "整体进度")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "删除", "AO2aERWcUp1gd2Flz")
        Dim t As Table = Grid("销量计划数_Table1", "Select * From 计划")
        ' At the 起始 stage a direct-manager user is refused outright.
        stage.Text = "起始"
        Assert.Equal({"只有协调人员能在当前状态下删除市场"}, Msgs(Sub() b.PerformClick()))
        stage.Text = "填写沟通中"
        ' At 填写沟通中, a plan row with bemarked 1 is one the coordination department added, and a
        ' direct manager cannot remove it.
        Assert.Equal({"当前市场由协调部添加,直管干部无法删除"}, Msgs(Sub() b.PerformClick()))
        t.Position = 1
        ' The unmarked row passes the checks and only the confirmation appears. The OK answer goes
        ' ahead, which cuts the table from two rows to one.
        Assert.Equal({"是否确认?"}, Msgs(Sub() b.PerformClick()))
        Assert.Equal(1L, CLng(New SQLCommand With {.CommandText = "select count(*) from 计划"}.ExecuteScalar()))
        stage.Text = "已确认"
        ' At 已确认 no one may delete, whichever row is current.
        Assert.Equal({"当前状态不支持删除市场"}, Msgs(Sub() b.PerformClick()))
    End Sub

    <Fact>
    Public Sub PlanSubtotalsShowTheGrowthOrDashes()
        Begin()
        Exec("create table 计划 (province text, formerTotalPlanSales real, formerTotalActualSales real, planTotalSales real, 同比计划增长 text, 同比预估增长 text)",
             "insert into 计划 (province, formerTotalPlanSales, formerTotalActualSales, planTotalSales) values ('浙江', 60, 0, 70), ('浙江', 40, 0, 50), ('江苏', 0, 10, 5)")
        Dim f As WinForm.Form = Forms.Add("销量计划数")
        Dim t As Table = Grid("销量计划数_Table1", "Select * From 计划")
        Ctl(Of WinForm.Button)(f, "小计", "A0oN0rAxeVwWswQmU").PerformClick()
        ' Rows(i, True) walks the rows including the subtotal rows, and IsGroup keeps only the
        ' subtotals.
        Dim groups = Enumerable.Range(0, t.Rows.Count(True)).Select(Function(i) t.Rows(i, True)).Where(Function(r) r.IsGroup).ToList()
        Dim zj As Row = groups.First(Function(r) CDbl(r("planTotalSales")) = 120)
        ' For 浙江, (120 - 100) / 100 = 0.2 in 同比计划增长, compared to six decimal places.
        Assert.Equal(0.2, CDbl(zj("同比计划增长")), 6)
        ' With a former actual total of 0 the estimate growth has no base, so "--" is shown
        ' instead.
        Assert.Equal("--", zj("同比预估增长"))
        ' The 江苏 subtotal (planned 5) has a former plan of 0, so its plan growth is "--" as well.
        Assert.Equal("--", groups.First(Function(r) CDbl(r("planTotalSales")) = 5)("同比计划增长"))
    End Sub

    ' J023.SC.4
    <Fact>
    Public Sub SixConditionFilterAddsExactGroupsOnlyWhenFilled()
        Begin()
        Exec("create table 人员 (是否选中 integer, 员工编号 text, 员工姓名 text, 公司邮箱 text, 省份 text, 城市 text, 劳动合同类型 text, 人员类别 text, 职员身份 text, 性别 text)",
             "insert into 人员 values (null, '1', 'O''Neil', '', '浙江', '杭州', '', '', '销售', '男'), (0, '2', '张三', '', '浙江', '宁波', '', '', '销售', '女'), (1, '3', '张四', '', '浙江', '杭州', '', '', '销售', '男')")
        Dim f As WinForm.Form = Forms.Add("通报管理_选择人员")
        For Each n As String In {"条件一", "条件二", "条件三", "条件四", "条件五", "条件六", "条件汇总"}
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Dim t As Table = Grid("通报管理_选择人员_Table2", "Select * From 人员")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "筛选", "AgJlahByG3M7W6dJz")
        f.Controls("条件一").Text = "浙江"
        ' With only the first condition filled, both unchosen 浙江 rows load, and the chosen row 3
        ' stays out although it is in 浙江.
        b.PerformClick()
        Assert.Equal({"1", "2"}, Col(t, "员工编号"))
        ' The joined condition text starts with the not-chosen test and then a group of column
        ' matches for the first condition. The handler both applies the text and writes it to
        ' 条件汇总.
        Assert.StartsWith("(是否选中 is null or 是否选中 <> 1 ) and (员工编号 like '%浙江%'", f.Controls("条件汇总").Text)
        f.Controls("条件四").Text = "女"
        ' A second filled condition is combined with the first, so only the female 浙江 row remains.
        b.PerformClick()
        Assert.Equal({"2"}, Col(t, "员工编号"))
        f.Controls("条件四").Text = ""
        f.Controls("条件二").Text = "O'N"
        ' Emptying 条件四 drops its group. The quoted text in 条件二 matches the apostrophe name without
        ' breaking the filter.
        b.PerformClick()
        Assert.Equal({"1"}, Col(t, "员工编号"))
    End Sub

    ' J023.SC.5
    <Fact>
    Public Sub ExpenseInputsRecomputeTheTotalAndApprovals()
        Begin()
        Dim f As WinForm.Form = Forms.Add("W费用管理_编辑")
        Dim names As String() = {"差旅费", "上月扣款", "电话费", "培训费用", "市内交通", "其他", "维护费_办事处房租", "维护费_办事处押金", "维护费_市场维护费", "一级营销中心审核金额", "二级财务专员审核金额", "三级财务主管审核金额", "出纳实际支付金额", "非凭卡消费金额", "餐费补助", "市内交通标准", "电话费标准", "合计", "百分比"}
        For Each n As String In names
            ' All nineteen boxes share the one handler, so a change in any input recomputes the
            ' total and the approval amounts.
            Ctl(Of WinForm.NumericComboBox)(f, n, "Az9nhoFcu8vJ3Sxmj", "ValueChanged")
        Next
        f.Controls("差旅费").Text = "120.5"
        f.Controls("电话费").Text = "30"
        f.Controls("维护费_市场维护费").Text = "200"
        f.Controls("非凭卡消费金额").Text = "50"
        f.Controls("电话费").Raise("ValueChanged")
        ' The total is 120.5 + 30 + 200 = 350.5, and 非凭卡消费金额 is not part of it.
        Assert.Equal(350.5, f.Controls("合计").Value)
        ' Each of the four approval amounts takes the new total.
        Assert.All({"一级营销中心审核金额", "二级财务专员审核金额", "三级财务主管审核金额", "出纳实际支付金额"}, Sub(n) Assert.Equal(350.5, f.Controls(n).Value))
        ' These inputs give 0.25 for 百分比, which is 50 (非凭卡消费金额) over 200 (维护费_市场维护费).
        Assert.Equal(0.25, f.Controls("百分比").Value)
        f.Controls("合计").Value = "1"
        f.Controls("合计").Raise("ValueChanged")
        ' Typing over 合计 and raising its event does not carry 1 into the payment amount, which
        ' stays at the total computed from the parts.
        Assert.Equal(350.5, f.Controls("出纳实际支付金额").Value)
    End Sub

    ' J023.SALES.1
    <Fact>
    Public Sub ReportVoidNeedsUnsentRowsAndPassesTheirIds()
        Begin()
        ' The rows are failed, unsent and sent, one of each. Only the first two may be voided.
        Exec("create table 邮件 (id integer, status text)", "insert into 邮件 values (5, '发送失败'), (9, '未发送'), (11, '发送成功')")
        Dim f As WinForm.Form = Forms.Add("销售模块_报量邮件")
        Forms.Add("销售模块_报量邮件作废")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "作废", "AEhMGZHqUxvOBb2iQ")
        Dim t As Table = Grid("销售模块_报量邮件_Table1", "Select * From 邮件")
        t.Rows(0).Checked = True
        t.Rows(2).Checked = True
        ' Any ticked sent row refuses the whole void.
        Assert.Equal({"发送成功的数据无法作废!作废的数据请勿重复作废!"}, Msgs(Sub() b.PerformClick()))
        t.Rows(2).Checked = False
        t.Rows(1).Checked = True
        Msgs(Sub() b.PerformClick(), Windows.Forms.DialogResult.Yes)
        ' The two voidable ids are joined with a comma and passed to the void form, which opens.
        Assert.Equal("5,9", Vars("窗口传递参数文本"))
        Assert.True(Forms("销售模块_报量邮件作废").Opened)
    End Sub

    <Fact>
    Public Sub SalesStatisticsGroupsTheChosenColumns()
        Begin()
        Exec("create table 销量 (province text, city text, staffId text, staffName text, cd1Num real, cd2Num real, cd3Num real, cd4Num real, cd5Num real, moneyTotal real)",
             "insert into 销量 values ('浙江', '杭州', '1', '甲', 1, 0, 0, 0, 0, 10), ('浙江', '宁波', '1', '甲', 2, 0, 0, 0, 0, 20), ('江苏', '南京', '2', '乙', 4, 0, 0, 0, 0, 40)")
        Dim f As WinForm.Form = Forms.Add("销量统计")
        Forms.Add("销量模块_销量统计_统计表")
        Dim agg As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "aggregate")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "统计", "统计_Click")
        Grid("销量统计_Table1", "Select * From 销量")
        ' With no columns chosen in aggregate the click gives one message.
        Assert.Equal({"请先选择要统计的列"}, Msgs(Sub() b.PerformClick()))
        agg.Text = "省份,员工"
        b.PerformClick()
        ' The grouped result lands in a data table named 销量统计表2, which the statistics form opens
        ' on.
        Dim stats As DataTable = DataTables("销量统计表2")
        Assert.Equal(2, stats.DataRows.Count)
        Dim zj As DataRow = stats.DataRows.First(Function(r) CStr(r("province")) = "浙江")
        ' The 浙江 group sums cd1Num 1 + 2 = 3 and moneyTotal 10 + 20 = 30 and keeps the staff
        ' columns.
        Assert.Equal({"1", "甲", "3", "30"}, {CStr(zj("staffId")), CStr(zj("staffName")), CStr(zj("cd1Num")), CStr(zj("moneyTotal"))})
        Assert.True(Forms("销量模块_销量统计_统计表").Opened)
    End Sub

    ' J023.SALES.2
    <Fact>
    Public Sub QuestionTreeLoadsByStatusNewestFirst()
        Begin()
        Exec("create table 销售模块_有问必答 (_Identify integer primary key, 处理状态 text, 提问日期 text)",
             "insert into 销售模块_有问必答 (处理状态, 提问日期) values ('已处理', '2024-01-01'), ('待处理', '2024-02-01'), ('已处理', '2024-03-01')")
        Dim f As WinForm.Form = Forms.Add("管理者建议")
        Dim tree As WinForm.TreeView = Ctl(Of WinForm.TreeView)(f, "TreeView1", "AqhuUM1Xke3OMoHfr", "NodeMouseClick")
        ' The form's table is built on the same data table as the module grid, so filtering
        ' through either shows the same rows.
        Dim t As Table = Host.AddTable("管理者建议_Table1", Grid("销售模块_有问必答", "Select * From 销售模块_有问必答").DataTable)
        tree.Raise("NodeMouseClick", tree.Nodes.Add("已处理"))
        ' The 已处理 node loads only handled questions, the later 提问日期 first.
        Assert.Equal({"2024-03-01", "2024-01-01"}, Col(t, "提问日期"))
        ' The 显示全部问题 node loads every question whatever its status.
        tree.Raise("NodeMouseClick", tree.Nodes.Add("显示全部问题"))
        Assert.Equal(3, t.Rows.Count)
    End Sub

    <Fact>
    Public Sub MunicipalityClearsAndHidesTheDistrict()
        Begin()
        Exec("create table 基础档案_行政区域 (省 text, 市 text, 区 text)")
        Dim f As WinForm.Form = Forms.Add("客户信息")
        Dim city As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "City1", "City1_ButtonClick", "ButtonClick")
        Dim district As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "District1")
        Dim province As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "Province1")
        province.Value = "北京市"
        ' Province and city are both 北京市, the case where the city level has no districts of its
        ' own.
        city.Value = "北京市"
        district.Value = "东城区"
        city.Raise("ButtonClick")
        ' For that province the button clears both the city and the district and hides the
        ' district box.
        Assert.Null(city.Value)
        Assert.Null(district.Value)
        Assert.False(district.Visible)
        province.Value = "浙江省"
        city.Raise("ButtonClick")
        ' A province of another kind shows the district box again.
        Assert.True(district.Visible)
    End Sub

    ' J023.SALES.3
    <Fact>
    Public Sub ChanghaoStockOpensForAnyOfTheFourRights()
        ' This grant is one of the four permissions that open the stock form. The helper checks
        ' the open, the repeat-click guard and the refusal.
        OpensOnceWithTheRight("【商务_销售_商务销售管理_营销中心】", "销售模块_畅皓进销存", "AtHqxanMUWsX2EsVU")
    End Sub

    ' J023.SALES.4
    <Fact>
    Public Sub CommissionSplitPassesTheRowOnYes()
        Begin()
        Exec("create table 提成 (id integer, staffName text, staffId text, hospital text, office text)", "insert into 提成 values (42, '甲', '1', '院', '科')")
        Dim f As WinForm.Form = Forms.Add("销售模块_销售提成计算")
        Forms.Add("销售模块_销售提成计算_拆分计算")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "拆分", "ABCtvWGkJZW021jO5")
        Dim t As Table = Grid("销售模块_销售提成计算_Table1", "Select * From 提成")
        ' The confirmation names staff and id, then hospital and office, in brackets. No stops
        ' before anything opens.
        Assert.Equal({"是否需要拆分【甲(1)】【院(科)】？"}, Msgs(Sub() b.PerformClick(), Windows.Forms.DialogResult.No))
        Assert.False(Forms("销售模块_销售提成计算_拆分计算").Opened)
        Msgs(Sub() b.PerformClick(), Windows.Forms.DialogResult.Yes)
        ' Yes passes the row's id through the numeric parameter variable before opening the split
        ' form.
        Assert.Equal(42, CInt(Vars("窗口传递参数数字")))
        Assert.True(Forms("销售模块_销售提成计算_拆分计算").Opened)
        ' Deleting the only row leaves the grid without a current row, the case that must give the
        ' select-first message.
        t.DataTable.DataRows(0).Delete()
        Assert.Equal({"请先选中需要拆分的数据！"}, Msgs(Sub() b.PerformClick()))
    End Sub

    ' J023.FLOW.1
    <Fact>
    Public Sub FlowDetailLoadsThePassedPeriodAndDistributors()
        Begin()
        ' Only the first two rows are used and fall in the passed month. The third is not in use
        ' and the fourth is in April.
        Exec("create table 流向 (beUsed integer, belongedYear text, belongedMonth text, firstSalor text, secondSalor text, thirdSalor text, drugNameOrigin text, cNum real, drugName text, province text, directionDate text)",
             "insert into 流向 values (1, '2024', '3', 'A', 'B''', 'C', '', 1, '', '', '2024-03-01'), (1, '2024', '3', 'A', 'B''', 'C', '', 2, '', '', '2024-03-09'), (0, '2024', '3', 'A', 'B''', 'C', '', 3, '', '', '2024-03-05'), (1, '2024', '4', 'A', 'B''', 'C', '', 4, '', '', '2024-04-01')")
        Dim f As WinForm.Form = Forms.Add("流向明细")
        f.Bind("AfterLoad", "AovSR46rtmsVLRoY5")
        Dim t As Table = Host.AddTable("流向明细_Table1", "", "Select * From 流向")
        ' The parameter holds year, month and three distributor names separated by "|". The second
        ' name carries a quote that must survive the query.
        Vars("窗口传递参数文本") = "2024|3|A|B'|C"
        f.Open()
        ' The matching rows come newest directionDate first, so cNum 2 comes before 1.
        Assert.Equal({"2", "1"}, Col(t, "cNum"))
        ' The handler also sets display captions, as the first distributor column shows.
        Assert.Equal("配送商业", t.Cols("firstSalor").Caption)
    End Sub

    ' J023.FLOW.2
    <Fact>
    Public Sub ThirdLevelMatchingNeedsARightAndIgnoresARepeat()
        ' This grant is one of those the matching form accepts. The helper checks the open, the
        ' repeat-click guard and the refusal.
        OpensOnceWithTheRight("【商务_销售_商务销售管理_协调主管】", "商务模块_流向管理新_三级分销匹配", "AbBuso1g3Xu3XwaLA")
    End Sub

    ' J023.FLOW.3
    <Fact>
    Public Sub ShipmentsByCustomerFillFromU8WithTheCodeQuoted()
        Dim dir As String = Begin()
        ' The handler queries through the connection named here, pointed at the session's data.db.
        Connections.Add("用友数据源", Path.Combine(dir, "data.db"))
        Dim keys As String = "cDLCode, dDate, cCusName, cSOCode, cCusDefine1, cDepName, moneySum, changdi1, changdi2, changdi3, changdi4, changdi5, dianci, bloodPrick, discountSum, cSTName, customerType"
        ' Two customers exist, and the code of the first contains a quote, the code the form asks
        ' for.
        Exec("create table customer (cCusCode text, " & keys & ")", "insert into customer (cCusCode, cDLCode, moneySum) values ('O''1', 'D1', 10), ('2', 'D2', 20)")
        Dim f As WinForm.Form = Forms.Add("按客户发货")
        Ctl(Of WinForm.TextBox)(f, "y").Value = 2024
        Ctl(Of WinForm.TextBox)(f, "m").Value = 3
        Ctl(Of WinForm.TextBox)(f, "cCusCode").Text = "O'1"
        ' The sql box holds the query with 条件 in its where clause, and the handler supplies the
        ' customer and period conditions for it.
        Ctl(Of WinForm.TextBox)(f, "sql").Text = "select " & keys & " from customer where 条件"
        ' The header text lists column names, each followed by a number, separated by "|".
        Ctl(Of WinForm.TextBox)(f, "header").Text = "cDLCode|80|moneySum|60"
        Dim t As Table = Host.AddTable("按客户发货_Table1", "", "Select 1 As x")
        Ctl(Of WinForm.Button)(f, "查询", "AEgEpGiyYk9RwgS6Q").PerformClick()
        ' Only the quoted customer's dispatch comes back.
        Assert.Equal({"D1"}, Col(t, "cDLCode"))
        ' The handler also gives the loaded column its display caption.
        Assert.Equal("发货单号", t.Cols("cDLCode").Caption)
    End Sub

    ' J023.BIZ.1
    <Fact>
    Public Sub RequisitionDosageSetsTheUseDateAndTotal()
        Begin()
        Dim f As WinForm.Form = Forms.Add("商务模块_畅迪领料_新增领料")
        Ctl(Of WinForm.DateTimePicker)(f, "日期").Value = #3/1/2024#
        ' The counts for the five sizes add up to 4, the total the handler must show.
        Dim counts As Integer() = {1, 0, 0, 2, 1}
        For i As Integer = 1 To 5
            Ctl(Of WinForm.NumericComboBox)(f, "畅迪" & i & "号", "A39xbp3V4iQdiIJj7", "ValueChanged").Value = counts(i - 1)
        Next
        Dim useDate As WinForm.DateTimePicker = Ctl(Of WinForm.DateTimePicker)(f, "预计用药时间")
        Dim total As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "总数量")
        ' Raising the event on one box is enough. The handler reads all five boxes, not only the
        ' one that changed.
        f.Controls("畅迪4号").Raise("ValueChanged")
        ' For these counts the use date lands 56 days after the picked date.
        Assert.Equal(#3/1/2024#.AddDays(56), useDate.Value)
        Assert.Equal(4, CInt(total.Value))
    End Sub

    <Fact>
    Public Sub OaRequisitionReloadClearsTheSearchAndKeepsTheForm()
        Begin()
        Exec("create table 领料 (OAform text, createTime text)", "insert into 领料 values ('O''A', '2024-01-01'), ('O''A', '2024-02-01'), ('B', '2024-03-01')")
        Dim f As WinForm.Form = Forms.Add("OA领料单")
        For Each n As String In {"st", "et", "hname", "username"}
            ' Every search box starts filled, so the refresh must be seen to empty them.
            Ctl(Of WinForm.TextBox)(f, n).Value = "x"
        Next
        ' The OA form's key contains a quote, and it is the one value the refresh keeps as its
        ' filter.
        Ctl(Of WinForm.TextBox)(f, "thisOAForm").Value = "O'A"
        Dim t As Table = Host.AddTable("OA领料单_Table1", "", "Select * From 领料")
        Ctl(Of WinForm.Button)(f, "刷新", "刷新_AfterRowSelect").PerformClick()
        ' Only the two rows of that form load, newest createTime first.
        Assert.Equal({"2024-02-01", "2024-01-01"}, Col(t, "createTime"))
        ' The search boxes are reset to null, not to empty text.
        Assert.Null(f.Controls("hname").Value)
    End Sub

    ' J023.YYW.1
    <Fact>
    Public Sub PointsSyncNeedsEveryRowMatchedThenSendsEachMonth()
        Begin()
        Exec("create table 积分 (医生id text, 年度 integer, 月份 integer, 易积分 real, 匹配结果 text, 同步结果 text)",
             "insert into 积分 (医生id, 年度, 月份, 易积分, 匹配结果) values ('D1', 2024, 3, 12.5, '匹配成功'), ('D2', 2024, 4, 3, '未匹配')")
        Dim t As Table = Grid("医易网易积分", "Select * From 积分")
        Ctl(Of WinForm.ProgressBar)(Forms.Add("进度条"), "ProgressBar1")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(Forms.Add("医易网_易积分数据"), "同步", "Ajds5tpqV51UwXAHo")
        Using yyw As New YywApi.YywServer
            ' The client and secret registered on the local server are the ones the handler signs
            ' its calls with.
            yyw.AddClient(YYWClient, YYWSecret)
            YYWApiHost = yyw.Url
            Assert.Equal({"存在未匹配成功的数据,请先校验数据"}, Msgs(Sub() b.PerformClick()))
            ' The refusal also moves the grid to the first unmatched row, here row 1.
            Assert.Equal(1, t.Position)
            ' Nothing is sent while any row is unmatched.
            Assert.Empty(yyw.Points)
            t.Rows(1)("匹配结果") = "匹配成功"
            b.PerformClick()
            ' Each row's points are sent under the doctor id and the year and month written as
            ' yyyyMM.
            Assert.Equal(12.5D, yyw.Points("D1|202403"))
            Assert.Equal(3D, yyw.Points("D2|202404"))
        End Using
        ' After the run each row records 成功 in 同步结果.
        Assert.Equal({"成功", "成功"}, Col(t, "同步结果"))
    End Sub

    <Fact>
    Public Sub PointsImportCancelledKeepsTheStoredPoints()
        Begin()
        Exec("create table 积分 (_Identify integer primary key, 医生id text)", "insert into 积分 (医生id) values ('D1')")
        Grid("医易网易积分", "Select * From 积分")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(Forms.Add("医易网_易积分数据"), "导入", "At74wRgHQN1ZJ7snh")
        ' The import is run with no file chosen. The stored row must stay, so cancelling does not
        ' clear the table first.
        Part025Tests.ChoosingFile(Nothing, Sub() b.PerformClick())
        Assert.Equal(1L, CLng(New SQLCommand With {.CommandText = "select count(*) from 积分"}.ExecuteScalar()))
    End Sub

    ' J023.ASSET.1
    <Fact>
    Public Sub KeeperChoiceLoadsTheKeepersAssetsOrTheUnkept()
        Begin()
        Exec("create table 资产 (名称 text, sKeeperStaffId text, sState text, beDel integer)",
             "insert into 资产 values ('a', '12''3', '正常', 0), ('b', '12''3', '报废', 0), ('c', null, '正常', 0), ('d', '9', '正常', 0)")
        Dim f As WinForm.Form = Forms.Add("固定资产管理_保管人")
        Dim keeper As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "保管人", "AtouEkowYdm1y60vM", "TextChanged")
        Dim t As Table = Host.AddTable("固定资产管理_保管人_Table1", "", "Select * From 资产")
        ' The keeper text is a name and an id separated by "|", and only the id after the bar is
        ' used. The quote in it must reach the query intact.
        keeper.Text = "name|12'3"
        keeper.Raise("TextChanged")
        ' The keeper's scrapped asset is left out, leaving a.
        Assert.Equal({"a"}, Col(t, "名称"))
        ' An empty id after the bar selects the assets with no keeper, which is c.
        keeper.Text = "|"
        keeper.Raise("TextChanged")
        Assert.Equal({"c"}, Col(t, "名称"))
    End Sub

    <Fact>
    Public Sub NewDeviceNumberOnlyWhenNoneYet()
        Begin()
        Dim f As WinForm.Form = Forms.Add("固定资产管理_卡片")
        Forms.Add("固定资产管理_创建新设备编号")
        Dim num As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "newDeviceNum")
        Ctl(Of WinForm.TextBox)(f, "id").Value = 17
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "编号", "Ad17uuJHejXeDwnF5")
        num.Text = "SB01"
        ' Once the device has a number the button refuses, and the numbering form stays closed.
        Assert.Equal({"已生成编号,无法修改"}, Msgs(Sub() b.PerformClick()))
        Assert.False(Forms("固定资产管理_创建新设备编号").Opened)
        num.Text = ""
        b.PerformClick()
        ' With the number box empty, the device id 17 is passed through the numeric parameter
        ' variable before the numbering form opens.
        Assert.Equal(17, CInt(Vars("窗口传递参数数字")))
        Assert.True(Forms("固定资产管理_创建新设备编号").Opened)
    End Sub

    ' J023.WH.1
    <Fact>
    Public Sub StockSearchMatchesAnyKeyColumnAndCanDropZeroStock()
        Begin()
        Exec("create table 库存 (cInvName text, cInvStd text, alias text, CAS text, cInvNum real)",
             "insert into 库存 values ('乙醇', '500ml', '', '', 0), ('甲醇', '', '乙醇替代', '', 3), ('水', '', '', '', 5)")
        Dim f As WinForm.Form = Forms.Add("仓库管理_库存")
        Dim zero As WinForm.CheckBox = Ctl(Of WinForm.CheckBox)(f, "不含0库存数据")
        Dim box As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "搜索", "AF247FpT2nSpwHKZK", "TextChanged")
        Dim t As Table = Grid("仓库管理_库存_Table2", "Select * From 库存")
        box.Text = "乙醇"
        box.Raise("TextChanged")
        ' The search covers both the name and the alias, so both matching rows load.
        Assert.Equal({"乙醇", "甲醇"}, Col(t, "cInvName"))
        zero.Checked = True
        box.Raise("TextChanged")
        ' With the zero-stock box ticked, the same search drops the row whose stock is 0.
        Assert.Equal({"甲醇"}, Col(t, "cInvName"))
    End Sub

    <Fact>
    Public Sub StockMovementsLoadThePassedWarehouseItemAndBatch()
        Begin()
        Exec("create table 变动 (wId integer, cInvId integer, batchNum text, logType text, fType text, cInvName text, cInvStd text, cInvNum real, cInvNumStorage real, formNum text, createTime text, cInvUnit text)",
             "insert into 变动 (wId, cInvId, batchNum, createTime) values (3, 17, 'B01', '2024-01-01'), (3, 17, 'B01', '2024-02-01'), (3, 17, 'B02', '2024-03-01'), (4, 17, 'B01', '2024-04-01')")
        Dim f As WinForm.Form = Forms.Add("仓库管理_库存变动")
        f.Bind("AfterLoad", "AHsSlPMUQZlS4WwtN")
        Dim t As Table = Grid("仓库管理_库存变动_Table1", "Select * From 变动")
        ' The parameter holds warehouse, item and batch separated by "|".
        Vars("窗口传递参数文本") = "3|17|B01"
        f.Open()
        ' The movements load newest first, and the caption of the running balance column is set.
        Assert.Equal({"2024-02-01", "2024-01-01"}, Col(t, "createTime"))
        Assert.Equal("余量", t.Cols("cInvNumStorage").Caption)
    End Sub

    ' J023.ADMIN.1
    <Fact>
    Public Sub U8ReceiptsNeedBothDatesAndLoadThePeriod()
        Begin()
        ' The dates are joined into the SQL as the culture writes them, and ISO text lets them
        ' compare with the stored values.
        IsoDates()
        Exec("create table 入库 (cCode text, cEnterTime text, cVenName text, cInvCode text, cInvName text, cInvUnit text, cInvStd text, cInvNum real, cInvCompany text)",
             "insert into 入库 (cCode, cEnterTime) values ('R1', '2024-01-05'), ('R2', '2024-01-20'), ('R3', '2024-03-01'), ('R4', '2024-01-31 10:00:00')")
        Dim f As WinForm.Form = Forms.Add("行政模块_采购_用友入库单")
        Dim d1 As WinForm.DateTimePicker = Ctl(Of WinForm.DateTimePicker)(f, "dDateStart"), d2 As WinForm.DateTimePicker = Ctl(Of WinForm.DateTimePicker)(f, "dDateEnd")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "查询", "ARu17xSLj0O5yrf8J")
        Dim t As Table = Grid("行政模块_采购_用友入库单_Table1", "Select * From 入库")
        d1.Value = #1/1/2024#
        ' With only the start date chosen the query is refused.
        Assert.Equal({"请选择起止日期"}, Msgs(Sub() b.PerformClick()))
        d2.Value = #1/31/2024#
        b.PerformClick()
        ' The range keeps R1, R2 and the late-day R4 and drops R3. Rows come latest entry first,
        ' so the end day is included in full.
        Assert.Equal({"R4", "R2", "R1"}, Col(t, "cCode"))
        Assert.Equal("入库单号", t.Cols("cCode").Caption)
    End Sub

    ' J023.ADMIN.1
    <Fact>
    Public Sub LinkedU8QueryLoadsTheOrdinaryPurchasesWithOrWithoutAFilter()
        ' The handler reads the data source name from the form's 数据源 box, so the connection is
        ' registered under that same name.
        Connections.Add("UFDATA_001", Path.Combine(Begin(), "data.db"))
        Exec("create table rdrecord01 (id integer, cbustype text)", "create table rdrecords01 (id integer, autoId integer, cInvCode text)", "create table 入库 (id integer)",
             "insert into rdrecord01 values (1, '普通采购'), (2, '委外'), (3, '普通采购')", "insert into rdrecords01 (id, cInvCode) values (1, 'I1'), (2, 'I2'), (3, 'I3')")
        Dim f As WinForm.Form = Forms.Add("行政模块_采购_用友入库单")
        For Each n As String In {"dDateStart", "dDateEnd", "cInvCode", "数据源", "sql"}
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        f.Controls("数据源").Text = "UFDATA_001"
        ' The query text carries *条件* where the handler places its conditions.
        f.Controls("sql").Text = "Select rdrecords01.cInvCode As cInvCode From rdrecord01 Inner Join rdrecords01 On rdrecords01.id = rdrecord01.id Where *条件*"
        Dim t As Table = Grid("行政模块_采购_用友入库单_Table1", "Select * From 入库")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "联动查询", "联动查询_Click")
        Msgs(Sub() b.PerformClick())
        ' With no item code given, only the two ordinary purchases load.
        Assert.Equal({"I1", "I3"}, Col(t, "cInvCode"))
        f.Controls("cInvCode").Value = "I3"
        Msgs(Sub() b.PerformClick())
        ' An item code narrows the load to that item.
        Assert.Equal({"I3"}, Col(t, "cInvCode"))
    End Sub

    ' J023.ADMIN.2
    <Fact>
    Public Sub ArchiveKeepsArchivedRowsAndEditModeLocksTheTools()
        Begin()
        Exec("create table 档案 (_Identify integer primary key, 状态 text)", "insert into 档案 (状态) values ('已归档'), ('未归档')")
        Dim f As WinForm.Form = Forms.Add("行政模块_档案管理")
        Dim del As WinForm.Button = Ctl(Of WinForm.Button)(f, "删除", "Ae4kK42Cl6jJsdRMb")
        Dim t As Table = Grid("行政模块_档案管理_Table1", "Select * From 档案")
        ' The grid starts on the archived row, so the delete is refused.
        Assert.Equal({"已归档数据无法删除,如需删除请先撤销归档"}, Msgs(Sub() del.PerformClick()))
        t.Position = 1
        ' The unarchived row is deleted, leaving only the archived one in the database.
        del.PerformClick()
        Assert.Equal({"已归档"}, New SQLCommand With {.CommandText = "select 状态 from 档案"}.ExecuteReader().DataRows.Select(Function(r) CStr(r("状态"))))
        Dim tools As String() = {"清除未归档数据", "导入数据", "导出数据", "归档", "撤销归档", "增加", "进入编辑模式", "退出编辑模式"}
        For Each n As String In tools
            Ctl(Of WinForm.Button)(f, n)
        Next
        ' The edit-mode button gets its handler after the other tool buttons exist, because the
        ' handler enables and disables them by name.
        f.Controls("进入编辑模式").Bind("Click", "编辑_Click")
        f.Controls("进入编辑模式").PerformClick()
        Assert.True(t.AllowEdit)
        ' In edit mode the grid allows editing, and of the tools and the delete button only the
        ' exit button stays enabled.
        Assert.Equal({"退出编辑模式"}, tools.Concat({"删除"}).Where(Function(n) f.Controls(n).Enabled))
    End Sub

    <Fact>
    Public Sub RetentionChoiceBecomesADate()
        Begin()
        Dim f As WinForm.Form = Forms.Add("行政模块_档案管理_增加三类")
        Dim keep As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "保存有效期", "AnoKC4o98LKj4nGxE", "SelectedIndexChanged")
        ' The combo list has three choices, in this order: 5年, 15年 and 永久.
        keep.ComboList = "5年|15年|永久"
        keep.SelectedIndex = 1
        keep.Raise("SelectedIndexChanged")
        ' Choosing 15年 sets the value to today plus fifteen years.
        Assert.Equal(Today.AddYears(15), CDate(keep.Value))
        keep.SelectedIndex = 2
        keep.Raise("SelectedIndexChanged")
        ' Choosing 永久 clears the value to null, meaning no end date.
        Assert.Null(keep.Value)
    End Sub

    ' J023.ADMIN.3
    <Fact>
    Public Sub AccountMailTemplateFillsTheStaffsNameNumberAndPassword()
        Begin()
        ' The two keys are set before the password is stored below, so the handler decrypts with
        ' the same pair that encrypted it.
        staffPasswordKey1 = "k1"
        staffPasswordKey2 = "k2"
        Exec("create table 模版 (标题 text, 内容 text)", "insert into 模版 values ('*员工姓名*的账号', '工号*员工工号*,密码*员工密码*')",
             "create table 开通 (员工姓名 text, 员工编号 text, 员工密码 text)", "insert into 开通 values ('张三', 'E1', '" & EncryptText("pw'1", staffPasswordKey1, staffPasswordKey2) & "')")
        Grid("ZM_基础档案_邮件模版", "Select * From 模版")
        Grid("协作系统开通_Table2", "Select * From 开通")
        Dim f As WinForm.Form = Forms.Add("协作系统开通_邮件")
        f.Bind("AfterLoad", "AB6hWxOLOO9qxy3Mt")
        Ctl(Of WinForm.WebBrowser)(f, "WebBrowser1")
        Dim title As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "邮件标题"), body As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "textbox1")
        ' Opening without Vars("r") set is refused with one message.
        Assert.Equal({"错误的参数传递!"}, Msgs(Sub() f.Open()))
        f.Close()
        ' r selects which row of the grid the mail is for, here the first.
        Vars("r") = 0
        f.Open()
        ' The markers in title and body are replaced by the row's name and number and by the
        ' decrypted password.
        Assert.Equal({"张三的账号", "工号E1,密码pw'1"}, {title.Text, body.Text})
        ' The open also starts the form's timer.
        Assert.True(f.TimerEnabled)
    End Sub

    <Fact>
    Public Sub InStockPhonesAreLoadedAndCounted()
        Begin()
        Exec("create table 手机 (手机状态 text)", "insert into 手机 values ('在库'), ('在库'), ('借出')")
        Host.AddTable("内勤模块_手机及卡号管理_Table1", "", "Select * From 手机")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(Forms.Add("手机管理"), "在库", "AZice6Z1FxSyHR55F")
        ' Two of the three phones are in stock, and the count appears in the message.
        Assert.Equal({"当前共有在库手机2部"}, Msgs(Sub() b.PerformClick()))
    End Sub

    ' J023.EXPRESS.1
    <Fact>
    Public Sub RecipientLookupFillsTheAddressAndSplitsIt()
        Begin()
        Exec("create table 通讯录 (姓名 text, 在职状态 text, 地址 text, 公司电话 text, 个人电话 text, 省份 text)",
             "insert into 通讯录 values ('O''Neil', '在职', '广东省深圳市南山区科技园', '0755', '138', '广东'), ('李四', '离职', '浙江省杭州市西湖区', '', '', '浙江')",
             "create table 快递 (收件人 text, 收件地址 text, 收件人联系电话 text, 区域 text, 收件省 text, 收件市 text, 收件区 text, 快递公司 text)",
             "insert into 快递 (收件人, 快递公司) values ('O''Neil', 'shunfeng')")
        Grid("直销系统_销售通讯录", "Select * From 通讯录")
        Dim t As Table = Grid("直销系统_快递管理", "Select * From 快递")
        Dim f As WinForm.Form = Forms.Add("直销系统_快递管理_编辑")
        ' The handler looks up the recipient named in the current express row.
        Ctl(Of WinForm.Button)(f, "查找", "Ag1um0Hz0PsyWPvaC").PerformClick()
        ' The address is split into province, city and district without their 省/市/区 suffixes, and
        ' the two phones are joined with "/".
        Assert.Equal({"广东", "深圳", "南山", "0755/138"}, {t.Current("收件省"), t.Current("收件市"), t.Current("收件区"), t.Current("收件人联系电话")})
        t.Current("收件人") = "李四"
        ' A recipient who has left, or is not listed, gives one message.
        Assert.Equal({"不存在该员工,或该员工已离职"}, Msgs(Sub() f.Controls("查找").PerformClick()))
        Forms.Add("顺风快递单")
        Dim print As WinForm.Button = Ctl(Of WinForm.Button)(f, "打印", "ApFA8n6LudlNv9dzk")
        ' For the express company shunfeng the print button opens that slip form.
        print.PerformClick()
        Assert.True(Forms("顺风快递单").Opened)
        t.Current("快递公司") = "ems"
        ' Any other express company is refused, since no slip template exists for it.
        Assert.Equal({"开发中,尚未支持该家快递单模板!"}, Msgs(Sub() print.PerformClick()))
    End Sub

    ''' <summary>An .xls file in the session's folder whose first sheet holds the rows of text given.</summary>
    Private Shared Function Workbook(ByVal name As String, ByVal rows As String()()) As String
        ' The file goes into the project folder, which the handlers' file dialogs then receive as
        ' the chosen path.
        Dim file As String = Path.Combine(ProjectPath, name)
        ' HSSF writes the older binary .xls format.
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim sheet As NPOI.SS.UserModel.ISheet = book.CreateSheet("Sheet1")
        For r As Integer = 0 To rows.Length - 1
            Dim line As NPOI.SS.UserModel.IRow = sheet.CreateRow(r)
            For c As Integer = 0 To rows(r).Length - 1
                ' Every cell is written as text, so dates and amounts in the test rows reach the
                ' importer as strings.
                line.CreateCell(c).SetCellValue(rows(r)(c))
            Next
        Next
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using
        Return file
    End Function

    ' J023.FIN.1
    <Fact>
    Public Sub StatementImportReadsTheAccountSheetUntilTheFirstNonDate()
        Begin()
        ' The first row holds the account number and the account name, the second holds the
        ' headers, and the date rows end at 合计. A date row after that line must not be imported.
        Dim file As String = Workbook("statement.xls", {New String() {"查询账号:", "6222", "户名:", "O'Hara公司"}, New String() {"交易日期", "金额(元)", "摘要"},
                                  New String() {"2024-03-01", "100", "a"}, New String() {"2024-03-02", "200", "b"}, New String() {"合计", "300", ""}, New String() {"2024-03-03", "1", "c"}})
        Dim f As WinForm.Form = Forms.Add("银行流水")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "导入", "AGGgNZTk9S4UpGs0E")
        Dim t As Table = Grid("银行流水_Table1", "Select 1 As x")
        ' A cancelled dialog must leave the grid without columns.
        Part025Tests.ChoosingFile(Nothing, Sub() b.PerformClick())
        Assert.Equal(0, t.DataTable.DataCols.Count)
        Part025Tests.ChoosingFile(file, Sub() b.PerformClick())
        ' The two rows before 合计 load. The header 金额(元) becomes a column named 金额, and the row
        ' after 合计 is not read.
        Assert.Equal({"100", "200"}, Col(t, "金额"))
        ' The account name from the first row, quote included, and the account number are copied
        ' into each row.
        Assert.Equal({"O'Hara公司", "6222"}, {t.Rows(1)("companyName"), t.Rows(1)("bankNum")})
    End Sub

    ' J023.SYS.1
    <Fact>
    Public Sub DeletingAPermissionStripsItsTokenEverywhere()
        Begin()
        Exec("create table 权限目录 (_Identify integer primary key, 分组 text, 模块 text, 窗口 text, 权限 text)",
             "insert into 权限目录 (分组, 模块, 窗口, 权限) values ('劳资', '日常', '档案', '打开'), ('劳资', '日常', '档案', '')",
             "create table 权限集 (_Identify integer primary key, 权限集 text)", "insert into 权限集 (权限集) values ('【劳资_日常_档案_打开】【x】'), ('【y】')")
        Dim f As WinForm.Form = Forms.Add("权限管理")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "删除", "A6vo1TprCmUpHqT6h")
        Dim t As Table = Grid("权限管理_Table1", "Select * From 权限目录")
        Dim grants As Table = Grid("权限管理_Table2", "Select * From 权限集")
        ' Deleting the first catalog row removes its token from every permission set that holds
        ' it.
        Assert.Equal({"成功删除权限!"}, Msgs(Sub() b.PerformClick()))
        Dim sets = Function() New SQLCommand With {.CommandText = "select 权限集 from 权限集 order by _Identify"}.ExecuteReader().DataRows.Select(Function(r) CStr(r("权限集"))).ToArray()
        Assert.Equal({"【x】", "【y】"}, sets())
        Assert.Equal(1L, CLng(New SQLCommand With {.CommandText = "select count(*) from 权限目录"}.ExecuteScalar()))
        ' After the delete the grant grid shows no rows.
        Assert.Equal(0, grants.Rows.Count)
        grants.DataTable.LoadFilter = ""
        ' Clearing the load filter and loading again brings the grant rows back before the second
        ' delete.
        grants.DataTable.Load()
        ' The second click deletes the remaining catalog row. Its token appears in no set, so the
        ' sets stay as they were.
        Assert.Equal({"成功删除权限!"}, Msgs(Sub() b.PerformClick()))
        Assert.Equal({"【x】", "【y】"}, sets())
        ' With no catalog rows left the click gives one message.
        Assert.Equal({"没有选择的数据!"}, Msgs(Sub() b.PerformClick()))
    End Sub

    <Fact>
    Public Sub TicketToggleCyclesThroughTheViews()
        Begin()
        Exec("create table 工单 (class text, status text, createTime text)", "insert into 工单 values ('需求', '待处理', '1'), ('需求', '处理中', '2'), ('bug', '待处理', '3')")
        Dim f As WinForm.Form = Forms.Add("工单")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "切换", "AuHmcWwG29ROcVABZ")
        Dim t As Table = Grid("工单_Table1", "Select * From 工单")
        ' The caption is set by hand because the handler picks the next view from the button's
        ' current text.
        b.Text = "显示所有"
        Dim views As New List(Of String)
        For i As Integer = 1 To 3
            b.PerformClick()
            ' After each click the test records the new caption and the createTime values the
            ' click loaded.
            views.Add(b.Text & ":" & String.Join(",", Col(t, "createTime")))
        Next
        ' Each click loads a view of the 需求 tickets and relabels the button with the name of the
        ' next view: all as 2,1, pending as 1, in progress as 2, and then the caption returns to
        ' 显示所有.
        Assert.Equal({"显示待处理:2,1", "显示处理中:1", "显示所有:2"}, views)
    End Sub

    ' J023.MAIL.1
    <Fact>
    Public Sub ClosingTheComposerReportsSuccessAndBlanksTheMailVars()
        Begin()
        Dim caller As WinForm.Form = Forms.Add("发邮件的窗口")
        Dim result As WinForm.TextBox = Ctl(Of WinForm.TextBox)(caller, "邮件发送结果")
        Dim f As WinForm.Form = Forms.Add("通用邮件")
        ' The handler runs on AfterClose, so it acts only once the composer has closed.
        f.Bind("AfterClose", "A0jh3NeXBDo25GoEH")
        ' The caller form is named by the variable, which is how the handler knows where to report
        ' the result.
        Vars("邮件发送传递窗口名") = "发邮件的窗口"
        Vars("邮件发送结果") = "成功"
        Vars("收件人") = "a@x.example"
        f.Open()
        f.Close()
        ' A result of 成功 writes "1" into the caller's 邮件发送结果 box.
        Assert.Equal("1", result.Text)
        ' The three mail variables are blanked, so the next composer starts without this mail's
        ' settings.
        Assert.All({"收件人", "邮件发送传递窗口名", "邮件发送结果"}, Sub(n) Assert.Equal("", Vars(n)))
    End Sub

    <Fact>
    Public Sub RecipientTypingSuggestsStaffForTheLastEntry()
        Begin()
        Exec("create table 员工 (员工姓名 text, 公司邮箱 text)", "insert into 员工 values ('zhang', 'z@x'), ('li', 'li@x')")
        Dim f As WinForm.Form = Forms.Add("通用邮件")
        Dim panel As WinForm.GroupBox = Ctl(Of WinForm.GroupBox)(f, "Panel1")
        Dim box As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "收件人", "ATXNlxMyddcw0snZ6", "TextChanged")
        Dim t As Table = Grid("通用邮件_Table1", "Select * From 员工")
        ' Only the entry after the last comma counts as typed, here "zh".
        box.Text = "a@x.com, zh"
        box.Raise("TextChanged")
        Assert.True(panel.Visible)
        ' The suggestion panel shows, and the grid lists the staff whose names start with what was
        ' typed.
        Assert.Equal({"zhang"}, Col(t, "员工姓名"))
        box.Text = "a@x.com, zh@x"
        box.Raise("TextChanged")
        ' Once the last entry contains "@" it counts as an address, and the panel hides.
        Assert.False(panel.Visible)
    End Sub

    ' J023.PROD.1
    <Fact>
    Public Sub ConfluenceOutsideZeroToTwentyIsRefusedElseSaved()
        Begin()
        Dim f As WinForm.Form = Forms.Add("分组优化")
        Dim box As WinForm.NumericComboBox = Ctl(Of WinForm.NumericComboBox)(f, "汇合度", "AgezxHv5ZssDBouNk", "Validating")
        Dim saves As Integer = 0
        Ctl(Of WinForm.Button)(f, "保存", "A5DmEST9kt5r6sDU9")
        For Each v As Double In {-1, 21}
            box.Value = v
            Dim e As ControlEventArgs = Nothing
            ' Values below 0 or above 20 are refused with one message. The event args come back
            ' through the lambda for the test to check.
            Assert.Equal({"汇合度应当在0~20之间(注,汇合度8表示 80%,精度为10%)"}, Msgs(Sub() e = box.Raise("Validating")))
            ' The refusal also sets Cancel, which keeps the focus in the box.
            Assert.True(e.Cancel)
        Next
        ' The form is opened so the test can see the valid case close it.
        f.Open()
        box.Value = 0
        ' A value of 0 is at the lower bound and passes without cancelling.
        Assert.False(CType(box.Raise("Validating"), ControlEventArgs).Cancel)
        ' After the valid value the form is closed.
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub DeviceDetailTakesTheDeviceAndAMonthsRange()
        ' The handler reads captions through DtSourceOne, registered here on the session's
        ' data.db.
        Connections.Add(DtSourceOne, Path.Combine(Begin(), "data.db"))
        Exec("create table 设备 (device_id text, status text)", "create table lyg_table_caption (tableName text, fieldName text, caption text)",
             "insert into lyg_table_caption values ('生产_电力监控_基础数据_Table1', 'device_id', '设备编号')")
        Dim f As WinForm.Form = Forms.Add("生产_电力监控_明细")
        f.Bind("AfterLoad", "AjkrLwNH2pVt4G3uG")
        For Each n As String In {"device_id", "startDate", "endDate"}
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Grid("生产_电力监控_明细_Table1", "Select * From 设备")
        Grid("生产_电力监控_明细_Table2", "Select * From 设备")
        ' The parameter text is the device id.
        Vars("窗口传递参数文本") = "D7"
        f.Open()
        Assert.Equal("D7", f.Controls("device_id").Value)
        ' The timer ticks every 60000 ms, once a minute, and is started.
        Assert.Equal(60000, f.TimerInterval)
        Assert.True(f.TimerEnabled)
        ' The start date defaults to one month before today, compared by date only.
        Assert.Equal(Today.AddMonths(-1), CDate(f.Controls("startDate").Value).Date)
        Assert.Equal("设备编号", Tables("生产_电力监控_明细_Table1").Cols("device_id").Caption)
    End Sub

    ' J023.GEN.1
    <Fact>
    Public Sub CloseAndDelegateButtons()
        Begin()
        Dim f As WinForm.Form = Forms.Add("通用窗口")
        ' The filter button carries the handler that the query button forwards to.
        Ctl(Of WinForm.Button)(f, "筛选", "A5DmEST9kt5r6sDU9")
        Dim delegator As WinForm.Button = Ctl(Of WinForm.Button)(f, "查询", "ABbJyQa5dRNRSyitC")
        f.Open()
        ' Pressing the query button runs the filter button's handler, which closes the form.
        delegator.PerformClick()
        Assert.False(f.Opened)
    End Sub

    ' J023.GEN.2
    <Fact>
    Public Sub KeywordBoxesFilterAnyFieldWithQuotesEscaped()
        Begin()
        Exec("create table 员工 (员工姓名 text, 员工编号 text, storageName text, hName text, staffName text, staffId text)",
             "insert into 员工 values ('王五', 'E1', '', 'O''Hara', '', ''), ('李四', 'W王', '', '', '', ''), ('赵六', 'E3', null, null, null, null)")
        Dim f As WinForm.Form = Forms.Add("员工搜索")
        Dim box As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "搜索", "AKzxfunHemIzuGAaq", "TextChanged")
        Dim t As Table = Grid("员工搜索_Table1", "Select * From 员工")
        box.Text = "王"
        box.Raise("TextChanged")
        ' One keyword is matched against every field, so both rows with 王 load.
        Assert.Equal({"王五", "李四"}, Col(t, "员工姓名"))
        ' The second handler is then bound to the same box for the rest of the test.
        box.Bind("TextChanged", "搜索_TextChanged")
        box.Text = "O'H"
        box.Raise("TextChanged")
        ' A quoted keyword finds the row whose hName contains it.
        Assert.Equal({"王五"}, Col(t, "员工姓名"))
        box.Text = ""
        box.Raise("TextChanged")
        ' Clearing the box leaves the same two rows as the first search.
        Assert.Equal({"王五", "李四"}, Col(t, "员工姓名"))
    End Sub

    ' J023.GEN.3
    <Fact>
    Public Sub GridExportWritesTheVisibleRowsAndOpensTheFile()
        Begin()
        Exec("create table 员工 (姓名 text, 部门 text)", "insert into 员工 values ('甲', 'a'), ('乙', 'b')")
        Dim f As WinForm.Form = Forms.Add("员工导出")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "导出", "ABu0gzjXOmzcKAe6Y")
        Dim t As Table = Grid("员工导出_Table1", "Select * From 员工")
        ' The filter leaves only 乙 visible, which is the row the export must write.
        t.Filter = "部门 = 'b'"
        Dim file As String = Path.Combine(ProjectPath, "out.xls")
        Part025Tests.ChoosingFile(Nothing, Sub() b.PerformClick())
        ' A cancelled dialog writes no file.
        Assert.False(IO.File.Exists(file))
        Part025Tests.ChoosingFile(file, Sub() b.PerformClick())
        Dim sheet As XLS.Sheet = New XLS.Book(file).Sheets("Sheet1")
        Assert.Equal("乙", sheet(1, 1).Text)
        ' The sheet has one data row, for the one visible grid row. The row after it is empty.
        Assert.Equal("", sheet(2, 1).Text)
        ' The handler opens the written file, recorded by the host as a Process.Start call with
        ' its path.
        Assert.Contains("Process.Start(" & file & ")", Host.Ran)
    End Sub

    ' J023.GEN.4
    <Fact>
    Public Sub YearDropDownListsTheNextFourThenBackTo2000()
        Begin()
        Dim f As WinForm.Form = Forms.Add("年份")
        Dim box As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "年", "A1yDqlg7aZg3iA9Nd", "DropDown")
        ' The list is built when the drop-down opens, not when the form loads.
        box.Raise("DropDown")
        Dim y As Integer = Now.Year
        Dim years As String() = box.ComboList.Split("|"c)
        ' The list starts at the current year, then the next four, then counts down from last
        ' year.
        Assert.Equal({y, y + 1, y + 2, y + 3, y + 4, y - 1}.Select(Function(n) CStr(n)), years.Take(6))
        Assert.Equal("2000", years.Last())
        ' The count is five years from now upward plus the years from last year down to 2000. If
        ' the current year were 2030 that would give 5 + 30 = 35 entries.
        Assert.Equal(5 + y - 2000, years.Length)
    End Sub

    ' J023.GEN.5
    <Fact>
    Public Sub ColumnMoveUpRespectsTheLockedColumns()
        Begin()
        Exec("create table 列 (名称 text)", "insert into 列 values ('a'), ('b'), ('c'), ('d')")
        Dim f As WinForm.Form = Forms.Add("通用窗口_自定义表头_新")
        ' With one locked column, row 0 cannot move, and the row just below it cannot move up into
        ' it.
        Ctl(Of WinForm.TextBox)(f, "lockNum").Value = 1
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "上移", "AZGLLf51qElvlyga0")
        Dim t As Table = Grid("通用窗口_自定义表头_新_Table1", "Select * From 列")
        t.Position = 1
        ' At position 1 the row above is locked, so the move is refused.
        Assert.Equal({"上面为锁定列,当前列无法上移"}, Msgs(Sub() b.PerformClick()))
        t.Position = 3
        b.PerformClick()
        ' At position 3 the row d swaps with c above it.
        Assert.Equal({"a", "b", "d", "c"}, Col(t, "名称"))
        t.DataTable.DataRows.Clear()
        ' With no rows left there is no current row, and the click asks for one to be chosen.
        Assert.Equal({"请选中要上移的列"}, Msgs(Sub() b.PerformClick()))
    End Sub

    ' J023.GEN.6
    <Fact>
    Public Sub FormOpeningTakesItsParameterOrClosesWithoutOne()
        Begin()
        Dim f As WinForm.Form = Forms.Add("客通")
        f.Bind("AfterLoad", "ATmdQdXkWqahHhBLA")
        ' An empty parameter text is refused with one message, and the form closes.
        Vars("窗口传递参数文本") = ""
        Assert.Equal({"参数错误！"}, Msgs(Sub() f.Open()))
        Assert.False(f.Opened)
        Dim g As WinForm.Form = Forms.Add("固定参数")
        g.Bind("AfterLoad", "Aa2mEmdz0z5orNKm0")
        Ctl(Of WinForm.TextBox)(g, "id")
        ' The number passed in becomes the id box's value.
        Vars("窗口传递参数数字") = 9
        g.Open()
        Assert.Equal(9, CInt(g.Controls("id").Value))
    End Sub

    ' J023.GEN.7
    <Fact>
    Public Sub RowDeleteNeedsConfirmationAndMoveUpSaves()
        Begin()
        Exec("create table 行 (_Identify integer primary key, 名称 text)", "insert into 行 (名称) values ('a'), ('b')")
        Dim f As WinForm.Form = Forms.Add("行操作")
        Dim del As WinForm.Button = Ctl(Of WinForm.Button)(f, "删除", "AGz1iG1qefZ8tJYCJ")
        Dim up As WinForm.Button = Ctl(Of WinForm.Button)(f, "上移", "ArPrg8glISEtc8iU5")
        Dim t As Table = Grid("行操作_Table1", "Select * From 行")
        t.Position = 1
        ' Moving b up swaps it with a, and the current position follows it to 0.
        up.PerformClick()
        Assert.Equal({"b", "a"}, Col(t, "名称"))
        Assert.Equal(0, t.Position)
        ' Cancel on the delete confirmation keeps both rows in the database.
        Msgs(Sub() del.PerformClick(), Windows.Forms.DialogResult.Cancel)
        Assert.Equal(2L, CLng(New SQLCommand With {.CommandText = "select count(*) from 行"}.ExecuteScalar()))
        Msgs(Sub() del.PerformClick())
        ' OK deletes the current row, which is b after the move, leaving a.
        Assert.Equal({"a"}, New SQLCommand With {.CommandText = "select 名称 from 行"}.ExecuteReader().DataRows.Select(Function(r) CStr(r("名称"))))
    End Sub

    <Fact>
    Public Sub YearLoadKeepsRecordsOverlappingTheYear()
        Begin()
        ' The year's bounds are joined into the SQL as dates in the culture's format, and ISO text
        ' compares with the stored values.
        IsoDates()
        Exec("create table 期间 (名称 text, beDel integer, startDate text, endDate text)",
             "insert into 期间 values ('跨年', 0, '2023-06-01', '2024-02-01'), ('年内', 0, '2024-03-01', '2024-04-01'), ('去年', 0, '2023-01-01', '2023-12-01'), ('删', 1, '2024-03-01', '2024-04-01')")
        Dim f As WinForm.Form = Forms.Add("年度记录")
        Ctl(Of WinForm.TextBox)(f, "y").Value = "2024"
        Dim t As Table = Host.AddTable("年度记录_Table1", "", "Select * From 期间")
        Ctl(Of WinForm.Button)(f, "加载", "AHrAO0gvVSe50xTwd").PerformClick()
        ' A period counts for the year if it overlaps it at all. The earlier year's period and the
        ' deleted row are left out.
        Assert.Equal({"跨年", "年内"}, Col(t, "名称"))
    End Sub

    <Fact>
    Public Sub HeadCountSubtotalsSumThePeoplePerDepartment()
        Dim dir As String = Begin()
        ' The handler queries through the connection named here, pointed at the session's data.db.
        Connections.Add("精武门最高数据源", Path.Combine(dir, "data.db"))
        Dim period As String = Now.Year & ", " & Now.Month
        Exec("create table 人员 (belongedYear integer, belongedMonth integer, belongedCompany text, 部门大类 text, 合同类型 text)",
             "insert into 人员 values (" & period & ", '示例科技有限公司', '销售', '劳动'), (" & period & ", '示例科技有限公司', '销售', '劳动'), (" & period & ", '示例科技有限公司', '销售', '实习'), (2019, 4, '示例科技有限公司', '销售', '劳动')")
        Dim f As WinForm.Form = Forms.Add("薪资模块_统计")
        Ctl(Of WinForm.TextBox)(f, "sqlBasic").Text = "select * from 人员 a"
        Dim t As Table = Grid("薪资模块_统计_Table1", "Select 1 As x")
        Ctl(Of WinForm.Button)(f, "统计", "Al5P3S2rsizv3nE1k").PerformClick()
        Dim group As Row = Enumerable.Range(0, t.Rows.Count(True)).Select(Function(i) t.Rows(i, True)).First(Function(r) r.IsGroup)
        ' The first subtotal adds up the three people of the current month in the department.
        Assert.Equal(3, CInt(group("人数")))
    End Sub

    <Fact>
    Public Sub ClearingTheStaffSearchUnfiltersAllThreeTables()
        Begin()
        Exec("create table 员工 (staffName text, staffId text, 部门分组 text, 部门名称 text)", "insert into 员工 values ('O''Neil', '1', '', ''), ('李四', '2', '', '')")
        Dim f As WinForm.Form = Forms.Add("考勤员工")
        Dim box As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "筛选")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "查询", "AJ1USNSmRBW9ThgTP")
        ' Three grids on the same staff table, all of which the one query must filter.
        Dim grids As Table() = Enumerable.Range(1, 3).Select(Function(n) Grid("考勤员工_Table" & n, "Select * From 员工")).ToArray()
        box.Text = "O'N"
        b.PerformClick()
        ' The quoted search narrows every grid to staff 1.
        Assert.All(grids, Sub(g) Assert.Equal({"1"}, Col(g, "staffId")))
        box.Text = ""
        b.PerformClick()
        ' An empty search removes the filter from all three grids.
        Assert.All(grids, Sub(g) Assert.Equal(2, g.Rows.Count))
    End Sub

    <Fact>
    Public Sub MyRecordsLoadTheSignedInUsersRows()
        ' An empty grant still signs E001 in, with no tokens.
        Begin("")
        ' The third row's 工号 is literal text, so it matches only if the handler joins in that text
        ' instead of the signed-in user's id.
        Exec("create table 记录 (工号 text)", "insert into 记录 values ('E001'), ('E002'), ('_userid ')")
        Dim f As WinForm.Form = Forms.Add("我的记录")
        Dim t As Table = Host.AddTable("我的记录_table1", "", "Select * From 记录")
        Ctl(Of WinForm.Button)(f, "我的", "Button12_Click").PerformClick()
        ' Only the signed-in user's row loads.
        Assert.Equal({"E001"}, Col(t, "工号"))
    End Sub

    <Fact>
    Public Sub ActivityRejectionPassesTheCheckedIds()
        Begin()
        Exec("create table 活动 (id integer)", "insert into 活动 values (5), (7), (9)")
        Dim f As WinForm.Form = Forms.Add("公司活动")
        Forms.Add("公司活动_拒绝原因")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "拒绝", "APZl7N9PBnUQwmxI2")
        Dim t As Table = Grid("公司活动_Table1", "Select * From 活动")
        ' With nothing ticked the click gives one message.
        Assert.Equal({"请先选择需要批量拒绝的数据!"}, Msgs(Sub() b.PerformClick()))
        t.Rows(0).Checked = True
        t.Rows(2).Checked = True
        b.PerformClick()
        ' The ticked ids are joined with a comma and passed before the reason form opens.
        Assert.Equal("5,9", Vars("窗口传递参数文本"))
        Assert.True(Forms("公司活动_拒绝原因").Opened)
    End Sub

    <Fact>
    Public Sub PostingEditorLoadsAndSavesTheWebsitesRow()
        Dim dir As String = Begin()
        ' The editor reads and writes through the connection named here.
        Connections.Add("官网数据源", Path.Combine(dir, "data.db"))
        Exec("create table 招聘岗位 (_Identify integer primary key, 岗位介绍 text, 启用 integer, 部门 text, 职位 text, 发布时间 text)",
             "insert into 招聘岗位 (岗位介绍, 启用) values ('<p>旧</p>', 0)")
        Dim f As WinForm.Form = Forms.Add("官网招聘编辑")
        f.Bind("AfterLoad", "ABMb5yDJmAJprccVP")
        For Each n As String In {"Label1", "Label2", "TextBox1", "部门", "职位", "发布时间"}
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Ctl(Of WinForm.WebBrowser)(f, "WebBrowser1")
        Dim enabled As WinForm.CheckBox = Ctl(Of WinForm.CheckBox)(f, "启用")
        Forms.Add("官网招聘模块")
        Dim posts As Table = Grid("官网招聘模块_Table2", "Select * From 招聘岗位")
        Grid("官网招聘模块_Table3", "Select * From 招聘岗位")
        Vars("官网招聘编辑传递ID") = 1
        ' A table name with a trailing SQL comment must load nothing into the editor.
        Vars("官网招聘编辑传递表名") = "招聘岗位 where 1=1 --"
        f.Open()
        ' For that name the content box stays empty.
        Assert.Equal("", f.Controls("TextBox1").Text)
        f.Close()
        Vars("官网招聘编辑传递表名") = "招聘岗位"
        f.Open()
        ' With the plain table name the stored HTML content loads into the box.
        Assert.Equal("<p>旧</p>", f.Controls("TextBox1").Text)
        f.Controls("TextBox1").Text = "<p>新</p>"
        enabled.Checked = True
        f.Controls("职位").Text = "O'Neil"
        f.Controls("发布时间").Value = "2024-03-01"
        ' The save reports success once.
        Assert.Equal({"保存成功!"}, Msgs(Sub() Ctl(Of WinForm.Button)(f, "保存", "AxLacpm6OUckpc0fZ").PerformClick()))
        ' The module grid's row shows the new content and the quoted position.
        Assert.Equal({"<p>新</p>", "O'Neil"}, {posts.Rows(0)("岗位介绍"), posts.Rows(0)("职位")})
        Assert.True(CBool(posts.Rows(0)("启用")))
        ' The table-name variable is cleared after the save, and the form closes.
        Assert.Equal("", Vars("官网招聘编辑传递表名"))
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub TenureCountsYearsToTheLeavingDayOrNow()
        Begin()
        Exec("create table 员工 (姓名 text, 雇佣状态 text, 入职日期 text, 离职日期 text)",
             "insert into 员工 values ('a', '离职', '2020-01-01', '2021-01-01'), ('b', '离职', '2019-01-01', '1900-01-01'), ('c', '在职', '" & Today.AddDays(-730).ToString("yyyy-MM-dd") & "', '1900-01-01')")
        Dim f As WinForm.Form = Forms.Add("人员档案")
        Dim t As Table = Grid("人员档案_Table1", "Select * From 员工")
        Ctl(Of WinForm.Button)(f, "在职时长", "AlPDGis7x5PcfEGyn").PerformClick()
        ' The years of service are days over 365: 366 / 365 for a, 0 for b, and 730 / 365 for c up
        ' to today.
        Assert.Equal({366 / 365, 0, 730 / 365}, t.Rows.Select(Function(r) CDbl(r("在职时长"))))
    End Sub

    <Fact>
    Public Sub ExcelImportMakesColumnsFromTheHeaderAndRowsBelow()
        Begin()
        Dim file As String = Workbook("import.xls", {New String() {"Staff Name", "工号"}, New String() {"O'Neil", "1"}, New String() {"李四", "2"}, New String() {"王五", "3"}})
        Dim f As WinForm.Form = Forms.Add("通用模块_数据导入")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "导入", "AF6KIZyzsbDA9m4LI")
        Dim t As Table = Grid("通用模块_数据导入_Table1", "Select 1 As x")
        ' A cancelled dialog must leave the grid without columns.
        Part025Tests.ChoosingFile(Nothing, Sub() b.PerformClick())
        Assert.Equal(0, t.DataTable.DataCols.Count)
        Part025Tests.ChoosingFile(file, Sub() b.PerformClick())
        ' The header "Staff Name" becomes the column StaffName without its space, and each row
        ' below it becomes a row.
        Assert.Equal({"O'Neil", "李四", "王五"}, Col(t, "StaffName"))
    End Sub

    <Fact>
    Public Sub AppointmentLetterFillsTheTemplate()
        Begin()
        Dim f As WinForm.Form = Forms.Add("任命通知")
        Dim list As WinForm.ListBox = Ctl(Of WinForm.ListBox)(f, "协调下属列表")
        ' The third item is selected, and the other items make up the subordinate list.
        list.Items.AddRange({"A", "B", "C"})
        list.SelectedIndex = 2
        For Each n As String In {"操作类型", "基础模板", "上级编号", "职务", "上级姓名", "TextBox1"}
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Ctl(Of WinForm.DateTimePicker)(f, "生效日期")
        ' The template holds bracketed markers that the button replaces from the form's fields.
        f.Controls("基础模板").Text = "[上级姓名]([上级编号])任[职务],管[下属姓名列表],[生效日期]起"
        f.Controls("上级编号").Value = "E9"
        f.Controls("职务").Value = "经理"
        ' An empty superior name is replaced by 营销中心 in the result.
        f.Controls("上级姓名").Value = ""
        f.Controls("生效日期").Value = #3/5/2024#
        Ctl(Of WinForm.Button)(f, "生成", "AKtuExUqPE0mgUA1i").PerformClick()
        ' The subordinates are written with a leading "|" each, and the date as yyyy年MM月dd日.
        Assert.Equal("营销中心(E9)任经理,管|A|B,2024年03月05日起", f.Controls("TextBox1").Text)
        ' The button also resets the editor flag to 0.
        Assert.Equal(0, CInt(Vars("编辑器校验")))
    End Sub

    <Fact>
    Public Sub OfficePagesSortOrListTheDueOffices()
        Begin()
        ' The day bounds are joined into the SQL as dates in the culture's format, and ISO text
        ' compares with the stored values.
        IsoDates()
        Dim d = Function(n As Integer) Today.AddDays(n).ToString("yyyy-MM-dd")
        ' 付款 pays in 7 days, 到期 ends its contract in 15, 不急 is one day later on both (8 and 16),
        ' and 停用 is closed.
        Exec("create table 办事处 (名称 text, 状态 text, 下次支付日期 text, 合同结束时间 text)",
             "insert into 办事处 values ('付款', '正常', '" & d(7) & "', '" & d(100) & "'), ('到期', '正常', '" & d(100) & "', '" & d(15) & "'), ('不急', '正常', '" & d(8) & "', '" & d(16) & "'), ('停用', '关闭', '" & d(1) & "', '" & d(1) & "')")
        Dim f As WinForm.Form = Forms.Add("办事处管理")
        Dim nav As WinForm.NavBar = Ctl(Of WinForm.NavBar)(f, "NavBar1", "AKdHt6FyCWE1otFTt", "SelectedPageChanged")
        Dim t As Table = Grid("直销系统_办事处管理", "Select * From 办事处")
        nav.SelectedPage = New WinForm.NavPage With {.ButtonText = "办事处管理 近期待办"}
        nav.Raise("SelectedPageChanged")
        ' The to-do page keeps active offices paying within 7 days or ending within 15, so 不急 and
        ' the closed office drop out.
        Assert.Equal({"付款", "到期"}, Col(t, "名称"))
        nav.SelectedPage = New WinForm.NavPage With {.ButtonText = "办事处管理 按提醒时间"}
        nav.Raise("SelectedPageChanged")
        ' By reminder time, the active offices come in order of contract end (15, 16 and 100
        ' days), with the closed one last.
        Assert.Equal({"到期", "不急", "付款", "停用"}, Col(t, "名称"))
    End Sub

    <Fact>
    Public Sub NewStaffEvaluationNeedsThePayrollRight()
        ' The grant is the payroll token the button checks.
        Begin("【劳资_评估_考评管理_劳资生成考评】")
        Forms.Add("生成新员工考评")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(Forms.Add("考评管理"), "生成", "APUwP6HItemhq7Ckf")
        b.PerformClick()
        Assert.True(Forms("生成新员工考评").Opened)
        Forms("生成新员工考评").Close()
        ' Emptying the permission text must make the button refuse and leave the form closed.
        _初始加载权限 = ""
        Assert.Equal({"你没有权限"}, Msgs(Sub() b.PerformClick()))
        Assert.False(Forms("生成新员工考评").Opened)
    End Sub

    <Fact>
    Public Sub DocumentListsLoadEachKindIntoItsTable()
        Begin()
        Exec("create table 单据 (fType text, formNum text, cInvName text, cInvStd text, cInvNum real, cInvUnit text, inStaffName text, outStaffName text, cVenName text, cInvCompany text, source text, remarks text, createTime text, createStaffName text, cInvId integer, wName text, wKeeperNameIn text)",
             "insert into 单据 (fType, formNum, createTime) values ('入库单', 'R1', '1'), ('入库单', 'R2', '2'), ('出库单', 'C1', '1'), ('移料单', 'Y1', '1'), ('退库单', 'T1', '1')")
        Dim f As WinForm.Form = Forms.Add("仓库管理_单据")
        f.Bind("AfterLoad", "AQJcDtv5nWTAPBolM")
        Dim grids As Table() = Enumerable.Range(1, 4).Select(Function(n) Grid("仓库管理_单据_Table" & n, "Select * From 单据 a")).ToArray()
        f.Open()
        ' Each kind loads into its own grid, with the two 入库单 rows newest first.
        Assert.Equal({"R2,R1", "C1", "Y1", "T1"}, grids.Select(Function(g) String.Join(",", Col(g, "formNum"))))
        Assert.Equal("各单据列表", f.Text)
    End Sub

    <Fact>
    Public Sub AssetChangeFormNeedsTheAssetWindowOpen()
        Begin()
        Exec("create table 资产 (sAssetName text, sProductNum text)", "insert into 资产 values ('车床', 'P1')")
        Forms.Add("固定资产管理")
        Grid("固定资产管理_Table1", "Select * From 资产")
        Dim f As WinForm.Form = Forms.Add("固定资产管理_出厂编号变更")
        f.Bind("AfterLoad", "AFujcwf8eCdbHUuSp")
        Dim old As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "sProductNumOld")
        Ctl(Of WinForm.TextBox)(f, "sProductNum")
        ' With the asset window closed, the form refuses to open.
        Assert.Equal({"参数错误"}, Msgs(Sub() f.Open()))
        Assert.False(f.Opened)
        Forms("固定资产管理").Open()
        ' With the asset window open, the form takes the current asset's name into its title and
        ' its number into the old-number box.
        f.Open()
        Assert.Equal({"车床出厂编号变更", "P1"}, {f.Text, old.Text})
    End Sub

    <Fact>
    Public Sub CourierSlipSplitsALongAddressOverTwoLabels()
        Begin()
        Dim fields As String() = {"寄件人", "寄件单位", "寄件省", "寄件市", "寄件区", "寄件地址", "寄件人联系电话", "收件人", "收件单位", "收件省", "收件市", "收件区", "收件人联系电话"}
        ' The address is 25 characters of one kind followed by 5 of another, 30 in all.
        Exec("create table 快递 (收件地址 text, " & String.Join(", ", fields) & ")", "insert into 快递 (收件地址, 收件人) values ('" & New String("甲"c, 25) & "乙乙乙乙乙', '张')")
        Grid("基础工具快递管理_Table1", "Select * From 快递")
        Dim f As WinForm.Form = Forms.Add("顺风快递单")
        f.Bind("AfterLoad", "AgpLpi8a6zCez7ZHH")
        For Each n As String In fields.Concat({"Label11", "Label02"})
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        f.Open()
        ' The first 25 characters go to the first label and the remaining 5 to the second.
        Assert.Equal({New String("甲"c, 25), "乙乙乙乙乙", "张"}, {f.Controls("Label11").Text, f.Controls("Label02").Text, f.Controls("收件人").Text})
    End Sub

    <Fact>
    Public Sub ExamStatisticsNeedAWholeYearAndMonth()
        Begin()
        Dim f As WinForm.Form = Forms.Add("表A")
        Dim y As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "年份"), m As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "月份")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "统计", "表单A_归属年_ControlClicked")
        y.Text = "2024"
        ' A missing month gives one message.
        Assert.Equal({"尚未设置年月,请设置统计年月"}, Msgs(Sub() b.PerformClick()))
        m.Text = "3'"
        ' A month that is not a whole number gives the format message, and no statistics table is
        ' created.
        Assert.Equal({"统计年月格式不正确,请重新设置"}, Msgs(Sub() b.PerformClick()))
        Assert.False(DataTables.Contains("考试统计表"))
    End Sub

    <Fact>
    Public Sub ScanQueryJoinsOnlyTheChosenConditions()
        Begin()
        IsoDates()
        ' Id 2 is scanned late on the second day, and id 3 is a duplicate.
        Exec("create table 扫码 (id integer, scanning_time text, can_board integer, be_duplicate integer)",
             "insert into 扫码 values (1, '2024-03-01 10:00:00', 1, 0), (2, '2024-03-02 23:00:00', 0, 0), (3, '2024-03-03 10:00:00', 1, 1), (4, '2024-02-01 10:00:00', 1, 0)")
        Dim f As WinForm.Form = Forms.Add("扫码记录")
        Dim start As WinForm.DateTimePicker = Ctl(Of WinForm.DateTimePicker)(f, "startTime"), ends As WinForm.DateTimePicker = Ctl(Of WinForm.DateTimePicker)(f, "endTime")
        Dim board As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "can_board"), dup As WinForm.ComboBox = Ctl(Of WinForm.ComboBox)(f, "be_duplicate")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "查询", "ADPre3nClGWjByp9Q")
        Dim t As Table = Host.AddTable("扫码记录_Table1", "", "Select * From 扫码")
        ' With no conditions all four scans load.
        b.PerformClick()
        Assert.Equal(4, t.Rows.Count)
        start.Value = #3/1/2024#
        ends.Value = #3/2/2024#
        b.PerformClick()
        ' Both days load, with the late scan on the end day included.
        Assert.Equal({"1", "2"}, Col(t, "id"))
        ends.Value = Nothing
        board.Text = "是"
        dup.Text = "是"
        ' With the end date cleared, only the start date, boarding and duplicate conditions apply,
        ' and id 1 remains.
        b.PerformClick()
        Assert.Equal({"1"}, Col(t, "id"))
    End Sub

    <Fact>
    Public Sub ResumeDetailAsksBeforeClosingUnsavedAndPassesItsRow()
        Begin()
        Dim f As WinForm.Form = Forms.Add("V招聘模块_简历查看new")
        f.Bind("BeforeClose", "AM2m6Pepnppg7DltY")
        Ctl(Of WinForm.Button)(f, "保存")
        Ctl(Of WinForm.TextBox)(f, "_Identify").Value = 42
        f.Open()
        ' Cancel on the close question keeps the form open.
        Assert.Equal({"是否确认不保存数据关闭?"}, Msgs(Sub() f.Close(), Windows.Forms.DialogResult.Cancel))
        Assert.True(f.Opened)
        Msgs(Sub() f.Close())
        Assert.False(f.Opened)
        ' Closing with OK passes the record's _Identify 42 through the numeric parameter variable.
        Assert.Equal(42, CInt(Vars("窗口传递参数数字")))
    End Sub

    <Fact>
    Public Sub ResignationFormTogglesItsFieldsOncePerFlag()
        Begin()
        Dim f As WinForm.Form = Forms.Add("特殊销售再离职")
        f.Bind("TimerTick", "A5jCZc4hmAmyEO5mo")
        For Each n As String In {"离职类别", "label8", "发起部门", "离职原因类别判断", "label12", "离职原因类别判断详细", "离职原因", "节点1是否需要收回第三方社保凭证", "节点9是否收回第三方社保凭证", "button92", "Label25"}
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        f.Controls("离职类别").Text = "劝退"
        f.Controls("离职原因类别判断").Text = "个人原因"
        f.Controls("节点1是否需要收回第三方社保凭证").Text = "否"
        f.Controls("发起部门").Visible = False
        ' Without the flag set, a tick changes nothing.
        f.Raise("TimerTick")
        Assert.False(f.Controls("发起部门").Visible)
        Vars("编辑器校验") = 1
        f.Raise("TimerTick")
        ' With the flag set, the tick shows the initiating department for a 劝退 resignation and
        ' copies the reason category into 离职原因.
        Assert.True(f.Controls("发起部门").Visible)
        Assert.Equal("个人原因", f.Controls("离职原因").Text)
        Assert.False(f.Controls("节点9是否收回第三方社保凭证").Visible)
        ' The flag goes back to 0, so each setting of the flag is acted on by one tick only.
        Assert.Equal(0, CInt(Vars("编辑器校验")))
        f.Controls("离职类别").Text = "辞职"
        f.Raise("TimerTick")
        ' A later tick without the flag leaves the fields as the last flagged tick set them.
        Assert.True(f.Controls("发起部门").Visible)
    End Sub

    <Fact>
    Public Sub DropDownTreeSearchStartsAtTheFirstNodeWithNoneSelected()
        Begin()
        Dim picker As WinForm.Form = Forms.Add("城市下拉")
        ' The box's text change reaches the drop form's handler, its e.Form the drop form.
        Dim tree As WinForm.TreeView = Ctl(Of WinForm.TreeView)(picker, "TreeView1", "Afapzfgw3Mfaf8R5h", "TextChanged")
        For Each city As String In {"南京", "苏州", "南通"}
            tree.Nodes.Add(city)
        Next
        Dim box As WinForm.DropDownBox = Ctl(Of WinForm.DropDownBox)(Forms.Add("客户"), "城市")
        box.DropForm = "城市下拉"
        ' Opening the drop-down links the box to the picker form.
        box.OpenDropDown()
        box.Text = "南"
        tree.Raise("TextChanged")
        ' With no node selected, the search starts at the first node, and the first match is 南京.
        Assert.Equal("南京", tree.SelectedNode.Text)
    End Sub

    <Fact>
    Public Sub TreeSearchResumesAfterTheLastHitAndWraps()
        Begin()
        Dim f As WinForm.Form = Forms.Add("组织选择")
        Dim tree As WinForm.TreeView = Ctl(Of WinForm.TreeView)(f, "treeview1")
        ' Depth first, the nodes are 甲部 (1), 乙组 (2) and 甲组 (3), and two of them contain 甲.
        tree.Nodes.Add("1", "甲部").Nodes.Add("11", "乙组")
        tree.Nodes.Add("2", "甲组")
        Dim key As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "a"), start As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "startNum")
        start.Value = 0
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "查找", "AWl9d7IeHP5WDYpIB")
        key.Text = "甲"
        Dim hits As New List(Of String)
        For i As Integer = 1 To 3
            b.PerformClick()
            hits.Add(tree.SelectedNode.Text & start.Value)
        Next
        ' Each search resumes after the last hit and stores its position in startNum, wrapping
        ' back to the first match.
        Assert.Equal({"甲部1", "甲组3", "甲部1"}, hits)
        start.Value = 3
        key.Text = "丙"
        ' A keyword that matches no node gives one message.
        Assert.Equal({"未找到"}, Msgs(Sub() b.PerformClick()))
    End Sub

    <Fact>
    Public Sub NegativeStockShowsTheWholeHistoryOfUnitsThatWentBelowZero()
        Begin()
        Exec("create table 进出存 (购货单位 text, 年 integer, 月 integer, 库存1号 real, 库存2号 real, 库存3号 real, 库存4号 real, 库存5号 real)",
             "insert into 进出存 values ('B', 2024, 2, 0, -1, 0, 0, 0), ('A', 2024, 3, 1, 0, 0, 0, 0), ('B', 2024, 1, 5, 0, 0, 0, 0), ('C', 2024, 1, 5, 0, 0, 0, 0), ('A', 2024, 1, -2, 0, 0, 0, 0)")
        Dim dt As Table = Grid("商务模块_商业公司进出存", "Select * From 进出存")
        Dim t As Table = Host.AddTable("商务模块_流向管理_商业公司历史进出存_Table1", dt.DataTable)
        Ctl(Of WinForm.Button)(Forms.Add("商务模块_流向管理_商业公司历史进出存"), "负库存", "ArEQwm78opy64Ak8A").PerformClick()
        ' Every row of each unit that ever went below zero is shown, by unit and then by month. C
        ' is left out.
        Assert.Equal({"A1", "A3", "B1", "B2"}, t.Rows.Select(Function(r) CStr(r("购货单位")) & CStr(r("月"))))
    End Sub

    <Fact>
    Public Sub PayrollFormOpensOnThePayPeriodAndLoads()
        Begin()
        Exec("create table 工资 (belongedYear integer, belongedMonth integer)")
        Dim f As WinForm.Form = Forms.Add("薪资模块_工资")
        f.Bind("AfterLoad", "ATLhELR8A6nclR23R")
        Ctl(Of WinForm.TextBox)(f, "belongedYear")
        Ctl(Of WinForm.TextBox)(f, "belongedMonth")
        Ctl(Of WinForm.Button)(f, "button1", "A5DmEST9kt5r6sDU9")
        ' The caption table is read through DtSourceOne, registered on the project folder's data
        ' file.
        Connections.Add(DtSourceOne, Path.Combine(ProjectPath, "data.db"))
        Exec("create table lyg_table_caption (tableName text, fieldName text, caption text)", "insert into lyg_table_caption values ('薪资模块_工资_Table1', 'belongedYear', '年')")
        Dim t As Table = Grid("薪资模块_工资_Table1", "Select * From 工资")
        f.Open()
        ' The year and month boxes default to the current year and month.
        Assert.Equal({Today.Year, Today.Month}, {CInt(f.Controls("belongedYear").Value), CInt(f.Controls("belongedMonth").Value)})
        ' The button the open presses closes the form.
        Assert.False(f.Opened)
        Assert.Equal("年", t.Cols("belongedYear").Caption)
    End Sub

    <Fact>
    Public Sub AcademicFileDeleteNeedsTheRightAndAYes()
        Begin("【销售专用_文档_学术资料_删除】")
        Exec("create table 资料 (_Identify integer primary key, 文件名 text)", "insert into 资料 (文件名) values ('O''Neil.pdf'), ('b.pdf')")
        Dim f As WinForm.Form = Forms.Add("销售模块_学术资料")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "删除", "At7R0XlW4UJxRWKWh")
        Dim t As Table = Grid("销售模块_学术资料_table1", "Select * From 资料")
        Dim count = Function() CLng(New SQLCommand With {.CommandText = "select count(*) from 资料"}.ExecuteScalar())
        ' The confirmation names the file, quote included. No keeps both rows.
        Assert.Equal({"确认删除O'Neil.pdf吗?"}, Msgs(Sub() b.PerformClick(), Windows.Forms.DialogResult.No))
        Assert.Equal(2L, count())
        Msgs(Sub() b.PerformClick(), Windows.Forms.DialogResult.Yes)
        ' Yes deletes the selected file from the grid and the database.
        Assert.Equal({"b.pdf"}, Col(t, "文件名"))
        Assert.Equal(1L, count())
        _初始加载权限 = ""
        ' Emptying the permission text makes the button refuse.
        Assert.Equal({"您好,您没有权限"}, Msgs(Sub() b.PerformClick()))
    End Sub

    <Fact>
    Public Sub RegionCodeNamesItsLevelsAndClearsTheLower()
        Begin()
        ' Codes of 2, 4 and 6 digits are one province, city and district.
        Exec("create table 基础档案_行政区域 (地区编码 text, 地区名称 text)", "insert into 基础档案_行政区域 values ('33', '浙江省'), ('3301', '杭州市'), ('330106', '西湖区')")
        Grid("基础档案_行政区域", "Select * From 基础档案_行政区域")
        Dim f As WinForm.Form = Forms.Add("区域编码")
        Dim code As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "编码", "AP2kOOQxMsHP7vfTp", "TextChanged")
        For i As Integer = 1 To 4
            Ctl(Of WinForm.TextBox)(f, "TextBox" & i)
        Next
        code.Text = "330106"
        code.Raise("TextChanged")
        code.Text = "3301"
        code.Raise("TextChanged")
        ' "3301" names the first two levels and clears the lower ones left by the longer code
        ' before it.
        Assert.Equal({"浙江省", "杭州市", "", ""}, Enumerable.Range(1, 4).Select(Function(i) f.Controls("TextBox" & i).Text))
    End Sub

    <Fact>
    Public Sub StaffingRequestSaveWritesTheFormsFields()
        Begin()
        Dim fields As String() = {"岗位职责", "人事部经理意见", "期望到岗日期", "任职要求_工作地点", "任职要求_工作经验及年限", "任职要求_户籍要求", "任职要求_年龄范围", "任职要求_其他", "任职要求_全职or兼职", "任职要求_性别", "任职要求_学历",
                                  "任职要求_专业", "任职要求_专业资格", "总经理意见", "招聘人数", "招聘原因", "招聘岗位", "用人部门", "用人部门总监or副总意见", "申请人", "申请时间"}
        Exec("create table 申请 (_Identify integer primary key, " & String.Join(", ", fields) & ")", "insert into 申请 (岗位职责) values ('旧')")
        Dim t As Table = Grid("个人模块_用人申请_table1", "Select * From 申请")
        Dim f As WinForm.Form = Forms.Add("用人申请_编辑")
        For Each n As String In fields
            ' Each field gets its own name plus a quote, so every value is distinct and checks
            ' that quoting survives.
            Ctl(Of WinForm.TextBox)(f, n).Text = n & "'"
        Next
        f.Open()
        Assert.Equal({"保存成功"}, Msgs(Sub() Ctl(Of WinForm.Button)(f, "保存", "AWxBr3xvdYOfUeIwi").PerformClick()))
        Assert.Equal("岗位职责'", New SQLCommand With {.CommandText = "select 岗位职责 from 申请"}.ExecuteScalar())
        ' Every field is saved into the current row of the grid and into the database.
        Assert.All(fields, Sub(n) Assert.Equal(n & "'", t.Current(n)))
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub LoginFormFillsTheSavedUserAndTicksRemember()
        Begin()
        Dim f As WinForm.Form = Forms.Add("登录")
        f.Bind("AfterLoad", "ALQIisUt8gyQmtLY6")
        Dim id As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "UserID"), pw As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "Userpassword")
        Dim remember As WinForm.CheckBox = Ctl(Of WinForm.CheckBox)(f, "CheckBox1")
        ' With no saved user the remember box stays unchecked.
        ProjectConfig.Values.Remove("UserID")
        f.Open()
        Assert.False(remember.Checked)
        f.Close()
        ProjectConfig.Values("UserID") = "E001"
        ProjectConfig.Values("Userpassword") = "p'w"
        f.Open()
        ' The saved id is removed right after the open, so it does not carry into later tests.
        ProjectConfig.Values.Remove("UserID")
        Assert.Equal({"E001", "p'w"}, {id.Value, pw.Value})
        ' The saved id and password fill the boxes, and remember is ticked.
        Assert.True(remember.Checked)
    End Sub

    <Fact>
    Public Sub TrainingReportExportNamesItsSheetByTheTerms()
        Begin()
        Exec("create table 培训 (姓名 text)", "insert into 培训 values ('甲')")
        Dim f As WinForm.Form = Forms.Add("培训报表")
        Ctl(Of WinForm.TextBox)(f, "startNum").Value = 1
        Ctl(Of WinForm.TextBox)(f, "endNum").Value = 3
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "导出", "AbvirUtmiTAdWSIgm")
        Grid("培训报表_Table1", "Select * From 培训")
        Dim file As String = Path.Combine(ProjectPath, "train.xls")
        Part025Tests.ChoosingFile(file, Sub() b.PerformClick())
        ' The sheet name is built from the start and end terms, 1-3.
        Assert.Equal("甲", New XLS.Book(file).Sheets("培训报表1-3期")(1, 0).Text)
    End Sub

    <Fact>
    Public Sub TerminalFlowFilterJoinsTheFilledConditions()
        Begin()
        Exec("create table 终端 (年 integer, 月 integer, 省市 text, 配送商业公司 text, 二级分销 text, 三级分销 text, 终端医院 text, 状态 text)",
             "insert into 终端 values (2024, 3, '浙江杭州', 'O''Neil', '', '', '甲院', '有效'), (2024, 4, '浙江杭州', 'O''Neil', '', '', '甲院', '有效'), (2024, 3, '江苏', 'B', '', '', '乙院', '有效')")
        Dim f As WinForm.Form = Forms.Add("商务模块_流向管理_终端流向")
        For Each n As String In {"年", "月", "省市", "配送商业公司", "二级分销", "三级分销", "终端医院", "状态"}
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Dim t As Table = Grid("商务模块_流向管理_终端流向_Table1", "Select * From 终端")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "查询", "AIioiUelvcVK3x43w")
        ' A partial distributor name with a quote matches the two rows.
        f.Controls("配送商业公司").Value = "O'N"
        b.PerformClick()
        Assert.Equal(2, t.Rows.Count)
        f.Controls("月").Value = 3
        b.PerformClick()
        ' Adding the month narrows the load to one hospital.
        Assert.Equal({"甲院"}, Col(t, "终端医院"))
    End Sub

    <Fact>
    Public Sub OfficeRecordTabShowsTheResourceLog()
        Connections.Add(DtSourceOne, Path.Combine(Begin(), "data.db"))
        Exec("create table lyg_resourceRecord (id integer, resourceId integer, staffId text, content text, modifyTime datetime)",
             "insert into lyg_resourceRecord values (1, 8, 'E1', '新建', '2024-03-01 09:00:00'), (2, 9, 'E2', '别的', '2024-03-02 09:00:00')")
        Dim f As WinForm.Form = Forms.Add("办事处_信息编辑")
        Dim tabs As WinForm.TabControl = Ctl(Of WinForm.TabControl)(f, "TabControl1", "ARAUn2YhflN1jizuU", "SelectedIndexChanging")
        Dim resource As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "resourceId"), log As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "操作记录")
        resource.Value = 8
        ' Moving to tab 6 loads no log.
        tabs.Raise("SelectedIndexChanging", 6)
        Assert.Equal("", log.Text)
        tabs.Raise("SelectedIndexChanging", 7)
        ' Tab 7 loads resource 8's log as time to the minute, then staff and content.
        Assert.Equal("2024-03-01 09:00 E1 新建", log.Text)
    End Sub

    <Fact>
    Public Sub SalesAmountShowsItsHintWhileThePointerIsOver()
        Begin()
        Dim f As WinForm.Form = Forms.Add("销量表")
        Dim box As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "月销量总金额", "AjwclgrGZgfaY2jUS", "MouseEnter")
        box.Bind("MouseLeave", "AU7dDDtL5cLX7WOYm")
        box.Raise("MouseEnter")
        ' Entering the box sets the hint on its tooltip.
        Assert.Equal("此处填写上月销量总金额,单位万!不清楚销量的,可填估计值或0", box.ToolTip)
        box.Raise("MouseLeave")
        ' Leaving the box clears the tooltip to null.
        Assert.Null(box.ToolTip)
    End Sub

    <Fact>
    Public Sub DateRangeFormDefaultsToThreeMonthsAndRefreshes()
        Connections.Add(DtSourceOne, Path.Combine(Begin(), "data.db"))
        Exec("create table 流水 (transTime datetime, createTime datetime)", "create table lyg_table_caption (tableName text, fieldName text, caption text)")
        Dim f As WinForm.Form = Forms.Add("财务流水")
        f.Bind("AfterLoad", "APIrpQ7UZeB6CSV8W")
        Ctl(Of WinForm.TextBox)(f, "beginDate")
        Ctl(Of WinForm.TextBox)(f, "endDate")
        Ctl(Of WinForm.Button)(f, "刷新", "A5DmEST9kt5r6sDU9")
        Grid("财务流水_Table1", "Select * From 流水")
        f.Open()
        ' The range defaults to three months back through today, as yyyy-MM-dd text.
        Assert.Equal({Date.Now.AddMonths(-3).ToString("yyyy-MM-dd"), Date.Now.ToString("yyyy-MM-dd")}, {f.Controls("beginDate").Value, f.Controls("endDate").Value})
        ' The refresh the open presses closes the form.
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub OnlyAPositivePassedNumberBecomesTheId()
        Begin()
        Dim f As WinForm.Form = Forms.Add("宿舍")
        f.Bind("AfterLoad", "Ax5QnTmCiOE1uZhi2")
        Dim id As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "id")
        id.Value = 3
        Vars("窗口传递参数数字") = 0
        f.Open()
        ' A passed 0 leaves the existing id.
        Assert.Equal(3, CInt(id.Value))
        f.Close()
        Vars("窗口传递参数数字") = 12
        f.Open()
        ' A positive number replaces the id.
        Assert.Equal(12, CInt(id.Value))
    End Sub

    <Fact>
    Public Sub DeletingAMarketMatchUpdatesTheStockPointsCount()
        Begin()
        Exec("create table 匹配 (id integer, storageId integer, 医院 text)", "insert into 匹配 values (10, 1, '一院'), (11, 1, '二院')")
        Dim f As WinForm.Form = Forms.Add("进销存_库存点")
        Dim kind As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "storageType")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "删除匹配", "AJ22Hffb1uW8ERIFT")
        Dim t As Table = Grid("进销存_库存点_Table2", "Select * From 匹配")
        Using jxc As New JxcApi.JxcServer
            jxcApiHost = jxc.Url
            jxc.Storages(1) = "甲药房"
            jxc.Markets(10) = New KeyValuePair(Of Integer, String)(1, "一院")
            jxc.Markets(11) = New KeyValuePair(Of Integer, String)(1, "二院")
            ' Cancel on the confirmation keeps both matches on the server.
            Msgs(Sub() b.PerformClick(), Windows.Forms.DialogResult.Cancel)
            Assert.Equal(2, jxc.Markets.Count)
            Msgs(Sub() b.PerformClick())
            ' OK removes the current match from the server.
            Assert.Equal({11}, jxc.Markets.Keys)
        End Using
        Assert.Equal("关联医院数:1", kind.Text)
        ' The count text and the grid show the one match left.
        Assert.Equal({"二院"}, Col(t, "医院"))
    End Sub

    <Fact>
    Public Sub AreaManagerChangeRelabelsTheNodeOrShowsTheError()
        Begin()
        Exec("create table 区域 (id integer, areaName text, parentId integer)", "insert into 区域 values (5, '浙江', 0), (6, '杭州', 5)")
        Dim areas As Table = Grid("区域表", "Select * From 区域")
        Dim f As WinForm.Form = Forms.Add("进销存_省市管理")
        Dim tree As WinForm.TreeView = Ctl(Of WinForm.TreeView)(f, "treeView1")
        Dim province As WinForm.TreeNode = tree.Nodes.Add("5", "浙江(旧)")
        province.DataRow = areas.DataTable.DataRows(0)
        Dim city As WinForm.TreeNode = province.Nodes.Add("6", "杭州(旧)")
        city.DataRow = areas.DataTable.DataRows(1)
        tree.SelectedNode = province
        Dim manager As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "managerName"), id As WinForm.TextBox = Ctl(Of WinForm.TextBox)(f, "id")
        Ctl(Of WinForm.TextBox)(f, "currentManagerName")
        Dim b As WinForm.Button = Ctl(Of WinForm.Button)(f, "变更", "AdQkezT13tEjuupne")
        ' The manager text is a name and an id separated by "/".
        manager.Text = "张三/1001"
        Using jxc As New JxcApi.JxcServer
            jxcApiHost = jxc.Url
            jxc.Areas(5) = "E1"
            id.Value = 0
            ' An id of 0 counts as no node chosen.
            Assert.Equal({"请先选择节点"}, Msgs(Sub() b.PerformClick()))
            id.Value = 5
            Msgs(Sub() b.PerformClick())
            ' The server now holds the new manager's id.
            Assert.Equal("1001", jxc.Areas(5))
            ' The node shows the manager's name in brackets, and its child loses the old bracketed
            ' label.
            Assert.Equal({"浙江(张三)", "杭州"}, {province.Text, city.Text})
            id.Value = 99
            ' An unknown id is confirmed first and then reports that the node does not exist.
            Assert.Equal({"是否确认变更?", "节点不存在"}, Msgs(Sub() b.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub DepartmentTreeRootsAreTheTwoCharacterCodes()
        Begin()
        Exec("create table 基础档案_员工 (_Identify integer primary key, 员工编号 text, 雇佣状态 text)", "insert into 基础档案_员工 (员工编号, 雇佣状态) values ('1', '在职'), ('2', '离职')",
             "create table 组织 (部门代码 text, 部门名称 text, 负责人 text)", "insert into 组织 values ('02', '生产', ''), ('01', '营销', ''), ('0101', '华东', ''), ('1', '错', '')")
        Grid("基础档案_员工", "Select * From 基础档案_员工")
        Grid("基础档案_组织架构", "Select * From 组织")
        Dim people As Table = Host.AddTable("基础档案_组织架构_负责人选择_table1", DataTables("基础档案_员工"))
        Dim f As WinForm.Form = Forms.Add("基础档案_组织架构_负责人选择")
        f.Bind("AfterLoad", "ARLZGHJUAlqh99Fvj")
        Dim tree As WinForm.TreeView = Ctl(Of WinForm.TreeView)(f, "TreeView1")
        f.Open()
        ' The roots are the two-character codes in order, each with its name.
        Assert.Equal({"01 营销", "02 生产"}, tree.Nodes.Select(Function(n) n.Text))
        ' Longer codes sit under the root they start with.
        Assert.Equal({"0101"}, tree.Nodes(0).Nodes.Select(Function(n) n.Name))
        Assert.True(tree.Nodes(0).Expanded)
        ' Only staff still employed are listed.
        Assert.Equal({"1"}, Col(people, "员工编号"))
    End Sub
    ' J023.ADMIN.3
    <Fact>
    Public Sub AccountNoticeAndTestMailsReachTheMailServer()
        Begin()
        Exec("create table 开通 (公司邮箱 text)", "insert into 开通 values ('zs@company.example')")
        Grid("协作系统开通_Table1", "Select * From 开通")
        Dim f As WinForm.Form = Forms.Add("协作系统开通_邮件")
        Ctl(Of WinForm.TextBox)(f, "邮件标题").Text = "Welcome"
        Ctl(Of WinForm.TextBox)(f, "TextBox1").Text = "<p>OA E1</p>"
        ' The test mail's attachment, where the code names it (the backslash path is a folder "d:" here).
        Directory.CreateDirectory("d:")
        File.WriteAllText("d:\9999测试test.jpg", "jpg")
        Using smtp As New Smtp.SmtpServer
            companyMailHost = "127.0.0.1"
            f.Open()
            ' The send reports success and closes the form.
            Assert.Equal({"协作系统开通通知发送成功!"}, Msgs(Sub() Ctl(Of WinForm.Button)(f, "发送", "ALPMke8bFiEOVcBV7").PerformClick()))
            Dim mail As Smtp.ReceivedMail = smtp.Messages.Take()
            ' The staff mail goes to the staff address with a copy to the notify address.
            Assert.Equal({"zs@company.example", "notify@company.example"}, mail.Recipients)
            Assert.Contains("Subject: Welcome" & vbCrLf, mail.Data)
            Assert.Contains("<p>OA E1</p>", mail.Data)
            Assert.False(f.Opened)
            Assert.Equal({"发送成功!"}, Msgs(Sub() Ctl(Of WinForm.Button)(f, "测试", "Au8XPiLY2tj4vFmeq").PerformClick()))
            mail = smtp.Messages.Take()
            Assert.Equal({"staff@company.example"}, mail.Recipients)
            Assert.Contains("Subject: testtitle", mail.Data)
            Assert.Contains("testcontent", mail.Data)
            ' The test mail carries the picture file as an image attachment.
            Assert.Contains("content-type: image/jpeg", mail.Data)
            Assert.Equal({"发送成功"}, Msgs(Sub() Ctl(Of WinForm.Button)(f, "测试邮件", "AKDyPSzOeS2oH9c7B").PerformClick()))
            mail = smtp.Messages.Take()
            Assert.Equal({"notify.user@company.example"}, mail.Recipients)
            ' The body is quoted-printable. Turning each =XX into %XX and unescaping reads it as
            ' UTF-8 text.
            Assert.Contains("发个邮件测试", Uri.UnescapeDataString(Text.RegularExpressions.Regex.Replace(mail.Data, "=([0-9A-F]{2})", "%$1")))
            ' After the first blank line the body is base64-encoded UTF-8 HTML.
            Assert.Equal("<p>测试</p>", Text.Encoding.UTF8.GetString(Convert.FromBase64String(mail.Data.Split({vbCrLf & vbCrLf}, 2, StringSplitOptions.None)(1))))
        End Using
        ' The folder made for the attachment is removed again.
        Directory.Delete("d:", True)
    End Sub

    ' J023.FLOW.3
    <Fact>
    Public Sub DashboardLoadSumsThisMonthAndComparesLastYearsMonthAndQuarter()
        Dim dir As String = Begin()
        Connections.Add("用友数据源", Path.Combine(dir, "data.db"))
        Dim keys As String = "dDate, cCusName, cSOCode, cCusDefine1, cDepName, moneySum, changdi1, changdi2, changdi3, changdi4, changdi5, dianci, bloodPrick, discountSum, cSTName, customerType, changhao1, changhao2, changhao3, changhao4, changhao5"
        ' q is the quarter of today: months 1 to 3 give 1, 4 to 6 give 2, and so on.
        Dim d As Date = Today, q As Integer = (d.Month - 1) \ 3 + 1
        Exec("create table DispatchList (" & keys & ")",
             "insert into DispatchList (dDate, cSTName, moneySum, discountSum) values ('" & d.ToString("yyyy-MM-dd") & "', '畅迪销售', 100, 10), ('" & d.ToString("yyyy-MM-dd") & "', '畅皓销售', 50, 0), ('" &
             d.AddYears(-1).ToString("yyyy-MM-dd") & "', '畅迪销售', 70, 5), ('" & New Date(d.Year - 1, 1, 1).ToString("yyyy-MM-dd") & "', '畅迪销售', 30, 0)")
        Ctl(Of WinForm.ProgressBar)(Forms.Add("进度条"), "ProgressBar1")
        Dim f As WinForm.Form = Forms.Add("内勤数据源")
        For Each n As String In {"y", "m", "畅迪合计", "畅皓合计", "点刺合计", "采血针合计", "销售合计", "返利合计", "去年销量", "今年合计", "上年同期", "月度对比", "季度对比", "去年当前季度销量", "今年当前季度销量"}
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Ctl(Of WinForm.TextBox)(f, "sql").Text = "select " & keys & " from DispatchList where 条件"
        Ctl(Of WinForm.TextBox)(f, "header").Text = "dDate|80|moneySum|60"
        Dim t As Table = Host.AddTable("内勤数据源_Table1", "", "Select 1 As x")
        f.Bind("AfterLoad", "AFyGVajMtUNeFZ6v4")
        f.Open()
        Assert.Equal(2, t.Rows.Count)
        ' This month's amounts before rebate: 100 and 50, 150 in all, with a rebate of 10.
        Assert.Equal({100.0, 50.0, 150.0, 10.0}, {"畅迪合计", "畅皓合计", "销售合计", "返利合计"}.Select(Function(n) CDbl(f.Controls(n).Value)))
        ' In the first quarter both last-year rows fall in the quarter (65 + 30 = 95); otherwise
        ' only the dated one counts (65).
        Dim lastQuarter As Double = If(q = 1, 95.0, 65.0)
        ' Net of rebate: 70 - 5 = 65, 65 + 30 = 95 and 100 - 10 + 50 = 140.
        Assert.Equal({65.0, 140.0, 95.0, lastQuarter, 140.0}, {"去年销量", "今年合计", "上年同期", "去年当前季度销量", "今年当前季度销量"}.Select(Function(n) CDbl(f.Controls(n).Value)))
        ' The label names the current quarter.
        Assert.Equal(q & "季度对比", f.Controls("季度对比").Text)
    End Sub

    ' J023.SC.4
    <Fact>
    Public Sub ExamStatisticsKeepTheBestScoreOfTheMonthsExams()
        Dim dir As String = Begin()
        Connections.Add("考试系统数据源", Path.Combine(dir, "data.db"))
        Exec("create table jc_testLog (UserIdCard text, libraryno text, TotalScore real, TestTime datetime, subjectNO text)",
             "create table jc_user (UserIDCard text, trueName text)", "insert into jc_user values ('1', '张三'), ('2', '李四')",
             "insert into jc_testLog values ('1', 'A', 60, '2024-03-05', 'S1'), ('1', 'A', 80, '2024-03-20', 'S1'), ('2', 'A', 70, '2024-03-09', 'S1'), ('2', 'A', 90, '2024-04-01', 'S1')")
        Host.AddTable("表A", "", "Select 1 As x")
        Forms.Add("销售协调销售考试显示")
        Dim shown As Table = Host.AddTable("销售协调销售考试显示_Table1", "", "Select 1 As x")
        Dim f As WinForm.Form = Forms.Add("表A")
        Ctl(Of WinForm.TextBox)(f, "年份").Text = "2024"
        Ctl(Of WinForm.TextBox)(f, "月份").Text = "3"
        Ctl(Of WinForm.Button)(f, "统计", "表单A_归属年_ControlClicked").PerformClick()
        ' Each user keeps their best March score, and the April 90 is not counted.
        Assert.Equal({"1|80", "2|70"}, shown.Rows.Select(Function(r) r("工号") & "|" & r("总分")))
    End Sub

    ' J023.MAIL.1
    <Fact>
    Public Sub EditorTimerLoadsTheSavedContentOnceThenCopiesTheEditorBack()
        Begin()
        Dim f As WinForm.Form = Forms.Add("通用邮件")
        For Each n As String In {"发件人", "收件人", "抄送", "密抄", "邮件标题", "内容暂存", "邮件概述", "附件路径"}
            Ctl(Of WinForm.TextBox)(f, n)
        Next
        Dim wb As WinForm.WebBrowser = Ctl(Of WinForm.WebBrowser)(f, "WebBrowser1")
        f.Bind("AfterLoad", "AH0xN0c00ReTrWHQC")
        f.Bind("TimerTick", "AER7UE1dxxgFk9S19")
        ' The flag starts at 1, and opening resets it to 0.
        Vars("编辑器校验") = 1
        Vars("邮件内容") = "<p>草稿</p>"
        f.Open()
        Assert.Equal(0, CInt(Vars("编辑器校验")))
        f.Raise("TimerTick")
        Dim page As Object = wb.BaseControl, editor As Object = page.Document.Window.Frames(0).Document.Body
        ' The first tick loads the saved content into the editor and sets the flag back to 1.
        Assert.Equal("<p>草稿</p>", editor.InnerHtml)
        Assert.Equal(1, CInt(Vars("编辑器校验")))
        editor.InnerHtml = "<p>改过</p>"
        f.Raise("TimerTick")
        ' The next tick copies the edited HTML back into the store box and leaves it in the
        ' editor.
        Assert.Equal("<p>改过</p>", f.Controls("内容暂存").Text)
        Assert.Equal("<p>改过</p>", page.Document.Window.Frames(0).Document.Body.InnerHtml)
    End Sub

    ' J023.PROD.1
    <Fact>
    Public Sub GroupingOptimiserKeepsTheGroupingOfTheLowestScoreShown()
        Begin()
        Exec("create table 分组 (第一列 real, 第二列 real, 第三列 integer, 结果 integer)")
        For i As Integer = 1 To 40
            ' Forty rows give the two columns repeating values from the remainders.
            Exec("insert into 分组 (第一列, 第二列) values (" & i Mod 7 & " * 0.15, " & i Mod 5 & " * 0.12)")
        Next
        Dim f As WinForm.Form = Forms.Add("分组优化")
        Dim t As Table = Grid("分组优化_Table1", "Select * From 分组")
        For Each n As String In {"n1", "n2", "n3", "n4", "m1", "m2", "m3", "m4", "a", "amin"}
            ' Every bound starts large, so any grouping the optimiser finds scores below it.
            Ctl(Of WinForm.TextBox)(f, n).Value = 1000000.0
        Next
        Ctl(Of WinForm.Button)(f, "优化", "AXX1h9YICXzhS6JkS").PerformClick()
        Dim a As Double() = {5.81754, 7.87635, 4.15466, 3.34659}, b As Double() = {4.74998, 5.44296, 2.43367, 2.21646}
        ' The score adds, over the four groups, the squared gaps between each target and the
        ' group's column sum.
        Dim score As Double = Enumerable.Range(1, 4).Sum(Function(k) CDbl((a(k - 1) - t.Compute("sum(第一列)", "结果 = " & k)) ^ 2 + (b(k - 1) - t.Compute("sum(第二列)", "结果 = " & k)) ^ 2))
        ' The best score shown in amin must equal that score to nine places, so the saved grouping
        ' is the lowest one.
        Assert.Equal(CDbl(f.Controls("amin").Value), score, 9)
    End Sub

    <Fact>
    Public Sub PickingListExportLeavesTheKeyColumnOut()
        Begin()
        Exec("create table 领料 (_Identify integer primary key, 物料 text, 数量 integer)", "insert into 领料 (物料, 数量) values ('针', 3)")
        Grid("点刺_Table1", "Select * From 领料")
        Dim file As String = Path.Combine(ProjectPath, "领料.xls")
        Part025Tests.ChoosingFile(file, Sub() Ctl(Of WinForm.Button)(Forms.Add("点刺"), "导出", "A7soXBFsGZnT7wkUV").PerformClick())
        Dim sheet As XLS.Sheet = New XLS.Book(file).Sheets("点刺领料单")
        ' The key column is not exported: the sheet starts with the item and the amount.
        Assert.Equal({"物料", "数量", "针", "3"}, {sheet(0, 0).Text, sheet(0, 1).Text, sheet(1, 0).Text, sheet(1, 1).Text})
    End Sub
End Class
