Imports Foxtable
Imports Xunit

''' <summary>Shared steps of the tests of parts 041-070.</summary>
Public Module Parts041To070
    ''' <summary>Raises DrawCell on a cell of the given width and returns the colours drawn across its middle line.</summary>
    Public Function Bar(ByVal t As Table, ByVal row As Integer, ByVal col As String, ByVal width As Integer) As Integer()
        Using bmp As New Bitmap(width + 10, 20), g As Graphics = Graphics.FromImage(bmp)
            Host.Raise(t, "DrawCell", New DrawCellEventArgs(t, row, col) With {.Graphics = g, .X = 0, .Y = 0, .Width = width, .Height = 20})
            Return Enumerable.Range(0, width + 10).Select(Function(x) bmp.GetPixel(x, 10).ToArgb()).ToArray()
        End Using
    End Function

    ''' <summary>The pixels of a line drawn with the colour from its first to its last pixel.</summary>
    Public Function Drawn(ByVal line() As Integer, ByVal colour As Color) As Integer()
        Return Enumerable.Range(0, line.Length).Where(Function(x) line(x) = colour.ToArgb()).ToArray()
    End Function
End Module

Public Class Part041To045Tests

    <Fact>
    Public Sub MonthCellsDrawTheShareOfDoneItemsAndTheGridResizesAfterAFilter()
        Start("041_part")
        Exec("create table 计划 (m1 text, m1Status text, m2 text, m2Status text, 备注 text)",
             "insert into 计划 values ('a', '已完成|a|已完成|b', 'b', null, 'x')")
        Dim t As Table = Grid("计划", "Select * From 计划", "041_part")
        Assert.Equal(Enumerable.Range(1, 50), Drawn(Bar(t, 0, "m1", 100), Color.Lime))
        Assert.Empty(Drawn(Bar(t, 0, "m2", 100), Color.Lime))
        Assert.Empty(Drawn(Bar(t, 0, "备注", 100), Color.Lime))
        Assert.Null(StyleOf(t, 0, "备注"))
        t.Cols("备注").Caption = "设备拓展信息_备注"
        Assert.Equal("设备拓展信息", StyleOf(t, 0, "备注"))
        t.Filter = "m1 = 'a'"
        Host.Raise(t, "AfterFilter", New FilterEventArgs(t))
        Assert.Equal({"AutoSizeRows(2)"}, t.Layout)
    End Sub

    <Fact>
    Public Sub ApprovalBarsAndAReadOnlyListWithItsCurrentRowHighlighted()
        Start("043_part")
        Exec("create table 审批 (状态 text)", "insert into 审批 values ('暂存'), ('提交'), ('初审'), ('终审'), ('退回')")
        Forms.Add("审批")
        Dim t As Table = Grid("审批_Table1", "Select * From 审批", "043_part")
        Assert.Equal({1}, Drawn(Bar(t, 0, "状态", 102), Color.Red))
        Assert.Equal(Enumerable.Range(1, 33), Drawn(Bar(t, 1, "状态", 102), Color.Red))
        Assert.Equal(Enumerable.Range(1, 66), Drawn(Bar(t, 2, "状态", 102), Color.Red))
        Assert.Equal(Enumerable.Range(1, 100), Drawn(Bar(t, 3, "状态", 102), Color.Green))
        Assert.Empty(Bar(t, 4, "状态", 102).Where(Function(c) c <> 0))
        Dim edit As RowColEventArgs = Cell(t, 0, "状态")
        Host.Raise(t, "PrepareEdit", edit)
        Assert.True(edit.Cancel)
        t.Position = 2
        Assert.Equal(Color.SkyBlue, t.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(t.ListMode)
    End Sub

    <Fact>
    Public Sub PermissionBrowserLoadsTheInServiceStaffHoldingTheCurrentKey()
        Start("045_part")
        Exec("create table 权限 (分组 text, 模块 text, 窗口 text, 权限 text)",
             "insert into 权限 values ('销售', '市场', '医院', '查看'), ('销售', 'O''K', '医院', '删除')",
             "create table 员工 (员工姓名 text, 授权 text, 雇佣状态 text)",
             "insert into 员工 values ('甲', '【销售_O''K_医院_删除】【x】', '在职'), ('乙', '【销售_O''K_医院_删除】', '离职'), ('丙', '【销售_市场_医院_查看】', '在职')")
        Forms.Add("权限管理").Controls.Add(Of WinForm.TextBox)("当前权限")
        Dim keys As Table = Grid("权限管理_table1", "Select * From 权限", "045_part")
        Dim staff As Table = Grid("权限管理_table2", "Select * From 员工")
        keys.Position = 1
        Assert.Equal("【销售_O'K_医院_删除】", Forms("权限管理").Controls("当前权限").Text)
        Assert.Equal({"甲"}, staff.Rows.Select(Function(r) CStr(r("员工姓名"))))
        keys.Position = 0
        Assert.Equal({"丙"}, staff.Rows.Select(Function(r) CStr(r("员工姓名"))))
    End Sub
End Class

Public Class Part044Tests
    Private ReadOnly readings, ranges As Table

    Public Sub New()
        Start("044_part")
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
        Assert.Equal("正常", StyleOf(readings, 0, "ua"))
        Assert.Equal("异常", StyleOf(readings, 1, "ua"))
        Assert.Null(StyleOf(readings, 0, "ub"))
        Assert.Equal("异常", StyleOf(readings, 0, "time"))
        Assert.Null(StyleOf(readings, 1, "time"))
        Exec("update 范围 set data_max = 5.5")
        ranges.DataTable.Load()
        Assert.Equal("正常", StyleOf(readings, 1, "ua"))
    End Sub

    <Fact>
    Public Sub HoveringShowsTheEnabledRangeOnly()
        Host.Raise(readings, "MouseEnterCell", Cell(readings, 0, "ua"))
        Assert.Equal("1--5", readings.ToolTip)
        readings.HideToolTip()
        Host.Raise(readings, "MouseEnterCell", Cell(readings, 0, "ub"))
        Assert.Null(readings.ToolTip)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheDeviceDetailInPlaceOfTheList()
        Forms("电力监控").Show()
        Forms.Add("生产_电力监控_明细")
        Host.Raise(readings, "DoubleClick", Cell(readings, 0, "ua"))
        Assert.Equal("D'1", Vars("窗口传递参数文本"))
        Assert.True(Forms("生产_电力监控_明细").Opened)
        Assert.False(Forms("电力监控").Opened)
    End Sub
End Class
