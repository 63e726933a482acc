Imports System.IO
Imports Foxtable
Imports Xunit

''' <summary>023_Foxtable, the handlers of shared/jobs/f023_q00: one test a job, then the branches they rest on.</summary>
Public Class Part023Q00Tests

    ''' <summary>
    ''' Each test gets 瓜道士数据源 on the started part's data.db, plus an empty lyg_table_caption, which
    ''' the mail form test fills with a caption the handler then applies.
    ''' </summary>
    Public Sub New()
        Connections.Add("瓜道士数据源", Path.Combine(Start("023_Foxtable"), "data.db"))
        Exec("create table lyg_table_caption (tableName text, fieldName text, caption text)")
    End Sub

    ''' <summary>A form with controls of the given type, named.</summary>
    Private Shared Function Form(Of T As {WinForm.Control, New})(ByVal name As String, ByVal ParamArray controls() As String) As WinForm.Form
        ' Adds one control of type T per name, so a test builds only the controls a handler
        ' reaches for; the New constraint lets Controls.Add create T.
        Dim f As WinForm.Form = Forms.Add(name)
        For Each c As String In controls
            f.Controls.Add(Of T)(c)
        Next
        Return f
    End Function

    ''' <summary>Binds a control's event to a handler and raises it.</summary>
    Private Shared Function Fire(ByVal c As WinForm.Control, ByVal eventName As String, ByVal handler As String, ByVal ParamArray data() As Object) As Object
        ' Binds, then raises with the given event data and hands back what Raise returns; later
        ' events on the same control go through Raise alone, leaving this binding in place.
        c.Bind(eventName, handler)
        Return c.Raise(eventName, data)
    End Function

    ''' <summary>
    ''' Every modal box the handler opens is answered OK and its text returned. A handler run
    ''' outside MessageBoxes.Answer must open no box, since nothing else would close it and the test
    ''' would block.
    ''' </summary>
    Private Shared Function Says(ByVal c As WinForm.Control, ByVal eventName As String, ByVal handler As String) As List(Of String)
        Return MessageBoxes.Answer(Sub() Fire(c, eventName, handler))
    End Function

    ' J023.GEN.1
    <Fact>
    Public Sub CloseButtonsCloseTheFormAndFixedMessagesShow()
        Dim f As WinForm.Form = Form(Of WinForm.Button)("窗口", "关闭", "添加")
        f.Show()
        ' Closing must leave the shown form no longer open; 添加 is bound to a handler whose only
        ' effect here is one fixed no-permission text.
        Fire(f.Controls("关闭"), "Click", "ASGxOCjAGAQZCXFSJ")
        Assert.False(f.Opened)
        Assert.Equal({"暂无权限添加,请在有问必答提交"}, Says(f.Controls("添加"), "Click", "AlzFJReUDoW30X4cS"))
    End Sub

    ' J023.GEN.2
    <Fact>
    Public Sub ProxyEventsClickTheirTargetOnceAndOnlyOnOpenForms()
        Dim f As WinForm.Form = Form(Of WinForm.Button)("窗口", "清零", "归零")
        ' 归零 carries the message handler, so one captured text shows that clicking 清零 made exactly
        ' one click on 归零.
        f.Controls("归零").Bind("Click", "AlzFJReUDoW30X4cS")
        Assert.Single(Says(f.Controls("清零"), "Click", "AxV3SqGzCxUmOZpST"))
        Dim editor As WinForm.Form = Form(Of WinForm.Button)("劳资模块_人员档案_编辑员工", "刷新家庭成员")
        ' The family-archive form is added but never shown, and its Button4 would add a text if
        ' clicked, so the captures below also show it is left alone.
        Form(Of WinForm.Button)("劳资模块_人员档案_员工家属档案", "Button4").Controls("Button4").Bind("Click", "AlzFJReUDoW30X4cS")
        editor.Controls("刷新家庭成员").Bind("Click", "AlzFJReUDoW30X4cS")
        Dim family As WinForm.Form = Forms.Add("家庭成员")
        family.Bind("AfterClose", "AcfUoiIXA3nJ371Sp")
        ' While the editor is only added, closing 家庭成员 clicks nothing; after editor.Show the same
        ' close yields one text from 刷新家庭成员.
        Assert.Empty(MessageBoxes.Answer(Sub() family.Raise("AfterClose")))
        editor.Show()
        Assert.Single(MessageBoxes.Answer(Sub() family.Raise("AfterClose")))
    End Sub

    ' J023.GEN.3
    <Fact>
    Public Sub QuickSearchFiltersTheLoadedRowsWithQuotesDoubled()
        ' One row holds a quote in its name and one in its id, so a search for O' has to match
        ' both columns with the quote doubled in the filter text.
        Exec("create table 员工 (staffName text, staffId text)", "insert into 员工 values ('O''Neil', 'E1'), ('张三', 'E2'), ('李四', 'O''x')")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("查询", "关键字")
        Dim t As Table = Grid("查询_Table1", "Select * From 员工")
        f.Controls("关键字").Text = "O'"
        Fire(f.Controls("关键字"), "TextChanged", "AWCSEsHNlF9xMxwDo")
        Assert.Equal(" staffName like '%O''%' or staffId like '%O''%'", t.Filter)
        Assert.Equal({"E1", "O'x"}, t.Rows.Select(Function(r) CStr(r("staffId"))))
        ' Clearing the keyword drops the filter and all three rows show again.
        f.Controls("关键字").Text = ""
        f.Controls("关键字").Raise("TextChanged")
        Assert.Equal(3, t.Rows.Count)
    End Sub

    ' J023.GEN.4
    <Fact>
    Public Sub TemplateDownloadCopiesTheAttachmentAndOpensIt()
        Directory.CreateDirectory(Path.Combine(ProjectPath, "Attachments"))
        ' The bytes include 0 and 255, so an exact match after the download shows a byte-for-byte
        ' copy of the attachment.
        File.WriteAllBytes(Path.Combine(ProjectPath, "Attachments", "个体户费用导入模板.xls"), {1, 2, 3, 0, 255})
        Dim target As String = Path.Combine(ProjectPath, "模板.xls")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("费用", "下载")
        Part025Tests.ChoosingFile(target, Sub() Fire(f.Controls("下载"), "Click", "A21GHwmYwmPwVyeeF"))
        Assert.Equal({1, 2, 3, 0, 255}, File.ReadAllBytes(target))
        ' Host.Ran holds the recorded Process.Start call with the target path, which is how the
        ' test sees the file was opened.
        Assert.Contains("Process.Start(" & target & ")", Host.Ran)
    End Sub

    ' J023.GEN.4
    <Fact>
    Public Sub GridExportWritesTheNamedSheetOfVisibleRows()
        Exec("create table 发送 (名称 text, 数量 integer)", "insert into 发送 values ('a', 1), ('b', 2)")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("短信", "导出")
        Dim t As Table = Grid("短信_Table2", "Select * From 发送")
        ' Only 'b' passes the filter; row 1 is the first data row under the header, and an empty
        ' row 2 shows that rows hidden by the filter are not written.
        t.Filter = "数量 = 2"
        Dim target As String = Path.Combine(ProjectPath, "发送.xls")
        Part025Tests.ChoosingFile(target, Sub() Fire(f.Controls("导出"), "Click", "AM1WAQrtSv1ZpnLwC"))
        Dim sheet As XLS.Sheet = New XLS.Book(target).Sheets("发送列表")
        Assert.Equal("b", sheet(1, 1).Text)
        Assert.Equal("", sheet(2, 1).Text)
    End Sub

    ' J023.GEN.5
    <Fact>
    Public Sub StaffPickerGetsItsFieldMappingAndOpens()
        Dim f As WinForm.Form = Form(Of WinForm.Button)("签约", "选人")
        Forms.Add("通用模块_人员信息_全自定义查询")
        Fire(f.Controls("选人"), "Click", "AP6NB8JZCmztfOd9E")
        ' The handler leaves the field mapping, two names joined by a bar, and its own form name
        ' in Vars before opening the query form.
        Assert.Equal("qyjlStaffId|qyjl", Vars("通用模块_传递控件接收字段"))
        Assert.Equal("签约", Vars("通用模块_传递窗口名称"))
        Assert.True(Forms("通用模块_人员信息_全自定义查询").Opened)
    End Sub

    ' J023.GEN.6
    <Fact>
    Public Sub HelperWindowOpens()
        Dim f As WinForm.Form = Form(Of WinForm.Button)("进销存", "提交")
        Forms.Add("销售模块_工作台_提交有问必答")
        Fire(f.Controls("提交"), "Click", "AwMGfbuOT40QyCc8t")
        Assert.True(Forms("销售模块_工作台_提交有问必答").Opened)
    End Sub

    ' J023.GEN.7
    <Fact>
    Public Sub YearListsRunFromThisYearAndThePeriodDefaultsToLastMonth()
        Dim f As WinForm.Form = Form(Of WinForm.ComboBox)("统计", "年", "belongedYear", "belongedMonth")
        f.Controls.Add(Of WinForm.Button)("button4").Bind("Click", "AlzFJReUDoW30X4cS")
        Fire(f.Controls("年"), "DropDown", "ApG37x1ZEuHe3re6m")
        ' With this year Y the list is '|Y|Y-1|...|2023', newest first, each year preceded by a
        ' bar; a year before 2023 never appears.
        Assert.Equal(String.Concat(Enumerable.Range(2023, Now.Year - 2022).Reverse().Select(Function(y) "|" & y)), f.Controls("年").ComboList)
        f.Bind("AfterLoad", "AawkkVs2OceSTYvAQ")
        ' The single captured box matches the one message handler, bound to button4; afterwards
        ' the period boxes hold the year and month of last month, so in January they show December
        ' of the year before.
        Assert.Single(MessageBoxes.Answer(Sub() f.Show()))
        Assert.Equal(Now.AddMonths(-1).Year, CInt(f.Controls("belongedYear").Value))
        Assert.Equal(Now.AddMonths(-1).Month, CInt(f.Controls("belongedMonth").Value))
    End Sub

    ' J023.GEN.7
    <Fact>
    Public Sub YearDropDownListsTheYearsFrom2019()
        Dim f As WinForm.Form = Form(Of WinForm.ComboBox)("统计", "年份")
        Fire(f.Controls("年份"), "Load", "AQgOcaZ4V8lWsrSot")
        ' Unlike the list above, this one runs upward from 2019 to this year with no leading bar.
        Assert.Equal(String.Join("|", Enumerable.Range(2019, Now.Year - 2018)), f.Controls("年份").ComboList)
    End Sub

    ' J023.GEN.8
    <Fact>
    Public Sub MailFormLoadsItsMailOrClosesWithoutOne()
        Exec("create table 邮件 (mailId integer, createTime text, 内容 text)", "insert into 邮件 values (42, '2024-01-01', 'a'), (7, '2024-01-02', 'b')",
             "insert into lyg_table_caption values ('邮件记录_Table1', '内容', '邮件内容')")
        Dim f As WinForm.Form = Forms.Add("邮件记录")
        Dim t As Table = Host.AddTable("邮件记录_Table1", "", "Select * From 邮件")
        f.Bind("AfterLoad", "AkD2s9H141tDnKPH4")
        ' A number of 0 counts as a missing parameter: the handler warns and the form closes
        ' instead of opening.
        Vars("窗口传递参数数字") = 0
        Assert.Equal({"参数错误！"}, MessageBoxes.Answer(Sub() f.Show()))
        Assert.False(f.Opened)
        Vars("窗口传递参数数字") = 42
        ' With 42 only mail 42 is loaded, and 内容 takes the caption stored for 邮件记录_Table1 in
        ' lyg_table_caption.
        f.Show()
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("内容"))))
        Assert.Equal("邮件内容", t.Cols("内容").Caption)
    End Sub

    ' J023.GEN.9
    <Fact>
    Public Sub SoftDeleteMarksTheRowSavesAndReloads()
        Exec("create table 单据 (_Identify integer primary key, 状态 text)", "insert into 单据 (状态) values ('正常'), ('正常')")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("单据管理", "删除")
        Dim t As Table = Grid("单据管理_table2", "Select * From 单据")
        ' Position 1 is the second row, _Identify 2; answering Yes lets the soft delete go
        ' through, so the row stays in the table with 状态 changed.
        t.Position = 1
        Assert.Equal({"确认删除吗?"}, MessageBoxes.Answer(Sub() Fire(f.Controls("删除"), "Click", "A2xN0mSr5mluRYj2d"), Windows.Forms.DialogResult.Yes))
        Assert.Equal("已删除", New SQLCommand With {.CommandText = "select 状态 from 单据 where _Identify = 2"}.ExecuteScalar())
        ' Answering No leaves the count of marked rows at the one already marked.
        MessageBoxes.Answer(Sub() f.Controls("删除").Raise("Click"), Windows.Forms.DialogResult.No)
        Assert.Equal(1L, New SQLCommand With {.CommandText = "select count(*) from 单据 where 状态 = '已删除'"}.ExecuteScalar())
    End Sub

    ' J023.GEN.9
    <Fact>
    Public Sub BillDeletionRefusesOldBillsAndFlagsRecentOnes()
        Exec("create table 单 (_Identify integer primary key, billNum text, createTime datetime, beDel integer)")
        ' The first bill is five days old and the second is new with a quote in its number, so one
        ' fixture covers both the age limit and quoting.
        Exec("insert into 单 (billNum, createTime, beDel) values ('B1', '" & Now.AddDays(-5).ToString("yyyy-MM-dd HH:mm:ss") & "', 0), ('B''2', '" & Now.ToString("yyyy-MM-dd HH:mm:ss") & "', 0)")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("出库", "删除单据")
        Dim t As Table = Grid("出库_Table1", "Select * From 单")
        ' The cursor starts on row 0, the old bill, which is refused under the three-day rule.
        Assert.Equal({"只能删除创建日期3天内的单据"}, Says(f.Controls("删除单据"), "Click", "AhCrQsYoSTrgd2RYI"))
        t.Position = 1
        ' The confirmation shows the number with a single quote, the flag is written by that
        ' number, and the grid reload drops the flagged bill, leaving one row.
        Assert.Equal({"确认删除单据【B'2】?"}, MessageBoxes.Answer(Sub() f.Controls("删除单据").Raise("Click")))
        Assert.Equal(1L, New SQLCommand With {.CommandText = "select beDel from 单 where billNum = 'B''2'"}.ExecuteScalar())
        Assert.Equal(1, t.Rows.Count)
    End Sub

    ' J023.GEN.10
    <Fact>
    Public Sub WindowParametersAreReadOnLoad()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("编辑窗", "id", "操作")
        f.Bind("AfterLoad", "AnBmk3RWT6Ux0fVdF")
        ' The text parameter is '<operation>|<id>': the part before the bar goes to 操作 and the
        ' part after to id.
        Vars("窗口传递参数文本") = "编辑|42"
        f.Show()
        Assert.Equal("42", CStr(f.Controls("id").Value))
        Assert.Equal("编辑", f.Controls("操作").Text)
    End Sub

    <Fact>
    Public Sub DateFilterKeepsTheRecordsOfTheEndDay()
        ' One record sits inside the end day and one exactly at the next midnight; firing the end
        ' picker's ValueChanged keeps the first and drops the second, so the end bound takes in
        ' the whole end day and stops before the next.
        Exec("create table 处方 (doctor_name text, patient_name text, createTime datetime)", "insert into 处方 values ('d', 'p', '2025-03-02 10:00:00'), ('d', 'p', '2025-03-03 00:00:00')")
        Dim f As WinForm.Form = Form(Of WinForm.DateTimePicker)("处方", "s", "e")
        f.Controls.Add(Of WinForm.TextBox)("parm")
        f.Controls("e").Value = #3/2/2025#
        Dim t As Table = Grid("处方_Table1", "Select * From 处方")
        Fire(f.Controls("e"), "ValueChanged", "AZRtM88QccI4UXVF2")
        Assert.Equal({#3/2/2025 10:00:00 AM#}, t.Rows.Select(Function(r) CDate(r("createTime"))))
    End Sub

    ' J023.GEN.11
    <Fact>
    Public Sub HintsShowOnEnterAndHideOnLeave()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("协调", "备注")
        Dim c As WinForm.Control = f.Controls("备注")
        Fire(c, "Enter", "AEyzwCqIZGiAIpqFo")
        ' The duration is in milliseconds; Leave resets the tip to Nothing rather than to an empty
        ' string.
        Assert.Equal("此处协调填写", c.ToolTip)
        Assert.Equal(1500, c.ToolTipDuration)
        Fire(c, "Leave", "A17HZvJQ92ZtEcRsa")
        Assert.Null(c.ToolTip)
    End Sub

    ' J023.GEN.12
    <Fact>
    Public Sub FieldHelpersClampTrimAndFormat()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("字段", "分数", "编号", "金额")
        ' The score is held within 0 to 100: 120 becomes 100 and, below, -5 becomes 0.
        f.Controls("分数").Value = 120
        Fire(f.Controls("分数"), "ValueChanged", "AED7CKDKAn7kXCSQB")
        Assert.Equal(100, CInt(f.Controls("分数").Value))
        f.Controls("分数").Value = -5
        f.Controls("分数").Raise("ValueChanged")
        Assert.Equal(0, CInt(f.Controls("分数").Value))
        f.Controls("编号").Value = " 001 "
        ' Validated trims the spaces but keeps the leading zeros, and the amount handler turns 3
        ' into the text '3.00'.
        Fire(f.Controls("编号"), "Validated", "AsrZuijGTNqxdWtQ1")
        Assert.Equal("001", f.Controls("编号").Value)
        f.Controls("金额").Value = 3
        Fire(f.Controls("金额"), "Validated", "AKbqm1xY1A6Kqr6rv")
        Assert.Equal("3.00", f.Controls("金额").Value)
    End Sub

    ' J023.GEN.13
    <Fact>
    Public Sub NextButtonStepsOnceAndIgnoresADoubleClick()
        Exec("create table 员工 (staffId text)", "insert into 员工 values ('E1'), ('E2'), ('E3')")
        Forms.Add("名单").Show()
        Dim list As Table = Grid("名单_Table1", "Select * From 员工")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("详情", "sourceWindow", "sourceTable", "staffId")
        f.Controls.Add(Of WinForm.Button)("button1")
        f.Controls("sourceWindow").Text = "名单"
        f.Controls("sourceTable").Text = "名单_Table1"
        ' Fire makes the first click and Raise a second one at once, yet the id moves only from E1
        ' to E2: a click right after another is ignored.
        Fire(f.Controls.Add(Of WinForm.Button)("下一个"), "Click", "AxqjmXMpnwaJFhwNN")
        f.Controls("下一个").Raise("Click")
        Assert.Equal("E2", f.Controls("staffId").Text)
        ' After 600 ms a click counts again and steps to E3; past the last row the handler shows a
        ' message instead of moving.
        Threading.Thread.Sleep(600)
        f.Controls("下一个").Raise("Click")
        Assert.Equal("E3", f.Controls("staffId").Text)
        Threading.Thread.Sleep(600)
        Assert.Equal({"已经是最后一个了"}, MessageBoxes.Answer(Sub() f.Controls("下一个").Raise("Click")))
    End Sub

    ' J023.GEN.14
    <Fact>
    Public Sub LeavingEditModeLocksTheGridAndSwapsTheButtons()
        Exec("create table 流向 (a text)")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("流向", "清除未归档数据", "导入数据", "导出数据", "归档", "撤销归档", "增加", "删除", "进入编辑模式", "退出编辑模式")
        Dim t As Table = Grid("流向_Table1", "Select * From 流向")
        f.Controls("进入编辑模式").Enabled = False
        ' Only the exit button is fired; the handler locks the grid and swaps which of the two
        ' mode buttons is enabled.
        Fire(f.Controls("退出编辑模式"), "Click", "A2c6bGF4esBCoheBG")
        Assert.False(t.AllowEdit)
        Assert.True(f.Controls("进入编辑模式").Enabled)
        Assert.False(f.Controls("退出编辑模式").Enabled)
    End Sub

    ' J023.GEN.15
    <Fact>
    Public Sub ConditionBuilderAddsCheckedConditions()
        Exec("create table 数据 (金额 real, 名称 text)", "create table 条件 (fieldName text, fieldCondition text, fieldParameter text, condition text)")
        Grid("数据表", "Select * From 数据")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("筛选", "tableName", "fieldName", "fieldParameter", "condition")
        f.Controls.Add(Of WinForm.ComboBox)("fieldCondition")
        Dim conditions As Table = Grid("筛选_Table2", "Select * From 条件")
        f.Controls("tableName").Text = "数据表"
        f.Controls("fieldName").Text = "金额"
        ' For 大于 a non-numeric parameter is refused with a message and no condition row is added.
        f.Controls("fieldCondition").Text = "大于"
        f.Controls("fieldParameter").Text = "x"
        Dim add As WinForm.Control = f.Controls.Add(Of WinForm.Button)("添加")
        Assert.Equal({"条件参数需要是数值"}, Says(add, "Click", "添加条件_ControlButtonClick"))
        f.Controls("fieldParameter").Text = "5"
        add.Raise("Click")
        ' With 5 the condition row holds the comparison, the number still in quotes.
        Assert.Equal({"金额>'5'"}, conditions.Rows.Select(Function(r) CStr(r("condition"))))
        f.Controls("fieldName").Text = "名称"
        f.Controls("fieldCondition").Text = "包含"
        f.Controls("fieldParameter").Text = "甲"
        add.Raise("Click")
        ' For 包含 the condition is a like pattern with % on both sides, and it is shown in the
        ' condition box.
        Assert.Equal("名称 like '%甲%'", f.Controls("condition").Text)
    End Sub

    ' J023.GEN.16
    <Fact>
    Public Sub MovingARowDownSwapsOrdersOrRespectsTheLock()
        Exec("create table 列 (名称 text, qOrder integer)", "insert into 列 values ('a', 3), ('b', 4)")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("列序", "下移")
        Dim t As Table = Grid("列序_Table1", "Select * From 列")
        ' The first row moves down: the names swap while qOrder keeps 3 and 4 in grid order, so
        ' the two rows trade order values, and the cursor follows the moved row to position 1.
        Fire(f.Controls("下移"), "Click", "A8LXTY91zpzELc6Wo")
        Assert.Equal({"b", "a"}, t.Rows.Select(Function(r) CStr(r("名称"))))
        Assert.Equal({3, 4}, t.Rows.Select(Function(r) CInt(r("qOrder"))))
        Assert.Equal(1, t.Position)
        Dim g As WinForm.Form = Form(Of WinForm.NumericComboBox)("表头", "lockNum")
        Dim cols As Table = Grid("表头_Table1", "Select * From 列")
        ' On the header form a lockNum of 1 stops the move with a message.
        g.Controls("lockNum").Value = 1
        Assert.Equal({"当前列已锁定,无法下移"}, Says(g.Controls.Add(Of WinForm.Button)("下"), "Click", "AwexhvEPm2HX6ni7z"))
    End Sub
    ' J023.GEN.17
    <Fact>
    Public Sub StaffPrintHasAHeaderRowThatRepeatsAndOneRowAPerson()
        Exec("create table 员工 (员工编号 text, 员工姓名 text, 部门代码 text, 性别 text, 雇佣状态 text, 人员类别 text)",
             "insert into 员工 values ('E1', '张三', '01', '男', '在职', 'a'), ('E2', '李四', '02', '女', '离职', 'b')")
        Grid("基础档案_员工", "Select * From 员工")
        ' Output is cleared first so Single finds the one document this print makes.
        PrintDoc.Output.Clear()
        Fire(Form(Of WinForm.Button)("员工", "打印").Controls("打印"), "Click", "AVoznPVHx8nyfg5ah")
        Dim rt As C1.C1Preview.RenderTable = PrintDoc.Output.Single().Value.Body.Children.Cast(Of C1.C1Preview.RenderTable)().Single()
        ' Three rows are the header plus one per person; the header row group of length one is
        ' marked to repeat on every page.
        Assert.Equal(3, rt.Rows.Count)
        Assert.Equal({"员工编号", "E1", "E2"}, Enumerable.Range(0, 3).Select(Function(r) rt.Cells(r, 0).Text))
        Assert.Equal("李四", rt.Cells(2, 1).Text)
        Assert.Equal(C1.C1Preview.TableHeaderEnum.All, rt.RowGroups(0, 1).Header)
    End Sub

    ' J023.GEN.18
    <Fact>
    Public Sub ExcelImportRebuildsTheGridFromTheHeaderRow()
        Exec("create table 工资 (旧 text)", "insert into 工资 values ('x')")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("导入", "导入")
        Dim t As Table = Grid("导入_Table1", "Select * From 工资")
        Dim book As New XLS.Book()
        Dim sheet As XLS.Sheet = book.Sheets(0)
        ' The first sheet row names the columns; the last data row has an empty first cell.
        Dim cells As String()() = {New String() {"A", "社保"}, New String() {"1", "10"}, New String() {"2", "20"}, New String() {"3", "30"}, New String() {"", "40"}}
        For r As Integer = 0 To cells.Length - 1
            For c As Integer = 0 To 1
                sheet(r, c).Value = cells(r)(c)
            Next
        Next
        Dim file As String = Path.Combine(ProjectPath, "工资.xls")
        book.Save(file)
        Part025Tests.ChoosingFile(file, Sub() Fire(f.Controls("导入"), "Click", "ALxeF3FDfcEZoxy2L"))
        ' The grid is rebuilt with the sheet's columns in place of 旧, the row with an empty first
        ' cell is skipped so three rows remain, and the 社保 header cell is coloured lime.
        Assert.Equal({"A", "社保"}, t.Cols.Cast(Of Col)().Select(Function(c) c.Name))
        Assert.Equal({"10", "20", "30"}, t.Rows.Select(Function(r) CStr(r("社保"))))
        Assert.Equal(Color.Lime, t.HeaderCellBackColors("社保|0"))
    End Sub

    ' J023.GEN.19
    <Fact>
    Public Sub RegionCodeFillsCountryProvinceAndCity()
        Exec("create table 区域 (地区编码 text, 地区名称 text)", "insert into 区域 values ('11', '中国'), ('1101', '北京'), ('110102', '西城')")
        Host.AddTable("基础档案_行政区域", "", "Select * From 区域").DataTable.Load()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("地址", "编码", "国", "省", "市", "县")
        f.Controls("县").Text = "旧"
        ' For 110102 the 2-, 4- and 6-character prefixes, 11, 1101 and 110102, are found in the
        ' region table and give the country, province and city; 县 is cleared of its old text.
        f.Controls("编码").Text = "110102"
        Fire(f.Controls("编码"), "TextChanged", "A2jZMYD1DzCoz1k2B")
        Assert.Equal({"中国", "北京", "西城", ""}, {"国", "省", "市", "县"}.Select(Function(c) f.Controls(c).Text))
    End Sub

    ' J023.GEN.20
    <Fact>
    Public Sub EmptyHandlersChangeNothing()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("空", "a")
        f.Controls("a").Text = "x"
        ' The bound handler does nothing, so the text stays as set.
        Fire(f.Controls("a"), "Click", "AsUAXI2SBiboveiFD")
        Assert.Equal("x", f.Controls("a").Text)
    End Sub
    Private Shared Function Scalar(ByVal sql As String) As Object
        ' Reads one value with a SQLCommand that names no connection.
        Return New SQLCommand With {.CommandText = sql}.ExecuteScalar()
    End Function

    ' J023.PAY.1
    <Fact>
    Public Sub SalaryExportNeedsThePayrollPermission()
        Exec("create table 薪资 (姓名 text, 工资 real)", "insert into 薪资 values ('张三', 3500)")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("薪资数据", "导出")
        Grid("薪资数据_Table1", "Select * From 薪资")
        Dim target As String = Path.Combine(ProjectPath, "薪资.xls")
        ' Without the permission the export stops with a message before any file is written; after
        ' Part025Tests.Grant the same click writes the 薪资数据 sheet.
        Assert.Equal({"你没有权限"}, Part025Tests.ChoosingFile(target, Sub() Fire(f.Controls("导出"), "Click", "AnlkYw6bNNEQ8xV9E")))
        Assert.False(File.Exists(target))
        Part025Tests.Grant("劳资_日常工作_薪资模块_薪资管理")
        Part025Tests.ChoosingFile(target, Sub() f.Controls("导出").Raise("Click"))
        Assert.Equal("张三", New XLS.Book(target).Sheets("薪资数据")(1, 1).Text)
    End Sub

    ' J023.PAY.1
    <Fact>
    Public Sub PaidDaysBelowTheMonthsWorkingDaysAreShown()
        Exec("create table 薪资 (姓名 text, 计薪天数 real)", "insert into 薪资 values ('a', 20), ('b', 23), ('c', 20.83)")
        Dim f As WinForm.Form = Form(Of WinForm.NumericComboBox)("计薪", "y", "m")
        Dim t As Table = Grid("计薪_Table1", "Select * From 薪资")
        ' The month set here has 23 weekdays; of the 20-, 23- and 20.83-day rows only the 20-day
        ' one remains shown.
        f.Controls("y").Value = 2024
        f.Controls("m").Value = 5
        Fire(f.Controls.Add(Of WinForm.Button)("筛选"), "Click", "AZ49yrtKkulPqYSmv")
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("姓名"))))
    End Sub

    ' J023.PAY.1
    <Fact>
    Public Sub GeneratedSalaryGetsSubtotalRows()
        Exec("create table 薪资 (所属公司 text, 工资部门 text, 记录数 real, 基本工资 real, 计薪天数 real, 缺勤应扣 real, 病假天数 real, 病假工资 real, 考勤罚扣 real, 工资调整 real, 加班工资 real, 考核工资 real)",
             "insert into 薪资 values ('甲', '销售', 1, 100, 0, 0, 0, 0, 0, 0, 0, 0), ('甲', '销售', 1, 200, 0, 0, 0, 0, 0, 0, 0, 0)")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("薪资模块_生成薪资", "生成")
        Dim t As Table = Grid("薪资模块_生成薪资_Table1", "Select * From 薪资")
        Fire(f.Controls("生成"), "Click", "A0shLhjUlJFE2n6el")
        ' Count(True) counts subtotal rows too: the two data rows share company and department,
        ' and the grid ends with four rows, one of which sums 基本工资 to 300.
        Assert.Equal(4, t.Rows.Count(True))
        Assert.Contains(300.0, Enumerable.Range(0, 4).Select(Function(i) CDbl(t.Rows(i, True)("基本工资"))))
    End Sub

    ' J023.PAY.2
    <Fact>
    Public Sub RentQueryLoadsTheMonthAndHidesRowsFromPayroll()
        Exec("create table 房租 (姓名 text, status1 text, rentYear integer, rentMonth integer, lzNotSee integer)",
             "insert into 房租 values ('a', '已确认', 2024, 3, null), ('b', '已确认', 2024, 3, 1), ('c', '待确认', 2024, 3, 0), ('d', '已确认', 2024, 4, 0)")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("房租", "rentYear", "rentMonth", "Label1")
        Dim t As Table = Host.AddTable("房租_Table1", "", "Select * From 房租")
        f.Controls("rentYear").Text = "2024"
        f.Controls("rentMonth").Text = "3"
        ' The load filter takes confirmed rows of the chosen year and month, leaving out the
        ' pending row and the other month; before the grant the row with lzNotSee 1 still shows.
        Fire(f.Controls.Add(Of WinForm.Button)("查询"), "Click", "查询销售员房租情况")
        Assert.Equal("status1= '已确认' and rentYear = 2024 and rentMonth =3", t.DataTable.LoadFilter)
        Assert.Equal({"a", "b"}, t.Rows.Select(Function(r) CStr(r("姓名"))))
        Assert.Equal("当前显示的是2024年3月销售员房租情况", f.Controls("Label1").Text)
        ' With the 劳资不可见 permission the row with lzNotSee 1 is hidden, while the row whose
        ' lzNotSee is null still shows.
        Part025Tests.Grant("销售协调_人员_办事处_劳资不可见")
        f.Controls("查询").Raise("Click")
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("姓名"))))
    End Sub

    ' J023.PAY.3
    <Fact>
    Public Sub SocialSecurityRemovalClicksRefreshOnlyWhenProcessed()
        Exec("create table lyg_hr_social_security_change (id integer primary key, staffId text, staffName text, belongedCompany text, changeType text, statusSS text, statusAF text, socialSecurityType text, SS_basic real, accumulateFundType text, AF_basic real)",
             "insert into lyg_hr_social_security_change values (1, 'E1', '张三', '甲', '离职减员', '已操作', '', '', 0, '', 0), (2, 'E2', '李四', '甲', '离职减员', '待处理', '', '', 0, '', 0)",
             "create table lyg_hr_payment_basic (staffId text primary key, belongedCompany text, socialSecurityType text, SS_basic real, accumulateFundType text, AF_basic real)",
             "insert into lyg_hr_payment_basic values ('E2', '甲', '上海', 5000, '', 0)")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("社保", "减员", "button3")
        f.Controls("button3").Bind("Click", "AlzFJReUDoW30X4cS")
        ' Row 1 is already 已操作, so after the confirmation the handler only reports that it was
        ' processed.
        f.Controls.Add(Of WinForm.TextBox)("id").Value = 1
        Assert.Equal({"是否确认?", "当前的数据已处理"}, MessageBoxes.Answer(Sub() Fire(f.Controls("减员"), "Click", "ADmCySh8jHxxrsS5X")))
        f.Controls("id").Value = 2
        ' Row 2 is processed: statusSS becomes 封存 and the payment base is zeroed, and the second
        ' text comes from button3, whose message handler is bound above, so refresh is clicked
        ' only in this case.
        Assert.Equal({"是否确认?", "暂无权限添加,请在有问必答提交"}, MessageBoxes.Answer(Sub() f.Controls("减员").Raise("Click")))
        Assert.Equal("封存", Scalar("select statusSS from lyg_hr_social_security_change where id = 2"))
        Assert.Equal(0.0, Scalar("select SS_basic from lyg_hr_payment_basic"))
    End Sub

    ' J023.ATT.1
    <Fact>
    Public Sub AttendanceWorkbookHasASheetADayForSeveralReps()
        Exec("create table 基础档案_员工 (员工编号 text, 员工姓名 text, 性别 text, 部门分组 text)", "insert into 基础档案_员工 values ('7', '张三', '男', '上海'), ('8', '李四', '女', '德清')")
        Form(Of WinForm.ProgressBar)("进度条", "ProgressBar1")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("签到", "sql", "staffsId")
        f.Controls.Add(Of WinForm.DateTimePicker)("startDate").Value = #5/1/2024#
        f.Controls.Add(Of WinForm.DateTimePicker)("endDate").Value = #5/4/2024#
        f.Controls("sql").Text = "select *, '' as inImgPath, '' as outImgPath, '选择日期' as d from 基础档案_员工 where 筛选条件"
        f.Controls("staffsId").Text = "'7','8'"
        Dim t As Table = Grid("签到_Table1", "Select * From 基础档案_员工")
        t.CheckRow(0, True)
        Dim target As String = Path.Combine(ProjectPath, "考勤.xls")
        ' With one rep checked the workbook has one sheet, 销售考勤表, and the staff id 7 appears
        ' padded to five digits at row 4, column 1.
        Part025Tests.ChoosingFile(target, Sub() Fire(f.Controls.Add(Of WinForm.Button)("导出"), "Click", "Command1_Click"))
        Dim book As New XLS.Book(target)
        Assert.Equal("销售考勤表", book.Sheets(0).Name)
        Assert.Equal("00007", book.Sheets(0)(4, 1).Text)
        ' With two reps checked the workbook holds one sheet per day of the four-day range, named
        ' by date; the 签退备注 header is in column 12 and the second rep's name at row 2, column 2 of
        ' the last sheet.
        t.CheckRow(1, True)
        Part025Tests.ChoosingFile(target, Sub() f.Controls("导出").Raise("Click"))
        book = New XLS.Book(target)
        Assert.Equal({"2024-05-01", "2024-05-02", "2024-05-03", "2024-05-04"}, Enumerable.Range(0, book.Sheets.Count).Select(Function(i) book.Sheets(i).Name))
        Assert.Equal("签退备注", book.Sheets(3)(0, 12).Text)
        Assert.Equal("李四", book.Sheets(3)(2, 2).Text)
        ' The progress form is closed once the export ends.
        Assert.False(Forms("进度条").Opened)
    End Sub

    ' J023.ATT.1
    <Fact>
    Public Sub AttendanceRangeIsCheckedBeforeTheFileIsAskedFor()
        Exec("create table 员工 (员工编号 text)", "insert into 员工 values ('7'), ('8')")
        Dim f As WinForm.Form = Form(Of WinForm.DateTimePicker)("签到", "startDate", "endDate")
        Dim t As Table = Grid("签到_Table1", "Select * From 员工")
        ' Nothing is checked, so the first message comes before any file choice.
        Assert.Equal({"没有选中员工"}, Says(f.Controls.Add(Of WinForm.Button)("导出"), "Click", "Command1_Click"))
        t.CheckRow(0, True)
        f.Controls("startDate").Value = #5/1/2024#
        f.Controls("endDate").Value = #6/1/2024#
        ' For one rep a span of 31 days is refused under the 30-day limit.
        Assert.Equal({"日期设置有误,或者日期间隔不能超过30天"}, MessageBoxes.Answer(Sub() f.Controls("导出").Raise("Click")))
        t.CheckRow(1, True)
        f.Controls("endDate").Value = #5/12/2024#
        ' With two reps the limit drops to 10 days, and an 11-day span is refused.
        Assert.Equal({"日期设置有误,或者日期间隔不能超过10天"}, MessageBoxes.Answer(Sub() f.Controls("导出").Raise("Click")))
    End Sub

    ' J023.ATT.1
    <Fact>
    Public Sub AttendanceStatusFiltersLateArrivals()
        Exec("create table 签到 (姓名 text, inCreateTime text, outCreateTime text)", "insert into 签到 values ('a', '8:30', '18:30'), ('b', '7:50', null), ('c', null, '17:00')")
        Dim f As WinForm.Form = Form(Of WinForm.ComboBox)("签到管理", "状态")
        Dim t As Table = Grid("签到管理_Table1", "Select * From 签到")
        f.Controls("状态").Text = "迟到"
        Fire(f.Controls("状态"), "ValueChanged", "ARXx6wI4cU0jQfTKZ")
        ' The late filter compares times as text against '8:01', so '8:30' passes, '7:50' fails
        ' and a null check-in is left out.
        Assert.Equal("inCreateTime > '8:01'", t.Filter)
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("姓名"))))
        f.Controls("状态").Text = "未签退"
        f.Controls("状态").Raise("ValueChanged")
        ' 未签退 keeps the row with no check-out time.
        Assert.Equal({"b"}, t.Rows.Select(Function(r) CStr(r("姓名"))))
    End Sub

    ' J023.ATT.2
    <Fact>
    Public Sub AttendanceStaffListIsScopedToTheClerksArea()
        Exec("create table 考勤 (员工编号 text, belongedArea text, beDel integer)", "insert into 考勤 values ('a', '上海', 0), ('b', '德清', 0), ('c', '上海', 1)",
             "create table 人员 (_Identify integer primary key, 员工编号 text, 职员身份 text, moneyBeClear integer, 部门分组 text)", "create table lyg_hr_sales_special_resign (staffId text)",
             "create table 基础档案_员工 (员工编号 text, 员工姓名 text, 授权 text)", "insert into 基础档案_员工 values ('1', '王五', '【劳资_日常工作_考勤管理_考勤专员上海】')")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("考勤管理", "考勤专员德清", "考勤专员上海")
        Dim t As Table = Host.AddTable("考勤管理_Table1", "", "Select * From 考勤 a")
        Host.AddTable("考勤管理_Table2", "", "Select * From 人员")
        Host.AddTable("考勤管理_Table3", "", "Select * From 人员")
        f.Bind("AfterLoad", "AWfJtQrIEUgkejM7p")
        Part025Tests.Grant("劳资_日常工作_考勤管理_考勤专员上海")
        f.Show()
        ' The clerk holds only the 上海 permission, so the load filter takes that area and leaves
        ' out deleted rows.
        Assert.Equal("(a.belongedArea = '上海') and  a.beDel = 0", t.DataTable.LoadFilter)
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("员工编号"))))
        ' The name comes from the staff row whose 授权 text contains the 上海 permission in 【】
        ' brackets.
        Assert.Equal("王五", f.Controls("考勤专员上海").Text)
    End Sub

    ' J023.ATT.3
    <Fact>
    Public Sub LeaveListLoadsByRoleWithAYearChoice()
        Exec("create table 年假 (员工编号 text, staffType text, 开始日期 text, 年假统计年 integer)", "insert into 年假 values ('a', '非销售', '2024-01-01', 2024), ('b', '销售', '2024-02-01', 2024)")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("年假", "加载")
        Dim t As Table = Host.AddTable("年假_Table1", "", "Select * From 年假")
        Part025Tests.Grant("劳资_日常工作_考勤管理_考勤专员")
        ' An attendance clerk sees only the non-sales leave, and the year column offers this year
        ' and last year.
        Fire(f.Controls("加载"), "Click", "AXxkRxqTS8pwIMR4h")
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("员工编号"))))
        Assert.Equal(Now.Year & "|" & Now.Year - 1, t.Cols("年假统计年").ComboList)
        Part025Tests.Grant("劳资_日常工作_考勤管理_劳资主管")
        f.Controls("加载").Raise("Click")
        ' The payroll supervisor sees both kinds of staff.
        Assert.Equal({"b", "a"}, t.Rows.Select(Function(r) CStr(r("员工编号"))))
    End Sub

    ' J023.HR.1
    <Fact>
    Public Sub PostLocksTheSalesLevelAndLeaveKindPicksTheReasons()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("编辑员工", "职位", "销售级别")
        f.Controls("职位").Text = "区域经理"
        Fire(f.Controls("职位"), "TextChanged", "AB9qhSoKaLS7BG0iy")
        ' 区域经理 fixes the sales level to 销售管理层 and locks the box; another post clears and unlocks
        ' it again.
        Assert.Equal("销售管理层", f.Controls("销售级别").Text)
        Assert.False(f.Controls("销售级别").Enabled)
        f.Controls("职位").Text = "专员"
        f.Controls("职位").Raise("TextChanged")
        Assert.Equal("", f.Controls("销售级别").Text)
        Assert.True(f.Controls("销售级别").Enabled)
        Dim leave As WinForm.Form = Form(Of WinForm.ComboBox)("劳资模块_人员离职_新增离职", "离职类别", "离职原因")
        leave.Controls("离职类别").Text = "被动"
        Fire(leave.Controls("离职类别"), "TextChanged", "AmzqgSVdwk22saWFn")
        ' 被动 leave gives a bar-separated list of reasons.
        Assert.Equal("纪律|业绩|其他", leave.Controls("离职原因").ComboList)
    End Sub

    ' J023.HR.2
    <Fact>
    Public Sub ContractCannotTakeEffectUnconfirmedOrWithoutRights()
        Exec("create table 合同 (id integer, isConfirmed integer, personType text, belongedCompany text, staffName text, contractType text, isEnabled text)",
             "insert into 合同 values (1, 0, '非销售', '甲', '张三', '劳动合同', '否'), (2, 1, '非销售', '甲', '李四', '劳动合同', '否')")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("合同管理", "标记生效")
        Dim t As Table = Grid("合同管理_Table1", "Select * From 合同")
        ' Row 0 is unconfirmed and refused first; row 1 is confirmed but the user lacks the right,
        ' so isEnabled stays 否.
        Assert.Equal({"当前数据尚未确认,请先确认数据后才能生效"}, Says(f.Controls("标记生效"), "Click", "ApTD00Wh5rQHcAXHT"))
        t.Position = 1
        Assert.Equal({"您没有权限"}, MessageBoxes.Answer(Sub() f.Controls("标记生效").Raise("Click")))
        Assert.Equal("否", t.Rows(1)("isEnabled"))
    End Sub

    ' J023.HR.2
    <Fact>
    Public Sub OpenEndedContractHidesTheExpiryDate()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("新合同", "期限类型", "Label4")
        f.Controls.Add(Of WinForm.DateTimePicker)("到期日期").Value = #1/1/2025#
        f.Controls("期限类型").Text = "无固定期限"
        Fire(f.Controls("期限类型"), "TextChanged", "AkwUpX6QvHk9N5Qq4")
        ' 无固定期限 clears the expiry date to Nothing and hides the picker.
        Assert.Null(f.Controls("到期日期").Value)
        Assert.False(f.Controls("到期日期").Visible)
    End Sub

    ' J023.HR.3
    <Fact>
    Public Sub BirthdayListLoadsTheMonthsActiveStaff()
        Exec("create table 员工 (姓名 text, 出生日期 datetime, 雇佣状态 text, 入职日期 text)",
             "insert into 员工 values ('a', '1990-05-03 00:00:00', '在职', '2020-01-01'), ('b', '1991-05-20 00:00:00', '在职', '2019-01-01'), ('c', '1990-05-03 00:00:00', '离职', '2018-01-01'), ('d', '1990-06-03 00:00:00', '在职', '2017-01-01')")
        Dim f As WinForm.Form = Form(Of WinForm.NumericComboBox)("生日", "年", "月")
        Dim t As Table = Host.AddTable("生日_table1", "", "Select * From 员工")
        f.Controls("年").Value = 2024
        f.Controls("月").Value = 5
        Fire(f.Controls.Add(Of WinForm.Button)("查询"), "Click", "AWQYcU2qQkVoLU98N")
        ' Only active staff born in the chosen month are loaded: c has left and d is born in
        ' another month.
        Assert.Equal({"b", "a"}, t.Rows.Select(Function(r) CStr(r("姓名"))))
    End Sub
    ' J023.ORG.1
    <Fact>
    Public Sub OrgTreeIsBuiltAndANodeFiltersItsStaff()
        Exec("create table 组织 (部门代码 text, 部门名称 text, 负责人 text)", "insert into 组织 values ('01', '销售', ''), ('0101', '华东', ''), ('02', '生产', '')",
             "create table 员工 (姓名 text, 部门代码 text)", "insert into 员工 values ('a', '0101'), ('b', '02'), ('c', null)")
        Host.AddTable("基础档案_组织架构", "", "Select * From 组织").DataTable.Load()
        Dim f As WinForm.Form = Forms.Add("组织架构")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        f.Bind("AfterLoad", "Al0ljxyog6yuZs6H7")
        f.Show()
        ' Only codes without a parent become root nodes, so 0101 is not a root; each node text is
        ' code and name joined by a space.
        Assert.Equal({"01", "02"}, tree.Nodes.Cast(Of WinForm.TreeNode)().Select(Function(n) n.Name))
        Assert.Equal("01 销售", tree.Nodes(0).Text)
        Dim staff As Table = Grid("基础档案_权限管理_table1", "Select * From 员工")
        tree.SelectedNode = tree.Nodes(0)
        Fire(tree, "AfterSelect", "ABfgwQR5QhUrASSlC", tree.Nodes(0))
        ' Selecting 01 loads staff whose department code lies under 01, so a (0101) shows and b
        ' (02) and c (null) do not.
        Assert.Equal({"a"}, staff.Rows.Select(Function(r) CStr(r("姓名"))))
    End Sub

    ' J023.ORG.1
    <Fact>
    Public Sub CheckingAGroupChecksAllItsDescendants()
        Dim f As WinForm.Form = Forms.Add("基础档案_权限管理_分配权限")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        Dim group As WinForm.TreeNode = tree.Nodes.Add("销售")
        group.Nodes.Add("市场").Nodes.Add("编辑")
        group.Nodes.Add("人员")
        tree.Nodes.Add("生产")
        tree.SelectedNode = group
        group.Checked = True
        Fire(tree, "AfterCheck", "A7O0Hv9goUhIVlCl6", group)
        ' Every descendant at each depth follows the group's check, while the sibling root stays
        ' unchecked.
        Assert.True(group.AllNodes.All(Function(n) n.Checked))
        Assert.False(tree.Nodes(1).Checked)
    End Sub

    ' J023.REC.1
    <Fact>
    Public Sub ResumeStatusNeedsAPhoneRecordThenTakesTheMenuName()
        Dim cv As WinForm.Form = Form(Of WinForm.TextBox)("V招聘模块_简历查看new", "电话沟通记录", "状态")
        Dim menu As WinForm.Form = Form(Of WinForm.Button)("状态菜单", "已面试")
        menu.Show()
        ' Without a phone record the status is refused and stays Nothing.
        Assert.Equal({"请先添加电话沟通记录"}, Says(menu.Controls("已面试"), "Click", "AHRVnrHYaV6eqJpwa"))
        Assert.Null(cv.Controls("状态").Value)
        cv.Controls("电话沟通记录").Text = "已沟通"
        menu.Controls("已面试").Raise("Click")
        ' Once the record is filled, the status takes the clicked button's name and the menu form
        ' closes.
        Assert.Equal("已面试", cv.Controls("状态").Value)
        Assert.False(menu.Opened)
    End Sub

    ' J023.REC.1
    <Fact>
    Public Sub FourTypeResultIsSplitIntoItsColumns()
        Exec("create table 人才 (四型结果 text, 我 text, 武 text, 生 text, 物 text)", "insert into 人才 values ('1:2:3:4', '', '', '', ''), ('1:2', '', '', '', '')")
        Dim t As Table = Grid("V招聘模块_招聘人才库", "Select * From 人才")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("简历", "拆分")
        Fire(f.Controls("拆分"), "Click", "拆分四型测试结果")
        ' '1:2:3:4' is split on colons into the four columns in order.
        Assert.Equal({"1", "2", "3", "4"}, {"我", "武", "生", "物"}.Select(Function(c) CStr(t.Rows(0)(c))))
        t.Position = 1
        ' '1:2' has only two parts and is refused with a format message.
        Assert.Equal({"四型测试结果格式不正确"}, MessageBoxes.Answer(Sub() f.Controls("拆分").Raise("Click")))
    End Sub

    ' J023.REC.2
    <Fact>
    Public Sub CampusFilterTakesTheSeasonOfThisMonth()
        Exec("create table 校招 (年度 integer, 类别 text)", "insert into 校招 values (" & Now.AddMonths(-1).Year & ", '春招'), (" & Now.AddMonths(-1).Year & ", '秋招')")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("校招", "本季")
        Dim t As Table = Grid("校招_Table1", "Select * From 校招")
        Fire(f.Controls("本季"), "Click", "AXw2pTiYZQ7gmW0FS")
        ' Months 2 to 7 give 春招 and the rest 秋招; the year is that of last month, so in January it
        ' is the year before.
        Dim season As String = If(Now.Month >= 2 AndAlso Now.Month <= 7, "春招", "秋招")
        Assert.Equal("年度 = " & Now.AddMonths(-1).Year & " and 类别 = '" & season & "'", t.Filter)
        Assert.Equal({season}, t.Rows.Select(Function(r) CStr(r("类别"))))
    End Sub

    ' J023.REC.3
    <Fact>
    Public Sub EvaluationNeedsEveryScoreThenSetsTheStageDone()
        Exec("create table 评估 (_Identify integer primary key, 积极性1 text, 学习能力1 text, 沟通能力1 text, 执行力1 text, 并发能力1 text, 特殊关注1 text)", "insert into 评估 (积极性1) values ('')",
             "create table 员工 (_Identify integer primary key, 一阶段状态 integer)", "insert into 员工 (一阶段状态) values (1)")
        Grid("MK006_新员工胜任度评估_Table1", "Select * From 员工")
        Grid("MK006_新员工胜任度评估_Table2", "Select * From 评估")
        Dim fields As String() = {"积极性1", "学习能力1", "沟通能力1", "执行力1", "并发能力1", "特殊关注1"}
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("评估表", fields)
        f.Show()
        f.Controls("积极性1").Text = "5"
        ' Only 积极性1 is filled, so the first missing field, 学习能力, is named and the stage state
        ' stays 1.
        Assert.Equal({"尚未填写学习能力"}, Says(f.Controls.Add(Of WinForm.Button)("提交"), "Click", "A3W5nvhlq6brTZ67S"))
        Assert.Equal(1L, Scalar("select 一阶段状态 from 员工"))
        For Each c As String In fields
            f.Controls(c).Text = "4"
        Next
        Vars("MK006_阶段") = "一阶段"
        ' With all six scores and the stage 一阶段, the stage state becomes 4, the scores are written
        ' to 评估 and the form closes.
        Assert.Equal({"提交成功"}, MessageBoxes.Answer(Sub() f.Controls("提交").Raise("Click")))
        Assert.Equal(4L, Scalar("select 一阶段状态 from 员工"))
        Assert.Equal("4", Scalar("select 特殊关注1 from 评估"))
        Assert.False(f.Opened)
    End Sub

    ' J023.MAIL.1
    <Fact>
    Public Sub TemplateEditorOpensOnTheSalesTemplateWithThePermission()
        Exec("create table ZM_基础档案_邮件模版 (分类 text, 内容 text)", "insert into ZM_基础档案_邮件模版 values ('面试', 'a'), ('销售开通协作系统', 'b')")
        DataTables.Load("ZM_基础档案_邮件模版")
        Forms.Add("通用邮件模板")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("代表管理", "编辑入职邮件")
        ' Without the permission the template form stays closed.
        Assert.Equal({"你没有权限,请找协调主管开通权限"}, Says(f.Controls("编辑入职邮件"), "Click", "AUmebwXX5jlYB8vbF"))
        Assert.False(Forms("通用邮件模板").Opened)
        Part025Tests.Grant("销售协调_人员_代表管理_编辑入职邮件")
        f.Controls("编辑入职邮件").Raise("Click")
        ' With it, Vars r holds 1, the index of the 销售开通协作系统 template row, which becomes current,
        ' and the editor opens.
        Assert.Equal(1, Vars("r"))
        Assert.Equal("b", Tables("ZM_基础档案_邮件模版").Current("内容"))
        Assert.True(Forms("通用邮件模板").Opened)
    End Sub

    ' J023.MKT.1
    <Fact>
    Public Sub MarketRowColourNeedsTheRowEditPermission()
        Exec("create table 市场 (_Identify integer primary key, 人员类别 text)", "insert into 市场 (人员类别) values ('白色')")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("市场安排总览", "灰色")
        Grid("市场安排总览_Table1", "Select * From 市场")
        ' Without the row-edit right nothing is written; with it 人员类别 takes the value 灰色.
        Assert.Equal({"您好,您没有权限"}, Says(f.Controls("灰色"), "Click", "AfCGIECowwtXz5beK"))
        Assert.Equal("白色", Scalar("select 人员类别 from 市场"))
        Part025Tests.Grant("销售协调_市场_市场安排总览_行编辑")
        f.Controls("灰色").Raise("Click")
        Assert.Equal("灰色", Scalar("select 人员类别 from 市场"))
    End Sub

    ' J023.MKT.2
    <Fact>
    Public Sub MeetingIsDrawnOnlyForAValidMonth()
        Exec("create table 基础档案_行政区域 (地区编码 text, 地区名称 text)", "insert into 基础档案_行政区域 values ('33', '浙江'), ('3301', '杭州')")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("会议", "belongedYear", "belongedMonth", "meetingType", "province", "city", "meetingName")
        f.Controls("belongedYear").Value = 2024
        f.Controls("belongedMonth").Value = 13
        ' Month 13 is refused before anything is filled.
        Assert.Equal({"归属月错误"}, Says(f.Controls.Add(Of WinForm.Button)("生成"), "Click", "ABfV4aXhOZqlQ0FnP"))
        Assert.Equal("", f.Controls("meetingType").Text)
        f.Controls("belongedMonth").Value = 5
        f.Controls("生成").Raise("Click")
        ' A valid month fills a type picked from three values, so any of them is accepted;
        ' province and city come from region rows 33 and 3301, and the name starts with year and
        ' month.
        Assert.Contains(f.Controls("meetingType").Text, {"城市会", "学术论坛", "沙龙会"})
        Assert.Equal({"浙江", "杭州"}, {f.Controls("province").Text, f.Controls("city").Text})
        Assert.StartsWith("2024年5月", f.Controls("meetingName").Text)
    End Sub

    ' J023.REP.1
    <Fact>
    Public Sub CoordinatorNodeLoadsTheirActiveReps()
        Exec("create table 员工 (员工编号 text, 协调人员 text, 职员身份 text, 雇佣状态 text)",
             "insert into 员工 values ('1', 'O''Hara', '销售', '在职'), ('2', 'O''Hara', '销售', '在职'), ('3', 'O''Hara', '销售', '离职'), ('4', '李四', '销售', '在职')")
        Dim f As WinForm.Form = Form(Of WinForm.RadioButton)("协调人员", "全部3", "在职3", "离职3")
        Dim t As Table = Host.AddTable("协调人员_Table1", "", "Select * From 员工")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        Dim node As WinForm.TreeNode = tree.Nodes.Add("上海").Nodes.Add("O'Hara")
        ' With 在职3 checked the filter adds 在职, the quote in the name is doubled, and the two
        ' active reps load with 2 before 1.
        f.Controls("在职3").Checked = True
        Fire(tree, "AfterSelect", "AgTIMif5spvpWS21a", node)
        Assert.Equal("协调人员 = 'O''Hara' and 职员身份 ='销售'and 雇佣状态='在职'", t.DataTable.LoadFilter)
        Assert.Equal({"2", "1"}, t.Rows.Select(Function(r) CStr(r("员工编号"))))
    End Sub

    ' J023.REP.2
    <Fact>
    Public Sub PhoneCountReloadsAndCountsEveryPhone()
        Exec("create table 手机 (_Identify integer primary key, 号码 text)", "insert into 手机 (号码) values ('1'), ('2'), ('3')")
        Dim t As Table = Host.AddTable("内勤模块_手机及卡号管理_Table1", "", "Select * From 手机")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("内勤模块_手机及卡号管理", "统计")
        ' The count reports the three phones, and the grid is reloaded with them.
        Assert.Equal({"当前共有手机3部"}, Says(f.Controls("统计"), "Click", "手机及卡号管理_统计手机数量_Click"))
        Assert.Equal(3, t.Rows.Count)
    End Sub
    ' J023.SALES.1
    <Fact>
    Public Sub SalesStatisticsSumOnlyMatchedRows()
        Dim cols As String = "终端医院 text, 终端科室 text, 库存点名称 text, 年 integer, 月 integer, 报销人 text, 报销人工号 text, hospitalId integer, officeId integer, storageId integer, 纯销1号 real, 纯销2号 real, 纯销3号 real, 纯销4号 real, 纯销5号 real, 匹配结果 text"
        Exec("create table 纯销 (" & cols & ")",
             "insert into 纯销 values ('甲院', '内科', 'k', 2024, 5, '张三', 'E1', 1, 1, 1, 2, 0, 0, 0, 0, '匹配成功'), ('甲院', '内科', 'k', 2024, 5, '张三', 'E1', 1, 1, 1, 3, 0, 0, 0, 1, '匹配成功'), ('甲院', '内科', 'k', 2024, 5, '张三', 'E1', 1, 1, 1, 100, 0, 0, 0, 0, '匹配失败')")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("纯销统计", "统计")
        Grid("纯销统计_Table1", "Select * From 纯销")
        Dim shown As Table = Grid("纯销统计_Table2", "Select * From 纯销")
        ' Only 匹配成功 rows are summed: 2 + 3 gives 5 for 纯销1号 and 1 for 纯销5号, while the 100 of the
        ' failed row is left out; the shown grid is switched to the new 销量统计表.
        Fire(f.Controls("统计"), "Click", "AmmvBT6rOdc7QosUD")
        Assert.Same(DataTables("销量统计表"), shown.DataTable)
        Assert.Equal(5.0, CDbl(shown.Rows.Single()("纯销1号")))
        Assert.Equal(1.0, CDbl(shown.Rows.Single()("纯销5号")))
    End Sub

    ' J023.SALES.2
    <Fact>
    Public Sub StockEditUnlocksTheFieldsAndSwapsTheButtons()
        Dim fields As String() = {"二级分销", "库存_畅迪1号", "库存_畅迪2号", "库存_畅迪3号", "库存_畅迪4号", "库存_畅迪5号", "年", "配送商业", "三级分销", "省", "市", "医院代码", "月", "终端医院名称", "审核人", "审核人工号", "审核日期", "录入人工号", "录入人姓名", "录入日期"}
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("进出存", fields)
        f.Controls.Add(Of WinForm.Button)("Button1").Enabled = False
        For Each c As String In fields
            f.Controls(c).Enabled = False
        Next
        Fire(f.Controls.Add(Of WinForm.Button)("Button3"), "Click", "ABxuxo5oq3jb5Py4r")
        ' The edit button enables every field and swaps itself for Button1.
        Assert.True(fields.All(Function(c) CBool(f.Controls(c).Enabled)))
        Assert.False(f.Controls("Button3").Enabled)
        Assert.True(f.Controls("Button1").Enabled)
    End Sub

    ' J023.SALES.3
    <Fact>
    Public Sub BankFileNeedsEveryPaymentFromTheCommunicationsBank()
        Exec("create table 报销 (付款帐号开户行 text, 收款人帐号 text, 收款人名称 text, 金额 real, 收款银行 text, 付款用途 text)",
             "insert into 报销 values ('交行上海', '6222', '张三', 100, '交通银行上海分行', '差旅'), ('工行', '6217', '李四', 250, '工商银行', '会务')")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("报销", "申报")
        Dim t As Table = Grid("报销_Table1", "Select * From 报销")
        Dim target As String = Path.Combine(ProjectPath, "申报.xls")
        ' One payment is not from a 交行 account, so the file is refused and never written.
        Assert.Equal({"存在非交行的付款,请核对"}, Part025Tests.ChoosingFile(target, Sub() Fire(f.Controls("申报"), "Click", "销售费用_报销管理_V2_申报数据_Click")))
        Assert.False(File.Exists(target))
        t.Rows(1)("付款帐号开户行") = "交行杭州"
        Part025Tests.ChoosingFile(target, Sub() f.Controls("申报").Raise("Click"))
        Dim sheet As XLS.Sheet = New XLS.Book(target).Sheets(0)
        ' Each bank row holds account, payee, amount, a flag and purpose; in this data the flag is
        ' A for the payee at 交通银行 and B for the payee at the other bank.
        Assert.Equal({"6222", "张三", "100", "A", "差旅"}, Enumerable.Range(0, 5).Select(Function(c) sheet(0, c).Text))
        Assert.Equal("B", sheet(1, 3).Text)
    End Sub

    ' J023.FEE.1
    <Fact>
    Public Sub HospitalPickLocksTheStepsAndNamesTheHospital()
        Exec("create table 医院 (终端医院名称 text)")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("费用计算", "选择医院", "选择科室", "计算提成", "确认", "查看")
        f.Controls("计算提成").Enabled = False
        Dim t As Table = Grid("内勤模块_进出存管理_Table1", "Select * From 医院")
        ' With no hospital loaded the confirm step is refused and 选择医院 stays enabled.
        Assert.Equal({"您当前没有选择任何一家医院!无法进行下一步操作"}, Says(f.Controls("确认"), "Click", "ArB59BVks8YCalTLs"))
        Assert.True(f.Controls("选择医院").Enabled)
        Exec("insert into 医院 values ('甲院')")
        t.DataTable.Load()
        ' After one hospital loads, confirming names it, locks 选择医院 and enables 计算提成; 查看 then
        ' repeats the chosen hospital.
        Assert.StartsWith("您已选择医院:甲院.", MessageBoxes.Answer(Sub() f.Controls("确认").Raise("Click")).Single())
        Assert.False(f.Controls("选择医院").Enabled)
        Assert.True(f.Controls("计算提成").Enabled)
        Assert.Equal({"您已选择医院:甲院"}, Says(f.Controls("查看"), "Click", "AqyG04tVyq9htHJoz"))
    End Sub

    ' J023.FLOW.1
    <Fact>
    Public Sub ProductNameCorrectionNeedsBothNamesBeforeSaving()
        Exec("create table 品名 (_Identify integer primary key, 导入品名 text, 官方品名 text)", "insert into 品名 (导入品名, 官方品名) values ('', '')")
        Dim t As Table = Grid("商务模块_品名矫正", "Select * From 品名")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("品名矫正", "保存")
        f.Show()
        ' The two names are checked in order and nothing is saved while either is empty, so the
        ' stored 导入品名 is still empty after the second refusal.
        Assert.Equal({"导入品名不可为空!"}, Says(f.Controls("保存"), "Click", "ACdkpROYOX2y8xyWf"))
        t.Current("导入品名") = "畅迪 1号"
        Assert.Equal({"官方品名不可为空!"}, MessageBoxes.Answer(Sub() f.Controls("保存").Raise("Click")))
        Assert.Equal("", Scalar("select 导入品名 from 品名"))
        t.Current("官方品名") = "畅迪1号"
        ' With both names the row is saved and the form closes.
        f.Controls("保存").Raise("Click")
        Assert.Equal("畅迪1号", Scalar("select 官方品名 from 品名"))
        Assert.False(f.Opened)
    End Sub

    ' J023.FLOW.2
    <Fact>
    Public Sub HistoryWindowLoadsTheStockTableOnce()
        Exec("create table 商务模块_商业公司进出存 (商业 text)", "insert into 商务模块_商业公司进出存 values ('a')")
        Forms.Add("商务模块_流向管理_商业公司历史进出存")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("流向", "历史")
        Fire(f.Controls("历史"), "Click", "AzFmhqqjRYl0VCeFo")
        Dim loaded As DataTable = DataTables("商务模块_商业公司进出存")
        ' The second click leaves the same DataTable object in place, so the table is loaded once.
        Assert.Equal(1, loaded.DataRows.Count)
        f.Controls("历史").Raise("Click")
        Assert.Same(loaded, DataTables("商务模块_商业公司进出存"))
        Assert.True(Forms("商务模块_流向管理_商业公司历史进出存").Opened)
    End Sub

    ' J023.BIZ.1
    <Fact>
    Public Sub ExpectedMedicationDateCountsTheBoxes()
        Dim f As WinForm.Form = Form(Of WinForm.NumericComboBox)("患者", "畅迪1号", "畅迪2号", "畅迪3号", "畅迪4号", "畅迪5号", "总数量")
        f.Controls.Add(Of WinForm.DateTimePicker)("日期").Value = #1/1/2024#
        f.Controls.Add(Of WinForm.DateTimePicker)("预计用药时间")
        For Each c As String In {"畅迪2号", "畅迪3号", "畅迪4号"}
            f.Controls(c).Value = 0
        Next
        f.Controls("畅迪1号").Value = 2
        f.Controls("畅迪5号").Value = 1
        ' The boxes 2 + 0 + 0 + 0 + 1 give 总数量 3, and for these three boxes the expected date
        ' lands 35 days after 日期.
        Fire(f.Controls("畅迪5号"), "ValueChanged", "AHJDC8iD97d3zxBih")
        Assert.Equal(#2/5/2024#, f.Controls("预计用药时间").Value)
        Assert.Equal(3, CInt(f.Controls("总数量").Value))
    End Sub

    ' J023.DIRECT.1
    <Fact>
    Public Sub BatchReceiptConfirmsOnlyPendingOrdersThatAreNotRefundedOrT()
        Exec("create table 订单 (_Identify integer primary key, receive_tag text, 订单状态 text, 订单号 text)",
             "insert into 订单 (receive_tag, 订单状态, 订单号) values ('待处理', '已发货', 'T123'), ('待处理', '已退款', 'A2'), ('待处理', '已发货', 'A1'), ('已处理', '已发货', 'A3')")
        Form(Of WinForm.ProgressBar)("进度条", "ProgressBar1")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("商城订单", "确认收货")
        Grid("商城订单_Table1", "Select * From 订单")
        ' Against the test's YywServer only A1 is confirmed: T123 starts with T, A2 is refunded
        ' and A3 is already 已处理.
        Using yyw As New YywApi.YywServer
            yyw.AddClient(YYWClient, YYWSecret)
            YYWApiHost = yyw.Url
            For Each no As String In {"T123", "A2", "A1", "A3"}
                yyw.MallOrders(no) = "待收货"
            Next
            Fire(f.Controls("确认收货"), "Click", "ABot8S3mbJ5ii1VDf")
            Assert.Equal({"待收货", "待收货", "已收货", "待收货"}, {"T123", "A2", "A1", "A3"}.Select(Function(n) yyw.MallOrders(n)))
        End Using
        ' The progress form is closed afterwards.
        Assert.False(Forms("进度条").Opened)
    End Sub

    ' J023.DIRECT.2
    <Fact>
    Public Sub AddressIsSplitIntoProvinceCityAndDistrict()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("快递", "收件地址", "收件省", "收件市", "收件区")
        f.Controls("收件地址").Text = "广东省深圳市南山区科技园"
        Fire(f.Controls("收件地址"), "TextChanged", "AG2vs2qaH5WtYUwT2")
        ' The 省, 市 and 区 suffixes are cut from the parts.
        Assert.Equal({"广东", "深圳", "南山"}, {"收件省", "收件市", "收件区"}.Select(Function(c) f.Controls(c).Text))
        f.Controls("收件地址").Text = "浙江@杭州@西湖"
        f.Controls("收件地址").Raise("TextChanged")
        ' An address already split by @ is taken part by part.
        Assert.Equal({"浙江", "杭州", "西湖"}, {"收件省", "收件市", "收件区"}.Select(Function(c) f.Controls(c).Text))
    End Sub

    ' J023.PROD.1
    <Fact>
    Public Sub QuarterTargetIsLastYearPlusThirtyPercent()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("生产意向", "去年当前季度销量", "季度增长30需发货")
        f.Controls("去年当前季度销量").Value = 1000
        Fire(f.Controls("去年当前季度销量"), "TextChanged", "A9IMIy9Ak7PNGe5Pi")
        ' 1000 × 1.3 = 1300.
        Assert.Equal(1300.0, CDbl(f.Controls("季度增长30需发货").Value))
        f.Controls("去年当前季度销量").Value = 0
        f.Controls("去年当前季度销量").Raise("TextChanged")
        ' A value of 0 leaves the earlier result in place.
        Assert.Equal(1300.0, CDbl(f.Controls("季度增长30需发货").Value))
    End Sub

    ' J023.PROD.1
    <Fact>
    Public Sub BlackBoxFillRefusesAnInvalidTableName()
        ' The blackbox source keeps the file another test pointed it at; its captions table may be there already.
        If Not Connections.Contains("黑匣子数据源") Then Connections.Add("黑匣子数据源", Path.Combine(ProjectPath, "bbox.db"))
        ' if not exists keeps the setup working when the captions table is already in the reused
        ' file.
        For Each sql As String In {"create table if not exists lyg_table_caption (tableName text, fieldName text, caption text)", "create table 导入 (id integer, 值 text)", "insert into 导入 values (null, 'a'), (1, 'b')"}
            Call New SQLCommand With {.ConnectionName = "黑匣子数据源", .CommandText = sql}.ExecuteNonQuery()
        Next
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("黑匣子", "table_name")
        Dim t As Table = Grid("黑匣子_Table1", "Select * From lyg_table_caption")
        f.Controls("table_name").Text = "导入; drop table 导入"
        ' A table name carrying a second statement is refused, and 导入 still has both rows.
        Assert.Equal({"表名无效"}, Says(f.Controls.Add(Of WinForm.Button)("获取"), "Click", "AeHCTnSSfVT0srBhG"))
        Assert.Equal(2L, New SQLCommand With {.ConnectionName = "黑匣子数据源", .CommandText = "select count(*) from 导入"}.ExecuteScalar())
        f.Controls("table_name").Text = "导入"
        ' With a valid name only the row whose id is null is listed, and an 导入结果 column is added.
        f.Controls("获取").Raise("Click")
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("值"))))
        Assert.True(t.Cols.Contains("导入结果"))
    End Sub

    ' J023.ASSET.1
    <Fact>
    Public Sub DeviceCodeTakesItsTypeFromTheRadioGroups()
        Exec("create table lyg_fa_cards (id integer, sCompanyName text, newDeviceNum text)", "insert into lyg_fa_cards values (1, '甲', 'B#" & Today.Year & "004')")
        Dim f As WinForm.Form = Form(Of WinForm.RadioButton)("设备", "RadioButton1", "RadioButton2", "RadioButton3", "RadioButton4", "RadioButton5", "RadioButton6")
        For Each c As String In {"newDeviceNumType", "newDeviceNum", "sCompanyName", "id"}
            f.Controls.Add(Of WinForm.TextBox)(c)
        Next
        f.Controls("sCompanyName").Text = "甲"
        f.Controls("id").Value = 2
        f.Controls("RadioButton2").Checked = True
        ' With RadioButton2 alone the type is B#, and the number goes one past the company's
        ' highest B# number this year, from 004 to 005.
        Fire(f.Controls("RadioButton2"), "CheckedChanged", "AraSXbuRzAa58daZr")
        Assert.Equal("B#", f.Controls("newDeviceNumType").Text)
        Assert.Equal("B#" & Today.Year & "005", f.Controls("newDeviceNum").Text)
        ' Once the buttons sit in two group boxes, the type joins the checked button of each
        ' group: RadioButton1 with RadioButton6 gives AC.
        f.Controls.Add(Of WinForm.GroupBox)("GroupBox1").Children.AddRange({f.Controls("RadioButton1"), f.Controls("RadioButton2"), f.Controls("RadioButton3")})
        f.Controls.Add(Of WinForm.GroupBox)("GroupBox2").Children.AddRange({f.Controls("RadioButton4"), f.Controls("RadioButton5"), f.Controls("RadioButton6")})
        f.Controls("RadioButton1").Checked = True
        f.Controls("RadioButton6").Checked = True
        Fire(f.Controls("RadioButton6"), "CheckedChanged", "AraSXbuRzAa58daZr")
        Assert.Equal("AC", f.Controls("newDeviceNumType").Text)
    End Sub

    <Fact>
    Public Sub ArchiveApplicantPickerGetsItsFieldsAndWritesBack()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("行政模块_档案管理_操作登记", "申请人工号", "申请人姓名")
        Dim picker As WinForm.Form = Forms.Add("通用模块_人员信息_查询")
        ' The button opens the picker; clicking a node that carries a DataRow writes that row's
        ' id, 7, into both applicant boxes.
        Fire(f.Controls.Add(Of WinForm.Button)("申请人"), "Click", "Arb0J9LidqMwbYDfO")
        Assert.True(picker.Opened)
        Exec("create table 架构 (id integer)", "insert into 架构 values (7)")
        Dim node As WinForm.TreeNode = picker.Controls.Add(Of WinForm.TreeView)("TreeView1").Nodes.Add("财务")
        node.DataRow = Grid("通用模块_组织架构", "Select * From 架构").DataTable.DataRows(0)
        Fire(picker.Controls("TreeView1"), "NodeClick", "AP5XGzMGmCgCxJJxZ", node)
        Assert.Equal({"7", "7"}, {f.Controls("申请人工号").Text, f.Controls("申请人姓名").Text})
    End Sub

    <Fact>
    Public Sub DepartmentPickerShowsItsSeventeenColumnsOnly()
        Dim shown() As String = "一级 二级 三级 四级 五级 六级 七级 员工姓名 员工编号 部门名称 岗位 职位 上级姓名 学历 入职日期 学校 所学专业".Split(" "c)
        Exec("create table 人员 (" & String.Join(", ", shown) & ", 通讯电话, 授权, 职员身份)", "insert into 人员 (员工姓名, 职员身份) values ('a', '销售'), ('b', '非销售')")
        Dim t As Table = Grid("选择部门_Table1", "Select * From 人员")
        Fire(Form(Of WinForm.Button)("选择部门", "载入").Controls("载入"), "Click", "APCQXIDwMoWQvCKtF")
        ' Exactly the 17 listed columns stay visible, in order, and only the 销售 row is loaded.
        Assert.Equal(shown, From c As Col In t.Cols Where c.Visible Select c.Name)
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("员工姓名"))))
    End Sub

    ' J023.MAT.1
    <Fact>
    Public Sub MaterialRowIsDeletedOnlyWhenOneIsSelected()
        Exec("create table 物料 (_Identify integer primary key, 名称 text)")
        Dim t As Table = Grid("物料管理子表", "Select * From 物料")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("物料", "删除")
        ' With no rows nothing is current, so deletion is refused.
        Assert.Equal({"请先选择要删除的数据"}, Says(f.Controls("删除"), "Click", "A9yvADe8kr4vZvY98"))
        Exec("insert into 物料 (名称) values ('酶'), ('盐')")
        t.DataTable.Load()
        ' The current first row is deleted with no box, leaving 盐.
        f.Controls("删除").Raise("Click")
        Assert.Equal({"盐"}, t.Rows.Select(Function(r) CStr(r("名称"))))
    End Sub

    ' J023.MAT.2
    <Fact>
    Public Sub WarehouseChoiceLoadsItsIssuesOfTheLastThreeDays()
        Exec("create table 单据 (id integer, fType text)", "create table 明细 (billId integer, wId integer, createTime text, 物料 text)",
             "insert into 单据 values (1, '出库单'), (2, '入库单')",
             "insert into 明细 values (1, 3, '" & Now.ToString("yyyy-MM-dd HH:mm:ss") & "', 'a'), (1, 3, '" & Now.AddDays(-5).ToString("yyyy-MM-dd HH:mm:ss") & "', 'b'), (2, 3, '" & Now.ToString("yyyy-MM-dd HH:mm:ss") & "', 'c'), (1, 4, '" & Now.ToString("yyyy-MM-dd HH:mm:ss") & "', 'd')")
        Dim f As WinForm.Form = Form(Of WinForm.ComboBox)("出库", "仓位")
        Dim t As Table = Host.AddTable("出库_Table1", "", "Select b.* From 单据 a join 明细 b on a.id = b.billId")
        f.Controls("仓位").Value = 3
        Fire(f.Controls("仓位"), "ValueChanged", "AhHU4YkMMfwjfgl7u")
        ' The filter keeps 出库单 details of the chosen warehouse created after the date three days
        ' back; b is too old, c belongs to an 入库单 and d to another warehouse.
        Assert.Equal("a.fType = '出库单' and b.wId =3 and b.createTime > '" & Now.AddDays(-3).Date & "'", t.DataTable.LoadFilter)
        Assert.Equal({"a"}, t.Rows.Select(Function(r) CStr(r("物料"))))
    End Sub

    ' J023.ARCH.1
    <Fact>
    Public Sub ArchiveNumberJoinsItsFourParts()
        Exec("create table 档案 (一类编号 text, 二类编号 text, 三类编号 text, 卷内序号 text, 档案编号 text)", "insert into 档案 values ('A', '03', '2', '15', '')")
        Dim t As Table = Grid("档案模块_常规档案", "Select * From 档案")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("档案", "卷内序号")
        Fire(f.Controls("卷内序号"), "Validated", "ASQrJYxBOuT6uUjXV")
        ' The four parts are joined with dashes as they stand, keeping the leading zero of 03.
        Assert.Equal("A-03-2-15", t.Current("档案编号"))
    End Sub

    ' J023.SYS.1
    <Fact>
    Public Sub ZoomStopsAtTheScreenAndTheCountdownExits()
        Dim f As WinForm.Form = Form(Of WinForm.Button)("窗口", "放大", "button1")
        f.BaseForm.Width = 1800
        f.BaseForm.Height = 600
        ' Height grows by a tenth, 600 to 660, while width stops at 1920 rather than 1980, and the
        ' handler reports the maximum.
        Assert.Equal({"已缩放至最大！"}, Says(f.Controls("放大"), "Click", "放大窗口"))
        Assert.Equal(1920, f.BaseForm.Width)
        Assert.Equal(660, f.BaseForm.Height)
        f.Controls.Add(Of WinForm.NumericComboBox)("倒计时").Value = 1
        f.Bind("TimerTick", "AGvMuRyZJ7GmDr7Gj")
        ' Each tick counts down once: the first shows 确认(1) and runs nothing, the second shows
        ' 确认(0) and records a call in Host.Ran.
        Host.Ran.Clear()
        f.Raise("TimerTick")
        Assert.Equal("确认(1)", f.Controls("button1").Text)
        Assert.Empty(Host.Ran)
        f.Raise("TimerTick")
        Assert.Equal("确认(0)", f.Controls("button1").Text)
        Assert.NotEmpty(Host.Ran)
    End Sub

    ' J023.MISC.1
    <Fact>
    Public Sub DomesticPatentClearsAndHidesTheEntryStatus()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("专利", "patentType1", "label04", "enterStatus")
        Dim kind As WinForm.Control = f.Controls.Add(Of WinForm.ComboBox)("类型")
        f.Controls("enterStatus").Text = "已进入"
        kind.Text = "PCT专利"
        Fire(kind, "TextChanged", "A2xIPtYXKEpFSpmIs")
        ' For a PCT patent the entry status stays visible with its text; 国内专利 is copied to
        ' patentType1, clears the status and hides it.
        Assert.True(f.Controls("enterStatus").Visible)
        Assert.Equal("已进入", f.Controls("enterStatus").Text)
        kind.Text = "国内专利"
        kind.Raise("TextChanged")
        Assert.Equal("国内专利", f.Controls("patentType1").Text)
        Assert.Equal("", f.Controls("enterStatus").Text)
        Assert.False(f.Controls("enterStatus").Visible)
    End Sub
    ' J023.REP.1 (weekly report range)
    <Fact>
    Public Sub WeekRangeMustLieInOneToFiftyTwoAndSpanAtMostFiveWeeks()
        Dim f As WinForm.Form = Form(Of WinForm.NumericComboBox)("周报", "weekReportStart", "weekReportEnd")
        Dim week As WinForm.Control = f.Controls("weekReportEnd")
        f.Controls("weekReportStart").Value = 48
        week.Bind("Validating", "weekReportEnd_ControlValidating")
        ' 0 and 53 are each refused, and Cancel is set on the event arguments that Raise returns.
        For Each bad As Integer In {0, 53}
            week.Value = bad
            Dim e As Object = Nothing
            Assert.Equal({"周数要在1到52之间"}, MessageBoxes.Answer(Sub() e = week.Raise("Validating")))
            Assert.True(e.Cancel)
        Next
        week.Value = 52
        ' 52 passes with no box, keeping the range 48 to 52 within five weeks; 47 is below the
        ' start week 48 and is refused.
        Assert.Empty(MessageBoxes.Answer(Sub() week.Raise("Validating")))
        week.Value = 47
        Assert.Equal({"结束周不能小于开始周"}, MessageBoxes.Answer(Sub() week.Raise("Validating")))
    End Sub

    ' J023.SALES.3 (bank transactions)
    <Fact>
    Public Sub BankTransactionsLoadWithOrWithoutADateRange()
        Exec("create table 流水 (companyId text, transTime text, createTime text, 金额 real)",
             "insert into 流水 values ('O''K', '2024-05-01 10:00:00', '1', 1), ('O''K', '2024-05-05 23:00:00', '2', 2), ('O''K', '2024-05-06 08:00:00', '3', 3), ('X', '2024-05-02 00:00:00', '4', 4)")
        Dim f As WinForm.Form = Form(Of WinForm.DateTimePicker)("个体户", "ts", "te")
        f.Controls.Add(Of WinForm.TextBox)("id").Value = "O'K"
        Dim t As Table = Host.AddTable("个体户_Table3", "", "Select * From 流水 b")
        Fire(f.Controls.Add(Of WinForm.Button)("查询"), "Click", "ARxc3Xa7WkA4gnmor")
        ' With no dates all three rows of the quoted id load, latest transTime first; the other
        ' company's row is left out.
        Assert.Equal({3.0, 2.0, 1.0}, t.Rows.Select(Function(r) CDbl(r("金额"))))
        f.Controls("ts").Value = #5/2/2024#
        f.Controls("te").Value = #5/5/2024#
        f.Controls("查询").Raise("Click")
        ' With a range the end day counts in full, so only the amount-2 row, late on the end day,
        ' remains.
        Assert.Equal({2.0}, t.Rows.Select(Function(r) CDbl(r("金额"))))
    End Sub

    ' J023.DIRECT.1 (settlement type)
    <Fact>
    Public Sub OnlineSettlementAsksForCheckedRowsAndSetsThem()
        Exec("create table 结算 (_Identify integer primary key, 姓名 text, settleType text)", "insert into 结算 (姓名, settleType) values ('a', '线下结算'), ('b', '线下结算')")
        Form(Of WinForm.ProgressBar)("进度条", "ProgressBar1")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("结算", "线上")
        Grid("结算_Table1", "Select * From 结算")
        Dim t As Table = Grid("结算_Table2", "Select * From 结算")
        ' Nothing checked gives the first message; with row 1 checked and Yes answered, only that
        ' row becomes 线上结算.
        Assert.Equal({"请选择需要线上结算的用户！"}, Says(f.Controls("线上"), "Click", "批量线上结算"))
        t.CheckRow(1, True)
        Assert.Equal({"是否将选中的1人改为线上结算？", "操作成功！"}, MessageBoxes.Answer(Sub() f.Controls("线上").Raise("Click"), Windows.Forms.DialogResult.Yes))
        Assert.Equal("线上结算", Scalar("select settleType from 结算 where 姓名 = 'b'"))
        Assert.Equal("线下结算", Scalar("select settleType from 结算 where 姓名 = 'a'"))
    End Sub
    ' J023.GEN.5
    <Fact>
    Public Sub TreePickFillsTheDropDownAndClosesIt()
        Dim picker As WinForm.Form = Forms.Add("部门下拉")
        Dim tree As WinForm.TreeView = picker.Controls.Add(Of WinForm.TreeView)("TreeView1")
        Dim box As WinForm.DropDownBox = Forms.Add("个人资料").Controls.Add(Of WinForm.DropDownBox)("部门")
        box.DropForm = "部门下拉"
        box.OpenDropDown()
        ' Selecting a node writes its text into the drop-down box and closes the drop form.
        Fire(tree, "AfterSelect", "AumQ7CUhC0iQC8NNZ", tree.Nodes.Add("销售部"))
        Assert.Equal("销售部", box.Value)
        Assert.False(picker.Opened)
    End Sub

    ' J023.GEN.15
    <Fact>
    Public Sub ColumnChooserAddsAndRemovesTheCheckedColumn()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("列选择", "显示列名")
        Dim list As WinForm.CheckedListBox = f.Controls.Add(Of WinForm.CheckedListBox)("显示列表")
        list.Items.AddRange({"A", "B"})
        f.Controls("显示列名").Text = "A|-1|"
        ' Each column is kept as 'name|-1|'; checking B appends its entry and unchecking removes
        ' it.
        Fire(list, "ItemCheck", "AQejpbf2W1ElRtvjp", 1, True)
        Assert.Equal("A|-1|B|-1|", f.Controls("显示列名").Text)
        list.Raise("ItemCheck", 1, False)
        Assert.Equal("A|-1|", f.Controls("显示列名").Text)
    End Sub

    ' J023.GEN.17
    <Fact>
    Public Sub FormPagePrintsOnATwoHundredByOneFortyPageWithoutMargins()
        Dim f As WinForm.Form = Form(Of WinForm.Button)("凭证", "打印")
        f.Show()
        PrintDoc.Output.Clear()
        Fire(f.Controls("打印"), "Click", "A63YdSaNd8OnhUPP3")
        ' The page is 200 by 140 with every margin 0, one Print output is made and the form
        ' closes.
        Assert.Equal({200, 140, 0, 0, 0, 0}, {f.Page.Width, f.Page.Height, f.Page.LeftMargin, f.Page.RightMargin, f.Page.TopMargin, f.Page.BottomMargin}.Select(Function(v) CInt(v)))
        Assert.Equal("Print", PrintDoc.Output.Single().Key)
        Assert.False(f.Opened)
    End Sub

    ' J023.HR.2
    <Fact>
    Public Sub ProbationEndsTheGivenMonthsAfterTheStart()
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("合同", "合同开始日期", "试用期限", "试用到期日期")
        f.Controls("合同开始日期").Text = "2024-01-15"
        Fire(f.Controls("试用期限"), "TextChanged", "ARDDseVxLXezdNCH2")
        ' An empty term leaves the end date empty; a term of 3 gives the date three months after
        ' the start.
        Assert.Equal("", f.Controls("试用到期日期").Text)
        f.Controls("试用期限").Text = "3"
        f.Controls("试用期限").Raise("TextChanged")
        Assert.Equal(#4/15/2024#, CDate(f.Controls("试用到期日期").Text))
    End Sub

    ' J023.MAT.2
    <Fact>
    Public Sub StockInGridLoadsThePassedBatchWithItsLookups()
        Exec("create table 入库 (batchNum text, wId integer, cLocationId integer, tId integer, cInvCode text, cInvEnabledDate text)",
             "insert into 入库 values ('B1', 1, 1, 1, 'x', null), ('0437520191205192208', 1, 1, 1, 'y', null)",
             "create table lyg_warehouse (wId integer, wName text, beDel integer)", "insert into lyg_warehouse values (1, '一号库', 0)",
             "create table lyg_fa_cards_position (id integer, completeName text)", "create table lyg_inventory_type (tid integer, typeName text, typeHierarchy text)")
        Dim f As WinForm.Form = Forms.Add("物料入库")
        Dim t As Table = Host.AddTable("物料入库_Table1", "", "Select * From 入库")
        f.Bind("AfterLoad", "Aun4Ri2XWchSHBQuI")
        Vars("窗口传递参数文本") = "B1"
        f.Show()
        ' Only the batch passed in the text parameter loads, and cInvCode gets its drop-down form.
        Assert.Equal({"x"}, t.Rows.Select(Function(r) CStr(r("cInvCode"))))
        Assert.Equal("下拉窗口_用友存货档案", t.Cols("cInvCode").DropForm)
    End Sub
    ' J023.FLOW.1
    <Fact>
    Public Sub ClearingTheShownFlowRowsIsRefusedWhenAnyIsArchived()
        Exec("create table 流向 (_Identify integer primary key, 状态 text, 月 integer)", "insert into 流向 (状态, 月) values ('已归档', 4), ('未归档', 5), ('未归档', 5)")
        Dim t As Table = Grid("流向_原始数据_Table1", "Select * From 流向")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("流向_原始数据", "清除")
        ' With the archived row among the shown rows nothing is cleared.
        Assert.Equal({"当前存在已归档数据,无法执行清除操作!"}, Says(f.Controls("清除"), "Click", "A5eQ3FdOhKpVwX2vf"))
        Assert.Equal(3L, Scalar("select count(*) from 流向"))
        ' Filtered to month 5, two boxes appear and are answered Yes, and only the archived row
        ' remains.
        t.Filter = "月 = 5"
        Assert.Equal(2, MessageBoxes.Answer(Sub() f.Controls("清除").Raise("Click"), Windows.Forms.DialogResult.Yes).Count)
        Assert.Equal("已归档", Scalar("select group_concat(状态) from 流向"))
    End Sub

    ' J023.ASSET.1
    <Fact>
    Public Sub OnlyAKeeperMayAddADevice()
        Exec("create table lyg_fa_cards (sKeeperStaffId text)", "insert into lyg_fa_cards values ('E''7')")
        Forms.Add("固定资产管理_新增设备")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("固定资产", "新增")
        ' The signed-in user id is a shared field of UserCode in 024_part, read and set by
        ' reflection; its old value is kept to restore it.
        Dim user As Reflection.FieldInfo = Host.LoadPart("024_part").GetType("UserCode").GetField("_UserID")
        Dim signedIn As Object = user.GetValue(Nothing)
        user.SetValue(Nothing, "E8")
        Assert.Equal({"仅保管人有权限新增"}, Says(f.Controls("新增"), "Click", "A2RiefhbEFc7R8OGP"))
        Assert.False(Forms("固定资产管理_新增设备").Opened)
        ' The keeper id carries a quote, so the lookup must double it; the original id is put back
        ' at the end.
        user.SetValue(Nothing, "E'7")
        f.Controls("新增").Raise("Click")
        Assert.True(Forms("固定资产管理_新增设备").Opened)
        user.SetValue(Nothing, signedIn)
    End Sub

    ' J023.MAT.1
    <Fact>
    Public Sub MaterialSearchCanLeaveOutEmptyStock()
        Exec("create table 物料 (cInvName text, cInvStd text, alias text, CAS text, cInvNum real)", "insert into 物料 values ('蛋白酶', '', '', '', 0), ('淀粉酶', '', '', '', 2), ('盐', '', '酶''x', '', 1)")
        Dim f As WinForm.Form = Form(Of WinForm.CheckBox)("物料查询", "不含0库存数据")
        Dim t As Table = Grid("物料查询_Table2", "Select * From 物料")
        f.Controls("不含0库存数据").Checked = True
        Dim box As WinForm.Control = f.Controls.Add(Of WinForm.TextBox)("TextBox1")
        box.Text = "酶"
        Fire(box, "AfterEdit", "AGgp8z0tWTTnPCpmb")
        ' The keyword is matched in four fields, and with the box checked stock must exceed
        ' 0.000001, so the zero-stock row is left out.
        Assert.Equal("( cInvName like '%酶%' or cInvStd like '%酶%' or alias like '%酶%' or CAS like '%酶%') and cInvNum > 0.000001", t.Filter)
        Assert.Equal({"淀粉酶", "盐"}, t.Rows.Select(Function(r) CStr(r("cInvName"))))
        box.Text = "酶'x"
        f.Controls("不含0库存数据").Checked = False
        box.Raise("AfterEdit")
        ' A keyword with a quote matches 盐's alias, and with the box unchecked the stock condition
        ' is dropped.
        Assert.Equal({"盐"}, t.Rows.Select(Function(r) CStr(r("cInvName"))))
    End Sub

    ' J023.ARCH.1
    <Fact>
    Public Sub ArchiveQueryLoadsByTheFilledFieldsOnly()
        Exec("create table 档案 (文件名称 text, 存放处 text, 状态 text)", "insert into 档案 values ('合同', '柜1', '在档'), ('O''Neil', '柜2', '借出'), ('章程', '柜1', '借出')")
        Dim fields As String() = {"文件名称", "存放处", "录入时间", "归档人", "归档日期", "档案编号", "原件", "存储介质", "操作员", "状态"}
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("行政模块_档案管理", fields)
        Dim t As Table = Host.AddTable("行政模块_档案管理_table5", "", "Select * From 档案")
        f.Controls("存放处").Value = "柜1"
        Fire(f.Controls.Add(Of WinForm.Button)("查询"), "Click", "A1iIQlg1VGB6uEQhh")
        ' Only filled fields enter the load filter, each as a like.
        Assert.Equal(" 存放处 like '%柜1%'", t.DataTable.LoadFilter)
        Assert.Equal(2, t.Rows.Count)
        f.Controls("存放处").Value = Nothing
        f.Controls("文件名称").Value = "O'Neil"
        f.Controls("状态").Value = "借出"
        f.Controls("查询").Raise("Click")
        ' A quoted file name together with a status loads the one matching row.
        Assert.Equal({"柜2"}, t.Rows.Select(Function(r) CStr(r("存放处"))))
    End Sub

    ' J023.ARCH.1
    <Fact>
    Public Sub ArchiveSearchHoldsTheStatusOverEveryKeywordField()
        Exec("create table 档案 (no text, responsibleStaffName text, recipientStaffName text, remarks text, content text, status text, orderno integer, createTime text)",
             "insert into 档案 (no, remarks, status) values ('A1', '合同续签', '借出'), ('A2', '劳动合同', '在档')")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("档案查询", "para", "status", "archiveName", "company")
        f.Controls.Add(Of WinForm.CheckBox)("责任人异常")
        Dim t As Table = Grid("档案查询_Table1", "Select * From 档案")
        f.Controls("para").Value = "合同"
        f.Controls("status").Value = "在档"
        Fire(f.Controls("status"), "TextChanged", "AVAfFLMCRixVUfdm2")
        ' Both rows match the keyword; the status applies over the whole keyword group, keeping
        ' only A2.
        Assert.Equal({"A2"}, t.Rows.Select(Function(r) CStr(r("no"))))
    End Sub

    ' J023.MISC.1
    <Fact>
    Public Sub ProjectMembersWaitForTheProjectToBeSaved()
        Forms.Add("实验记录本_研发项目_新增参与人员")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("研发项目", "operate", "id")
        f.Controls("operate").Value = "新增"
        ' A project still in 新增 cannot take members.
        Assert.Equal({"请先保存项目,再调整项目人员"}, Says(f.Controls.Add(Of WinForm.Button)("参与人员"), "Click", "A65zZ72L7B0NyqYNE"))
        Assert.False(Forms("实验记录本_研发项目_新增参与人员").Opened)
        f.Controls("operate").Value = "编辑"
        f.Controls("id").Value = "12"
        f.Controls("参与人员").Raise("Click")
        ' In 编辑 the text parameter becomes '编辑|<id>' and the member form opens.
        Assert.Equal("编辑|12", Vars("窗口传递参数文本"))
        Assert.True(Forms("实验记录本_研发项目_新增参与人员").Opened)
    End Sub
    ' J023.DIRECT.2
    <Fact>
    Public Sub CourierSlipsPrintOnePageAnOrderAndNeedAReceiver()
        Exec("create table 订单 (orderId text, receiveName text, goodsTitle text)", "insert into 订单 values ('D1', '张三', '畅迪1号'), ('D1', '张三', '畅迪2号'), ('D2', ' ', '畅迪3号'), ('D3', '李四', '畅迪5号')")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("发货", "打印")
        Dim t As Table = Grid("发货_Table1", "Select * From 订单")
        PrintDoc.Output.Clear()
        Assert.Equal({"没有选择数据"}, Says(f.Controls("打印"), "Click", "AfHYCxAo3Ufb6sTPG"))
        For Each i As Integer In {0, 1, 2}
            t.CheckRow(i, True)
        Next
        ' A checked row whose receiver is blank stops the whole print, so no document is made.
        Assert.Equal({"存在没有收件人的数据,请先完善"}, MessageBoxes.Answer(Sub() f.Controls("打印").Raise("Click")))
        Assert.Empty(PrintDoc.Output)
        t.CheckRow(2, False)
        t.CheckRow(3, True)
        f.Controls("打印").Raise("Click")
        ' Orders D1 and D3 give two tables each, receiver then goods; D1's second goods line sits
        ' in row 2 of its goods table, and a page break follows every order but the last.
        Dim tables = PrintDoc.Output.Single().Value.Body.Children.Cast(Of C1.C1Preview.RenderTable)().ToList()
        Assert.Equal(4, tables.Count)
        Assert.Equal({"张三", "李四"}, {tables(0).Cells(1, 1).Text, tables(2).Cells(1, 1).Text})
        Assert.Equal("畅迪2号", tables(1).Cells(2, 1).Text)
        Assert.Equal(C1.C1Preview.BreakEnum.Page, tables(1).BreakAfter)
        Assert.Null(tables(3).BreakAfter)
    End Sub

    ' J023.HR.1
    <Fact>
    Public Sub FamilyMemberNeedsANameAndARelation()
        Exec("create table 家属 (_Identify integer primary key, 姓名 text, 关系 text, 职务 text, 出生时间 text, 工作单位 text, 联系电话 text, 政治面貌 text, 证件号码 text)")
        Grid("未入职人员档案_编辑_Table1", "Select * From 家属")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("编辑家庭成员", "姓名", "关系", "职务", "出生时间", "工作单位", "联系电话", "政治面貌", "证件号码")
        f.Show()
        ' An empty name is refused and focus moves to the name box.
        Assert.Equal({"姓名不可为空"}, Says(f.Controls.Add(Of WinForm.Button)("保存"), "Click", "AbhzCyZxn22sGhUkR"))
        Assert.Same(f.Controls("姓名"), f.ActiveControl)
        f.Controls("姓名").Text = "O'Neil"
        Assert.Equal({"关系不可为空"}, MessageBoxes.Answer(Sub() f.Controls("保存").Raise("Click")))
        Assert.Equal(0L, Scalar("select count(*) from 家属"))
        f.Controls("关系").Text = "父亲"
        ' With name and relation the row is saved with its quote intact, a success box shows and
        ' the form closes.
        Assert.Equal({"保存成功"}, MessageBoxes.Answer(Sub() f.Controls("保存").Raise("Click")))
        Assert.Equal("O'Neil", Scalar("select 姓名 from 家属 where 关系 = '父亲'"))
        Assert.False(f.Opened)
    End Sub

    ' J023.GEN.10
    <Fact>
    Public Sub FormClosesWhenAParameterIsMissing()
        Dim f As WinForm.Form = Forms.Add("参数窗")
        f.Bind("AfterLoad", "检查窗口传递参数")
        Vars("窗口传递参数文本") = "编辑"
        Vars("窗口传递参数数字") = 0
        ' Number 0 with text 编辑 is refused and closes the form; 3 lets it open with no box.
        Assert.Equal({"参数错误！"}, MessageBoxes.Answer(Sub() f.Show()))
        Assert.False(f.Opened)
        Vars("窗口传递参数数字") = 3
        Assert.Empty(MessageBoxes.Answer(Sub() f.Show()))
        Assert.True(f.Opened)
    End Sub

    ' J023.BIZ.1
    <Fact>
    Public Sub PriceCheckWindowNeedsABusinessRoleAndIgnoresARepeatClick()
        Forms.Add("商务模块_用友发货单价校验")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("商务", "单价校验")
        Assert.Equal({"你没有权限"}, Says(f.Controls("单价校验"), "Click", "Ad1JEdzEBnScbNUoy"))
        Assert.False(Forms("商务模块_用友发货单价校验").Opened)
        Part025Tests.Grant("商务_销售_商务销售管理_管理层")
        ' The 1.1 s wait keeps the granted click from counting as a repeat of the first.
        Threading.Thread.Sleep(1100)
        f.Controls("单价校验").Raise("Click")
        Assert.True(Forms("商务模块_用友发货单价校验").Opened)
        Forms("商务模块_用友发货单价校验").Close()
        ' A click right after the last one is ignored, so the closed form stays closed.
        f.Controls("单价校验").Raise("Click")
        Assert.False(Forms("商务模块_用友发货单价校验").Opened)
    End Sub
    ' J023.ATT.3
    <Fact>
    Public Sub ParentalLeaveCycleRunsFromThisYearsAnniversary()
        Dim iso = Function(d As Date) "'" & d.ToString("yyyy-MM-dd HH:mm:ss") & "'"
        Exec("create table 员工 (_Identify integer primary key, 员工编号 text, 人员类别 text, cDate1 datetime, cDate2 datetime, cDate3 datetime, area text, 雇佣状态 text, 职员身份 text, 当前周期_是否有育儿假 text, 当前周期_开始日期 datetime, 当前周期_结束日期 datetime, 当前周期_总天数 real, 当前周期_已请天数 real)",
             "insert into 员工 (员工编号, 人员类别, cDate1, area, 雇佣状态, 职员身份) values ('E1', '劳动合同', " & iso(Today.AddYears(-1)) & ", '上海', '在职', '非销售'), ('E2', '劳务合同', null, '上海', '在职', '非销售')",
             "create table 假期 (id integer, staffId text, type text, beDel integer, ensured integer, startDate datetime, staffType text, totalDays real)",
             "insert into 假期 values (1, 'E1', '育儿假', 0, 1, " & iso(Today.AddDays(1)) & ", '非销售', 2), (2, 'E1', '育儿假', 0, 1, " & iso(Today.AddMonths(-6)) & ", '非销售', 1), (3, 'E2', '育儿假', 0, 1, " & iso(Today.AddMonths(-6)) & ", '非销售', 3)")
        Dim f As WinForm.Form = Form(Of WinForm.ComboBox)("育儿假", "雇佣状态", "职员身份")
        Dim t As Table = Host.AddTable("育儿假_Table1", "", "Select a.* From 员工 a")
        Host.AddTable("育儿假_Table2", "", "Select * From 假期")
        f.Controls("职员身份").Text = "非销售"
        Fire(f.Controls.Add(Of WinForm.Button)("发放提醒"), "Click", "AXYHh55tolADasQw6")
        Dim e1 As Row = t.Rows.Single(Function(r) CStr(r("员工编号")) = "E1")
        Assert.Equal("是", e1("当前周期_是否有育儿假"))
        ' E1's contract date lies a year back, so the cycle starts today and ends the day before
        ' the next anniversary; it has 5 days, of which the 2-day leave starting tomorrow counts
        ' and the one six months ago does not.
        Assert.Equal(5.0, CDbl(e1("当前周期_总天数")))
        Assert.Equal(Today, CDate(e1("当前周期_开始日期")))
        Assert.Equal(Today.AddYears(1).AddDays(-1), CDate(e1("当前周期_结束日期")))
        Assert.Equal(2.0, CDbl(e1("当前周期_已请天数")))
        Dim e2 As Row = t.Rows.Single(Function(r) CStr(r("员工编号")) = "E2")
        ' E2 has a 劳务合同 and no date, so it has no cycle, yet its leave days are still summed.
        Assert.Equal("否", e2("当前周期_是否有育儿假"))
        Assert.Equal(3.0, CDbl(e2("当前周期_已请天数")))
    End Sub

    ' J023.FEE.1
    <Fact>
    Public Sub MonthsDispatchesFillWithTheirTotalsAndLastYearsComparisons()
        Dim cols As String() = {"dDate", "cCusName", "cSOCode", "cCusDefine1", "cDepName", "moneySum", "changdi1", "changdi2", "changdi3", "changdi4", "changdi5", "dianci", "bloodPrick", "discountSum", "cSTName", "customerType"}
        Exec("create table DispatchList (" & String.Join(", ", cols) & ")",
             "insert into DispatchList (dDate, moneySum, discountSum, cSTName) values ('2024-05-03', 100, 1, '畅迪销售'), ('2024-05-20', 50, 2, '畅迪销售'), ('2024-05-21', 30, 0, '畅点销售'), ('2024-06-01', 1000, 0, '畅迪销售'), ('2023-05-10', 80, 0, '畅迪销售'), ('2023-07-10', 9, 0, '畅迪销售')")
        Connections.Add("用友数据源", Path.Combine(ProjectPath, "data.db"))
        Dim boxes As String() = {"畅迪合计", "点刺合计", "采血针合计", "销售合计", "返利合计", "去年销量", "月度对比", "季度对比", "去年当前季度销量", "今年当前季度销量", "今年合计", "上年同期"}
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("内勤模块_费用计算_数据源", boxes.Concat({"y", "m", "sql", "header"}).ToArray())
        Dim t As Table = Host.AddTable("内勤模块_费用计算_数据源_Table1", "", "Select * From DispatchList")
        f.Controls("y").Value = 2024
        f.Controls("m").Value = 5
        f.Controls("sql").Text = "select * from DispatchList where 条件"
        f.Controls("header").Text = "dDate|80|moneySum|80"
        ' The one box shows the SQL for the same month a year back.
        Assert.Equal({"select * from DispatchList where year(DispatchList.dDate) = 2023 And month(DispatchList.dDate) = 5"},
                     MessageBoxes.Answer(Sub() Fire(f.Controls.Add(Of WinForm.Button)("数据源"), "BeforeFillData", "ApecaILavajImjVpJ")))
        ' Three rows of the month load. The first sale type gives 100 + 50 = 150, the other 30,
        ' together 180; discounts 1 + 2 = 3; last year's month is 80, its July row lying outside
        ' the quarter; this year's quarter is 180 + 1000 - 3 = 1177.
        Assert.Equal(3, t.Rows.Count)
        Assert.Equal("价税合计", t.Cols("moneySum").Caption)
        Assert.Equal({150.0, 30.0, 180.0, 3.0, 80.0, 80.0, 1177.0, 1177.0, 80.0}, {"畅迪合计", "点刺合计", "销售合计", "返利合计", "去年销量", "去年当前季度销量", "今年当前季度销量", "今年合计", "上年同期"}.Select(Function(c) CDbl(f.Controls(c).Value)))
        Assert.Equal("2季度对比", f.Controls("季度对比").Text)
    End Sub
    ' J023.SALES.2
    <Fact>
    Public Sub StockTypeLocksWhileDetailRowsExistAndNegativeStockIsFound()
        Exec("create table 明细 (a text)", "create table 库存 (名称 text, storageRowType text, cd1Num real, cd2Num real, cd3Num real, cd4Num real, cd5Num real)",
             "insert into 库存 values ('a', '月底值', -1, 0, 0, 0, 0), ('b', '月初值', -1, 0, 0, 0, 0), ('c', '当月数据不变', 0, 0, 0, 0, 2)")
        Dim f As WinForm.Form = Form(Of WinForm.ComboBox)("库存", "类型")
        Dim detail As Table = Grid("库存_table2", "Select * From 明细")
        Dim kind As WinForm.Control = f.Controls("类型")
        Fire(kind, "Enter", "AgX5HBhP5LccTiqa1")
        ' With no detail rows the type box stays editable; once a detail row loads it turns
        ' read-only with a tooltip.
        Assert.Equal(BooleanEnum.No, kind.ReadOnly)
        Exec("insert into 明细 values ('x')")
        detail.DataTable.Load()
        kind.Raise("Enter")
        Assert.Equal(BooleanEnum.Yes, kind.ReadOnly)
        Assert.Equal("存在清单明细,已锁定", kind.ToolTip)
        Dim stock As Table = Grid("库存_Table1", "Select * From 库存")
        ' Only the 月底值 row with a negative count is listed; the negative 月初值 row and the positive
        ' row are not.
        Fire(f.Controls.Add(Of WinForm.Button)("CheckButton"), "Click", "AIWCRkCrNxxcmq8W0")
        Assert.Equal({"a"}, stock.Rows.Select(Function(r) CStr(r("名称"))))
    End Sub

    ' J023.FLOW.2
    <Fact>
    Public Sub LargeCodesAreLookedUpOncePerMiddleCode()
        Exec("create table TRC_TrackCode_Export (JCode text, ParentJCode text)", "insert into TRC_TrackCode_Export values ('M''00001', 'L1'), ('M00002', 'L2')",
             "create table 追溯 (中号 text, 大号 text)", "insert into 追溯 values ('M''00001', ''), ('M00002', ''), ('M''00001', ''), ('M1', 'old')")
        Connections.Add("嘉华数据源", Path.Combine(ProjectPath, "data.db"))
        Dim f As WinForm.Form = Form(Of WinForm.Button)("追溯码", "追大号")
        Dim t As Table = Grid("追溯码_Table2", "Select * From 追溯")
        Fire(f.Controls("追大号"), "Click", "AwSi1zcUAyanKmbsG")
        ' Both rows with the repeated middle code get L1, and the row that already has a large
        ' code keeps it.
        Assert.Equal({"L1", "L2", "L1", "old"}, t.Rows.Select(Function(r) CStr(r("大号"))))
    End Sub

    ' J023.GEN.8
    <Fact>
    Public Sub MatchFormStartsEmptyWithItsFailureStyle()
        Exec("create table 匹配 (a text)", "insert into 匹配 values ('x')")
        Dim f As WinForm.Form = Forms.Add("匹配")
        Dim t1 As Table = Grid("匹配_Table1", "Select * From 匹配")
        Dim t2 As Table = Grid("匹配_Table2", "Select * From 匹配")
        f.Bind("AfterLoad", "AimYcX7VUM9LtxaQY")
        f.Show()
        ' The form opens with both grids empty while the stored row stays, and a red 匹配失败 style is
        ' defined.
        Assert.Equal(0, t1.Rows.Count + t2.Rows.Count)
        Assert.Equal(1L, Scalar("select count(*) from 匹配"))
        Assert.Equal(Color.Red, t1.DataTable.Styles("匹配失败").BackColor)
    End Sub
    ' J023.MAIL.1
    <Fact>
    Public Sub MailTemplateFillsTheStaffsPlaceholders()
        ' The key pair is set globally and the staff password below is stored encrypted with it,
        ' so the handler can decrypt it.
        staffPasswordKey1 = "d8"
        staffPasswordKey2 = "7$"
        Exec("create table ZM_基础档案_邮件模版 (标题 text, 内容 text)", "insert into ZM_基础档案_邮件模版 values ('您好*员工姓名*', '工号*员工工号*,密码*员工密码*')",
             "create table 开通 (员工姓名 text, 员工编号 text, 员工密码 text)", "insert into 开通 values ('张三', '00042', '" & EncryptText("p'w", "d8", "7$") & "')")
        DataTables.Load("ZM_基础档案_邮件模版")
        Grid("协作系统开通_Table1", "Select * From 开通")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("通用邮件模板", "邮件标题", "textbox1")
        f.Controls.Add(Of WinForm.WebBrowser)("WebBrowser1")
        f.Bind("AfterLoad", "ABmvDIWx2n6LesZg4")
        ' Without Vars r the form reports a wrong parameter.
        Assert.Equal({"错误的参数传递!"}, MessageBoxes.Answer(Sub() f.Show()))
        f.Close()
        Vars("r") = 0
        f.Show()
        ' With r at 0 the placeholders of the first template are replaced by the staff row's name,
        ' id and decrypted password.
        Assert.Equal("您好张三", f.Controls("邮件标题").Text)
        Assert.Equal("工号00042,密码p'w", f.Controls("textbox1").Text)
        Assert.Equal(0, Vars("编辑器校验"))
        Assert.True(f.TimerEnabled)
    End Sub
    ' J023.SALES.1
    <Fact>
    Public Sub SalesFlashReachesWeComWithTheDaysAndLastYearsFigures()
        Dim day = Function(d As Date) "'" & d.ToString("yyyy-MM-dd") & " 00:00:00'"
        Exec("create table DispatchList (dDate text, dailyTotalMoney real)",
             "insert into DispatchList values (" & day(Today) & ", 10000), (" & day(New Date(Today.Year - 1, Today.Month, 1)) & ", 30000)")
        Connections.Add("用友数据源", Path.Combine(ProjectPath, "data.db"))
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("销量快报", "sql")
        f.Controls("sql").Text = "select * from DispatchList where 条件"
        Using wecom As New WeCom.WeComServer
            wecom.AddApp(WXCorpID, WXSecret_lyg, WXAgentID_lyg)
            WXApiHost = wecom.Url
            Fire(f.Controls.Add(Of WinForm.Button)("推送"), "Click", "AQMZZ7LXMEoFDCawg")
            Dim sent As Newtonsoft.Json.Linq.JObject = Nothing
            ' The flash goes out as one WeCom text message; 10000 today reads as 1.00万元, and last
            ' year's 30000 counts for both the same month and the whole year.
            Assert.True(wecom.Messages.TryDequeue(sent))
            Assert.Equal("00000", CStr(sent("touser")))
            Dim text As String = CStr(sent("text")("content"))
            Assert.Contains("今天完成销量1.00万元", text)
            Assert.Contains("去年同月销量为3.00万元", text)
            Assert.Contains("去年总销量为3.00万元", text)
        End Using
    End Sub
    ' J023.ORG.1
    <Fact>
    Public Sub NewDepartmentProposesTheNextWeComId()
        Exec("create table DepartmentList (WXDepId integer)", "insert into DepartmentList values (12), (57), (3)")
        Dim f As WinForm.Form = Form(Of WinForm.NumericComboBox)("新增部门", "WXDepId")
        f.Bind("AfterLoad", "ApBqzXHQVNj69qWEf")
        f.Show()
        ' The highest existing id is 57, so 58 is proposed; the order of rows in the table does
        ' not matter.
        Assert.Equal(58, CInt(f.Controls("WXDepId").Value))
    End Sub
    ' J023.MAIL.1
    <Fact>
    Public Sub CollaborationNoticeIsMailedToTheStaffWithACopyToTheSender()
        Exec("create table 开通 (公司邮箱 text)", "insert into 开通 values ('zs@company.example')")
        Grid("协作系统开通_Table2", "Select * From 开通")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("协作系统开通_邮件", "邮件标题", "TextBox1")
        f.Controls("邮件标题").Text = "Welcome"
        f.Controls("TextBox1").Text = "<p>OA E1</p>"
        f.Show()
        Using smtp As New Smtp.SmtpServer
            companyMailHost = "127.0.0.1"
            ' The notice goes through the test's SmtpServer to the staff address with the sender
            ' copied, keeping subject and HTML body.
            Assert.Equal({"协作系统开通通知发送成功!"}, Says(f.Controls.Add(Of WinForm.Button)("发送"), "Click", "AcxE4bWjQyCE8eZ0j"))
            Dim mail As Smtp.ReceivedMail = smtp.Messages.Take()
            Assert.Equal({"zs@company.example", "sender@company.example"}, mail.Recipients)
            Assert.Contains("Subject: Welcome", mail.Data)
            Assert.Contains("<p>OA E1</p>", mail.Data)
        End Using
        Assert.False(f.Opened)
    End Sub

    ' J023.PAY.1
    <Fact>
    Public Sub HeadcountThenAgeStatsFillTheSortedGridAgain()
        Connections.Add("精武门最高数据源", Path.Combine(ProjectPath, "data.db"))
        Dim period As String = Now.Year & ", " & Now.Month
        Exec("create table 薪资 (部门大类 text, 工资部门 text, 年龄统计 text, belongedYear integer, belongedMonth integer, belongedCompany text)",
             "insert into 薪资 values ('B', '总部', '20-30', " & period & ", '浙江我武生物科技股份有限公司'), ('A', '华东', '30-40', " & period & ", '浙江我武生物科技股份有限公司'), " &
             "('A', '华东', '30-40', " & period & ", '示例公司甲'), ('A', '华南', '30-40', " & period & ", '示例公司乙'), ('B', '总部', '20-30', " & period & ", '示例公司甲'), " &
             "('A', '华东', '30-40', " & period & ", '浙江我武生物科技股份有限公司'), ('A', '华南', '30-40', " & period & ", '浙江我武生物科技股份有限公司')")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("薪资模块_统计", "sqlBasic")
        f.Controls("sqlBasic").Text = "select a.部门大类, a.工资部门, a.年龄统计 from 薪资 a"
        Dim t As Table = Grid("薪资模块_统计_Table1", "Select 1 As x")
        Fire(f.Controls.Add(Of WinForm.Button)("人数"), "Click", "ABGPYTyXSOyr7NXM7")
        ' Only the rows of one company count: A/华东 2, A/华南 1, B/总部 1, and the A subtotal row holds
        ' 3.
        Assert.Equal({"A|华东|2", "A|华南|1", "B|总部|1"}, t.Rows.Select(Function(r) r("部门大类") & "|" & r("工资部门") & "|" & r("人数")))
        Assert.Equal(3, CInt(Enumerable.Range(0, t.Rows.Count(True)).Select(Function(i) t.Rows(i, True)).First(Function(r) r.IsGroup AndAlso CStr(r("部门大类")) = "A 小计")("人数")))
        Fire(f.Controls.Add(Of WinForm.Button)("年龄"), "Click", "At24798ThY4a5Wqwq")
        ' The age button refills the same grid, with age groups in place of departments.
        Assert.Equal({"A|30-40|2", "B|20-30|1"}, t.Rows.Select(Function(r) r("部门大类") & "|" & r("年龄统计") & "|" & r("人数")))
    End Sub

    <Fact>
    Public Sub MoveUpMovesTheCurrentRowOnePlaceWithTheRight()
        Exec("create table 安排 (_Identify integer primary key, 名称 text)", "insert into 安排 (名称) values ('a'), ('b'), ('c')")
        CurrentTable = Grid("市场安排_Table1", "Select * From 安排")
        CurrentTable.Position = 1
        Dim f As WinForm.Form = Form(Of WinForm.Button)("市场安排", "上移")
        ' Without the row-edit right nothing moves; with it b moves up one place and stays
        ' current.
        Assert.Equal({"您好,您没有权限"}, Says(f.Controls("上移"), "Click", "AO3y3k7gLz183me4C"))
        Part025Tests.Grant("销售协调_市场_市场安排总览_行编辑")
        f.Controls("上移").Raise("Click")
        Assert.Equal({"b", "a", "c"}, CurrentTable.Rows.Select(Function(r) CStr(r("名称"))))
        Assert.Equal("b", CurrentTable.Current("名称"))
    End Sub

    <Fact>
    Public Sub SalesExportWritesBothGridsAsSheetsOfOneWorkbook()
        Exec("create table 纯销 (名称 text)", "insert into 纯销 values ('a')", "create table 汇总 (合计 integer)", "insert into 汇总 values (7)")
        Grid("纯销明细_Table1", "Select * From 纯销")
        Grid("纯销明细_Table2", "Select * From 汇总")
        Dim f As WinForm.Form = Form(Of WinForm.Button)("纯销明细", "导出")
        Dim target As String = Path.Combine(ProjectPath, "纯销.xls")
        Part025Tests.ChoosingFile(target, Sub() Fire(f.Controls("导出"), "Click", "AZI66BMuNny0d9SPr"))
        Dim book As New XLS.Book(target)
        ' Each grid becomes its own sheet, in grid order.
        Assert.Equal({"a", "7"}, {book.Sheets("Sheet1")(1, 1).Text, book.Sheets("Sheet2")(1, 1).Text})
    End Sub

    <Fact>
    Public Sub RecruitsQueryKeepsThoseWhoStartedFromTheStartDate()
        Exec("create table 招聘 (_Identify integer primary key, 姓名 text, 入职日期 datetime, behr integer)",
             "insert into 招聘 (姓名, 入职日期) values ('早', '2024-02-01'), ('晚', '2024-03-05')")
        Dim t As Table = Grid("招聘查询_Table1", "Select a.* From 招聘 a")
        Dim f As WinForm.Form = Form(Of WinForm.DateTimePicker)("招聘查询", "enterDateStart", "enterDateEnd", "behr")
        f.Controls("enterDateStart").Value = #3/1/2024#
        Fire(f.Controls.Add(Of WinForm.Button)("查询"), "Click", "AEeJDUGjKtLvnE8Vh")
        ' Recruits who joined before the start date are left out.
        Assert.Equal({"晚"}, t.Rows.Select(Function(r) CStr(r("姓名"))))
    End Sub

    <Fact>
    Public Sub MonthlyDispatchTotalsTakeTheCaptionsOfTheirColumns()
        Exec("create table DispatchLists (cBatch text, DLID integer, cInvCode text, iQuantity real, iQuotedPrice real, iTaxUnitPrice real, iUnitPrice real, iMoney real, iTaxRate real, iTax real, iSum real, cWhCode text, iSOsID integer)",
             "create table DispatchList (DLID integer, cDLCode text, dDate date, cSTCode text, cCusCode text, cDepCode text, cMaker text, cVerifier text)",
             "create table SaleType (cSTCode text, cSTName text)", "create table Customer (cCusCode text, cCusName text, cCusDefine1 text)",
             "create table Department (cDepCode text, cDepName text)", "create table Warehouse (cWhCode text, cWhName text)",
             "create table Inventory (cInvCode text, cInvName text)", "create table SO_SODetails (iSOsID integer, dPreDate date, cSOCode text)")
        Dim f As WinForm.Form = Forms.Add("畅迪发货")
        Dim t As Table = Grid("畅迪发货_Table1", "Select 1 As x")
        f.Bind("AfterLoad", "AYCwySVMMj3amZZbX")
        f.Show()
        ' The tables are empty, so only the captions set on load are checked.
        Assert.Equal({"客户名称", "付款方式"}, {t.Cols("cCusName").Caption, t.Cols("cCusDefine1").Caption})
    End Sub

    <Fact>
    Public Sub SalesStaffSearchLoadsOnlyMatchingStaff()
        Exec("create table 员工 (员工编号 text, 员工姓名 text, 劳资雇佣状态 text, 职员身份 text, 入职日期 date)",
             "insert into 员工 values ('E1', '张三', '在职', '销售', '2020-01-01'), ('E2', '李四', '在职', '销售', '2021-01-01')")
        Dim f As WinForm.Form = Form(Of WinForm.TextBox)("销售名单", "搜索")
        Dim t As Table = Grid("销售名单_table1", "Select * From 员工")
        f.Controls("搜索").Text = "李"
        Fire(f.Controls("搜索"), "TextChanged", "Ay1Q8l6unSglBrAcC")
        ' Searching 李 loads only the staff whose name contains it.
        Assert.Equal({"E2"}, t.Rows.Select(Function(r) CStr(r("员工编号"))))
    End Sub
End Class
