Imports System.IO
Imports Foxtable
Imports Xunit

''' <summary>
''' Tests for the market, rep-plan, picker, department-staff, national-staff and placeholder grids.
''' Each Fact calls Start with the part to test, builds its own tables with Exec, and then drives
''' the grids through Host.Raise.
''' </summary>
Public Class Part071To076Tests

    <Fact>
    Public Sub MarketDepartmentFollowsTheCurrentRowAndOpensItsDetail()
        Start("071_part")
        Exec("create table 科室 (_Identify integer primary key, 终端医院名称 text, 科室名称 text)",
             "insert into 科室 (终端医院名称, 科室名称) values ('甲院', '内科'), ('O''Hara', '外科')")
        Forms.Add("销售模块_市场管理")
        Forms.Add("销售模块_市场管理_科室信息")
        Dim depts As Table = Grid("基础档案_终端科室", "Select * From 科室")
        ' The market grid is built over the same DataTable as the department archive grid. Moving
        ' the market's position can therefore be checked against the archive's position.
        Dim market As Table = Host.AddTable("销售模块_市场管理_Table3", depts.DataTable, "071_part")
        market.Position = 1
        Assert.Equal(1, depts.Position)
        ' The filter leaves only the 内科 row in the archive view. Market row 1 (O'Hara, 外科) is then
        ' absent from that view, so the archive is expected to stay at position 0.
        depts.Filter = "科室名称 = '内科'"
        depts.Position = 0
        market.Position = 1
        Assert.Equal(0, depts.Position)
        ' Row 1's 科室名称 cell is passed as the event argument. Opening the detail form depends on
        ' the clicked row, not only on the grid.
        Host.Raise(market, "DoubleClick", Cell(market, 1, "科室名称"))
        Assert.True(Forms("销售模块_市场管理_科室信息").Opened)
    End Sub

    <Fact>
    Public Sub MarketClickLoadsTheDepartmentsRecordsWithQuotes()
        Start("071_part")
        Exec("create table 科室 (终端医院名称 text, 科室名称 text, 记录 text)",
             "insert into 科室 values ('O''Hara', '外''科', 'a'), ('O''Hara', '内科', 'b'), ('甲院', '外''科', 'c')")
        Forms.Add("销售模块_市场管理")
        Dim market As Table = Grid("销售模块_市场管理_Table3", "Select * From 科室", "071_part")
        Dim records As Table = Grid("销售模块_市场管理_Table4", "Select * From 科室")
        Host.Raise(market, "Click", Cell(market, 0, "科室名称"))
        ' Only record 'a' matches both O'Hara and 外'科. A filter on one column alone would also
        ' return 'b' or 'c'.
        Assert.Equal({"a"}, records.Rows.Select(Function(r) CStr(r("记录"))))
    End Sub

    <Fact>
    Public Sub RepPlanHighlightsTheCurrentRowAndLoadsTheEmployeesPlans()
        Start("072_part")
        ' Each plan row carries the clicked employee E'1 in exactly one of the three id columns.
        ' The E2 row carries E2 in all three, so it must never appear after a click on E'1.
        Exec("create table 员工 (员工编号 text)", "insert into 员工 values ('E''1'), ('E2')",
             "create table 计划 (代表工号 text, 员工编号 text, 负责员工编号 text, 名称 text)",
             "insert into 计划 values ('E''1', '', '', 'p3'), ('', 'E''1', '', 'p6'), ('', '', 'E''1', 'p7'), ('E2', 'E2', 'E2', 'x')")
        Forms.Add("内勤模块_代表计划管理")
        Dim staff As Table = Grid("内勤模块_代表计划管理_Table1", "Select * From 员工", "072_part")
        Dim plans As Table = Grid("内勤模块_代表计划管理_Table2", "Select * From 员工")
        staff.Position = 1
        ' The current-row colour is read from the plans grid's DataTable after only the staff
        ' grid's position has changed.
        Assert.Equal(Color.SkyBlue, plans.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(plans.ListMode)
        ' Tables 3, 5, 6 and 7 must exist before the click so that the handler has grids to load
        ' into. They all read from the same plan table.
        For Each n As Integer In {3, 5, 6, 7}
            Grid("内勤模块_代表计划管理_Table" & n, "Select * From 计划")
        Next
        Host.Raise(staff, "Click", Cell(staff, 0, "员工编号"))
        Dim names = Function(n As Integer) Tables("内勤模块_代表计划管理_Table" & n).Rows.Select(Function(r) CStr(r("名称")))
        ' Tables 3 and 5 both expect p3, the row matched on 代表工号. Table 6 expects the 员工编号 match
        ' and table 7 the 负责员工编号 match.
        Assert.Equal({"p3"}, names(3))
        Assert.Equal({"p3"}, names(5))
        Assert.Equal({"p6"}, names(6))
        Assert.Equal({"p7"}, names(7))
    End Sub

    <Fact>
    Public Sub EmployeePickerFillsNameAndNumberAndHasNoMenu()
        Start("073_My")
        Exec("create table 员工 (_Identify integer primary key, 姓名 text)", "insert into 员工 values (42, '张三')")
        Dim f As WinForm.Form = Forms.Add("选人")
        f.Controls.Add(Of WinForm.TextBox)("员工姓名")
        f.Controls.Add(Of WinForm.TextBox)("员工编号")
        ' The picker reads from 员工, whose only row has _Identify 42.
        Dim t As Table = Grid("选人_Table2", "Select * From 员工", "073_My")
        Host.Raise(t, "DoubleClick", Cell(t, 0, "姓名"))
        Assert.Equal("张三", f.Controls("员工姓名").Text)
        ' The number box is expected to hold the row's identity 42 after a fixed prefix, not the
        ' bare number.
        Assert.Equal("jlk42", f.Controls("员工编号").Text)
        ' The context-menu argument is built here so the test can read its Cancel flag after the
        ' event is raised.
        Dim menu As New BeforeShowContextMenuEventArgs(t)
        Host.Raise(t, "BeforeShowContextMenu", menu)
        Assert.True(menu.Cancel)
    End Sub

    <Fact>
    Public Sub DepartmentStaffTitleBeatsPrimaryInTheNameColumnOnly()
        Start("074_part")
        ' The four rows cover title with primary, plain title with primary, coordinator title
        ' without primary, and neither. Together they show which style wins in each column.
        Exec("create table 人员 (员工姓名 text, 职位 text, bePrimary integer)",
             "insert into 人员 values ('a', '销售经理', 1), ('b', '专员', 1), ('c', '协调代表', 0), ('d', '专员', 0)")
        Forms.Add("科室人员")
        Dim t As Table = Grid("科室人员_Table1", "Select * From 人员", "074_part")
        ' Row a has both 销售经理 and bePrimary = 1. The name column takes the title style, while the
        ' 职位 column below still takes the primary style, so the title wins only in the name
        ' column.
        Assert.Equal("销售经理", StyleOf(t, 0, "员工姓名"))
        Assert.Equal("主科室", StyleOf(t, 0, "职位"))
        Assert.Equal("主科室", StyleOf(t, 1, "员工姓名"))
        ' Row c is not primary, but its 协调代表 title still styles the name column. Row d, a plain 专员
        ' without primary, gets no style.
        Assert.Equal("协调代表", StyleOf(t, 2, "员工姓名"))
        Assert.Null(StyleOf(t, 3, "员工姓名"))
    End Sub

    <Fact>
    Public Sub DepartmentStaffListIsReadOnlyHighlightedAndAutoSized()
        Start("074_part")
        Exec("create table 人员 (员工姓名 text)", "insert into 人员 values ('a'), ('b')")
        Forms.Add("科室人员")
        Dim t As Table = Grid("科室人员_Table1", "Select * From 人员", "074_part")
        Dim edit As RowColEventArgs = Cell(t, 0, "员工姓名")
        ' Raising PrepareEdit with a real cell argument lets the test check that editing is
        ' cancelled.
        Host.Raise(t, "PrepareEdit", edit)
        Assert.True(edit.Cancel)
        t.Position = 1
        Assert.Equal(Color.SkyBlue, t.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(t.ListMode)
        ' The filter leaves one row. The layout log should then record a single AutoSizeRows call
        ' with argument 2.
        t.Filter = "员工姓名 = 'a'"
        Assert.Equal({"AutoSizeRows(2)"}, t.Layout)
    End Sub

    <Fact>
    Public Sub NationalStaffStylesOpenersAndEightLoads()
        Start("075_part")
        ' The four titles show the match order. 经理组长 contains both words and is expected to style
        ' as 经理. 销售组长 styles as 组长, 代表 as 代表, and 专员 gets nothing.
        Exec("create table 人员 (员工编号 text, 职位 text)",
             "insert into 人员 values ('E''1', '经理组长'), ('E2', '销售组长'), ('E3', '代表'), ('E4', '专员')",
             "create table 记录 (代表工号 text, 市场负责员工编号 text, 负责员工编号 text, 员工编号 text)",
             "insert into 记录 values ('E''1', 'E''1', 'E''1', 'E''1'), ('E2', 'E2', 'E2', 'E2')")
        Forms.Add("全国人员")
        Forms.Add("管理模块_全国市场人员管理_人员备注")
        Forms.Add("管理模块_全国市场人员管理_变更部门")
        Dim t As Table = Grid("全国人员_Table1", "Select * From 人员", "075_part")
        Assert.Equal({"经理", "组长", "代表", Nothing}, Enumerable.Range(0, 4).Select(Function(i) StyleOf(t, i, "职位")))
        ' A double-click on the 职位 column should open the change-department form and leave the
        ' remarks form closed. The next test checks the opposite column.
        Host.Raise(t, "DoubleClick", Cell(t, 0, "职位"))
        Assert.True(Forms("管理模块_全国市场人员管理_变更部门").Opened)
        Assert.False(Forms("管理模块_全国市场人员管理_人员备注").Opened)
        ' Eight grids, Table2 through Table9, are registered before the click. The loop after the
        ' click expects each of them to hold only the E'1 record.
        For n As Integer = 2 To 9
            Grid("全国人员_Table" & n, "Select * From 记录")
        Next
        Host.Raise(t, "Click", Cell(t, 0, "员工编号"))
        For n As Integer = 2 To 9
            Assert.Equal({"E'1"}, Tables("全国人员_Table" & n).Rows.Select(Function(r) CStr(r("员工编号"))))
        Next
    End Sub

    <Fact>
    Public Sub NationalStaffRemarkColumnOpensTheRemarks()
        Start("075_part")
        Exec("create table 人员 (人员备注 text)", "insert into 人员 values ('x')")
        Forms.Add("管理模块_全国市场人员管理_人员备注")
        Forms.Add("管理模块_全国市场人员管理_变更部门")
        Dim t As Table = Grid("全国人员_Table1", "Select * From 人员", "075_part")
        Host.Raise(t, "DoubleClick", Cell(t, 0, "人员备注"))
        Assert.True(Forms("管理模块_全国市场人员管理_人员备注").Opened)
        Assert.False(Forms("管理模块_全国市场人员管理_变更部门").Opened)
    End Sub

    <Fact>
    Public Sub PlaceholderDoubleClickNamesTheWindowToOpen()
        Start("076_part")
        Exec("create table 科室 (科室名称 text, 市场负责员工 text, 终端医院名称 text, 其他 text)", "insert into 科室 values ('内科', '张三', '甲院', 'x')")
        Dim t As Table = Grid("科室", "Select * From 科室", "076_part")
        ' MessageBoxes.Answer collects the texts shown while the action runs. Each listed column
        ' should name its own value in the message.
        Assert.Equal({"打开科室内科相关数据窗口"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "科室名称"))))
        Assert.Equal({"打开员工张三相关数据窗口"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "市场负责员工"))))
        Assert.Equal({"打开终端医院甲院相关数据窗口"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "终端医院名称"))))
        ' A double-click on a column outside the three handled ones should show no message at all.
        Assert.Empty(MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "其他"))))
    End Sub
End Class

''' <summary>
''' Tests for the account-password grid. xUnit builds a new instance for each Fact, so the
''' constructor below reruns Start, the table setup and the form setup before every test.
''' </summary>
Public Class Part077Tests
    ''' <summary>
    ''' The grid under test, created in the constructor and shared by the helper and all Facts.
    ''' </summary>
    Private ReadOnly accounts As Table

    Public Sub New()
        Start("077_part")
        ' Row 42 has a full web link, row 43 a link without a scheme, and row 44 an empty link.
        ' The three link cases in the tests rely on these rows.
        Exec("create table 账号 (id integer primary key, accountLink text, checkTime datetime, remindTime datetime)",
             "insert into 账号 (id, accountLink) values (42, 'https://example.org/login'), (43, 'example.org'), (44, '')")
        ' The main window is shown so that a later test can check that opening the editor closes
        ' it.
        Forms.Add("系统_账号密码管理").Show()
        Forms.Add("系统_账号密码管理_编辑")
        accounts = Grid("系统_账号密码管理_Table1", "Select * From 账号", "077_part")
    End Sub

    ''' <summary>
    ''' Each call waits 600 ms first. This keeps every double-click further than 500 ms from the one
    ''' before it, which is the window in which the editor test expects a repeat to be ignored.
    ''' </summary>
    Private Sub DoubleClick(ByVal row As Integer, ByVal col As String)
        Threading.Thread.Sleep(600)
        Host.Raise(accounts, "DoubleClick", Cell(accounts, row, col))
    End Sub

    <Fact>
    Public Sub RemindAndCheckTimesAreColouredAtTheirBoundaries()
        Dim r As Row = accounts.Rows(0)
        ' A reminder one minute in the past should be red.
        r("remindTime") = Now.AddMinutes(-1)
        ' A check time one month and one minute ago should also be red.
        r("checkTime") = Now.AddMonths(-1).AddMinutes(-1)
        Assert.Equal("红色", StyleOf(accounts, 0, "remindTime"))
        Assert.Equal("红色", StyleOf(accounts, 0, "checkTime"))
        ' A reminder due in a month less one minute should be orange. A check time just over 23
        ' days ago should be orange too.
        r("remindTime") = Now.AddMonths(1).AddMinutes(-1)
        r("checkTime") = Now.AddDays(-23).AddMinutes(-1)
        Assert.Equal("橙色", StyleOf(accounts, 0, "remindTime"))
        Assert.Equal("橙色", StyleOf(accounts, 0, "checkTime"))
        ' One minute on the far side of each bound gives no style. This puts the orange limits at
        ' one month ahead for remindTime and 23 days back for checkTime.
        r("remindTime") = Now.AddMonths(1).AddMinutes(1)
        r("checkTime") = Now.AddDays(-23).AddMinutes(1)
        Assert.Null(StyleOf(accounts, 0, "remindTime"))
        Assert.Null(StyleOf(accounts, 0, "checkTime"))
        ' Row 1 never had remindTime set, and a null time should give no style.
        Assert.Null(StyleOf(accounts, 1, "remindTime"))
    End Sub

    <Fact>
    Public Sub DoubleClickOnTheLinkOpensOnlyAWebAddress()
        Host.Ran.Clear()
        DoubleClick(0, "accountLink")
        ' Host.Ran records the started process, so the full web link is expected to be passed to
        ' Process.Start unchanged.
        Assert.Equal({"Process.Start(https://example.org/login)"}, Host.Ran)
        Dim texts As List(Of String) = Nothing
        Threading.Thread.Sleep(600)
        ' The row 43 link has no scheme. It should show the warning and start nothing.
        texts = MessageBoxes.Answer(Sub() Host.Raise(accounts, "DoubleClick", Cell(accounts, 1, "accountLink")))
        Assert.Equal({"链接异常,请先在链接头部添加http://或者https://"}, texts)
        DoubleClick(2, "accountLink")
        ' The empty link on row 44 adds no entry to Host.Ran and opens no editor. A double-click
        ' on the link column never falls through to the editor.
        Assert.Single(Host.Ran)
        Assert.False(Forms("系统_账号密码管理_编辑").Opened)
    End Sub

    <Fact>
    Public Sub DoubleClickOnCheckTimeConfirmsTheAccountOnlyWhenOk()
        Threading.Thread.Sleep(600)
        ' Answering Cancel to the confirm prompt must leave checkTime null on row 43.
        MessageBoxes.Answer(Sub() Host.Raise(accounts, "DoubleClick", Cell(accounts, 1, "checkTime")), DialogResult.Cancel)
        Assert.True(IsDBNull(accounts.Rows(1).BaseRow("checkTime")))
        Threading.Thread.Sleep(600)
        Dim texts As List(Of String) = MessageBoxes.Answer(Sub() Host.Raise(accounts, "DoubleClick", Cell(accounts, 1, "checkTime")))
        Assert.Equal({"是否对该账号进行确认操作?"}, texts)
        ' With OK, checkTime is expected to be set to the current time, within a minute.
        Assert.True(Now.Subtract(CDate(accounts.Rows(1)("checkTime"))).TotalMinutes < 1)
        ' The value is read back with SQL so the test can show the confirmation was saved to the
        ' database, not only set on the grid row.
        Dim saved As Object = New SQLCommand With {.CommandText = "Select checkTime From 账号 Where id = 43"}.ExecuteScalar()
        Assert.False(IsDBNull(saved))
        ' Confirming an id that is not in the table is expected to return False.
        Assert.False(CBool(Functions.Execute("确认用户名密码", 999)))
    End Sub

    <Fact>
    Public Sub DoubleClickElsewhereOpensTheEditorButNotTwiceIn500Ms()
        DoubleClick(0, "remindTime")
        ' A double-click on any other column passes "编辑|" plus the row id, 42 here, through the
        ' shared variable and then opens the editor.
        Assert.Equal("编辑|42", Vars("窗口传递参数文本"))
        Assert.True(Forms("系统_账号密码管理_编辑").Opened)
        Assert.False(Forms("系统_账号密码管理").Opened)
        ' This second double-click comes without the helper's wait, well inside 500 ms. The
        ' variable should therefore still carry row 42, not 43.
        Host.Raise(accounts, "DoubleClick", Cell(accounts, 1, "remindTime"))
        Assert.Equal("编辑|42", Vars("窗口传递参数文本"))
    End Sub
End Class

Public Class Part078To083Tests

    <Fact>
    Public Sub SalesPlanCellsTakeTheStyleOfTheirState()
        Start("078_My")
        ' The row state sets the style of every cell in that row, so n and state cells follow it
        ' alike. The 草稿 state has no style.
        Exec("create table 计划 (state text, n integer)", "insert into 计划 values ('计划数修改中', 1), ('计划数已最终确认', 2), ('草稿', 3)")
        Dim t As Table = Grid("计划", "Select * From 计划", "078_My")
        Assert.Equal("计划数修改中", StyleOf(t, 0, "n"))
        Assert.Equal("计划数已最终确认", StyleOf(t, 1, "state"))
        Assert.Null(StyleOf(t, 2, "n"))
    End Sub

    <Fact>
    Public Sub PatentsWithdrawnGreyGrantedRed()
        Start("079_My")
        Exec("create table 专利 (patentStatus text, n integer)", "insert into 专利 values ('已驳回', 1), ('授权', 2), ('申请中', 3)")
        Dim t As Table = Grid("专利", "Select * From 专利", "079_My")
        ' A withdrawn patent greys the whole row, so even n is styled.
        Assert.Equal("灰底黑字", StyleOf(t, 0, "n"))
        Assert.Equal("红底白字", StyleOf(t, 1, "patentStatus"))
        ' A granted patent is marked red only in patentStatus, and a pending one gets no style
        ' anywhere.
        Assert.Null(StyleOf(t, 1, "n"))
        Assert.Null(StyleOf(t, 2, "patentStatus"))
    End Sub

    <Fact>
    Public Sub CommissionStylesLetChangedCellsWinAndOpenTheDetail()
        Start("080_My")
        Exec("create table 提成 (id integer, staffId text, product text, remarks text, status text, changeCols text)",
             "insert into 提成 values (7, 'E1', 'p', 'r', '待终审', 'product'), (8, 'E2', 'p', 'r', '已完成', '')")
        Forms.Add("销售模块_销售提成_详情")
        Dim t As Table = Grid("提成", "Select * From 提成", "080_My")
        ' On the locked row, staffId takes the lock style, product takes the changed style
        ' instead, and remarks takes neither. A changed column therefore beats the lock.
        Assert.Equal("锁定", StyleOf(t, 0, "staffId"))
        Assert.Equal("修改", StyleOf(t, 0, "product"))
        Assert.Null(StyleOf(t, 0, "remarks"))
        Assert.Equal("已完成", StyleOf(t, 1, "staffId"))
        Host.Raise(t, "DoubleClick", Cell(t, 1, "product"))
        ' The double-click passes the row id 8 as a Long through the shared number variable before
        ' the detail form opens.
        Assert.Equal(8L, Vars("窗口传递参数数字"))
        Assert.True(Forms("销售模块_销售提成_详情").Opened)
    End Sub

    ''' <summary>
    ''' Builds a fresh order grid for each test. Orders A, C and O'B each cover one row, except A,
    ''' which covers two, and the O'B id contains a quote.
    ''' </summary>
    Private Function Orders() As Table
        Start("081_part")
        Exec("create table 订单 (orderId text, orderType text, goodsName text, beCoworkerGift integer, beFree integer, status text, acctualPayment real, acctualPaymentPrice real, rowView integer)",
             "insert into 订单 (orderId, orderType, goodsName, beCoworkerGift, beFree, status, acctualPayment, acctualPaymentPrice) values ('A', '有赞', 'g', 0, 1, '买家已付款,等待卖家发货', 10, 4), ('C', '', 'g', 0, 0, '', 5, 5), ('O''B', '', 'g', 1, 1, '', 6, 6), ('A', '', 'g', 0, 0, '', 10, 5)")
        Forms.Add("订单")
        Return Grid("订单_Table1", "Select * From 订单", "081_part")
    End Function

    <Fact>
    Public Sub OrdersAreShadedInTurnAfterASort()
        Dim t As Table = Orders()
        ' Sorting by orderId gives A, A, C, O'B. The expected rowView values 1, 1, 0, 1 alternate
        ' by order, not by row, so both A rows share a shade.
        t.Sort = "orderId"
        Assert.Equal({1, 1, 0, 1}, t.Rows.Select(Function(r) CInt(r("rowView"))))
        ' The row whose rowView is 0, order C, should be cyan, while rows with rowView 1 get no
        ' shading style.
        Assert.Equal("cyan", StyleOf(t, 2, "status"))
        Assert.Null(StyleOf(t, 1, "status"))
    End Sub

    <Fact>
    Public Sub OrderCellStylesAndPaymentMismatchEvenWithAQuoteInTheId()
        Dim t As Table = Orders()
        t.Sort = "orderId"
        ' After the sort, row 0 is the first A row. It is 有赞, free, and in the
        ' paid-awaiting-shipment status, and each of these is expected to give its own style on
        ' its own column.
        Assert.Equal("有赞", StyleOf(t, 0, "orderType"))
        Assert.Equal("赠品", StyleOf(t, 0, "goodsName"))
        ' The O'B row is both a coworker gift and free. It is expected to show the coworker-gift
        ' style, not the plain gift style.
        Assert.Equal("员工赠品", StyleOf(t, 3, "goodsName"))
        Assert.Equal("待发货", StyleOf(t, 0, "status"))
        ' The first A row should be marked orange on acctualPayment. The O'B row, paid at its own
        ' price, gets none, which shows that the quote in its id does not break the check.
        Assert.Equal("橙色", StyleOf(t, 0, "acctualPayment"))
        Assert.Equal("cyan", StyleOf(t, 2, "acctualPayment"))
        Assert.Null(StyleOf(t, 3, "acctualPayment"))
    End Sub

    <Fact>
    Public Sub CheckingARowChecksItsWholeOrder()
        Dim t As Table = Orders()
        t.Rows(0).Checked = True
        ' Without a sort, rows 0 and 3 are the two lines of order A. Checking row 0 should also
        ' check row 3 and leave C and O'B unchecked.
        Host.Raise(t, "AfterCheckRow", Cell(t, 0, "orderId"))
        Assert.Equal({True, False, False, True}, t.Rows.Select(Function(r) r.Checked))
        t.Rows(3).Checked = False
        ' Unchecking row 3 should clear row 0 as well, since the rule holds in both directions
        ' across the order.
        Host.Raise(t, "AfterCheckRow", Cell(t, 3, "orderId"))
        Assert.Equal({False, False, False, False}, t.Rows.Select(Function(r) r.Checked))
    End Sub

    <Fact>
    Public Sub OfficePickerFillsTheRuleFormOrAppendsPeriodTags()
        Start("082_part")
        Exec("create table 科室 (id integer, hospitalId integer, 医院 text, 科室 text)", "insert into 科室 values (5, 9, '甲院', '内科')")
        Dim rule As WinForm.Form = Forms.Add("销售模块_提成特殊计算规则配置")
        For Each c As String In {"hid", "officeId", "hName", "officeName", "rule"}
            rule.Controls.Add(Of WinForm.TextBox)(c)
        Next
        Dim picker As WinForm.Form = Forms.Add("选科室")
        Dim c1 = picker.Controls.Add(Of WinForm.Control)("c1"), c2 = picker.Controls.Add(Of WinForm.Control)("c2")
        Dim t As Table = Grid("选科室_Table1", "Select * From 科室", "082_part")
        ' Each pick runs a double-click on row 0 and returns any message texts shown.
        Dim pick = Function() MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "科室")))
        picker.Show()
        ' The picker is open but the rule form is not. The pick should only warn and fill nothing.
        Assert.Equal({"请先打开提成特殊计算规则配置窗口"}, pick())
        rule.Show()
        picker.Show()
        ' In mode 0 the hospital and office ids and names are copied into the rule form, and the
        ' picker closes.
        Vars("窗口传递参数数字") = 0
        Assert.Empty(pick())
        Assert.Equal({"9", "5", "甲院", "内科"}, {"hid", "officeId", "hName", "officeName"}.Select(Function(c) rule.Controls(c).Text))
        Assert.False(picker.Opened)
        picker.Show()
        rule.Controls("rule").Value = "x"
        ' In mode 1 a pick with neither control checked should only warn.
        Vars("窗口传递参数数字") = 1
        Assert.Equal({"请先选择标签是本期/同期！"}, pick())
        c1.Checked = True
        c2.Checked = True
        pick()
        ' With both checked, one tag for each checked control is appended to the existing text
        ' "x", each tag ending in the office id 5.
        Assert.Equal("x[#本期#5][#同期#5]", rule.Controls("rule").Value)
        Assert.False(picker.Opened)
        picker.Show()
        c1.Checked = False
        pick()
        ' With only c2 checked, a single tag is appended after the two earlier ones. Earlier tags
        ' are kept.
        Assert.Equal("x[#本期#5][#同期#5][#同期#5]", rule.Controls("rule").Value)
        picker.Show()
        Vars("窗口传递参数数字") = 2
        Assert.Empty(pick())
        ' Mode 2 copies nothing, shows nothing and leaves the picker open.
        Assert.True(picker.Opened)
    End Sub

    <Fact>
    Public Sub PermissionListTicksTheClickedEmployeesPermissions()
        Start("083_part")
        Exec("create table 权限 (分组 text, 模块 text, 窗口 text, 权限 text)",
             "insert into 权限 values ('销售', '计划', '审核', '查看'), ('销售', '计划', '审核', '修改'), ('人事', '档案', '编辑', '查看')",
             "create table 人员 (员工姓名 text, 授权 text)",
             "insert into 人员 values ('张三', '【销售_计划_审核_查看】【人事_档案_编辑_查看】'), ('李四', '')")
        Dim f As WinForm.Form = Forms.Add("授权")
        f.Controls.Add(Of WinForm.TextBox)("待授权人员")
        Dim list = f.Controls.Add(Of WinForm.CheckedListBox)("CheckedListBox1")
        ' The three list items stand for the three permission rows in order, so item i is ticked
        ' when row i's key is found.
        list.Items.AddRange({"a", "b", "c"})
        Grid("授权_Table1", "Select * From 权限")
        Dim staff As Table = Grid("授权_Table3", "Select * From 人员", "083_part")
        Host.Raise(staff, "Click", Cell(staff, 0, "员工姓名"))
        Assert.Equal("张三", f.Controls("待授权人员").Text)
        ' For 张三, rows 0 and 2 match, giving True, False, True. The click also fills the name box.
        Assert.Equal({True, False, True}, Enumerable.Range(0, 3).Select(Function(i) list.GetItemChecked(i)))
        staff.Position = 1
        Host.Raise(staff, "Click", Cell(staff, 1, "员工姓名"))
        ' For 李四, with an empty grant string, every item must be unticked, so ticks left from the
        ' previous employee are cleared.
        Assert.Equal({False, False, False}, Enumerable.Range(0, 3).Select(Function(i) list.GetItemChecked(i)))
    End Sub
End Class

Public Class Part085To089Tests

    <Fact>
    Public Sub DoctorPickerCopiesNameAndId()
        Start("085_part")
        Exec("create table 医生 (realname text, doctor_id text)", "insert into 医生 values ('王医生', 'D9')")
        Dim f As WinForm.Form = Forms.Add("选医生")
        For Each c As String In {"doctorName", "doctorId1", "doctorId", "textBox1"}
            f.Controls.Add(Of WinForm.TextBox)(c)
        Next
        Dim t As Table = Grid("选医生_Table1", "Select * From 医生", "085_part")
        Host.Raise(t, "Click", Cell(t, 0, "realname"))
        ' The name goes to doctorName and textBox1, and the id goes to both id boxes.
        Assert.Equal({"王医生", "D9", "D9", "王医生"}, {"doctorName", "doctorId1", "doctorId", "textBox1"}.Select(Function(c) f.Controls(c).Text))
    End Sub

    ''' <summary>
    ''' These names serve both as table columns and as form control names. Tests build the table and
    ''' the form from this one list and compare them column by column.
    ''' </summary>
    Private Shared ReadOnly contactCols() As String = {"cName", "cVenPhone", "cVenHand", "cVenqq", "wechat", "cVenFax", "cVenEmail", "remarks"}

    ''' <summary>
    ''' Builds the supplier form with one text box for each contact column, plus the state, id,
    ''' button and checkbox controls the handler uses.
    ''' </summary>
    Private Function Contacts() As Table
        Start("086_part")
        Exec("create table 联系人 (id integer, " & String.Join(", ", contactCols) & ", beDefault integer)",
             "insert into 联系人 values (1, '张三', 'p', 'h', 'q', 'w', 'f', 'e', 'r', 1), (2, '李四', '', '', '', '', '', '', '', 0)")
        Dim f As WinForm.Form = Forms.Add("供应商")
        For Each c As String In contactCols.Concat({"state", "contactId", "button5", "button6", "CheckBox1"})
            f.Controls.Add(Of WinForm.TextBox)(c)
        Next
        Return Grid("供应商_Table1", "Select * From 联系人", "086_part")
    End Function

    <Fact>
    Public Sub SupplierContactsGetCaptionsAndMarkTheDefault()
        Dim t As Table = Contacts()
        ' The grid header should show a caption for each contact column, while id and beDefault
        ' keep their names.
        Assert.Equal({"id", "姓名", "联系电话", "手机号码", "QQ号码", "微信号", "传真", "邮箱", "备注", "beDefault"}, t.Header)
        Assert.Equal("默认", StyleOf(t, 0, "cName"))
        Assert.Null(StyleOf(t, 1, "cName"))
    End Sub

    <Fact>
    Public Sub ClickShowsTheContactReadOnly()
        Dim t As Table = Contacts()
        Dim f As WinForm.Form = t.Form
        ' button5 starts disabled so the test can show that a click enables it again.
        f.Controls("button5").Enabled = False
        Assert.Empty(MessageBoxes.Answer(Sub() Host.Raise(t, "Click", Cell(t, 0, "cName"))))
        Assert.Equal({"张三", "p", "h", "q", "w", "f", "e", "r"}, contactCols.Select(Function(c) f.Controls(c).Text))
        ' Every shown contact field, and the default checkbox, should become read-only after the
        ' click.
        Assert.True(contactCols.All(Function(c) f.Controls(c).ReadOnly = BooleanEnum.True))
        Assert.True(f.Controls("CheckBox1").Checked)
        Assert.Equal(BooleanEnum.True, f.Controls("CheckBox1").ReadOnly)
        ' The contact's id 1 is stored as a Long in the contactId control.
        Assert.Equal(1L, f.Controls("contactId").Value)
        Assert.True(f.Controls("button5").Enabled)
    End Sub

    <Fact>
    Public Sub ClickWhileEditingAnotherContactAsksToDiscard()
        Dim t As Table = Contacts()
        Dim f As WinForm.Form = t.Form
        Host.Raise(t, "Click", Cell(t, 0, "cName"))
        ' Setting state to 编辑 stands for an edit in progress on contact 1.
        f.Controls("state").Text = "编辑"
        ' A click on the same contact while editing shows no prompt.
        Assert.Empty(MessageBoxes.Answer(Sub() Host.Raise(t, "Click", Cell(t, 0, "cName"))))
        ' Switching to contact 2 asks whether to discard the edit. Answering Cancel must leave
        ' contact 1 shown with its id.
        Dim texts As List(Of String) = MessageBoxes.Answer(Sub() Host.Raise(t, "Click", Cell(t, 1, "cName")), DialogResult.Cancel)
        Assert.Equal({"检测到还在编辑过程中,是否放弃编辑修改?"}, texts)
        Assert.Equal("张三", f.Controls("cName").Text)
        Assert.Equal(1L, f.Controls("contactId").Value)
        ' Answering OK loads contact 2. It is not default, so the checkbox clears, and button5 is
        ' enabled while button6 is disabled.
        MessageBoxes.Answer(Sub() Host.Raise(t, "Click", Cell(t, 1, "cName")))
        Assert.Equal("李四", f.Controls("cName").Text)
        Assert.False(f.Controls("CheckBox1").Checked)
        Assert.True(f.Controls("button5").Enabled)
        Assert.False(f.Controls("button6").Enabled)
    End Sub

    Private Function Stock() As Table
        Start("087_My")
        ' Row 3 is qualified and not yet used, and its batch contains a quote. Row 4 is awaiting
        ' inspection, already used, and has an old enabledDate.
        Exec("create table 库存 (cInvId integer, batchNum text, cInvNum real, cInvNum2 real, CAS text, factoryName text, place text, remark3 text, enabledDate datetime, inspectionStatus text, 是否已调用 text)",
             "insert into 库存 values (3, 'B''1', 10, 2, 'cas', '厂', '架A', '层2', '2030-05-01', '合格', '否'), (4, '', 5, 1, '', '', '', '', '1999-01-01', '待验', '是')",
             "create table 出库 (物料编号 integer, 批号 text)")
        Dim f As WinForm.Form = Forms.Add("出库")
        For Each c As String In {"cInvId", "主单位最大值", "第二单位最大值", "批号", "CAS", "生产厂家", "存放位置", "质检状态"}
            f.Controls.Add(Of WinForm.TextBox)(c)
        Next
        f.Controls.Add(Of WinForm.NumericComboBox)("物料编号")
        f.Controls.Add(Of WinForm.DateTimePicker)("有效日期")
        f.Controls.Add(Of WinForm.TabControl)("tabControl1")
        ' The slip's child table starts empty, so the first picks are not seen as duplicates.
        Grid("物料管理子表", "Select * From 出库")
        Return Grid("出库_Table1", "Select * From 库存", "087_My")
    End Function

    <Fact>
    Public Sub MaterialStockStyles()
        Dim t As Table = Stock()
        ' A qualified and unused row shows the released style in inspectionStatus, while other
        ' columns such as CAS stay plain.
        Assert.Equal("合格已放行", StyleOf(t, 0, "inspectionStatus"))
        Assert.Null(StyleOf(t, 0, "CAS"))
        Assert.Equal("已调用", StyleOf(t, 1, "inspectionStatus"))
    End Sub

    <Fact>
    Public Sub PickingMaterialFillsTheSlipOnce()
        Dim t As Table = Stock()
        Dim f As WinForm.Form = t.Form
        Assert.Empty(MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "cInvId"))))
        ' The storage place is expected to join place and remark3 with "; ". The quoted batch is
        ' copied as a single quote.
        Assert.Equal({"10", "2", "B'1", "cas", "厂", "架A; 层2", "合格"}, {"主单位最大值", "第二单位最大值", "批号", "CAS", "生产厂家", "存放位置", "质检状态"}.Select(Function(c) f.Controls(c).Text))
        Assert.Equal(3, f.Controls("物料编号").Value)
        Assert.Equal(#5/1/2030#, f.Controls("有效日期").Value)
        ' After a pick, the tab control is expected to move to its second page, index 1.
        Assert.Equal(1, CType(f.Controls("tabControl1"), WinForm.TabControl).SelectedIndex)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "cInvId"))
        ' Picking row 4, whose enabledDate is old, leaves the date picker empty.
        Assert.Null(f.Controls("有效日期").Value)
        ' Slip lines are added with SQL and then reloaded, so the duplicate check sees them
        ' through the slip table.
        Exec("insert into 出库 values (3, 'B''1'), (4, 'x')")
        DataTables("物料管理子表").Load()
        Dim duplicate As String = "该条目已在本出库单上了,无法重复添加"
        Assert.Equal({duplicate}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "cInvId"))))
        ' Row 4 has an empty batch, yet it is reported as a duplicate of the slip line for
        ' material 4 with batch x.
        Assert.Equal({duplicate}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 1, "cInvId"))))
    End Sub

    <Fact>
    Public Sub IdPickerWritesTheNamedWindowsControlAndCloses()
        Start("088_My")
        Exec("create table 项 (id integer)", "insert into 项 values (12)")
        Forms.Add("目标").Controls.Add(Of WinForm.TextBox)("itemId")
        Dim picker As WinForm.Form = Forms.Add("选择")
        ' The picker's pipe-separated text names the target form and control as its third and
        ' fourth parts.
        picker.Controls.Add(Of WinForm.TextBox)("窗口传递参数文本").Text = "选择|x|目标|itemId"
        picker.Show()
        Dim t As Table = Grid("选择_Table1", "Select * From 项", "088_My")
        Host.Raise(t, "DoubleClick", Cell(t, 0, "id"))
        ' The row id 12 is written into the named control of the named form, and the picker
        ' closes.
        Assert.Equal(12, Forms("目标").Controls("itemId").Value)
        Assert.False(picker.Opened)
    End Sub

    <Fact>
    Public Sub CustomerPickerCopiesOnlyToAnOpenWindow()
        Start("089_part")
        Exec("create table 客户 (cCusCode text, cCusName text)", "insert into 客户 values ('C1', '甲公司')")
        Dim target As WinForm.Form = Forms.Add("订单")
        target.Controls.Add(Of WinForm.TextBox)("cCusCode")
        target.Controls.Add(Of WinForm.TextBox)("cCusName")
        Dim picker As WinForm.Form = Forms.Add("选客户")
        picker.Controls.Add(Of WinForm.TextBox)("来源窗口").Text = "订单"
        picker.Show()
        Dim t As Table = Grid("选客户_Table1", "Select * From 客户", "089_part")
        ' The source window is named but not open. The pick should show an error, write nothing
        ' and keep the picker open.
        Assert.Equal({"系统错误"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "cCusName"))))
        Assert.True(picker.Opened)
        Assert.Equal("", target.Controls("cCusCode").Text)
        target.Show()
        picker.Show()
        Host.Raise(t, "DoubleClick", Cell(t, 0, "cCusName"))
        Assert.Equal({"C1", "甲公司"}, {target.Controls("cCusCode").Text, target.Controls("cCusName").Text})
        Assert.False(picker.Opened)
    End Sub
End Class

Public Class Part090To093Tests

    <Fact>
    Public Sub WorkLogDatesGetTheirWeekdayInColour()
        Start("090_My")
        ' The two log dates fall on a Saturday and a Monday.
        Exec("create table 日志 (_Identify integer primary key, 日期 datetime)", "insert into 日志 values (1, '2026-12-19'), (2, '2026-12-14')")
        Forms.Add("个人模块_工作日志")
        Dim t As Table = Grid("个人模块_工作日志_table2", "Select * From 日志", "090_My")
        Dim label = Function(row As Integer) As Color()
                        ' The cell is drawn onto a white 120×20 bitmap, and every pixel that is
                        ' not white is collected as part of the drawn label.
                        Using bmp As New Bitmap(120, 20), g As Graphics = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            Host.Raise(t, "DrawCell", New DrawCellEventArgs(t, row, "日期") With {.Graphics = g, .X = 0, .Y = 0, .Width = 120, .Height = 20})
                            Return (From x In Enumerable.Range(0, 120) From y In Enumerable.Range(0, 20) Select bmp.GetPixel(x, y)).Where(Function(c) c.ToArgb() <> Color.White.ToArgb()).ToArray()
                        End Using
                    End Function
        Dim saturday() As Color = label(0), monday() As Color = label(1)
        Assert.NotEmpty(saturday)
        ' Saturday's label must contain drawn pixels, and each one must be mainly red. Monday's
        ' pixels must be mainly green.
        Assert.All(saturday, Sub(c) Assert.True(c.R > c.G AndAlso c.R > c.B))
        Assert.All(monday, Sub(c) Assert.True(c.G > c.R AndAlso c.G > c.B))
    End Sub

    <Fact>
    Public Sub WorkLogSortsNewestFirstHighlightsAndOpensTheEditor()
        Start("090_My")
        Exec("create table 日志 (_Identify integer primary key, 日期 datetime)", "insert into 日志 values (1, '2026-12-01'), (2, '2026-12-14')")
        Forms.Add("个人模块_工作日志")
        Forms.Add("个人模块_工作日志_编辑日志")
        Dim t As Table = Grid("个人模块_工作日志_table2", "Select * From 日志", "090_My")
        Assert.Equal("日期 desc", t.Sort)
        ' With 日期 desc, identity 2, the later date, sorts first.
        Assert.Equal(2L, t.Rows(0)("_Identify"))
        t.Position = 1
        Assert.Equal(Color.SkyBlue, t.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(t.ListMode)
        ' Grid row 1 is the older entry, so its identity 1 should be passed to the editor.
        Host.Raise(t, "DoubleClick", Cell(t, 1, "日期"))
        Assert.Equal(1L, Vars("窗口传递参数数字"))
        Assert.True(Forms("个人模块_工作日志_编辑日志").Opened)
    End Sub

    <Fact>
    Public Sub FieldPickerCopiesTheListedFieldsAndClearsTheVars()
        Start("091_My")
        Exec("create table 医院 (医院 text, 科室 text)", "insert into 医院 values ('甲院', '内科')")
        Dim target As WinForm.Form = Forms.Add("目标")
        target.Controls.Add(Of WinForm.TextBox)("h")
        target.Controls.Add(Of WinForm.TextBox)("d")
        Dim picker As WinForm.Form = Forms.Add("选医院")
        picker.Show()
        Dim t As Table = Grid("选医院_Table1", "Select * From 医院", "091_My")
        Vars("G通用模块_窗口名称") = "目标"
        Vars("G通用模块_来源字段") = "医院|科室"
        ' The source and receiving field lists pair up by position, so 医院 goes to h and 科室 goes to
        ' d.
        Vars("G通用模块_接收字段") = "h|d"
        Host.Raise(t, "DoubleClick", Cell(t, 0, "医院"))
        Assert.Equal({"甲院", "内科"}, {target.Controls("h").Text, target.Controls("d").Text})
        ' After the copy, each of the three shared variables is reset to an empty string.
        Assert.Equal({"", "", ""}, {"G通用模块_窗口名称", "G通用模块_来源字段", "G通用模块_接收字段"}.Select(Function(v) Vars(v)))
        Assert.False(picker.Opened)
    End Sub

    <Fact>
    Public Sub HospitalClickLoadsItsRecordsAndDepartmentWhenSet()
        Start("091_My")
        Exec("create table 医院 (医院 text, 科室 text)", "insert into 医院 values ('O''Hara', ''), ('O''Hara', '外''科')",
             "create table 记录 (终端医院名称 text, 科室 text, n integer)",
             "insert into 记录 values ('O''Hara', '外''科', 1), ('O''Hara', '内科', 2), ('甲院', '外''科', 3)")
        Forms.Add("选医院")
        Dim t As Table = Grid("选医院_Table1", "Select * From 医院", "091_My")
        Dim records As Table = Grid("选医院_Table2", "Select * From 记录")
        ' Row 0 has an empty department, so every O'Hara record loads, giving n 1 and 2.
        Host.Raise(t, "Click", Cell(t, 0, "医院"))
        Assert.Equal({1L, 2L}, records.Rows.Select(Function(r) r("n")))
        Host.Raise(t, "Click", Cell(t, 1, "医院"))
        ' Row 1 adds the quoted department 外'科, which narrows the load to record 1.
        Assert.Equal({1L}, records.Rows.Select(Function(r) r("n")))
    End Sub

    <Fact>
    Public Sub CertificatesStyledByStatusExpiryAndHolderAndSortedNewestFirst()
        Start("092_part")
        Exec("create table 证书 (status text, beForever integer, enabledDate datetime, 员工姓名 text, staffName text, createTime datetime)",
             "insert into 证书 values ('停用', 0, '2099-01-01', 'a', 'a', '2026-01-01'), ('正常', 0, '2020-01-01', 'b', '', '2026-03-01'), ('正常', 1, '2020-01-01', 'c', '', '2026-02-01')")
        Forms.Add("证书")
        Dim t As Table = Grid("证书_Table1", "Select * From 证书", "092_part")
        Assert.Equal("createTime desc", t.Sort)
        ' Sorted by createTime descending, the order becomes b, c, a.
        Assert.Equal({"b", "c", "a"}, t.Rows.Select(Function(r) CStr(r("员工姓名"))))
        ' b is active, not permanent and past its enabledDate, so it is red. c has the same date
        ' but is permanent and gets no style.
        Assert.Equal("红底白字", StyleOf(t, 0, "enabledDate"))
        Assert.Null(StyleOf(t, 1, "enabledDate"))
        Assert.Equal("红底白字", StyleOf(t, 2, "status"))
        ' The disabled row a is red in status and grey in 员工姓名, while row b has no name style.
        Assert.Equal("灰底", StyleOf(t, 2, "员工姓名"))
        Assert.Null(StyleOf(t, 0, "员工姓名"))
    End Sub
End Class

''' <summary>
''' Tests for the school grid. As in Part077Tests, xUnit reruns the constructor for each Fact, so
''' every test starts with fresh tables and forms.
''' </summary>
Public Class Part093Tests
    ''' <summary>
    ''' The school grid under test. Its rows hold ids 5, 6 and 7.
    ''' </summary>
    Private ReadOnly schools As Table

    Public Sub New()
        Start("093_part")
        Exec("create table 学校 (id integer, 省份 text, 名称 text, 是否已安排好 text, 是否已联系 text)",
             "insert into 学校 values (5, '浙江', 'a', '是', '是'), (6, '江苏', 'b', '否', '是'), (7, '上海', 'c', '否', '否')",
             "create table 联系 (学校id integer, n integer)", "insert into 联系 values (5, 1), (6, 2), (5, 3)")
        Forms.Add("学校档案")
        Dim edit As WinForm.Form = Forms.Add("学校档案_信息编辑")
        schools = Grid("学校档案_Table1", "Select * From 学校", "093_part")
        Grid("学校档案_Table2", "Select * From 联系")
        ' Table3 reads through an aliased select. The click test expects the same contacts there
        ' as in Table2.
        Grid("学校档案_Table3", "Select b.* From 联系 b")
        Grid("学校档案_信息编辑_Table1", "Select * From 联系")
    End Sub

    <Fact>
    Public Sub SchoolsStyledArrangedOverContactedExceptPlaceColumns()
        ' Being arranged wins over being contacted, and a school with neither gets the ordinary
        ' style.
        Assert.Equal({"已安排好", "已联系", "普通"}, Enumerable.Range(0, 3).Select(Function(i) StyleOf(schools, i, "名称")))
        Assert.Null(StyleOf(schools, 0, "省份"))
    End Sub

    <Fact>
    Public Sub DoubleClickReopensTheEditorButNotInABurst()
        Dim edit As WinForm.Form = Forms("学校档案_信息编辑")
        ' The sleep of just over a second keeps this double-click clear of any earlier one, so it
        ' is not treated as part of a burst.
        Threading.Thread.Sleep(1100)
        edit.Show()
        Host.Raise(schools, "DoubleClick", Cell(schools, 1, "名称"))
        Assert.Equal(6L, Vars("学校id"))
        Assert.True(edit.Opened)
        ' This immediate second double-click, on school 5, is ignored. The variable keeps 6.
        Host.Raise(schools, "DoubleClick", Cell(schools, 0, "名称"))
        Assert.Equal(6L, Vars("学校id"))
    End Sub

    <Fact>
    Public Sub ClickLoadsTheSchoolsContacts()
        Host.Raise(schools, "Click", Cell(schools, 0, "名称"))
        ' Clicking school 5 loads contacts 1 and 3 into both contact grids.
        Assert.Equal({1L, 3L}, Tables("学校档案_Table2").Rows.Select(Function(r) r("n")))
        Assert.Equal({1L, 3L}, Tables("学校档案_Table3").Rows.Select(Function(r) r("n")))
    End Sub
End Class

Public Class Part094To098Tests

    <Fact>
    Public Sub ContactLookupLoadsOnlyForAValidMobileNumber()
        Start("094_My")
        ' Only the first value starts with a full mobile number before @. The others are ten
        ' digits, empty, and twelve digits.
        Exec("create table 人才 (联系电话 text)", "insert into 人才 values ('13800138000@qq.com'), ('1380013800'), (''), ('138001380001')",
             "create table 电话 (联系电话 text, n integer)", "insert into 电话 values ('13800138000', 1), ('1380013800', 2), ('', 3), ('138001380001', 4)")
        Forms.Add("查找")
        Dim t As Table = Grid("查找_Table1", "Select * From 人才", "094_My")
        Dim found As Table = Grid("查找_Table2", "Select * From 电话")
        Host.Raise(t, "Click", Cell(t, 0, "联系电话"))
        ' The first click finds the phone record with n = 1.
        Assert.Equal({1L}, found.Rows.Select(Function(r) r("n")))
        For i As Integer = 1 To 3
            Host.Raise(t, "Click", Cell(t, i, "联系电话"))
            ' Each invalid number must leave the earlier result in place rather than clear or
            ' reload it.
            Assert.Equal({1L}, found.Rows.Select(Function(r) r("n")))
        Next
    End Sub

    <Fact>
    Public Sub MailAccountListIsReadOnlyShowsTheRecordAndEnablesByFields()
        Start("095_part")
        Exec("create table 邮箱 (公司邮箱 text, 员工密码 text, 记录 text)", "insert into 邮箱 values ('a@corp', '', 'r1'), (null, 'x', 'r2')")
        Dim f As WinForm.Form = Forms.Add("邮箱")
        f.Controls.Add(Of WinForm.Button)("启用")
        f.Controls.Add(Of WinForm.Button)("密码")
        Dim t As Table = Grid("邮箱_table1", "Select * From 邮箱", "095_part")
        Dim edit As RowColEventArgs = Cell(t, 0, "记录")
        ' The account list is read-only, so PrepareEdit is cancelled.
        Host.Raise(t, "PrepareEdit", edit)
        Assert.True(edit.Cancel)
        Host.Raise(t, "Click", Cell(t, 0, "记录"))
        ' Row 0 has a mail address and an empty password, and both buttons end up enabled.
        Assert.Equal({True, True}, {f.Controls("启用").Enabled, f.Controls("密码").Enabled})
        t.Position = 1
        Assert.Equal(Color.SkyBlue, t.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(t.ListMode)
        Host.Raise(t, "Click", Cell(t, 1, "记录"))
        ' Row 1 has no mail address but has a password, and both buttons end up disabled.
        Assert.Equal({False, False}, {f.Controls("启用").Enabled, f.Controls("密码").Enabled})
        ' The double-click handler is expected to show the 记录 value of the current table's current
        ' row, r2.
        CurrentTable = t
        Assert.Equal({"r2"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 1, "记录"))))
    End Sub

    <Fact>
    Public Sub ManagerClickLoadsTheSubordinatesPlansAndMarkets()
        Start("096_part")
        Exec("create table 员工 (员工编号 text)", "insert into 员工 values ('E''1')",
             "create table 计划 (代表工号 text, 提交日期 datetime, n integer)",
             "insert into 计划 values ('E''1', '2026-01-01', 1), ('E''1', '2026-02-01', 2), ('E2', '2026-03-01', 3)",
             "create table 市场 (市场负责员工编号 text, n integer)", "insert into 市场 values ('E''1', 4), ('E2', 5)")
        Forms.Add("下属")
        Dim t As Table = Grid("下属_Table1", "Select * From 员工", "096_part")
        For Each n As String In {"下属待审计划", "下属管理计划"}
            Grid("下属_" & n, "Select * From 计划")
        Next
        Grid("下属_下属的市场", "Select * From 市场")
        Host.Raise(t, "Click", Cell(t, 0, "员工编号"))
        For Each n As String In {"下属待审计划", "下属管理计划"}
            ' Both plan grids are expected to hold only E'1's plans, newest 提交日期 first: n 2 then
            ' 1.
            Assert.Equal({2L, 1L}, Tables("下属_" & n).Rows.Select(Function(r) r("n")))
        Next
        Assert.Equal({4L}, Tables("下属_下属的市场").Rows.Select(Function(r) r("n")))
    End Sub

    <Fact>
    Public Sub PayeePickerFillsThePaymentAndOffersPurposesByPayer()
        Start("097_My")
        Exec("create table 员工 (员工姓名 text, 卡号 text, 银行类型 text, 开户行 text, 员工编号 text, 雇佣状态 text)",
             "insert into 员工 values ('张三', '6222', '交行', '杭州支行', 'E1', '离职'), ('李四', '', '', '', 'E2', '在职')")
        Dim pay As WinForm.Form = Forms.Add("MK201_财务打款")
        For Each c As String In {"收款人名称", "收款人帐号", "收款银行", "收款帐号开户行", "打款类型", "staffId", "付款人名称", "付款用途"}
            pay.Controls.Add(Of WinForm.TextBox)(c)
        Next
        Dim picker As WinForm.Form = Forms.Add("选员工")
        picker.Show()
        Dim t As Table = Grid("选员工_Table1", "Select * From 员工", "097_My")
        ' The employee who has left gets the 已离职 style on 卡号.
        Assert.Equal("已离职", StyleOf(t, 0, "卡号"))
        Assert.Null(StyleOf(t, 1, "卡号"))
        pay.Controls("付款人名称").Text = "示范集团交行"
        Host.Raise(t, "DoubleClick", Cell(t, 0, "员工姓名"))
        ' A pick fills the payee fields from the row, sets the payment type to 对私, and stores the
        ' employee id.
        Assert.Equal({"张三", "6222", "交行", "杭州支行", "对私", "E1"}, {"收款人名称", "收款人帐号", "收款银行", "收款帐号开户行", "打款类型", "staffId"}.Select(Function(c) pay.Controls(c).Text))
        ' For this payer name, the purpose list has three entries.
        Assert.Equal("报销|差旅费|借款", pay.Controls("付款用途").ComboList)
        Assert.False(picker.Opened)
        pay.Controls("付款人名称").Text = "其他账户"
        Host.Raise(t, "DoubleClick", Cell(t, 1, "员工姓名"))
        ' For 其他账户, the purpose list has the nine-entry form.
        Assert.Equal("差旅|报销|借款|货款|运费|工资|房租|服务费|劳务费", pay.Controls("付款用途").ComboList)
    End Sub

    <Fact>
    Public Sub ExpenseShareAboveTenPercentIsRedAndDoubleClickReloadsAndOpens()
        Start("098_part")
        Exec("create table 费用 (_Identify integer primary key, 百分比 double, 金额 double)", "insert into 费用 values (1, 0.1, 5), (2, 0.2, 6)")
        Forms.Add("G销售协调_W费用管理")
        Forms.Add("G销售协调_W费用管理_编辑")
        Dim t As Table = Grid("G销售协调_W费用管理_Table1", "Select * From 费用", "098_part")
        Grid("G销售协调_W费用管理_编辑_Table1", "Select * From 费用")
        Assert.Null(StyleOf(t, 0, "百分比"))
        ' A share of exactly 0.1 stays plain and 0.2 is red, so only shares above ten percent are
        ' marked.
        Assert.Equal("红", StyleOf(t, 1, "百分比"))
        t.Position = 1
        ' The local edit to 99 is overwritten by the database value 7 written just after it.
        t.Current("金额") = 99
        Exec("update 费用 set 金额 = 7 where _Identify = 2")
        ' Waiting 1.6 s keeps this double-click outside the burst window of any earlier one.
        Threading.Thread.Sleep(1600)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "金额"))
        ' The double-click reloads only the current row from the database: row 1 shows 7, while
        ' row 0 keeps 5.
        Assert.Equal(7.0, t.Current("金额"))
        Assert.Equal(5.0, t.Rows(0)("金额"))
        ' The editor's table is expected to be removed from DataTables before the editor opens.
        Assert.False(DataTables.Contains("G销售协调_W费用管理_编辑_Table1"))
        Assert.True(Forms("G销售协调_W费用管理_编辑").Opened)
        Forms("G销售协调_W费用管理_编辑").Close()
        ' Right after closing, a second double-click still falls inside the burst window, so the
        ' editor must stay closed.
        Host.Raise(t, "DoubleClick", Cell(t, 1, "金额"))
        Assert.False(Forms("G销售协调_W费用管理_编辑").Opened)
    End Sub
End Class

Public Class Part099To101Tests

    <Fact>
    Public Sub StaffArchiveStylesContractsLeaversAndSpecialCompanies()
        Start("099_My")
        Exec("create table 员工 (_Identify integer primary key, endDate datetime, 雇佣状态 text, 职员身份 text, 劳动合同类型 text)")
        Dim d = Function(x As Date) x.ToString("yyyy-MM-dd")
        ' End dates of today, one month ahead, and one month and a day ahead bracket the expiring
        ' window. Row 4 has an old date, an empty contract type and 销售.
        Exec("insert into 员工 values (1, '" & d(Today) & "', '离职', '销售', '其他公司'), (2, '" & d(Today.AddMonths(1)) & "', '在职', '销售', 'valmefen合同'), (3, '" & d(Today.AddMonths(1).AddDays(1)) & "', '在职', '非销售', '其他公司'), (4, '1980-01-01', '在职', '销售', '')")
        Forms.Add("劳资模块_人员档案_员工管理")
        Dim t As Table = Grid("劳资模块_人员档案_员工管理_table1", "Select * From 员工", "099_My")
        ' Today is expired and one month ahead is expiring. One day past that month gets no style,
        ' and neither does the old date on row 4.
        Assert.Equal({"合同已到期", "合同将到期", Nothing, Nothing}, Enumerable.Range(0, 4).Select(Function(i) StyleOf(t, i, "endDate")))
        Assert.Equal({"离职", Nothing}, Enumerable.Range(0, 2).Select(Function(i) StyleOf(t, i, "雇佣状态")))
        ' For 销售 staff, 其他公司 and an empty type count as special companies. Row 1's contract type
        ' and row 3's 非销售 identity get none.
        Assert.Equal({"特殊公司", Nothing, Nothing, "特殊公司"}, Enumerable.Range(0, 4).Select(Function(i) StyleOf(t, i, "劳动合同类型")))
    End Sub

    <Fact>
    Public Sub StaffArchiveIsReadOnlyHighlightedAndOpensTheEditorOncePerBurst()
        Start("099_My")
        Exec("create table 员工 (_Identify integer primary key, 员工姓名 text)", "insert into 员工 values (8, 'a'), (9, 'b')")
        Forms.Add("劳资模块_人员档案_员工管理").Show()
        Forms.Add("劳资模块_人员档案_编辑员工")
        Dim t As Table = Grid("劳资模块_人员档案_员工管理_table1", "Select * From 员工", "099_My")
        Dim edit As RowColEventArgs = Cell(t, 0, "员工姓名")
        Host.Raise(t, "PrepareEdit", edit)
        Assert.True(edit.Cancel)
        t.Position = 1
        Assert.Equal(Color.SkyBlue, t.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(t.ListMode)
        ' The sleep of just over a second puts this double-click outside the burst window.
        Threading.Thread.Sleep(1100)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "员工姓名"))
        Assert.Equal(9L, Vars("劳资模块_人员档案_传递员工编号"))
        Assert.True(Forms("劳资模块_人员档案_编辑员工").Opened)
        ' The list form stays open while the editor opens, and the passed id is row 1's identity
        ' 9.
        Assert.True(Forms("劳资模块_人员档案_员工管理").Opened)
        t.Position = 0
        ' Another double-click at once, on identity 8, is ignored, so 9 remains.
        Host.Raise(t, "DoubleClick", Cell(t, 0, "员工姓名"))
        Assert.Equal(9L, Vars("劳资模块_人员档案_传递员工编号"))
    End Sub

    <Fact>
    Public Sub AttendanceStylesLateEarlyUnsignedAndFarAway()
        Start("100_part")
        Exec("create table 考勤 (inCreateTime datetime, outCreateTime datetime, inAddress text, inDistance real, inHospitalId integer, inImgPath text, outAddress text, outDistance real, outHospitalId integer, outImgPath text, 雇佣状态 text)",
             "insert into 考勤 values ('2026-12-14 08:05:00', '2026-12-14 15:59:00', 'a', 501, 1, 'p', 'b', 0, 0, 'p', '离职')",
             "insert into 考勤 values ('2026-12-14 08:00:00', '2026-12-14 16:00:00', 'a', 500, 1, 'p', 'b', 0, 0, '', '在职')",
             "insert into 考勤 values ('2026-12-14 00:00:00', '2026-12-14 00:00:00', 'a', 0, 0, '', 'b', 0, 2, 'p', '在职')")
        Dim t As Table = Grid("考勤", "Select * From 考勤", "100_part")
        ' Midnight times count as 未签. Arrival at 08:00 and leaving at 16:00 both count as normal.
        Assert.Equal({"迟到", "正常", "未签"}, Enumerable.Range(0, 3).Select(Function(i) StyleOf(t, i, "inCreateTime")))
        Assert.Equal({"早退", "正常", "未签"}, Enumerable.Range(0, 3).Select(Function(i) StyleOf(t, i, "outCreateTime")))
        ' A distance of 501 is too far and 500 is not.
        Assert.Equal({"距离过远", Nothing, Nothing}, Enumerable.Range(0, 3).Select(Function(i) StyleOf(t, i, "inAddress")))
        Assert.Equal({"距离过远", Nothing, Nothing}, Enumerable.Range(0, 3).Select(Function(i) StyleOf(t, i, "outAddress")))
        Assert.Equal({"离职", Nothing}, Enumerable.Range(0, 2).Select(Function(i) StyleOf(t, i, "雇佣状态")))
    End Sub

    <Fact>
    Public Sub ClickShowsCheckInPhotosDownloadedOnceFromTheFileServer()
        Dim dir As String = Start("100_part")
        Dim served As String = Path.Combine(dir, "served")
        ' The served directory mirrors the URL path, so the one image file sits under the same
        ' subfolder as in the stored URLs.
        Directory.CreateDirectory(Path.Combine(served, "2026"))
        Using bmp As New Bitmap(3, 2)
            bmp.Save(Path.Combine(served, "2026", "in.png"), Imaging.ImageFormat.Png)
        End Using
        Exec("create table 考勤 (inImgPath text, outImgPath text)",
             "insert into 考勤 values ('https://files.example/2026/in.png', ''), ('https://files.example/2026/in.png', 'https://files.example/2026/gone.png')")
        Dim f As WinForm.Form = Forms.Add("考勤")
        Dim box1 = f.Controls.Add(Of WinForm.PictureBox)("PictureBox1"), box2 = f.Controls.Add(Of WinForm.PictureBox)("PictureBox2")
        Dim t As Table = Grid("考勤_Table1", "Select * From 考勤", "100_part")
        Using server As New FileServer(served)
            ' Requests for the URL host are sent to the local file server, whose request count
            ' shows how many downloads took place.
            Network.Servers("https://files.example") = server.Address
            Host.Raise(t, "Click", Cell(t, 0, "inImgPath"))
            Assert.Equal(3, box1.Image.Width)
            Assert.Equal(ImageSizeMode.Stretch, box1.SizeMode)
            Assert.Null(box2.Image)
            ' The 3-pixel-wide image loads stretched into box1, and the empty out-path leaves box2
            ' without an image after one request.
            Assert.Equal(1, server.Requests)
            ' box2 is given a file beforehand so the next click must clear it.
            box2.ImageFile = box1.ImageFile
            Host.Raise(t, "Click", Cell(t, 1, "inImgPath"))
            Assert.Equal(3, box1.Image.Width)
            Assert.Null(box2.Image)
            Assert.Equal("", box2.ImageFile)
            ' The second click reuses the cached in-photo and makes only one more request, for the
            ' missing out-photo. That failed request leaves box2 empty with its ImageFile cleared.
            Assert.Equal(2, server.Requests)
        End Using
        Network.Servers.Clear()
    End Sub

    <Fact>
    Public Sub LeaseStylesRedOverGreenAndNameLockState()
        Start("101_part")
        Dim d = Function(x As Date) x.ToString("yyyy-MM-dd")
        Exec("create table 租赁 (_Identify integer primary key, 办事处名称 text, 租赁状态 text, 下次支付日期 datetime, 合同结束时间 datetime, 合同处理状态 text, isLocked integer, lzCanSee text)",
             "insert into 租赁 values (1, 'a', '正常', '" & d(Today) & "', '" & d(Today.AddMonths(1)) & "', '', 0, '是')",
             "insert into 租赁 values (2, 'b', '正常', '" & d(Today) & "', '" & d(Today.AddMonths(1)) & "', '已处理合同未到', 1, '否')",
             "insert into 租赁 values (3, 'c', '正常', '2009-01-01', '2099-01-01', '', 1, '是')",
             "insert into 租赁 values (4, 'd', '退租', '" & d(Today) & "', '" & d(Today) & "', '', 1, '是')")
        Forms.Add("办事处").Show()
        Forms.Add("办事处_信息编辑")
        Dim t As Table = Grid("办事处_Table1", "Select * From 租赁", "101_part")
        ' Payment due today with the contract ending in a month is red. The processed-contract
        ' state turns the same case green, and rows 3 and 4 stay plain.
        Assert.Equal({"红", "绿", Nothing, Nothing}, Enumerable.Range(0, 4).Select(Function(i) StyleOf(t, i, "租赁状态")))
        ' An unlocked row takes 未锁定 on its name, and a locked row hidden from payroll takes 劳资不可见.
        Assert.Equal({"未锁定", "劳资不可见", Nothing, Nothing}, Enumerable.Range(0, 4).Select(Function(i) StyleOf(t, i, "办事处名称")))
        Threading.Thread.Sleep(600)
        Host.Raise(t, "DoubleClick", Cell(t, 2, "办事处名称"))
        Assert.Equal(3L, Vars("窗口传递参数数字"))
        Assert.True(Forms("办事处_信息编辑").Opened)
        ' This double-click comes at once after the previous one and is ignored, so identity 3
        ' stays in the variable.
        Host.Raise(t, "DoubleClick", Cell(t, 0, "办事处名称"))
        Assert.Equal(3L, Vars("窗口传递参数数字"))
    End Sub
End Class
