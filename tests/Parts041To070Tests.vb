Imports Foxtable
Imports Xunit

''' <summary>Shared steps of the tests of parts 041-070.</summary>
Public Module Parts041To070
    ''' <summary>Raises DrawCell on a cell of the given width and returns the colours drawn across its middle line.</summary>
    Public Function Bar(ByVal t As Table, ByVal row As Integer, ByVal col As String, ByVal width As Integer) As Integer()
        ' The bitmap is 10 pixels wider than the cell, so a bar that ran past the cell's right
        ' edge would show up in the returned line. A new bitmap starts with every pixel at ARGB 0,
        ' so undrawn pixels read as 0 and never match a real colour.
        Using bmp As New Bitmap(width + 10, 20), g As Graphics = Graphics.FromImage(bmp)
            ' The cell is placed at the bitmap's top-left corner with a height of 20. Row y = 10
            ' is then inside the cell, and any bar drawn across the cell crosses it.
            Host.Raise(t, "DrawCell", New DrawCellEventArgs(t, row, col) With {.Graphics = g, .X = 0, .Y = 0, .Width = width, .Height = 20})
            ' Pixels are returned as ARGB integers so that callers can compare them with
            ' Color.ToArgb. The result has width + 10 entries, one per x from 0.
            Return Enumerable.Range(0, width + 10).Select(Function(x) bmp.GetPixel(x, 10).ToArgb()).ToArray()
        End Using
    End Function

    ''' <summary>Signs a user in with the given permission set, as the host's login loads it.</summary>
    Public Sub SignIn(ByVal permissions As String)
        ' SetValue with Nothing as the target writes a Shared field of the loaded UserCode type.
        ' Code that reads that field afterwards sees the given permission string. Passing Nothing,
        ' as one test does, leaves the field without a permission set.
        Host.LoadPart("024_part").GetType("UserCode").GetField("_初始加载权限").SetValue(Nothing, permissions)
    End Sub

    ''' <summary>The pixels of a line drawn with the colour from its first to its last pixel.</summary>
    Public Function Drawn(ByVal line() As Integer, ByVal colour As Color) As Integer()
        ' Returns x positions rather than colours. For example, a lime bar from x = 1 to x = 50
        ' gives {1, 2, ..., 50}, which the tests compare with Enumerable.Range(1, 50).
        Return Enumerable.Range(0, line.Length).Where(Function(x) line(x) = colour.ToArgb()).ToArray()
    End Function
End Module

''' <summary>
''' Each test here calls Start for the code it checks and creates its own tables before binding
''' grids. The grid given the name passed to Start is the one whose events are raised; the other
''' grids only hold rows to be loaded or read.
''' </summary>
Public Class Part041To045Tests

    <Fact>
    Public Sub MonthCellsDrawTheShareOfDoneItemsAndTheGridResizesAfterAFilter()
        Start("041_part")
        ' Column m1Status holds four pipe-separated entries, two of them '已完成'. m2Status is null,
        ' so m2 gives a month cell with nothing done.
        Exec("create table 计划 (m1 text, m1Status text, m2 text, m2Status text, 备注 text)",
             "insert into 计划 values ('a', '已完成|a|已完成|b', 'b', null, 'x')")
        Dim t As Table = Grid("计划", "Select * From 计划", "041_part")
        ' On a 100-pixel cell, the expected lime run covers x = 1 to 50. That is half the width,
        ' matching two done entries out of four.
        Assert.Equal(Enumerable.Range(1, 50), Drawn(Bar(t, 0, "m1", 100), Color.Lime))
        Assert.Empty(Drawn(Bar(t, 0, "m2", 100), Color.Lime))
        ' 备注 is not a month column, so no bar is drawn on it even though it is a text cell in the
        ' same row.
        Assert.Empty(Drawn(Bar(t, 0, "备注", 100), Color.Lime))
        ' The 备注 cell has no style until its caption changes. After the change, the expected style
        ' equals the caption's text before the underscore.
        Assert.Null(StyleOf(t, 0, "备注"))
        t.Cols("备注").Caption = "设备拓展信息_备注"
        Assert.Equal("设备拓展信息", StyleOf(t, 0, "备注"))
        ' Filtering the grid should lead to exactly one AutoSizeRows(2) call in the layout log,
        ' and nothing else.
        t.Filter = "m1 = 'a'"
        Assert.Equal({"AutoSizeRows(2)"}, t.Layout)
    End Sub

    <Fact>
    Public Sub ClickOnAMasterRowLoadsItsDetailsAndShowsItsTexts()
        Start("042_My")
        ' 'O''K' is the SQL escape for O'K. The stored content therefore holds a single quote,
        ' which must reach textBox3 unchanged.
        Exec("create table 主表 (id integer, content text, remark text)", "insert into 主表 values (1, 'c1', null), (2, 'O''K', 'r2')",
             "create table 明细 (mainId integer, 行 text)", "insert into 明细 values (1, 'a'), (2, 'b'), (2, 'c')")
        Dim f As WinForm.Form = Forms.Add("单据")
        f.Controls.Add(Of WinForm.TextBox)("textBox3")
        f.Controls.Add(Of WinForm.TextBox)("textBox4")
        Dim t As Table = Grid("单据_Table1", "Select * From 主表", "042_My")
        ' The detail grid is bound to all detail rows at first. A click is expected to replace its
        ' rows with those of the clicked master row only.
        Dim details As Table = Grid("单据_Table4", "Select * From 明细")
        ' Row 1 of the master grid has id 2, so its details are 'b' and 'c' and its content and
        ' remark fill the two text boxes.
        Host.Raise(t, "Click", Cell(t, 1, "content"))
        Assert.Equal({"b", "c"}, details.Rows.Select(Function(r) CStr(r("行"))))
        Assert.Equal({"O'K", "r2"}, {f.Controls("textBox3").Text, f.Controls("textBox4").Text})
        ' A second click on row 0 (id 1) must replace the earlier details, not add to them. Row
        ' 0's null remark must show as an empty string.
        Host.Raise(t, "Click", Cell(t, 0, "content"))
        Assert.Equal({"a"}, details.Rows.Select(Function(r) CStr(r("行"))))
        Assert.Equal("", f.Controls("textBox4").Text)
    End Sub

    <Fact>
    Public Sub ApprovalBarsAndAReadOnlyListWithItsCurrentRowHighlighted()
        Start("043_part")
        ' The five statuses are inserted in approval order, so row n of the grid holds the n-th
        ' status.
        Exec("create table 审批 (状态 text)", "insert into 审批 values ('暂存'), ('提交'), ('初审'), ('终审'), ('退回')")
        Forms.Add("审批")
        Dim t As Table = Grid("审批_Table1", "Select * From 审批", "043_part")
        ' A 102-pixel cell leaves x = 1 to 100 for the bar. 暂存 draws only x = 1, 提交 draws 33
        ' pixels, 初审 draws 66 pixels, and 终审 fills all 100 in green.
        Assert.Equal({1}, Drawn(Bar(t, 0, "状态", 102), Color.Red))
        Assert.Equal(Enumerable.Range(1, 33), Drawn(Bar(t, 1, "状态", 102), Color.Red))
        Assert.Equal(Enumerable.Range(1, 66), Drawn(Bar(t, 2, "状态", 102), Color.Red))
        Assert.Equal(Enumerable.Range(1, 100), Drawn(Bar(t, 3, "状态", 102), Color.Green))
        ' 退回 draws no bar at all: every pixel of the line, border area included, stays at ARGB 0.
        Assert.Empty(Bar(t, 4, "状态", 102).Where(Function(c) c <> 0))
        Dim edit As RowColEventArgs = Cell(t, 0, "状态")
        ' Raising PrepareEdit does not edit anything. The test only reads e.Cancel to learn
        ' whether the grid would have allowed the edit.
        Host.Raise(t, "PrepareEdit", edit)
        Assert.True(edit.Cancel)
        ' Moving the position is expected to leave the CurrentRow system style sky blue. The grid
        ' must also be in list mode.
        t.Position = 2
        Assert.Equal(Color.SkyBlue, t.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(t.ListMode)
    End Sub

    <Fact>
    Public Sub PermissionBrowserLoadsTheInServiceStaffHoldingTheCurrentKey()
        Start("045_part")
        ' The expected key joins the four columns of a permission row with underscores inside 【】.
        ' Row 1 therefore gives 【销售_O'K_医院_删除】.
        Exec("create table 权限 (分组 text, 模块 text, 窗口 text, 权限 text)",
             "insert into 权限 values ('销售', '市场', '医院', '查看'), ('销售', 'O''K', '医院', '删除')",
             "create table 员工 (员工姓名 text, 授权 text, 雇佣状态 text)",
             "insert into 员工 values ('甲', '【销售_O''K_医院_删除】【x】', '在职'), ('乙', '【销售_O''K_医院_删除】', '离职'), ('丙', '【销售_市场_医院_查看】', '在职')")
        Forms.Add("权限管理").Controls.Add(Of WinForm.TextBox)("当前权限")
        Dim keys As Table = Grid("权限管理_table1", "Select * From 权限", "045_part")
        Dim staff As Table = Grid("权限管理_table2", "Select * From 员工")
        ' At position 1 only 甲 is listed. The key may sit among other 【】 blocks, and 乙 is left out
        ' by employment status.
        keys.Position = 1
        Assert.Equal("【销售_O'K_医院_删除】", Forms("权限管理").Controls("当前权限").Text)
        Assert.Equal({"甲"}, staff.Rows.Select(Function(r) CStr(r("员工姓名"))))
        keys.Position = 0
        Assert.Equal({"丙"}, staff.Rows.Select(Function(r) CStr(r("员工姓名"))))
        ' Filtered to no key, the grid has no current row: the staff list stays as it was.
        keys.Filter = "分组 = '无'"
        keys.Position = 0
        Assert.Equal({"丙"}, staff.Rows.Select(Function(r) CStr(r("员工姓名"))))
    End Sub
End Class

''' <summary>
''' xUnit creates a new instance of the class for each test, so this constructor rebuilds the tables
''' and grids before every test.
''' </summary>
Public Class Part044Tests
    Private ReadOnly readings, ranges As Table

    Public Sub New()
        Start("044_part")
        ' Both readings are stamped relative to Now, one 21 minutes and one 19 minutes old. They
        ' sit on either side of the age at which the time cell is styled 异常.
        Exec("create table 读数 (device_id text, ua real, ub real, time datetime)",
             "insert into 读数 values ('D''1', 1, 5, '" & Now.AddMinutes(-21).ToString("yyyy-MM-dd HH:mm:ss") & "')",
             "insert into 读数 values ('D''1', 5.5, 0, '" & Now.AddMinutes(-19).ToString("yyyy-MM-dd HH:mm:ss") & "')",
             "create table 范围 (device_id text, data_col text, data_min real, data_max real, enable integer)",
             "insert into 范围 values ('D''1', 'ua', 1, 5, 1), ('D''1', 'ub', 1, 5, 0)")
        Forms.Add("电力监控")
        readings = Grid("电力监控_Table1", "Select * From 读数", "044_part")
        ranges = Grid("电力监控_Table2", "Select * From 范围")
    End Sub

    <Fact>
    Public Sub ReadingsAreStyledAgainstTheEnabledRangeWithBothBoundsInclusive()
        ' Row 0 has ua = 1, exactly the lower bound, and is expected to be 正常. The lower bound is
        ' inclusive.
        Assert.Equal("正常", StyleOf(readings, 0, "ua"))
        ' Row 1 has ua = 5.5, above the bound of 5, so it is 异常.
        Assert.Equal("异常", StyleOf(readings, 1, "ua"))
        Assert.Null(StyleOf(readings, 0, "ub"))
        Assert.Equal("异常", StyleOf(readings, 0, "time"))
        Assert.Null(StyleOf(readings, 1, "time"))
        ' The update changes only the database. Load reads the new upper bound of 5.5 into the
        ' range table, and row 1's 5.5 then counts as 正常, so the upper bound is inclusive too.
        Exec("update 范围 set data_max = 5.5")
        ranges.DataTable.Load()
        Assert.Equal("正常", StyleOf(readings, 1, "ua"))
    End Sub

    <Fact>
    Public Sub HoveringShowsTheEnabledRangeOnly()
        Host.Raise(readings, "MouseEnterCell", Cell(readings, 0, "ua"))
        ' The tooltip is the minimum and maximum of the enabled range joined by two dashes.
        Assert.Equal("1--5", readings.ToolTip)
        ' The tooltip is cleared first. Otherwise the first tooltip would still be there, and the
        ' null check on the disabled ub range could not tell whether anything was shown.
        readings.HideToolTip()
        Host.Raise(readings, "MouseEnterCell", Cell(readings, 0, "ub"))
        Assert.Null(readings.ToolTip)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheDeviceDetailInPlaceOfTheList()
        ' The list form is shown first so the test can later see that the double-click closed it.
        Forms("电力监控").Show()
        Forms.Add("生产_电力监控_明细")
        Host.Raise(readings, "DoubleClick", Cell(readings, 0, "ua"))
        ' The device id goes through Vars with its apostrophe intact. The detail form opens, and
        ' the list form closes.
        Assert.Equal("D'1", Vars("窗口传递参数文本"))
        Assert.True(Forms("生产_电力监控_明细").Opened)
        Assert.False(Forms("电力监控").Opened)
    End Sub
End Class

Public Class Part046To048Tests

    <Fact>
    Public Sub AccountPickerCopiesIntoTheOpenEditorAndClosesOnlyThen()
        Start("046_My")
        Exec("create table 账户 (bankNum text, companyName text, bankType text, bank text, familyPerson text, 操作 text)",
             "insert into 账户 values ('6222', 'O''Hara Co', '对公', '工行', '张三', '应用')")
        Dim editor As WinForm.Form = Forms.Add("销售模块_特殊单据费用管理_新增编辑")
        For Each c As String In {"bankNum", "companyName", "bankType", "bank", "familyPerson"}
            editor.Controls.Add(Of WinForm.TextBox)(c)
        Next
        Forms.Add("选择账户").Show()
        Dim t As Table = Grid("选择账户_Table1", "Select * From 账户", "046_My")
        ' Clicking 操作 while the editor is not open raises no message box and leaves the picker
        ' open.
        Assert.Empty(MessageBoxes.Answer(Sub() Host.Raise(t, "Click", Cell(t, 0, "操作"))))
        Assert.True(Forms("选择账户").Opened)
        editor.Show()
        ' With the editor open, a click on any column other than 操作 copies nothing, so the bank
        ' box stays empty.
        Assert.Empty(MessageBoxes.Answer(Sub() Host.Raise(t, "Click", Cell(t, 0, "bank"))))
        Assert.Null(editor.Controls("bank").Value)
        ' Clicking 操作 reports success once and copies the five account fields into the editor's
        ' boxes of the same names. It then closes the picker.
        Assert.Equal({"应用成功！"}, MessageBoxes.Answer(Sub() Host.Raise(t, "Click", Cell(t, 0, "操作"))))
        Assert.Equal({"6222", "O'Hara Co", "对公", "工行", "张三"}, {"bankNum", "companyName", "bankType", "bank", "familyPerson"}.Select(Function(c) editor.Controls(c).Value))
        Assert.False(Forms("选择账户").Opened)
    End Sub

    <Fact>
    Public Sub HospitalCodesAreCheckedAndDoubleClickOpensTheEditorAfresh()
        Start("047_part")
        Exec("create table 医院 (id integer, code text)",
             "insert into 医院 values (5, 'A.B.C'), (6, 'xWWx'), (7, 'xwwx'), (8, 'A.B'), (9, null)")
        Forms.Add("市场管理")
        ' The editor is opened before the double-click, together with its own grid. The test then
        ' checks that the double-click brings it to the front in edit mode.
        Forms.Add("市场管理_新增编辑医院").Show()
        Grid("市场管理_新增编辑医院_Table1", "Select * From 医院")
        Dim t As Table = Grid("市场管理_Table1", "Select * From 医院", "047_part")
        Assert.Equal({Nothing, Nothing, "医院编号有误", "医院编号有误", "医院编号有误"}, Enumerable.Range(0, 5).Select(Function(i) StyleOf(t, i, "code")))
        Forms("市场管理").Show()
        Host.Raise(t, "DoubleClick", Cell(t, 1, "code"))
        ' The value is the mode, then the id of the double-clicked row (6), joined by a pipe.
        Assert.Equal("编辑|6", Vars("窗口传递参数"))
        Assert.Same(Forms("市场管理_新增编辑医院"), Forms.ActiveForm)
        Dim menu As New BeforeShowContextMenuEventArgs(t)
        ' The grid cancels its context menu.
        Host.Raise(t, "BeforeShowContextMenu", menu)
        Assert.True(menu.Cancel)
    End Sub

    <Fact>
    Public Sub SavedFilterIsLoadedThenAppliedOrRefused()
        Start("048_part")
        Exec("create table 筛选 (id integer, connectCondition text, condition text, 筛选标题 text)",
             "insert into 筛选 values (1, '', '金额 > 10', '大单'), (2, '', '金额 > 1 and 客户 = ''O''''K''', '两条'), (3, 'AND', '', '空')",
             "create table 条件 (mainId integer, 条件 text)", "insert into 条件 values (1, 'a'), (2, 'b'), (2, 'c'), (3, 'd')",
             "create table 订单 (客户 text, 金额 real)", "insert into 订单 values ('O''K', 20), ('B', 5)")
        Dim f As WinForm.Form = Forms.Add("筛选器")
        For Each c As String In {"connectCondition", "conditionTotal", "title", "tableName"}
            f.Controls.Add(Of WinForm.TextBox)(c)
        Next
        ' tableName names the grid the saved filter is applied to.
        f.Controls("tableName").Text = "订单"
        Dim orders As Table = Grid("订单", "Select * From 订单")
        Dim t As Table = Grid("筛选器_Table1", "Select * From 筛选", "048_part")
        Grid("筛选器_Table2", "Select * From 条件")
        ' Clicking a saved filter fills the text boxes from its row and loads its condition rows
        ' into the second grid. Filter id 2 has two conditions.
        Host.Raise(t, "Click", Cell(t, 1, "id"))
        Assert.Equal(2, Tables("筛选器_Table2").Count)
        Assert.Equal({"", "金额 > 1 and 客户 = 'O''K'", "两条"}, {"connectCondition", "conditionTotal", "title"}.Select(Function(c) f.Controls(c).Text))
        ' Filter 2 has two conditions and no 连接 relation (empty connectCondition). The
        ' double-click refuses it with a message and leaves the orders filter unset.
        Assert.Equal({"需要选择条件关系,是OR还是AND"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 1, "id"))))
        Assert.Equal("", orders.Filter)
        Host.Raise(t, "Click", Cell(t, 2, "id"))
        ' Filter 3 has a relation but an empty condition, so it is refused with a different
        ' message.
        Assert.Equal({"未添加条件"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 2, "id"))))
        Assert.Equal("", orders.Filter)
        Host.Raise(t, "Click", Cell(t, 0, "id"))
        ' Filter 1 has a single condition and no relation and is applied as is. Of the two orders,
        ' only the one with amount 20 stays visible.
        Host.Raise(t, "DoubleClick", Cell(t, 0, "id"))
        Assert.Equal("金额 > 10", orders.Filter)
        Assert.Equal(1, orders.Count)
        ' The boxes are filled by hand here, without clicking row 1 first. The expected filtered
        ' order shows that the double-click applies what the form's boxes hold.
        f.Controls("connectCondition").Text = "AND"
        f.Controls("conditionTotal").Text = "金额 > 1 and 客户 = 'O''K'"
        Host.Raise(t, "DoubleClick", Cell(t, 1, "id"))
        Assert.Equal("O'K", orders.Current("客户"))
    End Sub
End Class

Public Class Part049Tests
    Private ReadOnly readings As Table

    Public Sub New()
        Start("049_My")
        ' Row 0 is 21 minutes old and row 1 is 19 minutes old. The alarm flags cover four cases:
        ' '1', null, '是' and '0'.
        Exec("create table 读数 (device_id text, data1 real, data2 real, data3 real, data4 real, collect_time datetime, alarmEnabled text)",
             "insert into 读数 values ('D''1', 5, 9, 1, 1, '" & Now.AddMinutes(-21).ToString("yyyy-MM-dd HH:mm:ss") & "', '1')",
             "insert into 读数 values ('D''1', 0.5, 0, 0, 0, '" & Now.AddMinutes(-19).ToString("yyyy-MM-dd HH:mm:ss") & "', null)",
             "insert into 读数 values ('D2', 1, 1, 1, 1, null, '是'), ('D3', 1, 1, 1, 1, null, '0')",
             "create table 设置 (device_id text, data_col text, data_min real, data_max real, be_valid integer, enable integer)",
             "insert into 设置 values ('D''1', 'data1', 1, 5, 1, 1), ('D''1', 'data2', 1, 5, 1, 0), ('D''1', 'data3', 1, 5, 0, 1)")
        Forms.Add("设备数据")
        readings = Grid("设备数据_Table1", "Select * From 读数", "049_My")
        Grid("设备数据_Table2", "Select * From 设置")
    End Sub

    <Fact>
    Public Sub DataCellsAreStyledByTheirSettingsRow()
        ' Row 0 has data1 = 5, on the upper bound, so it is 正常. Row 1 has 0.5, below the lower
        ' bound of 1, so it is 异常.
        Assert.Equal("正常", StyleOf(readings, 0, "data1"))
        Assert.Equal("异常", StyleOf(readings, 1, "data1"))
        Assert.Null(StyleOf(readings, 0, "data2"))
        ' A setting marked invalid gives 无效 whatever the reading. A column without a setting, or
        ' with a disabled one, gets no style.
        Assert.Equal("无效", StyleOf(readings, 0, "data3"))
        Assert.Null(StyleOf(readings, 0, "data4"))
        Assert.Equal("异常", StyleOf(readings, 0, "collect_time"))
        Assert.Null(StyleOf(readings, 1, "collect_time"))
    End Sub

    <Fact>
    Public Sub AlarmFlagsReadYesOrNo()
        Dim shown = Function(row As Integer)
                        Dim e As New DrawCellEventArgs(readings, row, "alarmEnabled")
                        Host.Raise(readings, "DrawCell", e)
                        ' In Visual Basic, & turns a Nothing style into an empty string. That is
                        ' why a row without a style reads as '否/'.
                        Return e.Text & "/" & e.Style
                    End Function
        ' Only the flags '1' and '是' are shown as 是 with the 正常 style. Null and '0' are shown as 否
        ' without a style.
        Assert.Equal({"是/正常", "否/", "是/正常", "否/"}, Enumerable.Range(0, 4).Select(shown))
    End Sub

    <Fact>
    Public Sub HoveringShowsTheRangeOfAnEnabledSettingOnly()
        Host.Raise(readings, "MouseEnterCell", Cell(readings, 0, "data1"))
        Assert.Equal("1--5", readings.ToolTip)
        readings.HideToolTip()
        Host.Raise(readings, "MouseEnterCell", Cell(readings, 0, "data2"))
        Assert.Null(readings.ToolTip)
    End Sub
End Class

Public Class Part050Tests

    <Fact>
    Public Sub CompanyPayeeIsCopiedIntoThePaymentFormAndThePickerCloses()
        Start("050_part")
        Exec("create table 收款 (收款单位 text, 收款帐号 text, 收款银行 text, 收款地区 text)", "insert into 收款 values ('O''Hara', '6222', '工行', '上海')")
        Dim pay As WinForm.Form = Forms.Add("MK201_财务打款")
        For Each c As String In {"收款人名称", "收款人帐号", "收款银行", "收款帐号开户行", "收款地区", "打款类型", "付款用途", "staffId"}
            pay.Controls.Add(Of WinForm.TextBox)(c)
        Next
        ' staffId starts as 'E1' so the test can see that the double-click clears it.
        pay.Controls("staffId").Text = "E1"
        Forms.Add("选择单位").Show()
        Dim t As Table = Grid("选择单位_Table1", "Select * From 收款", "050_part")
        Host.Raise(t, "DoubleClick", Cell(t, 0, "收款单位"))
        ' The bank name fills both the bank and the bank-branch boxes. The payment type is set to
        ' 对公, and staffId becomes empty.
        Assert.Equal({"O'Hara", "6222", "工行", "工行", "上海", "对公", ""}, {"收款人名称", "收款人帐号", "收款银行", "收款帐号开户行", "收款地区", "打款类型", "staffId"}.Select(Function(c) pay.Controls(c).Text))
        ' The purpose box gets a fixed pipe-separated list of choices.
        Assert.Equal("差旅|报销|借款|货款|运费|工资|房租|服务费|劳务费", pay.Controls("付款用途").ComboList)
        Assert.False(Forms("选择单位").Opened)
    End Sub
End Class

Public Class Part051Tests

    <Fact>
    Public Sub MatchIsCopiedIntoTheOpenerNamedInTheTextOrThePickerStaysOnError()
        Start("051_part")
        Exec("create table 匹配 (id integer, 匹配名称 text, 省份 text, 城市 text)", "insert into 匹配 values (7, 'O''K药房', '浙江', '杭州')")
        Dim opener As WinForm.Form = Forms.Add("医院匹配")
        For Each c As String In {"matchId", "matchName", "province", "city"}
            opener.Controls.Add(Of WinForm.TextBox)(c)
        Next
        Dim picker As WinForm.Form = Forms.Add("选择匹配")
        ' The picker's text box holds the opener's form name after a pipe, here 'x|医院匹配'.
        picker.Controls.Add(Of WinForm.TextBox)("窗口传递参数文本").Text = "x|医院匹配"
        picker.Show()
        Dim t As Table = Grid("选择匹配_Table1", "Select * From 匹配", "051_part")
        Host.Raise(t, "DoubleClick", Cell(t, 0, "城市"))
        ' The id arrives as the number 7 in the opener's Value. The other three fields arrive as
        ' text.
        Assert.Equal(7, opener.Controls("matchId").Value)
        Assert.Equal({"O'K药房", "浙江", "杭州"}, {"matchName", "province", "city"}.Select(Function(c) opener.Controls(c).Text))
        Assert.False(picker.Opened)
        picker.Show()
        ' Without a pipe there is no second field. The expected IndexOutOfRangeException
        ' propagates out of Raise, and the picker stays open.
        picker.Controls("窗口传递参数文本").Text = "医院匹配"
        Assert.Throws(Of IndexOutOfRangeException)(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "城市")))
        Assert.True(picker.Opened)
    End Sub
End Class

Public Class Part052Tests
    Private ReadOnly staff, markets As Table

    Public Sub New()
        Start("052_My")
        ' 丙 has a null employee id, and market m3 has an empty-string responsible id. The click
        ' test shows that these two are matched.
        Exec("create table 员工 (员工编号 text, 员工姓名 text)", "insert into 员工 values ('E1', '甲'), ('E''2', '乙'), (null, '丙')",
             "create table 市场 (市场负责员工编号 text, 名称 text)", "insert into 市场 values ('E1', 'm1'), ('E''2', 'm2'), ('', 'm3')")
        Forms.Add("销售模块_市场管理")
        Forms.Add("销售模块_市场管理_代表信息")
        Dim archive As Table = Grid("基础档案_员工", "Select * From 员工")
        ' The staff grid is added over the archive grid's own DataTable, so both grids show the
        ' same rows while keeping separate sort, filter and position.
        staff = Host.AddTable("销售模块_市场管理_Table1", archive.DataTable, "052_My")
        markets = Grid("销售模块_市场管理_Table3", "Select * From 市场")
    End Sub

    <Fact>
    Public Sub CurrentEmployeeIsFollowedInTheArchiveUnlessTheArchiveHidesIt()
        ' In the sorted staff order, position 0 is archive row 2 and position 1 is archive row 1.
        ' Each move must reposition the archive grid on the same row.
        staff.Sort = "员工姓名"
        staff.Position = 0
        Assert.Equal(2, Tables("基础档案_员工").Position)
        staff.Position = 1
        Assert.Equal(1, Tables("基础档案_员工").Position)
        ' Once the archive hides 甲, selecting 甲 in the staff grid leaves the archive position
        ' where it was, at 1.
        Tables("基础档案_员工").Filter = "员工姓名 <> '甲'"
        staff.Position = 2
        Assert.Equal(1, Tables("基础档案_员工").Position)
        ' The filter matches no one, so position 0 has no current row and the archive keeps its
        ' position.
        staff.Filter = "员工姓名 = ''"
        staff.Position = 0
        Assert.Equal(1, Tables("基础档案_员工").Position)
    End Sub

    <Fact>
    Public Sub ClickLoadsTheEmployeesMarketsAndDoubleClickOpensTheRepresentative()
        staff.Position = 1
        ' The test sets the position and raises the click on the same row. Row 1 is employee E'2,
        ' whose only market is m2.
        Host.Raise(staff, "Click", Cell(staff, 1, "员工姓名"))
        Assert.Equal({"m2"}, markets.Rows.Select(Function(r) CStr(r("名称"))))
        staff.Position = 2
        ' Row 2 (null id) loads m3, whose responsible id is the empty string.
        Host.Raise(staff, "Click", Cell(staff, 2, "员工姓名"))
        Assert.Equal({"m3"}, markets.Rows.Select(Function(r) CStr(r("名称"))))
        Host.Raise(staff, "DoubleClick", Cell(staff, 2, "员工姓名"))
        Assert.True(Forms("销售模块_市场管理_代表信息").Opened)
    End Sub
End Class

Public Class Part053Tests
    Private ReadOnly t As Table

    Public Sub New()
        Start("053_part")
        Exec("create table 考勤 (员工编号 text, 员工姓名 text, beLocked integer, status text, 在职状态 text, beSpecialCompany integer, 出勤天数 real, 计薪天数 real, 事假天数 real, 罚扣合计 real, 协调主管备注 text, belongedYear text, belongedMonth integer)",
             "insert into 考勤 values ('E1', '甲', 1, '待复核', '离职', 0, 1, 1, 1, 1, '', '2024', 5)",
             "insert into 考勤 values ('E2', '乙', 1, '协调主管已复核', '在职', 1, 1, 1, 1, 1, '注意', '2024', 6)")
        Forms.Add("考勤汇总")
        Forms.Add("假期管理_假期查看")
        Forms.Add("考勤管理_查看考勤通报")
        t = Grid("考勤汇总_Table1", "Select * From 考勤", "053_part")
    End Sub

    <Fact>
    Public Sub AttendanceCellsGetTheirStylesTheLaterRuleWinning()
        ' Row 0's name cell is styled 已锁定 at the starting position. Moving to row 1 clears it, so
        ' this style depends on the current row.
        Assert.Equal("已锁定", StyleOf(t, 0, "员工姓名"))
        ' The last rule that applies sets a cell's style. The empty coordinator note on row 0 gets
        ' none, while row 1's note gets 协调主管标记.
        Assert.Equal({"离职", "专员可编辑", "计薪天数", "假期", "假期", Nothing}, {"在职状态", "出勤天数", "计薪天数", "事假天数", "罚扣合计", "协调主管备注"}.Select(Function(c) StyleOf(t, 0, c)))
        Assert.Equal({"特殊离职", "协调主管标记"}, {"在职状态", "协调主管备注"}.Select(Function(c) StyleOf(t, 1, c)))
        t.Position = 1
        Assert.Null(StyleOf(t, 0, "员工姓名"))
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheLeaveOrPenaltyView()
        Host.Raise(t, "DoubleClick", Cell(t, 1, "计薪天数"))
        ' A double-click on 计薪天数 sets no parameter and opens nothing.
        Assert.Null(Vars("窗口传递参数文本"))
        Host.Raise(t, "DoubleClick", Cell(t, 0, "事假天数"))
        ' The parameter is the employee id, then a pipe, then a filter on the row's year and
        ' month. The year is quoted and the month is not, giving exactly the text shown.
        Assert.Equal("E1|belongedYear = '2024' and belongedMonth =5", Vars("窗口传递参数文本"))
        Assert.True(Forms("假期管理_假期查看").Opened)
        ' A double-click on the penalty total passes only the employee id and opens the notice
        ' view.
        Host.Raise(t, "DoubleClick", Cell(t, 1, "罚扣合计"))
        Assert.Equal("E2", Vars("窗口传递参数文本"))
        Assert.True(Forms("考勤管理_查看考勤通报").Opened)
    End Sub
End Class

Public Class Part054Tests
    Private ReadOnly t As Table

    Public Sub New()
        Start("054_part")
        Exec("create table 分组 (id integer primary key, name text, is_default integer, yyw_department_name text, last_update_time datetime)",
             "insert into 分组 values (3, 'a', 1, '内科', null), (4, 'b', 0, '外科', null)")
        ' Add returns the new text box, so its Value (the doctor id 42) can be set in the same
        ' statement.
        Forms.Add("lantavex_医生分组管理").Controls.Add(Of WinForm.TextBox)("doctor_id").Value = 42
        Forms.Add("lantavex_医生分组管理_选择医易网科室")
        Forms.Add("lantavex_医生分组管理_设置负责员工")
        t = Grid("lantavex_医生分组管理_Table1", "Select * From 分组", "054_part")
    End Sub

    <Fact>
    Public Sub OnlyTheNameIsEditableAndAnEditIsStampedAndSaved()
        ' The default group (is_default = 1) is styled 默认 on its name. The other group gets no
        ' style.
        Assert.Equal("默认", StyleOf(t, 0, "name"))
        Assert.Null(StyleOf(t, 1, "name"))
        ' Select is lazy, so each PrepareEdit is raised while Assert.Equal enumerates, in column
        ' order. Only the name column may be edited.
        Dim edits = {"name", "is_default"}.Select(Function(c)
                                                      Dim e As RowColEventArgs = Cell(t, 1, c)
                                                      Host.Raise(t, "PrepareEdit", e)
                                                      Return e.Cancel
                                                  End Function)
        Assert.Equal({False, True}, edits)
        ' Changing the row does not raise events, so the test raises AfterEdit itself. It then
        ' reads the database to see that the name, apostrophe included, was saved and that
        ' last_update_time was stamped within the last minute.
        t.Rows(1)("name") = "O'K"
        Host.Raise(t, "AfterEdit", Cell(t, 1, "name"))
        Assert.Equal("O'K", New SQLCommand With {.CommandText = "select name from 分组 where id = 4"}.ExecuteScalar())
        Dim stamp As Date = CDate(New SQLCommand With {.CommandText = "select last_update_time from 分组 where id = 4"}.ExecuteScalar())
        Assert.InRange(stamp, Now.AddMinutes(-1), Now)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheDepartmentPickerOrTheStaffSetter()
        Forms("lantavex_医生分组管理").Show()
        ' A double-click on the name opens nothing. The main form stays active, and no numeric
        ' parameter is set.
        Host.Raise(t, "DoubleClick", Cell(t, 0, "name"))
        Assert.Same(Forms("lantavex_医生分组管理"), Forms.ActiveForm)
        Assert.Null(Vars("窗口传递参数数字"))
        Host.Raise(t, "DoubleClick", Cell(t, 1, "yyw_department_name"))
        ' The department picker gets the doctor id from the form and the id of the double-clicked
        ' group, joined by a pipe.
        Assert.Equal("42|4", Vars("窗口传递参数文本"))
        Assert.True(Forms("lantavex_医生分组管理_选择医易网科室").Opened)
        ' The picker is closed so that the last assertions concern only the staff setter.
        Forms("lantavex_医生分组管理_选择医易网科室").Close()
        Host.Raise(t, "DoubleClick", Cell(t, 0, "is_default"))
        ' 3L is a Long. Assert.Equal on Object compares with Equals, so an Integer 3 would not
        ' match. The staff setter opens and the main form closes.
        Assert.Equal(3L, Vars("窗口传递参数数字"))
        Assert.True(Forms("lantavex_医生分组管理_设置负责员工").Opened)
        Assert.False(Forms("lantavex_医生分组管理").Opened)
    End Sub
End Class

Public Class Part055Tests
    Private ReadOnly depts, records As Table

    Public Sub New()
        Start("055_My")
        ' The archive holds 甲院内科, O'Hara外科 and 甲院外科. The records cover every pairing needed to
        ' show that both the hospital and the department must match.
        Exec("create table 科室 (终端医院名称 text, 科室名称 text)", "insert into 科室 values ('甲院', '内科'), ('O''Hara', '外科'), ('甲院', '外科')",
             "create table 记录 (终端医院名称 text, 科室名称 text, 内容 text)", "insert into 记录 values ('O''Hara', '外科', 'r1'), ('甲院', '外科', 'r2'), ('O''Hara', '内科', 'r3')",
             "create table 基础档案_进院药品 (药品 text)", "insert into 基础档案_进院药品 values ('a')")
        Forms.Add("销售模块_客户信息")
        Forms.Add("销售模块_客户信息_科室信息")
        Dim archive As Table = Grid("基础档案_终端科室", "Select * From 科室")
        ' The department grid shares the archive grid's DataTable, so the two grids differ only in
        ' view: sort, filter and position.
        depts = Host.AddTable("销售模块_客户信息_Table2", archive.DataTable, "055_My")
        records = Grid("销售模块_客户信息_Table3", "Select * From 记录")
    End Sub

    <Fact>
    Public Sub CurrentDepartmentIsFollowedInTheArchive()
        depts.Sort = "科室名称 desc"
        ' Under the descending sort, department row 1 is archive row 2, and the archive grid
        ' follows it.
        depts.Position = 1
        Assert.Equal(2, Tables("基础档案_终端科室").Position)
        Tables("基础档案_终端科室").Filter = "科室名称 = '外科'"
        depts.Position = 2
        Assert.Equal(1, Tables("基础档案_终端科室").Position)
        ' With no row visible there is no current department, and the archive keeps position 1.
        depts.Filter = "科室名称 = ''"
        depts.Position = 0
        Assert.Equal(1, Tables("基础档案_终端科室").Position)
    End Sub

    <Fact>
    Public Sub ClickLoadsTheDepartmentsRecordsMergedByHospitalAndDepartment()
        depts.Position = 1
        Host.Raise(depts, "Click", Cell(depts, 1, "科室名称"))
        ' Two clicks on the same department still give one record. Loading replaces the records
        ' grid's rows instead of adding to them.
        Host.Raise(depts, "Click", Cell(depts, 1, "科室名称"))
        ' Only r1 matches both the hospital and the department of the clicked row. r2 shares only
        ' the department and r3 only the hospital.
        Assert.Equal({"r1"}, records.Rows.Select(Function(r) CStr(r("内容"))))
        ' The records grid merges by hospital and then department, in columns mode, with the merge
        ' sort set to match.
        Assert.Equal({"终端医院名称", "科室名称"}, records.MergeCols)
        Assert.Equal(MergeModeEnum.Cols, records.MergeMode)
        Assert.Equal("终端医院名称,科室名称", records.MergeSort)
        Assert.True(records.AllowMerge)
    End Sub

    <Fact>
    Public Sub DoubleClickLoadsTheDrugListOnceAndOpensTheDepartment()
        Host.Raise(depts, "DoubleClick", Cell(depts, 0, "科室名称"))
        ' The drug list is loaded on the first double-click.
        Assert.Equal(1, DataTables("基础档案_进院药品").DataRows.Count)
        Assert.True(Forms("销售模块_客户信息_科室信息").Opened)
        ' A row is added to the database between the two double-clicks. The count staying at 1
        ' shows that the second double-click does not load the list again.
        Exec("insert into 基础档案_进院药品 values ('b')")
        Host.Raise(depts, "DoubleClick", Cell(depts, 0, "科室名称"))
        Assert.Equal(1, DataTables("基础档案_进院药品").DataRows.Count)
    End Sub
End Class

Public Class Part056Tests
    Private ReadOnly t As Table

    Public Sub New()
        Start("056_part")
        Exec("create table 公司 (_Identify integer primary key, 名称 text, 流向网址 text)",
             "insert into 公司 values (11, 'a', 'flow.example/q?a=1'), (12, 'b', 'ftp://flow.example'), (13, 'c', ''), (14, 'd', 'https://flow.example/x')")
        Forms.Add("商务模块_医药公司").Controls.Add(Of WinForm.Button)("按钮:删除选中行")
        Forms.Add("商务模块_医药公司_编辑公司")
        t = Grid("商务模块_医药公司_Table1", "Select * From 公司", "056_part")
        ' Grid binding may already log process starts. Clearing the log lets each test see only
        ' what its own events ran.
        Host.Ran.Clear()
    End Sub

    <Fact>
    Public Sub ReadOnlyListWithItsCurrentRowHighlighted()
        Dim edit As RowColEventArgs = Cell(t, 0, "名称")
        Host.Raise(t, "PrepareEdit", edit)
        Assert.True(edit.Cancel)
        t.Position = 1
        Assert.Equal(Color.SkyBlue, t.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(t.ListMode)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheEditorForTheCurrentRow()
        t.Position = 1
        Host.Raise(t, "DoubleClick", Cell(t, 1, "名称"))
        ' The id is passed as a Long, so 12L must match exactly. A double-click on the name starts
        ' no process.
        Assert.Equal(12L, Vars("通用模块_传递主数据编号"))
        Assert.True(Forms("商务模块_医药公司_编辑公司").Opened)
        Assert.Empty(Host.Ran)
    End Sub

    <Fact>
    Public Sub DoubleClickOnTheFlowAddressOpensOnlyWebLinks()
        ' Each row is made current before its double-click, as a user's double-click would do.
        For i As Integer = 0 To 3
            t.Position = i
            Host.Raise(t, "DoubleClick", Cell(t, i, "流向网址"))
        Next
        Assert.Equal({"Process.Start(http://flow.example/q?a=1)", "Process.Start(https://flow.example/x)"}, Host.Ran)
        ' Every double-click on the address column still sets the id parameter, so it ends on the
        ' last row's 14. The editor is never opened from this column.
        Assert.Equal(14L, Vars("通用模块_传递主数据编号"))
        Assert.False(Forms("商务模块_医药公司_编辑公司").Opened)
    End Sub

    <Fact>
    Public Sub ClickEnablesDeletingOnlyWithThePermission()
        Dim delete As WinForm.Control = Forms("商务模块_医药公司").Controls("按钮:删除选中行")
        ' A permission set holding only the view key for this data leaves the delete button
        ' disabled.
        SignIn("【商务_基础资料_医药公司_联系方式查看】")
        Host.Raise(t, "Click", Cell(t, 0, "名称"))
        Assert.False(delete.Enabled)
        ' The delete key still counts when it follows another 【】 block.
        SignIn("【x】【商务_基础资料_医药公司_联系方式删除】")
        Host.Raise(t, "Click", Cell(t, 0, "名称"))
        Assert.True(delete.Enabled)
        ' With no permission set loaded, the button is disabled again.
        SignIn(Nothing)
        Host.Raise(t, "Click", Cell(t, 0, "名称"))
        Assert.False(delete.Enabled)
    End Sub
End Class

Public Class Part057Tests
    Private ReadOnly t As Table

    Public Sub New()
        Start("057_part")
        ' Builds a quoted date literal n days from today. The rows are therefore due today,
        ' tomorrow, yesterday and in five days.
        Dim day = Function(n As Integer) "'" & Today.AddDays(n).ToString("yyyy-MM-dd") & "'"
        Exec("create table 票据 (id integer primary key, endDate datetime, status text, financeStatus text, beLocked integer, 票据BillName text, amount real)",
             "insert into 票据 values (1, " & day(0) & ", '已贴现', '已贴现或已转让', 0, 'a', 1)",
             "insert into 票据 values (2, " & day(1) & ", '未贴现', '', 0, 'b', 2)",
             "insert into 票据 values (3, " & day(-1) & ", '', '', 0, 'c', 3)",
             "insert into 票据 values (4, " & day(5) & ", '', '', 1, 'd', 4)")
        t = Grid("票据", "Select * From 票据", "057_part")
    End Sub

    Private Function Editable(ByVal row As Integer, ByVal col As String) As Boolean
        Dim e As RowColEventArgs = Cell(t, row, col)
        Host.Raise(t, "PrepareEdit", e)
        Return Not e.Cancel
    End Function

    <Fact>
    Public Sub DueDiscountedAndTransferredBillsAreMarked()
        ' Row 0 is due today and discounted, so its three cells are marked 已到期. Row 1, due
        ' tomorrow, is not marked.
        Assert.Equal({"已到期", "已到期", "已到期"}, {"endDate", "status", "financeStatus"}.Select(Function(c) StyleOf(t, 0, c)))
        Assert.Equal({Nothing, Nothing, Nothing}, {"endDate", "status", "financeStatus"}.Select(Function(c) StyleOf(t, 1, c)))
    End Sub

    <Fact>
    Public Sub OnlyStatusAndNameColumnsOfOpenUnlockedBillsAreEditable()
        ' On open, unlocked bill 1, the two status columns and the bill name can be edited, but
        ' the amount cannot.
        Assert.Equal({True, True, True, False}, {"status", "financeStatus", "票据BillName", "amount"}.Select(Function(c) Editable(1, c)))
        ' Row 0 is due today and still editable. Row 2 is due yesterday and row 3 is locked, so
        ' neither can be edited.
        Assert.True(Editable(0, "status"))
        Assert.False(Editable(2, "status"))
        Assert.False(Editable(3, "status"))
    End Sub

    <Fact>
    Public Sub ConfirmedTransferLocksTheBillAndIsSaved()
        Dim e As New ValidateEditEventArgs(t, 1, "financeStatus", "已贴现或已转让")
        ' Setting the transfer status asks for confirmation once, naming the new value. Answering
        ' with the default keeps the edit.
        Assert.Equal({"是否确认修改状态为【已贴现或已转让】"}, MessageBoxes.Answer(Sub() Host.Raise(t, "ValidateEdit", e)))
        Assert.False(e.Cancel)
        ' Raising ValidateEdit does not write the value, so the test copies NewValue into the row
        ' itself before raising AfterEdit.
        t.Rows(1)("financeStatus") = e.NewValue
        Host.Raise(t, "AfterEdit", Cell(t, 1, "financeStatus"))
        ' The saved row must show both the new status and beLocked = 1, read back as a Long. The
        ' bill then can no longer be edited.
        Assert.Equal(1L, New SQLCommand With {.CommandText = "select beLocked from 票据 where id = 2 and financeStatus = '已贴现或已转让'"}.ExecuteScalar())
        Assert.False(Editable(1, "status"))
    End Sub

    <Fact>
    Public Sub RefusedTransferIsCancelledAndOtherValuesAskNothing()
        Dim e As New ValidateEditEventArgs(t, 1, "financeStatus", "已贴现或已转让")
        ' Answering Cancel to the confirmation cancels the edit, and the bill stays unlocked with
        ' beLocked still 0.
        MessageBoxes.Answer(Sub() Host.Raise(t, "ValidateEdit", e), DialogResult.Cancel)
        Assert.True(e.Cancel)
        Assert.Equal(0L, t.Rows(1)("beLocked"))
        Dim other As New ValidateEditEventArgs(t, 1, "financeStatus", "已转让")
        ' A different status value asks nothing and is not cancelled.
        Assert.Empty(MessageBoxes.Answer(Sub() Host.Raise(t, "ValidateEdit", other)))
        Assert.False(other.Cancel)
    End Sub
End Class

Public Class Part058To059Tests

    <Fact>
    Public Sub NationalStaffStylesFollowTheirPrecedenceAndTheGridIsReadOnly()
        Start("058_part")
        Exec("create table 人员 (人员 text, 人员编号 text, 人员类别 text, 岗位类别 text, 省份 text, 电话 text)",
             "insert into 人员 values ('甲', '123456', '', '', '', ''), ('乙', '123456', '异常', '协调代表', '', ''), ('丙', '1', '异常蓝色', '经理组长协调代表', '', ''), ('丁', '1', '', '', '', '')")
        Dim t As Table = Grid("人员", "Select * From 人员", "058_part")
        ' The category outranks the number, so 乙 gets 异常 rather than 岗前人员. For 丙, 蓝色 outranks 异常.
        Assert.Equal({"岗前人员", "异常", "蓝色", Nothing}, Enumerable.Range(0, 4).Select(Function(i) StyleOf(t, i, "人员")))
        ' The job categories 协调代表 and 经理组长协调代表 give two different row colours on the phone cell.
        Assert.Equal({Nothing, "整行深黄", "整行橙", Nothing}, Enumerable.Range(0, 4).Select(Function(i) StyleOf(t, i, "电话")))
        ' The province cell of row 2 gets no style despite its row colour.
        Assert.Null(StyleOf(t, 2, "省份"))
        Dim edit As RowColEventArgs = Cell(t, 0, "电话")
        Host.Raise(t, "PrepareEdit", edit)
        Dim menu As New BeforeShowContextMenuEventArgs(t)
        Host.Raise(t, "BeforeShowContextMenu", menu)
        ' Both editing and the context menu are cancelled.
        Assert.True(edit.Cancel AndAlso menu.Cancel)
    End Sub

    <Fact>
    Public Sub ClickFillsTheKeeperAndLoadsHisAssetsOfInServiceStaff()
        Start("059_part")
        Exec("create table 保管 (固定资产保管人 text, sKeeperStaffId text)", "insert into 保管 values ('O''Hara', 'E''1'), ('乙', 'E2')",
             "create table 资产 (名称 text, sKeeperId text)", "insert into 资产 values ('a', 'E''1'), ('b', 'E2'), ('c', 'E''1')",
             "create table 员工 (员工编号 text, 雇佣状态 text)", "insert into 员工 values ('E''1', '在职'), ('E2', '离职')")
        Dim f As WinForm.Form = Forms.Add("资产保管")
        f.Controls.Add(Of WinForm.TextBox)("sKeeperName")
        f.Controls.Add(Of WinForm.TextBox)("sKeeperId")
        Dim t As Table = Grid("资产保管_Table1", "Select * From 保管", "059_part")
        ' The asset grid's query joins each asset to its keeper's employment status, so assets can
        ' be limited to in-service keepers.
        Dim assets As Table = Grid("资产保管_Table2", "Select a.*, b.雇佣状态 From 资产 a Join 员工 b On a.sKeeperId = b.员工编号")
        Host.Raise(t, "Click", Cell(t, 0, "固定资产保管人"))
        ' The click copies the keeper's name and id, apostrophes included, into the form. It loads
        ' the assets held under that id.
        Assert.Equal({"O'Hara", "E'1"}, {f.Controls("sKeeperName").Text, f.Controls("sKeeperId").Text})
        Assert.Equal({"a", "c"}, assets.Rows.Select(Function(r) CStr(r("名称"))))
        Host.Raise(t, "Click", Cell(t, 1, "固定资产保管人"))
        ' Keeper E2 has left, so none of its assets are shown.
        Assert.Equal(0, assets.Count)
    End Sub
End Class

Public Class Part060Tests
    Private ReadOnly stock As Table

    Public Sub New()
        Start("060_My")
        ' The three items are inserted out of name order and with different stock counts. Item 3
        ' has a count of 0 and a null unit ratio.
        Exec("create table 库存 (cInvId integer, cInvName text, cInvNum real, cInvUnit text, cInvNum2 real, cInvUnit2 text, cInvUnit2Num integer, 数量解析 text, alarmValue real, enabledDate datetime, beBatch text, inspectionStatus text, 闲置校验 text)",
             "insert into 库存 values (1, 'b', 3, '箱', 25, '瓶', 12, '', 1, '" & Today.ToString("yyyy-MM-dd") & "', '是', '待验', '闲置')",
             "insert into 库存 values (2, 'a', 4, '袋', 0, '', 0, '', 1, '" & Today.AddDays(-1).ToString("yyyy-MM-dd") & "', '否', '合格', '')",
             "insert into 库存 values (3, 'c', 0, '个', 0, '', null, '', 1, '2000-01-01', '', '不合格', '')")
        Forms.Add("库存管理")
        stock = Grid("库存管理_Table2", "Select * From 库存", "060_My")
    End Sub

    <Fact>
    Public Sub InventoryCellsAreStyledAndAnIdleNameOverrides()
        ' Clearing the load filter makes all three items visible. Sorted by name, rows 0, 1 and 2
        ' are items a, b and c.
        stock.Filter = ""
        ' Item b is marked as idle, and the idle style on its name outranks the ordinary name
        ' style that item a gets.
        Assert.Equal({"闲置", "数量", "警戒值", Nothing, "批次相关", "待验未放行"},
                     {"cInvName", "cInvNum", "alarmValue", "enabledDate", "beBatch", "inspectionStatus"}.Select(Function(c) StyleOf(stock, 1, c)))
        Assert.Equal({"名称", "过期", Nothing, "合格已放行"}, {"cInvName", "enabledDate", "beBatch", "inspectionStatus"}.Select(Function(c) StyleOf(stock, 0, c)))
        Assert.Equal({Nothing, "不合格不放行"}, {"enabledDate", "inspectionStatus"}.Select(Function(c) StyleOf(stock, 2, c)))
    End Sub

    <Fact>
    Public Sub LoadingShowsStockInHandByNameWithItsQuantityInBothUnits()
        ' Loading leaves only items in stock, sorted by name.
        Assert.Equal("cInvNum > 0", stock.Filter)
        Assert.Equal({"a", "b"}, stock.Rows.Select(Function(r) CStr(r("cInvName"))))
        ' Item b has 25 second-unit pieces at 12 per first unit. The expected text is consistent
        ' with 25 = 2 × 12 + 1. Item a has no second unit and shows its plain count.
        Assert.Equal({"4袋", "2箱1瓶"}, stock.Rows.Select(Function(r) CStr(r("数量解析"))))
        ' Item 3 is hidden by the filter but its quantity text is still filled in, so the text is
        ' computed for every loaded row.
        Assert.Equal("0个", stock.DataTable.Find("cInvId = 3")("数量解析"))
    End Sub

    <Fact>
    Public Sub LeavingACellHidesItsTooltip()
        ' The tooltip is set directly so that the test checks only the MouseLeaveCell side.
        stock.ShowToolTip("x", stock.Current, stock.Cols("cInvName"), 1500)
        Host.Raise(stock, "MouseLeaveCell", Cell(stock, 0, "cInvName"))
        Assert.Null(stock.ToolTip)
    End Sub
End Class

Public Class Part061To063Tests

    <Fact>
    Public Sub EmployeeRecipientIsCopiedFromTheCurrentRowIntoTheCourierForm()
        Start("061_My")
        Exec("create table 员工 (员工姓名 text, 公司电话 text, 通讯电话 text, 部门分组 text, 员工编号 text, 通讯地址 text, 快递地址 text)",
             "insert into 员工 values ('甲', '1', '2', 'A', 'E1', 'x', 'y'), ('O''Hara', null, '139', '华东', 'E''2', '路1号', '路2号')")
        Dim courier As WinForm.Form = Forms.Add("基础工具快递新增")
        For Each c As String In {"收件人", "收件人联系电话", "区域", "收件人工号"}
            courier.Controls.Add(Of WinForm.TextBox)(c)
        Next
        courier.Controls.Add(Of WinForm.ComboBox)("收件地址")
        Forms.Add("选择员工").Show()
        Dim t As Table = Grid("选择员工_Table1", "Select * From 员工", "061_My")
        ' The double-click copies from the current row, so the position is set to the clicked row
        ' first.
        t.Position = 1
        Host.Raise(t, "DoubleClick", Cell(t, 1, "员工姓名"))
        ' The null company phone becomes an empty string before the slash, giving '/139'.
        Assert.Equal({"O'Hara", "/139", "华东", "E'2"}, {"收件人", "收件人联系电话", "区域", "收件人工号"}.Select(Function(c) courier.Controls(c).Text))
        ' Both addresses become the choices of the address combo box, joined by a pipe.
        Assert.Equal("路1号|路2号", courier.Controls("收件地址").ComboList)
        Assert.False(Forms("选择员工").Opened)
    End Sub

    <Fact>
    Public Sub CoordinatorClickLoadsTheSalesStaffAndEmptiesTheOtherLists()
        Start("062_part")
        Exec("create table 省份 (省份 text)", "insert into 省份 values ('O''K省')",
             "create table 协调 (员工姓名 text)", "insert into 协调 values ('O''Hara')",
             "create table 销售 (员工姓名 text, 省份 text, 职员身份 text, 协调人员 text, 雇佣状态 text)",
             "insert into 销售 values ('a', 'O''K省', '销售', 'O''Hara', '在职'), ('b', 'O''K省', '销售', 'O''Hara', '离职'), ('c', 'O''K省', '内勤', 'O''Hara', '在职'), ('d', '浙江', '销售', 'O''Hara', '在职')",
             "create table 明细 (id integer)", "insert into 明细 values (1), (2)")
        Dim f As WinForm.Form = Forms.Add("协调视图")
        ' The test checks that the click sets this control's Checked, which is the option that
        ' hides staff who have left.
        f.Controls.Add(Of WinForm.Control)("屏蔽离职销售员")
        Grid("协调视图_Table22", "Select * From 省份")
        Dim t As Table = Grid("协调视图_Table11", "Select * From 协调", "062_part")
        Dim sales As Table = Grid("协调视图_Table33", "Select * From 销售")
        Dim t44 As Table = Grid("协调视图_Table44", "Select * From 明细"), t66 As Table = Grid("协调视图_Table66", "Select * From 明细")
        Host.Raise(t, "Click", Cell(t, 0, "员工姓名"))
        Assert.True(f.Controls("屏蔽离职销售员").Checked)
        ' Two rows are loaded (a and b) but only a is shown. The rows of departed staff are loaded
        ' and then hidden by the checked option rather than left out of the load.
        Assert.Equal({"a"}, sales.Rows.Select(Function(r) CStr(r("员工姓名"))))
        Assert.Equal(2, sales.DataTable.DataRows.Count)
        ' The click empties both detail grids.
        Assert.Equal({0, 0}, {t44.Count, t66.Count})
    End Sub

    <Fact>
    Public Sub TerminalClickLoadsTheHospitalsStockPointsAndNamesTheNewOne()
        Start("063_part")
        Exec("create table 终端 (source text, endId integer, thirdSalor text)",
             "insert into 终端 values ('医院表', 7, '甲'), ('非医院终端表', 7, 'O''K')",
             "create table 库存点 (id integer, hid integer, 名称 text)", "insert into 库存点 values (1, 7, 'p1'), (2, 8, 'p2'), (3, 7, 'p3')")
        Dim f As WinForm.Form = Forms.Add("终端管理")
        f.Controls.Add(Of WinForm.Button)("button3")
        Dim t As Table = Grid("终端管理_Table1", "Select * From 终端", "063_part")
        ' The points query aliases its table as r.
        Dim points As Table = Grid("终端管理_Table2", "Select r.* From 库存点 r")
        Assert.Equal({Nothing, "非医院终端"}, {0, 1}.Select(Function(i) StyleOf(t, i, "thirdSalor")))
        Host.Raise(t, "Click", Cell(t, 0, "thirdSalor"))
        ' Points whose hid is 7 are loaded, and the button names the terminal's third salesperson.
        Assert.Equal({"p1", "p3"}, points.Rows.Select(Function(r) CStr(r("名称"))))
        Assert.Equal("点此创建【甲】的新库存点", f.Controls("button3").Text)
        Host.Raise(t, "Click", Cell(t, 1, "thirdSalor"))
        Assert.Equal(0, points.Count)
        Assert.Equal("点此创建【O'K】的新库存点", f.Controls("button3").Text)
        ' Each click resizes the clicked row, once per click.
        Assert.Equal({"AutoSizeRow(0)", "AutoSizeRow(1)"}, t.Layout)
    End Sub
End Class

Public Class Part064Tests
    Private ReadOnly bench, depts, hospitals As Table

    Public Sub New()
        Start("064_part")
        ' The archive holds 甲院内科, O'Hara外科 and 甲院外科. The third task's 丙院内科 is not in the archive
        ' at all.
        Exec("create table 科室 (终端医院名称 text, 科室名称 text)", "insert into 科室 values ('甲院', '内科'), ('O''Hara', '外科'), ('甲院', '外科')",
             "create table 医院 (终端医院名称 text)", "insert into 医院 values ('乙院'), ('甲院'), ('O''Hara')",
             "create table 任务 (终端医院名称 text, 科室名称 text, 任务 text)", "insert into 任务 values ('O''Hara', '外科', 't1'), ('甲院', '外科', 't2'), ('丙院', '内科', 't3')")
        For Each f As String In {"销售模块_销售工作台", "销售模块_销售工作台_科室信息", "销售模块_销售工作台_医院信息"}
            Forms.Add(f)
        Next
        ' These grids are named after the archive tables that the bench positions and loads as its
        ' current row changes.
        depts = Grid("基础档案_终端科室", "Select * From 科室")
        hospitals = Grid("基础档案_终端医院", "Select * From 医院")
        bench = Grid("销售模块_销售工作台_Table1", "Select * From 任务", "064_part")
    End Sub

    <Fact>
    Public Sub CurrentTaskPositionsTheArchiveDepartmentAndLoadsItsHospital()
        ' Task 0 (O'Hara, 外科) moves the department archive to row 1. It loads that hospital alone
        ' and makes it current.
        bench.Position = 0
        Assert.Equal(1, depts.Position)
        Assert.Equal({"O'Hara"}, hospitals.Rows.Select(Function(r) CStr(r("终端医院名称"))))
        Assert.Equal(0, hospitals.Position)
        bench.Position = 1
        Assert.Equal(2, depts.Position)
        Assert.Equal("甲院", hospitals.Current("终端医院名称"))
        ' A task with no archive match leaves the department position at 2 and empties the
        ' hospital grid.
        bench.Position = 2
        Assert.Equal(2, depts.Position)
        Assert.Equal(0, hospitals.Count)
        bench.Position = 0
        ' With no current task, both the department position and the loaded hospital stay as they
        ' were after task 0.
        bench.Filter = "任务 = ''"
        bench.Position = 0
        Assert.Equal({1, 1}, {depts.Position, hospitals.Count})
    End Sub

    <Fact>
    Public Sub ClickLoadsTheTasksAndDoubleClickOpensDepartmentOrHospital()
        ' The task detail grid is created here and not in the constructor, so only this test uses
        ' it.
        Grid("销售模块_销售工作台_Table2", "Select * From 任务")
        Host.Raise(bench, "Click", Cell(bench, 0, "任务"))
        Assert.Equal({"t1"}, Tables("销售模块_销售工作台_Table2").Rows.Select(Function(r) CStr(r("任务"))))
        ' A double-click on the task column opens no form.
        Host.Raise(bench, "DoubleClick", Cell(bench, 0, "任务"))
        Assert.Null(Forms.ActiveForm)
        Host.Raise(bench, "DoubleClick", Cell(bench, 0, "科室名称"))
        Assert.Same(Forms("销售模块_销售工作台_科室信息"), Forms.ActiveForm)
        Host.Raise(bench, "DoubleClick", Cell(bench, 0, "终端医院名称"))
        Assert.Same(Forms("销售模块_销售工作台_医院信息"), Forms.ActiveForm)
    End Sub
End Class

Public Class Part065Tests

    <Fact>
    Public Sub ClickReplacesTheLastRecipientAndHidesThePicker()
        Start("065_My")
        Exec("create table 员工 (员工姓名 text, 公司邮箱 text)", "insert into 员工 values ('张三', 'z@x.example')")
        Dim f As WinForm.Form = Forms.Add("写邮件")
        ' The text after the last comma is a partly typed entry. The earlier entries must be kept.
        f.Controls.Add(Of WinForm.TextBox)("收件人").Text = """李四""<l@x.example>,张"
        f.Controls.Add(Of WinForm.Control)("Panel1")
        Dim t As Table = Grid("写邮件_Table1", "Select * From 员工", "065_My")
        Host.Raise(t, "Click", Cell(t, 0, "员工姓名"))
        ' The click replaces the partial entry with the quoted name and angle-bracketed address of
        ' the clicked employee, then hides Panel1.
        Assert.Equal("""李四""<l@x.example>,""张三""<z@x.example>", f.Controls("收件人").Text)
        Assert.False(f.Controls("Panel1").Visible)
        ' With an empty box there is no comma, and the result is the single new entry.
        f.Controls("收件人").Text = ""
        Host.Raise(t, "Click", Cell(t, 0, "员工姓名"))
        Assert.Equal("""张三""<z@x.example>", f.Controls("收件人").Text)
    End Sub
End Class

Public Class Part066To068Tests

    <Fact>
    Public Sub NotebookCellsAreStyledAndDoubleClickOpensTheEditor()
        Start("066_My")
        ' Builds a quoted date-time literal. The confirm dates are set one month back, one month
        ' back plus a minute, and two months back.
        Dim at = Function(d As Date) "'" & d.ToString("yyyy-MM-dd HH:mm:ss") & "'"
        Exec("create table 记录本 (id integer, status text, responsibleStaffName text, 雇佣状态 text, 提出离职时间 datetime, lastConfirmDate datetime, 编号 text)",
             "insert into 记录本 values (1, '在用', '甲', '离职', null, " & at(Now.AddMonths(-1)) & ", 'a')",
             "insert into 记录本 values (2, '借阅', '乙', '在职', " & at(Now.AddDays(-3)) & ", " & at(Now.AddMonths(-1).AddMinutes(1)) & ", 'b')",
             "insert into 记录本 values (3, '', '丙', '在职', null, " & at(Now.AddMonths(-2)) & ", 'c')")
        Forms.Add("实验记录本_新增")
        Dim t As Table = Grid("记录本", "Select * From 记录本", "066_My")
        ' Row 0 has a departed keeper and was last confirmed exactly a month ago, so it counts as
        ' overdue.
        Assert.Equal({"在用", "离职", "超期", "其他"}, {"status", "responsibleStaffName", "lastConfirmDate", "编号"}.Select(Function(c) StyleOf(t, 0, c)))
        ' Row 1's confirmation is one minute inside the month, so it is not overdue. A keeper in
        ' service with a resignation time is styled 离职中.
        Assert.Equal({"借阅", "离职中", Nothing}, {"status", "responsibleStaffName", "lastConfirmDate"}.Select(Function(c) StyleOf(t, 1, c)))
        ' Row 2 has an empty status and gets no style on any of these columns, its two-month-old
        ' confirmation included.
        Assert.Equal({Nothing, Nothing, Nothing}, {"status", "responsibleStaffName", "lastConfirmDate"}.Select(Function(c) StyleOf(t, 2, c)))
        Host.Raise(t, "DoubleClick", Cell(t, 1, "编号"))
        ' The row id goes out as a Long and the mode as the text 编辑.
        Assert.Equal({2L, "编辑"}, {Vars("窗口传递参数数字"), Vars("窗口传递参数文本")})
        Assert.True(Forms("实验记录本_新增").Opened)
    End Sub

    <Fact>
    Public Sub ContactRecipientIsCopiedFromTheCurrentRowIntoTheCourierForm()
        Start("067_part")
        Exec("create table 联系人 (联系人 text, 联系电话 text, 手机 text, 地址 text, 单位名称 text, 区域 text, 备注 text)",
             "insert into 联系人 values ('x', '', '', '', '', '', ''), ('O''Hara', '123', '456', '路1号', '甲公司', '华东', '急')")
        Dim courier As WinForm.Form = Forms.Add("基础工具快递新增")
        Dim names() As String = {"收件人", "收件人联系电话", "收件地址", "收件单位", "区域", "寄件备注"}
        For Each c As String In names
            courier.Controls.Add(Of WinForm.TextBox)(c)
        Next
        Forms.Add("选择联系人").Show()
        Dim t As Table = Grid("选择联系人_Table1", "Select * From 联系人", "067_part")
        t.Position = 1
        Host.Raise(t, "DoubleClick", Cell(t, 1, "联系人"))
        ' The landline and mobile numbers are joined with a slash into the recipient phone.
        Assert.Equal({"O'Hara", "123/456", "路1号", "甲公司", "华东", "急"}, names.Select(Function(c) courier.Controls(c).Text))
        Assert.False(Forms("选择联系人").Opened)
    End Sub

    <Fact>
    Public Sub ChangeListStylesAndPendingStatusesOpenTheirProcessing()
        Start("068_part")
        Exec("create table 变更 (id integer, statusSS text, statusAF text, 入职日期 text, 离职日期 text, changeType text, SS_basic real, SS_basic_medical real, AF_basic real, belongedCompanyArea text)",
             "insert into 变更 values (1, '无需操作', '已操作', 'x', 'x', '新入职增员', 1, 1, 1, '上海')",
             "insert into 变更 values (2, '待处理', '待处理', 'x', 'x', '离职减员', 1, 1, 1, '杭州')",
             "insert into 变更 values (3, '已操作', '无需操作', 'x', 'x', '基数调整', 1, 1, 1, '杭州')")
        Forms.Add("薪资模块_社保处理")
        Forms.Add("薪资模块_公积金处理")
        Dim t As Table = Grid("变更", "Select * From 变更", "068_part")
        Dim cols() As String = {"statusSS", "statusAF", "入职日期", "离职日期", "changeType", "SS_basic", "SS_basic_medical", "AF_basic"}
        ' The rows show which status, date and change-type values each style is expected for.
        ' These lines are the record of that mapping.
        Assert.Equal({"不明显", "已操作", "明显", Nothing, "增员", Nothing, "不明显", Nothing}, cols.Select(Function(c) StyleOf(t, 0, c)))
        Assert.Equal({Nothing, Nothing, Nothing, "明显", "减员", "不明显", "不明显", "不明显"}, cols.Select(Function(c) StyleOf(t, 1, c)))
        Assert.Equal({"已操作", "不明显", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing}, cols.Select(Function(c) StyleOf(t, 2, c)))
        ' A double-click on a status that needs no action, or on the change type, opens nothing.
        Host.Raise(t, "DoubleClick", Cell(t, 0, "statusSS"))
        Host.Raise(t, "DoubleClick", Cell(t, 1, "changeType"))
        Assert.Null(Forms.ActiveForm)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "statusSS"))
        ' A pending social-insurance status passes the row id as a Long and opens that form. A
        ' pending housing-fund status opens the other form.
        Assert.Equal(2L, Vars("窗口传递参数数字"))
        Assert.Same(Forms("薪资模块_社保处理"), Forms.ActiveForm)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "statusAF"))
        Assert.Same(Forms("薪资模块_公积金处理"), Forms.ActiveForm)
    End Sub
End Class

Public Class Part069Tests
    Private ReadOnly markets, depts, hospitals, staff As Table

    Public Sub New()
        Start("069_part")
        ' The second market has a hospital that is in no archive and a null employee id.
        Exec("create table 科室 (终端医院名称 text, 科室名称 text)", "insert into 科室 values ('甲院', '内科'), ('O''Hara', '外科')",
             "create table 医院 (终端医院名称 text)", "insert into 医院 values ('甲院'), ('O''Hara')",
             "create table 员工 (员工编号 text, 员工姓名 text)", "insert into 员工 values ('E1', '甲'), ('E''2', '乙')",
             "create table 市场 (终端医院名称 text, 科室名称 text, 市场负责员工编号 text, 市场负责员工 text)",
             "insert into 市场 values ('O''Hara', '外科', 'E''2', '乙'), ('丙院', '内科', null, '')")
        For Each f As String In {"销售模块_市场管理", "销售模块_市场管理_科室信息", "销售模块_市场管理_代表信息", "销售模块_市场管理_医院信息"}
            Forms.Add(f)
        Next
        depts = Grid("基础档案_终端科室", "Select * From 科室")
        hospitals = Grid("基础档案_终端医院", "Select * From 医院")
        staff = Grid("基础档案_员工", "Select * From 员工")
        markets = Grid("销售模块_市场管理_Table1", "Select * From 市场", "069_part")
    End Sub

    <Fact>
    Public Sub CurrentMarketPositionsItsDepartmentHospitalAndEmployee()
        ' Market 0 moves the department archive to row 1. It makes its hospital current and loads
        ' only its responsible employee.
        markets.Position = 0
        Assert.Equal(1, depts.Position)
        Assert.Equal("O'Hara", hospitals.Current("终端医院名称"))
        Assert.Equal({"乙"}, staff.Rows.Select(Function(r) CStr(r("员工姓名"))))
        ' Market 1 matches no archive department, so the department position stays at 1 and the
        ' hospital and staff grids empty.
        markets.Position = 1
        Assert.Equal(1, depts.Position)
        Assert.Equal({0, 0}, {hospitals.Count, staff.Count})
        ' With no current market, the department position and both emptied grids stay as they
        ' were.
        markets.Filter = "科室名称 = ''"
        markets.Position = 0
        Assert.Equal({1, 0, 0}, {depts.Position, hospitals.Count, staff.Count})
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheDepartmentRepresentativeOrHospital()
        ' Returns the name of the active form after the double-click, or Nothing when no form
        ' became active.
        Dim opened = Function(col As String)
                         Host.Raise(markets, "DoubleClick", Cell(markets, 0, col))
                         Return If(Forms.ActiveForm Is Nothing, Nothing, Forms.ActiveForm.Name)
                     End Function
        Assert.Null(opened("市场负责员工编号"))
        ' Select is lazy, so the double-clicks run as Assert.Equal enumerates, in column order.
        ' Each column opens its own form.
        Assert.Equal({"销售模块_市场管理_科室信息", "销售模块_市场管理_代表信息", "销售模块_市场管理_医院信息"}, {"科室名称", "市场负责员工", "终端医院名称"}.Select(opened))
    End Sub
End Class

Public Class Part070Tests

    <Fact>
    Public Sub CheckingRowsCountsThemAndJoinsTheirIds()
        Start("070_part")
        Exec("create table 员工 (员工编号 text, 员工姓名 text)", "insert into 员工 values ('E1', '甲'), ('E2', '乙'), ('E3', '丙')")
        Dim f As WinForm.Form = Forms.Add("选择员工")
        f.Controls.Add(Of WinForm.TextBox)("人数")
        f.Controls.Add(Of WinForm.TextBox)("staffsId")
        Dim t As Table = Grid("选择员工_Table1", "Select * From 员工", "070_part")
        ' Rows are checked in the order 2, then 0. The ids still come out in row order as 'E1,E3',
        ' not in the order they were checked.
        t.CheckRow(2, True)
        t.CheckRow(0, True)
        Assert.Equal(2, f.Controls("人数").Value)
        Assert.Equal("E1,E3", f.Controls("staffsId").Text)
        ' Unchecking both rows brings the count back to 0 and the id list to an empty string.
        t.CheckRow(0, False)
        t.CheckRow(2, False)
        Assert.Equal(0, f.Controls("人数").Value)
        Assert.Equal("", f.Controls("staffsId").Text)
    End Sub
End Class
