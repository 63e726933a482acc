Imports System.IO
Imports System.Reflection
Imports Foxtable
Imports Xunit

''' <summary>025_part, the ribbon and menu: each handler runs as the ribbon raises it, from an item bound to it.</summary>
Public Class Part025Tests
    ''' <summary>
    ''' The grid on the 订单 table, set as both the current and the main table, so the handlers act on
    ''' it.
    ''' </summary>
    Private ReadOnly orders As Table
    ''' <summary>
    ''' Shared across tests; Click and Run find each handler in it by name through reflection.
    ''' </summary>
    Private Shared ReadOnly Code As Type = Host.LoadPart("025_part").GetType("UserCode")

    Public Sub New()
        ' The first name is 16 characters long, the second row has a null quantity, and the
        ' columns are text, integer, real, date and boolean, so the filter menus meet each column
        ' type.
        Start("025_part")
        Exec("create table 订单 (名称 text, 数量 integer, 单价 real, 日期 datetime, 完成 boolean)",
             "insert into 订单 values ('一二三四五六七八九十甲乙丙丁戊己', 12, 2.5, '2024-03-05', 1), ('b', null, 3, '2024-04-01', 0), ('c', 5, 4, '2024-05-01', 0)")
        orders = Grid("订单", "Select * From 订单")
        CurrentTable = orders
        MainTable = orders
        ' The ribbon is rebuilt and the command log cleared, so each test sees only the commands
        ' its own clicks record.
        BuildRibbon()
        Host.Ran.Clear()
        ' Granting no keys leaves the user with no permission until a test grants one.
        Grant()
    End Sub

    ''' <summary>The host's designer part: the ribbon items the handlers look up by name.</summary>
    Private Shared Sub BuildRibbon()
        ' New collections replace the previous test's ribbon, so no pressed, hidden or renamed
        ' item carries over.
        RibbonTabs = New RibbonMenu.ItemCollection(Of RibbonMenu.Tab)
        QAT = New RibbonMenu.Bar(Of RibbonMenu.Item)
        ContextMenus = New RibbonMenu.Bar(Of RibbonMenu.ContextMenu)
        For Each name As String In {"常用工具", "销售协调", "商务", "行政", "招聘", "劳资", "生产", "财务", "证券", "系统", "个人", "销售专用"}
            RibbonTabs.Add(Of RibbonMenu.Tab)(name)
        Next
        QAT.Items.Add(Of RibbonMenu.Button)("显示主菜单")
        QAT.Items.Add(Of RibbonMenu.Button)("Undo")
        QAT.Items.Add(Of RibbonMenu.Button)("Redo")
        Dim common As RibbonMenu.Tab = RibbonTabs.Add(Of RibbonMenu.Tab)("Common")
        Dim edit As RibbonMenu.Group = common.Groups.Add(Of RibbonMenu.Group)("Edit")
        edit.Items.Add(Of RibbonMenu.ToggleButton)("ListMode")
        edit.Items.Add(Of RibbonMenu.MenuButton)("Other")
        common.Groups.Add(Of RibbonMenu.Group)("Data").Items.Add(Of RibbonMenu.MenuButton)("Other")
        Dim sortAndFilter As RibbonMenu.Group = common.Groups.Add(Of RibbonMenu.Group)("SortAndFilter")
        sortAndFilter.Items.Add(Of RibbonMenu.ToggleButton)("Toggle")
        sortAndFilter.Items.Add(Of RibbonMenu.MenuButton)("Filter")
        Dim statistic As RibbonMenu.Group = common.Groups.Add(Of RibbonMenu.Group)("Statisic")
        For Each name As String In {"Statistic", "ToExcel", "Chart", "Report"}
            statistic.Items.Add(Of RibbonMenu.Button)(name)
        Next
        common.Groups.Add(Of RibbonMenu.Group)("QuickStatistic").Items.Add(Of RibbonMenu.ToggleButton)("ToggleMergeMode")
        Dim project As RibbonMenu.Tab = RibbonTabs.Add(Of RibbonMenu.Tab)("Project")
        project.Groups.Add(Of RibbonMenu.Group)("Timers").Items.Add(Of RibbonMenu.ToggleButton)("Pause")
        project.Groups.Add(Of RibbonMenu.Group)("Watcher")
        Dim table As RibbonMenu.Group = RibbonTabs.Add(Of RibbonMenu.Tab)("Table").Groups.Add(Of RibbonMenu.Group)("Table")
        For Each name As String In {"分割条11", "MoveLeft", "MoveRight"}
            table.Items.Add(Of RibbonMenu.Button)(name)
        Next
        Dim print As RibbonMenu.Tab = RibbonTabs.Add(Of RibbonMenu.Tab)("Print")
        print.Groups.Add(Of RibbonMenu.Group)("Print").Items.Add(Of RibbonMenu.Button)("QuickPrint")
        ' The Print group gets a separator, and DirectPrint gets a second QuickPrint; the
        ' narrow-screen handler acts on that second one.
        print.Groups("Print").Items.Add(Of RibbonMenu.Separator)("Separator")
        print.Groups.Add(Of RibbonMenu.Group)("DirectPrint").Items.Add(Of RibbonMenu.Button)("QuickPrint")
        print.Groups.Add(Of RibbonMenu.Group)("Excel").Items.Add(Of RibbonMenu.Button)("Event")
        print.Groups("Excel").Items.Add(Of RibbonMenu.Separator)("分割条10")
        Dim aggregate As RibbonMenu.Group = RibbonTabs.Add(Of RibbonMenu.Tab)("Other").Groups.Add(Of RibbonMenu.Group)("Aggregate")
        aggregate.Items.Add(Of RibbonMenu.ToggleButton)("Aggregate")
        For Each name As String In {"Count", "Sum", "Average", "Max", "Min"}
            aggregate.Items.Add(Of RibbonMenu.CheckBox)(name)
        Next
        Dim other As RibbonMenu.MenuButton = aggregate.Items.Add(Of RibbonMenu.MenuButton)("Other")
        For Each name As String In {"Std", "StdPop", "Var", "VarPop"}
            other.Items.Add(Of RibbonMenu.ToggleButton)(name)
        Next
        Dim cell As RibbonMenu.ContextMenu = ContextMenus.Items.Add(Of RibbonMenu.ContextMenu)("Cell")
        For Each name As String In {"Cut", "Copy", "Paste", "RowMenu", "ColMenu", "Ascending", "Descending", "UnSort"}
            cell.Items.Add(Of RibbonMenu.ContextCommand)(name)
        Next
        ' The Range menu starts empty; the layout handler fills it with the Cell menu's commands.
        ContextMenus.Items.Add(Of RibbonMenu.ContextMenu)("Range")
    End Sub

    ''' <summary>The signed-in user's permission keys (the host's login).</summary>
    Friend Shared Sub Grant(ByVal ParamArray keys() As String)
        ' Writes the permission field of 024_part, each key wrapped in 【】: Grant("a", "b") stores
        ' "【a】【b】", and no keys store an empty string.
        Host.LoadPart("024_part").GetType("UserCode").GetField("_初始加载权限").SetValue(Nothing, String.Concat(keys.Select(Function(k) "【" & k & "】")))
    End Sub

    ''' <summary>
    ''' Maps the event-args type of a handler's parameter to the ribbon item that raises it, so
    ''' Click can build the item a handler is written for.
    ''' </summary>
    Private Shared ReadOnly kinds As New Dictionary(Of Type, Func(Of RibbonMenu.Item)) From {
        {GetType(RibbonButtonEventArgs), Function() New RibbonMenu.Button},
        {GetType(RibbonToggleButtonEventArgs), Function() New RibbonMenu.ToggleButton},
        {GetType(RibbonCheckBoxEventArgs), Function() New RibbonMenu.CheckBox},
        {GetType(RibbonSplitButtonEventArgs), Function() New RibbonMenu.SplitButton},
        {GetType(RibbonGroupEventArgs), Function() New RibbonMenu.Group},
        {GetType(ContextCommandEventArgs), Function() New RibbonMenu.ContextCommand}}

    ''' <summary>Clicks an item of the kind the handler is written for, bound to it.</summary>
    Private Shared Function Click(ByVal handler As String) As RibbonMenu.Item
        ' A handler whose parameter type is missing from the map fails here with
        ' KeyNotFoundException.
        Dim item As RibbonMenu.Item = kinds(Code.GetMethod(handler).GetParameters()(0).ParameterType)()
        item.Bind("Click", handler)
        item.PerformClick()
        ' The item is returned so a test can click it again or read its state.
        Return item
    End Function

    ''' <summary>Binds a menu's drop-down to the handler and opens it.</summary>
    Private Shared Sub Open(ByVal menu As RibbonMenu.Item, ByVal handler As String)
        ' The binding stays, so later Open calls on the same menu run the handler again.
        menu.Bind("Open", handler)
        menu.Open()
    End Sub

    ''' <summary>Calls a handler the host calls with no arguments (a timer or the start).</summary>
    Private Shared Sub Run(ByVal handler As String)
        Try
            Code.GetMethod(handler).Invoke(Nothing, Nothing)
        Catch ex As TargetInvocationException
            ' Rethrows the handler's own exception with its stack, so xUnit reports it instead of
            ' the reflection wrapper.
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
        End Try
    End Sub

    <Theory>
    <InlineData("AqvyNpN6bef9lsNJs")>
    <InlineData("ADfydCPMRcEzy40ZQ")>
    Public Sub RibbonTogglesRaiseRibbonControlChangedOnceForTheCurrentTable(ByVal handler As String)
        Click(handler)
        ' One click records exactly one system event, for the current table.
        Assert.Equal({"RaiseSystemEvent(订单, RibbonControlChanged)"}, Host.Ran)
    End Sub

    <Fact>
    Public Sub StateFilterButtonsAndTheSubmenuShowTheCurrentTablesState()
        Click("ATZziPpdADa4k930i")
        Click("Ah2JaWyRXLVghbR30")
        Assert.Equal({"Syscmd.Filter.StateFilter(ModifiedOriginal)", "Syscmd.Filter.LockStatusFilter(True)"}, Host.Ran)
        Dim menu As New RibbonMenu.MenuButton
        For Each name As String In {"Added", "Modified", "UnChanged", "Original", "ModifiedOriginal", "Default"}
            menu.Items.Add(Of RibbonMenu.ToggleButton)(name)
        Next
        ' Gives the item count and the pressed names: "6:Modified" means the handler kept all six
        ' items and pressed only Modified.
        Dim pressed = Function() menu.Items.Count.ToString() & ":" & String.Join(",", {"Added", "Modified", "UnChanged", "Original", "ModifiedOriginal", "Default"}.Where(Function(n) CType(menu.Items(n), RibbonMenu.ToggleButton).Pressed))
        orders.StateFilter = StateFilterEnum.Modified
        Open(menu, "APRL0W2AqWwbvuEIs")
        Assert.Equal("6:Modified", pressed())
        ' With no current table the menu falls back to Default.
        CurrentTable = Nothing
        menu.Open()
        Assert.Equal("6:Default", pressed())
    End Sub

    <Theory>
    <InlineData("ACUjfYMuBav7dxz3E", "Syscmd.Filter.Equal(True)")>
    <InlineData("AVrXPd6nsJYd6PCJt", "Syscmd.Filter.Equal(False)")>
    <InlineData("A4VIFKLyXiFOTlYf5", "Syscmd.Filter.MoreThan(True)")>
    <InlineData("A8RcjtJYRWTk2Rhkq", "Syscmd.Filter.LessThan(False)")>
    <InlineData("AEs1BqDlU47B5VR6s", "Syscmd.Filter.NotLessThan(True)")>
    <InlineData("AwnbFZLuparszwIO1", "Syscmd.Filter.FilterBoolean(True)")>
    <InlineData("AuUx5eC9qfDg8kbA9", "Syscmd.Filter.Contains()")>
    <InlineData("AcBWp50L54j8t3NvF", "Syscmd.Filter.Like()")>
    <InlineData("AF2TwB0bE87WqkUjN", "Syscmd.Filter.Between()")>
    <InlineData("A9LOz7j57orqxbLIJ", "Syscmd.Filter.ShowUnqiueValues()")>
    Public Sub ValueFiltersRunTheNamedFilterCommand(ByVal handler As String, ByVal command As String)
        Click(handler)
        Assert.Equal({command}, Host.Ran)
    End Sub

    <Fact>
    Public Sub MonthAndQuarterFiltersPassTheButtonsNumberOnRibbonAndContextMenu()
        ' 32 handlers in order: months 1-12 on the ribbon, months 1-12 on the context menu, then
        ' quarters 1-4 on each.
        For Each handler As String In {"APMC1GtM1cczVLlKq", "A2zLJ15xEzMN0brY0", "AaIRSVCYRhGuvRQTn", "Apsi7ExEdshOvL1hr", "AosNlquf72QWkLbqV", "AUctgV3qFHi03apWH", "AWW9dHrmx8J9Vx30K", "AQhUqDlVwzKZPmRGU", "AO8MXWphxIjwbH6DB", "AhEcPdZk1hfHPzqqo", "AYbZJQm3l22khxZrA", "AYw43FclctZimSQYM",
                                       "AnCXdKNGclgaHQvQ3", "AhEbcLHMb0RjZ2RRh", "AfJeWHg4YAauQfhTb", "ASlOUVzKe87Rabucd", "Aj8DVz49USxLIRswJ", "AEtDNw7SlplE7nSTj", "AzyuvvUKLPyCCgwYi", "AtIDae6VhD4MEJzej", "A7qVT0yTWCdufWteF", "AhqyUJPULD7ouLsdP", "AO18Qax5bFr4B131o", "A3Rqvmr4i6gQleApt",
                                       "AryENNeoCRZsdYeOG", "A7iShSehCDXsTg1AC", "ATgb755byRdFnSaEG", "A7vWwwQu0Q724MCa3", "AEXHRXlKQxC50CSGS", "AT2zGOZSX7aC0nnJX", "A9xEO3K5cKPs7pLkQ", "AI49eQe2Ewc2eSY94"}
            Click(handler)
        Next
        Dim months = Enumerable.Range(1, 12).Select(Function(m) "Syscmd.Filter.FilterByMonth(" & m & ")")
        Dim quarters = Enumerable.Range(1, 4).Select(Function(q) "Syscmd.Filter.FilterByQuarter(" & q & ")")
        ' Each handler passes its own number, so the log is the months twice, then the quarters
        ' twice.
        Assert.Equal(months.Concat(months).Concat(quarters).Concat(quarters), Host.Ran)
        Click("AzcgoudADgFObQY3R")
        Assert.Equal("Syscmd.Filter.SameYear()", Host.Ran.Last())
    End Sub

    ''' <summary>The context menu's filter submenu, as the designer defines it.</summary>
    Private Shared Function FilterMenu() As RibbonMenu.ContextCommandMenu
        Dim menu As New RibbonMenu.ContextCommandMenu
        For Each name As String In {"Less", "LessOrEqual", "More", "MoreOrEqual", "Equal", "NotEqual", "FilterTrue", "FilterFalse", "AdvancedFilter", "Null", "NotNull"}
            menu.Items.Add(Of RibbonMenu.ContextCommand)(name)
        Next
        For Each name As String In {"SamePeriod", "Period", "StringFilter", "ValueFilter", "StatusFilter", "SameValues"}
            menu.Items.Add(Of RibbonMenu.ContextCommandMenu)(name)
        Next
        CType(menu.Items("SamePeriod"), RibbonMenu.ContextCommandMenu).Items.Add(Of RibbonMenu.ContextCommand)("Hour")
        CType(menu.Items("SamePeriod"), RibbonMenu.ContextCommandMenu).Items.Add(Of RibbonMenu.ContextCommand)("Minute")
        ' Bound once here, so the tests only need to call menu.Open.
        menu.Bind("Open", "AB4B12OOYeh0IYWTA")
        Return menu
    End Function

    Private Shared Function Shown(ByVal menu As RibbonMenu.Container) As String
        ' Lists the visible items among ten fixed names, in that order; the others are never
        ' checked.
        Return String.Join(",", {"Less", "More", "Equal", "NotEqual", "FilterTrue", "FilterFalse", "SamePeriod", "Period", "StringFilter", "ValueFilter"}.Where(Function(n) menu.Items(n).Visible))
    End Function

    <Fact>
    Public Sub FilterMenuFitsTheColumnTypeAndTheCurrentValue()
        Dim menu As RibbonMenu.ContextCommandMenu = FilterMenu()
        ' Column 1 is the integer 数量, which holds 12 in row 0.
        orders.Select(0, 1, 0, 1)
        menu.Open()
        Assert.Equal("数值筛选", menu.Items("ValueFilter").Text)
        Assert.Equal({"小于 12", "大于 12", "等于 12"}, {menu.Items("Less").Text, menu.Items("More").Text, menu.Items("Equal").Text})
        Assert.Equal("Less,More,Equal,NotEqual,ValueFilter", Shown(menu))
        orders.Select(0, 0, 0, 0)
        menu.Open()
        ' Text longer than 15 characters is cut to its first 15 and followed by ...; a text column
        ' shows only the equality items and the string filter.
        Assert.Equal("等于 ""一二三四五六七八九十甲乙丙丁戊...""", menu.Items("Equal").Text)
        Assert.Equal("Equal,NotEqual,StringFilter", Shown(menu))
        orders.Select(0, 4, 0, 4)
        menu.Open()
        ' A boolean column shows only the true and false filters.
        Assert.Equal("FilterTrue,FilterFalse", Shown(menu))
        orders.Select(0, 3, 0, 3)
        menu.Open()
        ' A date column gets date wording and the value in yyyy-MM-dd form.
        Assert.Equal({"日期筛选", "早于 2024-03-05"}, {menu.Items("ValueFilter").Text, menu.Items("Less").Text})
        Assert.False(CType(menu.Items("SamePeriod"), RibbonMenu.ContextCommandMenu).Items("Hour").Visible)
        ' Once the column's format includes a time, the hour and minute items appear.
        orders.Cols(3).DataCol.DateTimeFormat = DateTimeFormatEnum.DateTime
        menu.Open()
        Assert.True(CType(menu.Items("SamePeriod"), RibbonMenu.ContextCommandMenu).Items("Minute").Visible)
    End Sub

    <Fact>
    Public Sub FilterMenuHidesValueItemsForANullCellOrNoCurrentRow()
        Dim menu As RibbonMenu.ContextCommandMenu = FilterMenu()
        ' Row 1's quantity is null, so every item that needs a value is hidden.
        orders.Select(1, 1, 1, 1)
        menu.Open()
        Assert.Equal("ValueFilter", Shown(menu))
        orders.Filter = "1 = 0"
        ' With every row filtered out there is no current row, and a date column keeps only the
        ' period and value filters.
        orders.Select(-1, 3, -1, 3)
        menu.Open()
        Assert.Equal("Period,ValueFilter", Shown(menu))
    End Sub

    <Fact>
    Public Sub RibbonFilterAndCompareMenusFitTheColumnType()
        Dim menu As New RibbonMenu.MenuButton
        For Each name As String In {"Less", "LessOrEqual", "More", "MoreOrEqual", "Equal", "NotEqual", "FilterTrue", "FilterFalse", "Null", "NotNull"}
            menu.Items.Add(Of RibbonMenu.Button)(name)
        Next
        For Each name As String In {"SamePeriod", "Period", "StringFilter", "ValueFilter"}
            menu.Items.Add(Of RibbonMenu.MenuButton)(name)
        Next
        menu.Items.Add(Of RibbonMenu.Separator)("Separator")
        orders.Select(0, 2, 0, 2)
        Open(menu, "A6aoGuVGLzR5MsR8w")
        ' Unlike the context menu, this ribbon menu also names the value on MoreOrEqual.
        Assert.Equal({"数值筛选", "不小于 2.5"}, {menu.Items("ValueFilter").Text, menu.Items("MoreOrEqual").Text})
        Assert.Equal("Less,More,Equal,NotEqual,ValueFilter", Shown(menu))
        orders.Select(0, 3, 0, 3)
        Open(menu, "AZV4PiqANKhMWczsO")
        ' For a date column this handler writes wording with ... instead of the cell value.
        Assert.Equal({"早于...", "不晚于..."}, {menu.Items("Less").Text, menu.Items("LessOrEqual").Text})
        Dim context As New RibbonMenu.ContextCommandMenu
        For Each name As String In {"Less", "LessOrEqual", "More", "MoreOrEqual"}
            context.Items.Add(Of RibbonMenu.ContextCommand)(name)
        Next
        orders.Select(0, 1, 0, 1)
        Open(context, "AKc4LpQfldfww79yV")
        ' The context compare menu uses the same ... wording for a number.
        Assert.Equal("大于...", context.Items("More").Text)
    End Sub

    <Theory>
    <InlineData("AhG9huuBW1YwtAp2Q", "Syscmd.Sort.Ascending()")>
    <InlineData("AntiK1WOIoExoKlmG", "Syscmd.Sort.Descending()")>
    <InlineData("AfRE0ph66T3OC3HIF", "Syscmd.Sort.UnSort()")>
    <InlineData("ARNBssP81OXFJ804s", "Syscmd.Table.ToggleSortAndFilter()")>
    <InlineData("Ao6qZ9cYPPnU5lg8P", "Syscmd.Edit.Copy()")>
    <InlineData("AwZqGQAd9KQByAcrm", "Syscmd.Edit.Paste()")>
    <InlineData("A7ym9NJFmnUtQby7Y", "Syscmd.Edit.Redo()")>
    <InlineData("A0ajXhahfLo0IrlwR", "Syscmd.Edit.Symbol()")>
    Public Sub SortAndEditButtonsRunTheNamedCommand(ByVal handler As String, ByVal command As String)
        ' Each button records exactly one command for the current table.
        Click(handler)
        Assert.Equal({command}, Host.Ran)
    End Sub

    <Theory>
    <InlineData("ABbYEvuxtcFDFd5vT", "Syscmd.Row.AddNew()")>
    <InlineData("Ai2gDXUZ85RJ3ZDAx", "Syscmd.Row.AddNews(-1)")>
    <InlineData("AKEPiJ6Xjp4kxXwm8", "Syscmd.Row.Insert()")>
    <InlineData("ATBZOc0IPeTAV0dMI", "Syscmd.Row.Delete()")>
    <InlineData("ALNJ7Gd0otjAuvpwD", "Syscmd.Row.MoveDown()")>
    <InlineData("A9R1PoA95DmOYyDfz", "Syscmd.Row.UnLock()")>
    <InlineData("Aw0TLRPo5kfExZYvE", "Syscmd.Row.Refresh()")>
    <InlineData("A4gk28vUXYEMS1AzO", "Syscmd.Row.HideUnSelectedRows()")>
    Public Sub RowButtonsRunTheNamedRowCommand(ByVal handler As String, ByVal command As String)
        Click(handler)
        Assert.Equal({command}, Host.Ran)
    End Sub

    <Theory>
    <InlineData("AgccAoItotB3wVpGl", "Syscmd.Column.InsertDataColumn()")>
    <InlineData("ADgYFxmjJv74rTYeN", "Syscmd.Column.InsertExpressionColumn()")>
    <InlineData("AaIpHGAosnOhMruZg", "Syscmd.Column.ExpToData()")>
    <InlineData("ARYoF6ReGuSIseMae", "Syscmd.Column.ModifyProperty()")>
    <InlineData("AxlYW3PdVxF1AP9sa", "Syscmd.Column.Delete()")>
    <InlineData("AWXHj5nhrJzUSsVwM", "Syscmd.Column.Freeze()")>
    <InlineData("AUAyiHTvK3TxqaCSo", "Syscmd.Column.MoveRight()")>
    <InlineData("Aq5ewMNiZyOjHN2vC", "Syscmd.Column.Width()")>
    <InlineData("AzcAVvl8eDL7jeB0y", "Syscmd.Column.ChangeTextAlign(Right)")>
    Public Sub ColumnButtonsRunTheNamedColumnCommand(ByVal handler As String, ByVal command As String)
        Click(handler)
        Assert.Equal({command}, Host.Ran)
    End Sub

    <Fact>
    Public Sub AllowEditAndDataColChangedActOnTheSelectedColumnOnly()
        orders.Select(0, 2, 0, 2)
        ' Only the selected 单价 column loses AllowEdit; 数量 stays editable.
        Click("A78OiYOAXluGzolou")
        Assert.False(orders.Cols("单价").DataCol.AllowEdit)
        Assert.True(orders.Cols("数量").DataCol.AllowEdit)
        Click("ArDBmzLPHJ63SdVMw")
        Assert.Equal({"RaiseDataColChanged(订单.单价)"}, Host.Ran)
        ' A selection whose end column is -1 names no single column, so neither handler acts on
        ' it, nor without a current table; the log keeps only the first entry.
        orders.Select(0, 1, 0, -1)
        Click("A78OiYOAXluGzolou")
        Click("ARsUZC4rDXmnD1ALU")
        CurrentTable = Nothing
        Click("A78OiYOAXluGzolou")
        Click("ArDBmzLPHJ63SdVMw")
        Assert.False(orders.Cols("单价").DataCol.AllowEdit)
        Assert.Single(Host.Ran)
    End Sub

    <Theory>
    <InlineData("ALB7q3thNxzUN9kbS", "Syscmd.Table.SaveTableView()")>
    <InlineData("Ao8YQRfNArg7K1kVf", "Syscmd.Table.ModifyLookAndFeel()")>
    <InlineData("AQVBhGCmCmpP3b1cI", "Syscmd.Table.ModifyUserCellStyle()")>
    <InlineData("AM9KmZ7T3VB8vL2Mw", "Syscmd.Table.Recyle()")>
    <InlineData("ARCKinwtZY9ikF52R", "Syscmd.Table.DockSetting()")>
    <InlineData("AmdWnTvFB3UMlgCBI", "Syscmd.Table.AddTemporaryTable()")>
    <InlineData("AjbxouUp9i5nfCvZs", "Syscmd.Table.ModifyDataRelation()")>
    <InlineData("AUd5Fa9jxaXfiz0WR", "订单.SetFilterTree()")>
    <InlineData("AxPKIjS1tSSU25cOY", "订单.OpenFilterTree()")>
    Public Sub TableButtonsRunTheNamedTableCommand(ByVal handler As String, ByVal command As String)
        Click(handler)
        Assert.Equal({command}, Host.Ran)
    End Sub

    <Fact>
    Public Sub TableViewSwitchesChangeTheCurrentTable()
        Dim split As New RibbonMenu.SplitButton
        split.Items.Add(Of RibbonMenu.Button)("AddDataTable").Bind("Click", "AuSMwlh282xbASvEb")
        ' The split button's own handler runs the AddDataTable item's command, so one click
        ' records exactly that.
        split.Bind("Click", "AE2D7eT0SVx3K4VC4")
        split.PerformClick()
        Assert.Equal({"Syscmd.Table.AddDataTable()"}, Host.Ran)
        orders.ListMode = True
        ' The first click leaves NeedSaveSetting unset; clicking the same item again turns list
        ' mode off and marks the view for saving.
        Dim listMode As RibbonMenu.Item = Click("AQ6otLBO0d58eubFb")
        Assert.False(orders.NeedSaveSetting)
        listMode.PerformClick()
        Assert.True(Not orders.ListMode AndAlso orders.NeedSaveSetting)
        Click("Asb5AquApq07ynkx8")
        Assert.False(orders.DataTable.AllowEdit)
        Click("AKiz2qV3WjPFv7Nkg")
        Assert.True(orders.TreeVisible)
        Click("AYbZthD2SaaNyYMVE")
        Assert.False(orders.TreeVisible)
        ' A second open table, so the mark-modified toggle has two tables to refresh.
        Dim other As Table = Grid("其他", "Select * From 订单")
        Host.Ran.Clear()
        ' The toggle ends up pressed, sets MarkModifedCell, and refreshes every open table in
        ' order.
        Assert.True(CType(Click("A8r3u7cuz2BVT3Ab6"), RibbonMenu.ToggleButton).Pressed)
        Assert.True(MarkModifedCell)
        Assert.Equal({"订单.Refresh()", "其他.Refresh()"}, Host.Ran)
    End Sub

    <Fact>
    Public Sub ReloadLoadsTheCurrentTableUnlessItIsARelation()
        ' The row is written straight to the database, so the grid shows it only after a reload.
        Exec("insert into 订单 (名称) values ('d')")
        orders.IsRelation = True
        ' A relation table is skipped and keeps its three rows; a normal one reloads to four.
        Click("AJce7NZ8arNenERxn")
        Assert.Equal(3, orders.Count)
        orders.IsRelation = False
        Click("AJce7NZ8arNenERxn")
        Assert.Equal(4, orders.Count)
    End Sub

    <Theory>
    <InlineData("AW17tpsrT07efsVua", "Syscmd.Table.SetSubtotalMode()")>
    <InlineData("AhdLn2IYXewBT79PB", "Syscmd.Table.ToggleSubtotalMode()")>
    <InlineData("Am3SxpjjOMF3Srg2M", "Syscmd.Table.ToggleGrandTotal()")>
    <InlineData("AARl7Cy44hXwxMKmT", "Syscmd.Table.ToggleMergeMode()")>
    <InlineData("AIqp95bwdT5gZh8cE", "Syscmd.Table.Merge()")>
    <InlineData("Ak5UrJnGEaekqRyB9", "Syscmd.Table.RebuildGroupTable()")>
    <InlineData("AYFduLuEUz2rTDVg0", "Syscmd.Table.RebuildCrossTable()")>
    <InlineData("Ax0tGOqFz69Zlz33V", "Syscmd.Table.CodeReportManager()")>
    <InlineData("AUzQ3iKLlc55t7XIi", "订单.BuildChart()")>
    <InlineData("AFB2RxkVxpo1UIKKU", "Syscmd.Table.ExportToXML()")>
    <InlineData("AywJEdjkNQulFqRSN", "Syscmd.Table.MergeFromText()")>
    <InlineData("AWRH4yWME3gOg1qYl", "Syscmd.Project.ImportFromXML()")>
    <InlineData("AAK1sHvWcuo1i5cbG", "Syscmd.Project.ExportToExcel()")>
    <InlineData("A11Mot9rb4bTVPF2W", "Syscmd.Project.ToAccess()")>
    <InlineData("AmJqEHDwPCtOLEzPq", "CreateBlankAccessFile()")>
    Public Sub StatisticsImportAndExportButtonsRunTheNamedCommand(ByVal handler As String, ByVal command As String)
        Click(handler)
        Assert.Equal({command}, Host.Ran)
    End Sub

    <Theory>
    <InlineData("AXrYINlTlVjj1TiM6", "订单.DirectPrint(False, True)")>
    <InlineData("AtQzmRFQuQMMseNOi", "订单.DirectPrint(False, False)")>
    <InlineData("AnCc9JMD93rUTBVfz", "订单.DirectPrint(True, False)")>
    <InlineData("AJAaBHDs7L6oTz9H3", "订单.Print(True, False)")>
    <InlineData("AKcgp5hyd3TO3aLik", "订单.Print(False, False)")>
    <InlineData("AhqwGbFE7AmvsJrbQ", "订单.Print(False, True)")>
    <InlineData("AZyZzaVVbpaK36HYY", "订单.PrintSetting()")>
    Public Sub PrintButtonsPrintTheCurrentTableOrNothingWithoutOne(ByVal handler As String, ByVal command As String)
        ' The first click prints the current table; without one the handler does nothing, so the
        ' log still holds only that first command.
        Click(handler)
        Assert.Equal({command}, Host.Ran)
        CurrentTable = Nothing
        Click(handler)
        Assert.Single(Host.Ran)
    End Sub

    <Fact>
    Public Sub DefaultPrinterButtonShowsItsForm()
        Forms.Add("系统_设置默认打印机")
        Click("Aor05T2v31I3pqxSd")
        Assert.True(Forms("系统_设置默认打印机").Opened)
    End Sub

    <Theory>
    <InlineData("AMDbwZLzXsggRJSWa", "Syscmd.Project.Compact(True)")>
    <InlineData("AS4cd5xJca4oXf5lq", "Syscmd.Project.Backup(, False)")>
    <InlineData("AYFSSRW75eaJzI4oc", "Syscmd.Project.Update(True, False)")>
    <InlineData("AXw0Hh8AhDTO7qP54", "Syscmd.Project.SwitchUser()")>
    <InlineData("AQI8Ts4TGhjZ7XlOX", "Syscmd.Project.DesignRibbonMenu()")>
    <InlineData("AUCTLVf1Vwoa1BcpD", "Syscmd.Project.FormDesigner()")>
    <InlineData("AYUYYjUgvt9Oyujf8", "Syscmd.Project.VBCode()")>
    <InlineData("Az5lMhCgj57F5Mlk1", "Syscmd.Project.Refrence()")>
    <InlineData("AqL6R69BARn1I50BY", "Syscmd.Project.OpenExcelTemplate()")>
    <InlineData("AwMfzPstSQ0EJdZla", "ShowHelpWindow()")>
    Public Sub ProjectButtonsRunTheNamedProjectCommand(ByVal handler As String, ByVal command As String)
        Click(handler)
        Assert.Equal({command}, Host.Ran)
    End Sub

    <Fact>
    Public Sub QuickAccessSaveClicksTheMenusSaveAndPauseFlipsTheTimers()
        ApplicationMenu.LeftItems.Add(Of RibbonMenu.Button)("Save").Bind("Click", "AAS0EtfCgDXbM92dp")
        ' The quick-access handler clicks the application menu's Save item, whose own handler
        ' records the save command.
        Click("AkT958rAinftJ08Wq")
        Assert.Equal({"Syscmd.Project.Save()"}, Host.Ran)
        Dim paused As Boolean = MyTimers.Pause
        Click("A1PfUHbU2QgHHgmhk")
        ' Pause flips whatever state the timers had.
        Assert.Equal(Not paused, MyTimers.Pause)
    End Sub

    <Fact>
    Public Sub ModuleTabsHideAndShowTogetherWithTheMainMenuButtonOpposite()
        ' One handler hides all twelve module tabs and shows the button that brings them back; the
        ' other reverses both.
        Click("AxuKVnPCgffADeKjV")
        Assert.Equal(Enumerable.Repeat(False, 12), {"常用工具", "销售协调", "商务", "行政", "招聘", "劳资", "生产", "财务", "证券", "系统", "个人", "销售专用"}.Select(Function(n) RibbonTabs(n).Visible))
        Assert.True(QAT.Items("显示主菜单").Visible)
        Click("AkozdoiiXjOGbHV16")
        Assert.Equal(Enumerable.Repeat(True, 12), {"常用工具", "销售协调", "商务", "行政", "招聘", "劳资", "生产", "财务", "证券", "系统", "个人", "销售专用"}.Select(Function(n) RibbonTabs(n).Visible))
        Assert.False(QAT.Items("显示主菜单").Visible)
    End Sub

    <Theory>
    <InlineData("AktN0YI8ic0JvAsaW", "劳资_考勤_节假日管理_打开", "节假日管理")>
    <InlineData("AJlamMDqNiykaVPR2", "生产_监管码_监管码导入_打开", "监管码导入")>
    <InlineData("AlIYiQn3M6AwoiB58", "常用工具_通讯_销售通讯录_打开", "销售通讯录")>
    <InlineData("AApZ6VKxF3esx15bD", "商务_领料_点刺领料_打开", "商务模块_畅点领料")>
    <InlineData("ALN0wj4TqmkkBX7Hg", "商务_领料_畅迪领料_打开", "商务模块_畅迪领料")>
    <InlineData("AK3mzZMqWpOhlfo1n", "商务_基础资料_医药公司_打开", "商务模块_医药公司_联系方式")>
    <InlineData("AOqNMF8ruqdf8DKaj", "系统_维护_登录日志_打开", "登录日志")>
    <InlineData("AWRv3b3w7BYQTzRTu", "劳资_基础信息_生日祝福_打开", "生日祝福")>
    <InlineData("A6YG5ehd2njLbx7ic", "销售协调_费用_报销5号单通知发送_打开", "报销5号单通知发送")>
    <InlineData("AV9olgwVCfmGdeCY0", "财务_出纳_财务打款_打开", "MK201_财务打款")>
    <InlineData("AoEXj4N6A3PWQHKdv", "劳资_考勤_年假管理_打开", "年假管理")>
    Public Sub BusinessFormsOpenOnlyWithTheirPermission(ByVal handler As String, ByVal key As String, ByVal form As String)
        Forms.Add(form)
        ' A permission for another key is refused with a message, and the form stays closed.
        Grant("其他权限")
        Assert.Equal({"您没有执行该项操作的权限!"}, MessageBoxes.Answer(Sub() Click(handler)))
        Assert.False(Forms(form).Opened)
        Grant(key)
        ' With the matching key there is no message, and the form opens.
        Assert.Empty(MessageBoxes.Answer(Sub() Click(handler)))
        Assert.True(Forms(form).Opened)
    End Sub

    <Fact>
    Public Sub GuardedFormsIgnoreARepeatedClick()
        Forms.Add("组织架构管理新")
        ' This form is shown and its table registered before the test, so the second handler has
        ' something to open.
        Forms.Add("协作系统开通").Show()
        Host.AddTable("协作系统开通_Table2", "", "Select * From 订单")
        ' The sleeps put each click that must count outside the interval in which a repeated click
        ' is ignored.
        Threading.Thread.Sleep(1100)
        Assert.Equal({"您没有执行该项操作的权限!"}, MessageBoxes.Answer(Sub() Click("AYrWl4JH7kt2Pahbr")))
        Grant("系统_基础档案_组织架构管理_打开", "系统_权限控制_协作系统开通_打开")
        ' This click follows the refused one at once, so it is ignored even with both permissions:
        ' no message and no form.
        Assert.Empty(MessageBoxes.Answer(Sub() Click("AYrWl4JH7kt2Pahbr")))
        Assert.False(Forms("组织架构管理新").Opened)
        Threading.Thread.Sleep(1100)
        Click("A7Ya6tasOXsaElE5J")
        Assert.True(Forms("协作系统开通").Opened)
    End Sub

    <Fact>
    Public Sub BusQueryRefusesWithItsOwnMessageAndUngatedFormsOpen()
        Forms.Add("班车查询")
        Forms.Add("个人模块_修改密码")
        Forms.Add("关联邮箱设置")
        ' This form refuses with its own message text rather than the shared one.
        Assert.Equal({"你没有权限"}, MessageBoxes.Answer(Sub() Click("AWuD4EjyRtg0d3weG")))
        Assert.False(Forms("班车查询").Opened)
        Grant("行政_德清行政_德清大巴查询_打开")
        Click("AWuD4EjyRtg0d3weG")
        ' These two forms open with no permission at all.
        Click("Ad706QhXMOJea18Cs")
        Click("A5R0B5NC0FJ7tECv4")
        Assert.True(Forms("班车查询").Opened AndAlso Forms("个人模块_修改密码").Opened AndAlso Forms("关联邮箱设置").Opened)
    End Sub

    <Theory>
    <InlineData("AyCxPyBWHHv2I97fL", "https://inv-veri.chinatax.gov.cn/")>
    <InlineData("A339aEIcxg3sLRIBS", "http://mail.client.example")>
    <InlineData("A1MgyyCBd4ODOMIme", "http://www.client.example")>
    <InlineData("ApfaxTfQD6r8sAy4L", "http://www.vendor.example/jingwumen/update2.zip")>
    <InlineData("AcOuyaA8vMksa9jbd", "http://www.zjkjt.gov.cn/")>
    <InlineData("AUX2KmlSGjityrg6q", "http://ks.client.example/jcadmin/Login.aspx")>
    <InlineData("AY4ok5M28dFNJtfYU", "http://www.cnki.net/")>
    Public Sub LinkButtonsOpenTheirAddress(ByVal handler As String, ByVal url As String)
        Click(handler)
        ' Each button records Process.Start with its address.
        Assert.Equal({"Process.Start(" & url & ")"}, Host.Ran)
    End Sub

    ''' <summary>Runs an action that shows the file dialog, answering it with the file (Nothing: Cancel) and its message boxes with answer, and
    ''' returns the texts of the message boxes it shows.</summary>
    Friend Shared Function ChoosingFile(ByVal file As String, ByVal action As Action, Optional ByVal answer As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK) As List(Of String)
        ' Mono keeps the dialog's last folder in ~/.mono/mwf_config, and a dialog that starts in a folder
        ' deleted since never shows: each run starts without that state.
        IO.File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono", "mwf_config"))
        ' Ticks every 50 ms on the UI thread while MessageBoxes.Answer runs the action, so the
        ' file dialog is answered from inside its own modal loop.
        Using timer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                        Dim owner As FieldInfo = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
                        ' Only visible forms that have a private owner field count as file
                        ' dialogs; message boxes and ordinary forms are skipped.
                        If owner Is Nothing OrElse Not f.Visible Then Continue For
                        ' The user types the file's name and clicks Open, or clicks Cancel.
                        Dim dialog As Object = owner.GetValue(f), field = Function(name As String) GetType(Windows.Forms.FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
                        ' The name is typed into the dialog's private combo box, then Open or
                        ' Cancel is clicked, read through FileDialog's private fields.
                        If file IsNot Nothing Then CType(field("fileNameComboBox"), Windows.Forms.ComboBox).Text = file
                        CType(field(If(file Is Nothing, "cancelButton", "openSaveButton")), Windows.Forms.Button).PerformClick()
                    Next
                End Sub
            timer.Start()
            ' Returning from inside Using disposes the timer, so it stops answering dialogs once
            ' the action is done.
            Return MessageBoxes.Answer(action, answer)
        End Using
    End Function

    ''' <summary>A payroll workbook: a header, two people and a blank spacer line.</summary>
    Private Shared Sub Payroll(ByVal file As String, ByVal book As NPOI.SS.UserModel.IWorkbook)
        Dim sheet As NPOI.SS.UserModel.ISheet = book.CreateSheet("工资")
        ' Only strings and numbers create cells: the all-Nothing row has no cells, and the last
        ' person's account is an empty string.
        Dim rows As Object()() = {New Object() {"帐号", "姓名", "金额", "工号"}, New Object() {"6217001", "张三", 3500.5, 7}, New Object() {Nothing, Nothing, Nothing, Nothing}, New Object() {"", "李四", 1200.0, 8}}
        For r As Integer = 0 To rows.Length - 1
            Dim row As NPOI.SS.UserModel.IRow = sheet.CreateRow(r)
            For c As Integer = 0 To 3
                If TypeOf rows(r)(c) Is String Then row.CreateCell(c).SetCellValue(CStr(rows(r)(c)))
                If TypeOf rows(r)(c) Is Double Then row.CreateCell(c).SetCellValue(CDbl(rows(r)(c)))
                If TypeOf rows(r)(c) Is Integer Then row.CreateCell(c).SetCellValue(CInt(rows(r)(c)))
            Next
        Next
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using
    End Sub

    <Fact>
    Public Sub PayrollWorkbookBecomesTheBankTransferFileBesideIt()
        Grant("劳资_工资_建行代工转换_打开")
        ' The workbook goes into the project folder; the converted file is written beside it,
        ' named after it without the extension.
        Dim workbook As String = Path.Combine(ProjectPath, "march.xlsx")
        Payroll(workbook, New NPOI.XSSF.UserModel.XSSFWorkbook())
        Dim messages As List(Of String) = ChoosingFile(workbook, Sub() Click("ApkI2RnFDWikf1Rs0"))
        ' The count of three includes the header row.
        Assert.Equal({"本次转换数据3条,合计金额3500.5", "文件已生成"}, messages)
        ' Each line is a running number, the account, the name, the amount and a trailing bar; the
        ' header's text amount comes out as 0, and the empty spacer row is skipped.
        Assert.Equal("1|帐号|姓名|0|" & vbCrLf & "2|6217001|张三|3500.5|" & vbCrLf & "3||李四|1200|", File.ReadAllText(Path.Combine(ProjectPath, "march")))
        ' After writing, the folder holding the workbook is opened.
        Assert.Equal({"Process.Start(" & Path.GetDirectoryName(workbook) & ")"}, Host.Ran)
    End Sub

    <Fact>
    Public Sub PayrollConversionReadsXlsAndStopsOnCancelOrWithoutPermission()
        Dim workbook As String = Path.Combine(ProjectPath, "april.xls")
        Payroll(workbook, New NPOI.HSSF.UserModel.HSSFWorkbook())
        ' Without permission the dialog is never shown, and the refusal is the only message.
        Assert.Equal({"您没有执行该项操作的权限!"}, ChoosingFile(workbook, Sub() Click("ApkI2RnFDWikf1Rs0")))
        Grant("劳资_工资_建行代工转换_打开")
        ' Cancelling the dialog stops the conversion with its own message.
        Assert.Equal({"已取消"}, ChoosingFile(Nothing, Sub() Click("ApkI2RnFDWikf1Rs0")))
        ' The old .xls format is read as well, giving the same two messages as .xlsx.
        Assert.Equal(2, ChoosingFile(workbook, Sub() Click("ApkI2RnFDWikf1Rs0")).Count)
        Assert.StartsWith("1|帐号|姓名|0|" & vbCrLf & "2|6217001|张三|3500.5|", File.ReadAllText(Path.Combine(ProjectPath, "april")))
    End Sub

    <Fact>
    Public Sub RecruitmentModuleOpensOnlyWhenItsDatabaseAnswers()
        Forms.Add("官网招聘模块")
        Grant("招聘_网招_官网招聘模块_打开")
        ' With the server's address unmapped, the connection test fails, and the form stays
        ' closed.
        ConnectionCollection.Servers.Remove("203.0.113.10")
        Assert.Equal({"官网数据源通讯失败!"}, MessageBoxes.Answer(Sub() Click("Afy1Fam8amkHzKF4w")))
        Assert.False(Forms("官网招聘模块").Opened)
        ' Mapping the address to the default connection's file lets the connection succeed and
        ' registers the named data source.
        ConnectionCollection.Servers("203.0.113.10") = Connections("").File
        Assert.Empty(MessageBoxes.Answer(Sub() Click("Afy1Fam8amkHzKF4w")))
        Assert.True(Forms("官网招聘模块").Opened)
        Assert.True(Connections.Contains("官网数据源"))
    End Sub

    <Fact>
    Public Sub UpdaterKeepsTheRibbonInStepAndTheStatusBarShowsSelectionTotals()
        Dim common As RibbonMenu.Tab = RibbonTabs("Common")
        orders.ListMode = True
        orders.Sort = "数量"
        orders.CanUndo = True
        MyTimers.Pause = False
        ' Selects rows 0 to 2 of column 1 (数量), which hold 12, null and 5.
        orders.Select(0, 1, 2, 1)
        ' Run as a timer runs it: the updater copies the table's state into the ribbon and the
        ' quick-access buttons.
        Run("AugGTbz9qun1F5hl9")
        Assert.True(CType(common("Edit")("ListMode"), RibbonMenu.ToggleButton).Pressed)
        Assert.True(CType(common("SortAndFilter")("Toggle"), RibbonMenu.ToggleButton).Pressed)
        Assert.True(common("SortAndFilter")("Filter").Enabled)
        Assert.False(CType(RibbonTabs("Project")("Timers")("Pause"), RibbonMenu.ToggleButton).Pressed)
        Assert.True(QAT.Items("Undo").Enabled AndAlso Not QAT.Items("Redo").Enabled)
        Dim aggregate As RibbonMenu.Group = RibbonTabs("Other")("Aggregate")
        CType(aggregate("Aggregate"), RibbonMenu.ToggleButton).Pressed = True
        CType(aggregate("Count"), RibbonMenu.CheckBox).Checked = True
        CType(aggregate("Sum"), RibbonMenu.CheckBox).Checked = True
        ' With Aggregate pressed and Count and Sum checked, the selection-change handler only sets
        ' a flag; the next updater run does the work.
        Host.Raise(Code.Assembly, "AbeaMMRNWWwcstH9j", New TableEventArgs(orders))
        Assert.True(CBool(Vars("SysUpdateAggregate")))
        Run("AugGTbz9qun1F5hl9")
        ' The null is not counted: count 2, and 12 + 5 = 17.
        Assert.Equal("计数:2 累计:17 ", RibbonMenu.StatusBar.Message3)
        Assert.False(CBool(Vars("SysUpdateAggregate")))
        ' Two numeric columns still set the flag.
        orders.Select(0, 1, 2, 2)
        Host.Raise(Code.Assembly, "AbeaMMRNWWwcstH9j", New TableEventArgs(orders))
        Assert.True(CBool(Vars("SysUpdateAggregate")))
        ' Adding the date column clears the message and the flag at once.
        orders.Select(0, 1, 2, 3)
        Host.Raise(Code.Assembly, "AbeaMMRNWWwcstH9j", New TableEventArgs(orders))
        Assert.Equal("", RibbonMenu.StatusBar.Message3)
        Assert.False(CBool(Vars("SysUpdateAggregate")))
        orders.Sort = ""
        orders.Filter = "1 = 0"
        orders.ApplyFilter = False
        orders.CanUndo = False
        MyTimers.Pause = True
        Run("AugGTbz9qun1F5hl9")
        Assert.False(CType(common("SortAndFilter")("Toggle"), RibbonMenu.ToggleButton).Pressed)
        Assert.False(common("SortAndFilter")("Filter").Enabled)
        Assert.True(CType(RibbonTabs("Project")("Timers")("Pause"), RibbonMenu.ToggleButton).Pressed)
        Assert.False(QAT.Items("Undo").Enabled)
        ' This handler only raises the flag that asks for the print information to be updated.
        Run("A0R8veOoqKtsESHTW")
        Assert.True(CBool(Vars("SysUpdatePrintInfo")))
    End Sub

    <Fact>
    Public Sub RibbonFitsANarrowScreenAndTheRangeMenuGetsTheCellCommandsOnce()
        ' A 1024-pixel working area at 120 DPI counts as narrow.
        SysInfo.WorkingAreaWidth = 1024
        SysInfo.ScreenDpiX = 120
        Run("AfemUMx750o4huKkE")
        ' On a narrow screen the statistic label is shortened and several groups are hidden.
        Assert.Equal("数据 统计", RibbonTabs("Common")("Statisic")("Statistic").Text)
        Assert.False(RibbonTabs("Project")("Timers").Visible OrElse RibbonTabs("Project")("Watcher").Visible OrElse RibbonTabs("Common")("QuickStatistic").Visible)
        Assert.False(RibbonTabs("Print")("DirectPrint")("QuickPrint").Visible)
        ' A second run must not add the cell commands to the Range menu again: it still holds 8,
        ' and they are the Cell menu's own items.
        Run("AfemUMx750o4huKkE")
        Dim range As RibbonMenu.ContextMenu = ContextMenus.Items("Range")
        Assert.Equal(8, range.Items.Count)
        Assert.Same(ContextMenus.Items("Cell")("UnSort"), range("UnSort"))
        ' The ribbon is rebuilt before each new screen size, so items hidden by the narrow layout
        ' start visible again.
        BuildRibbon()
        SysInfo.WorkingAreaWidth = 1280
        SysInfo.ScreenDpiX = 96
        Run("AfemUMx750o4huKkE")
        ' At 1280 pixels and 96 DPI the groups stay visible, but the merge toggle is hidden and
        ' the Other menu shows its arrow.
        Assert.True(RibbonTabs("Common")("Data")("Other").ArrowVisible)
        Assert.True(RibbonTabs("Common")("QuickStatistic").Visible AndAlso RibbonTabs("Project")("Timers").Visible)
        Assert.False(RibbonTabs("Common")("QuickStatistic")("ToggleMergeMode").Visible)
        BuildRibbon()
        SysInfo.WorkingAreaWidth = 1366
        SysInfo.ScreenDpiX = 120
        Run("AfemUMx750o4huKkE")
        Assert.True(RibbonTabs("Common")("QuickStatistic").Visible AndAlso RibbonTabs("Project")("Watcher").Visible)
        Assert.False(RibbonTabs("Common")("QuickStatistic")("ToggleMergeMode").Visible)
    End Sub

    <Fact>
    Public Sub ContextMenusShowDockSettingsForRelationsAndFilterWithACurrentRow()
        Dim menu As New RibbonMenu.ContextMenu
        For Each name As String In {"DockSetting", "Filter", "Load"}
            menu.Items.Add(Of RibbonMenu.ContextCommand)(name)
        Next
        orders.IsChild = True
        ' For a child table, dock settings and Load are shown, and Filter is enabled while there
        ' is a current row.
        Open(menu, "APYkouZdEqFHrgSX9")
        Assert.True(menu("DockSetting").Visible AndAlso menu("Filter").Enabled AndAlso menu("Load").Visible)
        orders.IsChild = False
        orders.IsRelation = True
        ' With every row filtered out there is no current row, so Filter is disabled, and a
        ' relation table hides Load.
        orders.Filter = "1 = 0"
        menu.Open()
        Assert.False(menu("DockSetting").Visible)
        Assert.False(menu("Filter").Enabled OrElse menu("Load").Visible)
        ' The other handler shows dock settings for a relation table.
        Open(menu, "AJFUu6cZopgiCGJQX")
        Assert.True(menu("DockSetting").Visible)
    End Sub
End Class
