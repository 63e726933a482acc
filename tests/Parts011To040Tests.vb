Imports Foxtable
Imports Xunit

''' <summary>A control event handler that the host's part binds a button to, counting its clicks.</summary>
Public Module ClickCounter
    Public Clicks As Integer

    Public Sub CountClick(ByVal e As ControlEventArgs)
        Clicks += 1
    End Sub

    ''' <summary>Adds a button whose Click runs CountClick, and starts the count afresh.</summary>
    Public Sub CountingButton(ByVal f As WinForm.Form, ByVal name As String)
        Host.LoadPart("Tests")
        f.Controls.Add(Of WinForm.Button)(name).Bind("Click", "CountClick")
        Clicks = 0
    End Sub
End Module

Public Class Part011Tests
    Private ReadOnly flow As Table
    Private Shared ReadOnly cols As String = "belongedYear, belongedMonth, province, firstSalor, secondSalor, thirdSalor, cd1Num, cd2Num, cd3Num, cd4Num, cd5Num, cCusCode, cCusType, moneyTotal, moneyTotalFinal, cd1Price, cd2Price, cd3Price, cd4Price, cd5Price, source, status, endName, back1, back2, back3, back4, back5, backMoneyTotal, hospitalCode, cRemark, city"

    Public Sub New()
        Start("011_My")
        Exec("create table 流向 (" & cols & ")",
             "insert into 流向 (belongedYear, belongedMonth, province, city, firstSalor, secondSalor, thirdSalor, cCusCode, cCusType, status) values " &
             "(2024, 5, '浙江', '杭州', '甲', '乙', '丙', 'C1', '直供', '红冲'), (2024, 6, '安徽', '合肥', '丁', '戊', '己', 'C2', '分销', '正常')")
        For Each f As String In {"流向", "商务模块_客户数据", "商务模块_流向数据新_查询流向明细"}
            Forms.Add(f)
        Next
        flow = Grid("流向_Table1", "Select * From 流向", "011_My")
    End Sub

    <Fact>
    Public Sub DrawCellMarksTotalsDirectCustomersAndReversedRows()
        Assert.Equal("扣除返利合计", StyleOf(flow, 0, "moneyTotalFinal"))
        Assert.Equal("直供", StyleOf(flow, 1, "cCusType"))
        Assert.Equal("红冲", StyleOf(flow, 1, "province"))
        Assert.Null(StyleOf(flow, 0, "cCusType"))
        Assert.Null(StyleOf(flow, 0, "province"))
    End Sub

    <Fact>
    Public Sub AfterLoadSetsCaptionsWidthsAndSort()
        Assert.Equal("年", flow.Cols("belongedYear").Caption)
        Assert.Equal("扣除返利合计", flow.Cols("moneyTotalFinal").Caption)
        Assert.Equal("城市", flow.Header(31))
        Assert.Equal({"belongedYear", "belongedMonth", "province", "city"}, flow.ColWidths.Keys.Take(4))
        Assert.False(flow.ColWidths.ContainsKey("cCusCode"))
        Assert.Equal("安徽", flow.Current("province"))
        Exec("delete from 流向")
        flow.DataTable.Load()
        Assert.Null(flow.Current)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheCustomerOrTheFlowDetail()
        Forms("商务模块_客户数据").Show()
        Host.Raise(flow, "DoubleClick", Cell(flow, 1, "firstSalor"))
        Assert.Equal("C1", Vars("窗口传递参数文本"))
        Assert.True(Forms("商务模块_客户数据").Opened)
        Host.Raise(flow, "DoubleClick", Cell(flow, 0, "endName"))
        Assert.Equal("2024|6|丁|戊|己", Vars("窗口传递参数文本"))
        Assert.True(Forms("商务模块_流向数据新_查询流向明细").Opened)
    End Sub
End Class

Public Class Part012And032Tests
    Private Const Columns As String = "wId integer, cInvId integer, cInvName text, cInvNum real, cInvUnit text, cInvNum2 real, cInvUnit2 text, cInvUnit2Num integer, beBatch text, batchNum text, inspectionStatus text, fileId integer, 物料图片 text"

    Private Function Stock(ByVal part As String) As Table
        Start(part)
        Exec("create table 库存 (" & Columns & ")",
             "insert into 库存 values (1, 10, '试剂', 25, '箱', 25, '盒', 12, '是', 'B''1', '待验', 0, ''), (2, 20, '耗材', 3.5, '袋', 0, '', 0, '否', '', '合格', 9, '')")
        For Each f As String In {"库存", "物料管理_库存管理_库存变动记录", "物料管理_物料卡片", "通用窗口_图片查看"}
            Forms.Add(f)
        Next
        Forms("库存").Show()
        Return Grid("库存_Table1", "Select * From 库存", part)
    End Function

    <Theory, InlineData("012_part"), InlineData("032_My")>
    Public Sub DrawCellStylesNameQuantityAndBatch(ByVal part As String)
        Dim t As Table = Stock(part)
        Assert.Equal("名称", StyleOf(t, 0, "cInvName"))
        Assert.Equal("数量", StyleOf(t, 0, "cInvNum"))
        Assert.Equal("批次相关", StyleOf(t, 0, "beBatch"))
        Assert.Null(StyleOf(t, 1, "beBatch"))
    End Sub

    <Theory, InlineData("012_part"), InlineData("032_My")>
    Public Sub AfterLoadSplitsTheQuantityIntoLargeAndSmallUnitsOnce(ByVal part As String)
        Dim t As Table = Stock(part)
        Assert.Equal("2箱1盒", t.Rows(0)("数量解析"))
        Assert.Equal("3.5袋", t.Rows(1)("数量解析"))
        Assert.Equal(300, t.ColWidths("cInvName"))
        Assert.False(t.ColWidths.ContainsKey("wKeeperName"))
        t.DataTable.Load()
        Assert.Equal("2箱1盒", t.Rows(0)("数量解析"))
    End Sub

    <Theory, InlineData("012_part"), InlineData("032_My")>
    Public Sub DoubleClickOpensTheStockLogOrTheMaterialCard(ByVal part As String)
        Dim t As Table = Stock(part)
        Host.Raise(t, "DoubleClick", Cell(t, 0, "cInvNum"))
        Assert.Equal("1|10|B'1", Vars("窗口传递参数文本"))
        Assert.True(Forms("物料管理_库存管理_库存变动记录").Opened)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "cInvNum"))
        Assert.Equal("2|20", Vars("窗口传递参数文本"))
        Host.Raise(t, "DoubleClick", Cell(t, 1, "cInvName"))
        Assert.Equal(20, Vars("窗口传递参数数字"))
        Assert.True(Forms("物料管理_物料卡片").Opened)
        Assert.True(Forms("物料管理_库存管理_库存变动记录").Opened)
    End Sub

    <Fact>
    Public Sub InspectionStatusPictureColumnAndThePictureViewer()
        Dim t As Table = Stock("032_My")
        Assert.Equal("待验未放行", StyleOf(t, 0, "inspectionStatus"))
        Assert.Equal("合格已放行", StyleOf(t, 1, "inspectionStatus"))
        Assert.Equal(100, t.ColWidths("inspectionStatus"))
        Assert.False(t.ColWidths.ContainsKey("物料图片"))
        Assert.Equal({"暂无图片！"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "物料图片"))))
        Assert.False(Forms("通用窗口_图片查看").Opened)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "物料图片"))
        Assert.Equal("fileId", Vars("通用模块_传递数据来源字段"))
        Assert.Equal(9, Vars("窗口传递参数数字"))
        Assert.True(Forms("通用窗口_图片查看").Opened)
    End Sub
End Class

Public Class Part013And019Tests
    Private Function Departments(ByVal part As String) As Table
        Start(part)
        Exec("create table 科室 (id integer, hospitalId integer, officeId integer, fullname text, bePrimary integer)",
             "insert into 科室 values (17, 3, 17, '甲院内科', 1), (18, 3, 18, '甲院外科', 0)",
             "create table 记录 (officeId integer, beDel integer, 内容 text)",
             "insert into 记录 values (17, 0, 'a'), (17, 1, 'b'), (18, 0, 'c')")
        For Each f As String In {"市场", "市场管理_新增编辑科室", "市场管理_新增编辑医院"}
            Forms.Add(f)
        Next
        Forms("市场").Show()
        Grid("市场_Table3", "Select * From 记录")
        Grid("市场_Table66", "Select * From 记录")
        Return Grid("市场_Table1", "Select * From 科室", part)
    End Function

    <Theory, InlineData("013_part"), InlineData("019_My")>
    Public Sub PrimaryDepartmentsAreHighlighted(ByVal part As String)
        Dim t As Table = Departments(part)
        Assert.Equal("主科室", StyleOf(t, 0, "fullname"))
        Assert.Null(StyleOf(t, 1, "fullname"))
    End Sub

    <Theory, InlineData("013_part", "市场_Table3"), InlineData("019_My", "市场_Table66")>
    Public Sub ClickReloadsTheDepartmentsUndeletedRecords(ByVal part As String, ByVal detail As String)
        Dim t As Table = Departments(part)
        Host.Raise(t, "Click", Cell(t, 0, "fullname"))
        Assert.Equal({"a"}, Tables(detail).Rows.Select(Function(r) CStr(r("内容"))))
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheDepartmentEditorAndClosesThePage()
        Dim t As Table = Departments("013_part")
        Host.Raise(t, "DoubleClick", Cell(t, 0, "fullname"))
        Assert.Equal("编辑|3|17", Vars("窗口传递参数"))
        Assert.Equal(17L, Vars("窗口传递参数数字"))
        Assert.True(Forms("市场管理_新增编辑科室").Opened)
        Assert.False(Forms("市场").Opened)
        Dim menu As New BeforeShowContextMenuEventArgs(t)
        Host.Raise(t, "BeforeShowContextMenu", menu)
        Assert.True(menu.Cancel)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheHospitalOrTheDepartmentEditor()
        Dim t As Table = Departments("019_My")
        Host.Raise(t, "DoubleClick", Cell(t, 1, "fullname"))
        Assert.Equal("编辑|18", Vars("窗口传递参数"))
        Assert.True(Forms("市场管理_新增编辑医院").Opened)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "bePrimary"))
        Assert.Equal("编辑|18|18", Vars("窗口传递参数"))
        Assert.Equal(18L, Vars("窗口传递参数数字"))
        Assert.True(Forms("市场管理_新增编辑科室").Opened)
    End Sub
End Class

Public Class Part014And015Tests

    <Fact>
    Public Sub CustomerInfoFollowsTheHospitalAndLoadsItsRows()
        Start("014_part")
        Exec("create table 医院 (_Identify integer primary key, 终端医院名称 text)", "insert into 医院 (终端医院名称) values ('甲院'), ('O''Hara')",
             "create table 科室 (_Identify integer primary key, 终端医院名称 text, 科室名称 text)",
             "insert into 科室 (终端医院名称, 科室名称) values ('甲院', '内科'), ('O''Hara', '外科')")
        Forms.Add("销售模块_客户信息")
        Forms.Add("销售模块_客户信息_医院信息")
        Dim hospitals As Table = Grid("基础档案_终端医院", "Select * From 医院")
        Dim info As Table = Host.AddTable("销售模块_客户信息_Table1", hospitals.DataTable, "014_part")
        Dim rows As Table = Grid("销售模块_客户信息_Table2", "Select * From 科室")
        Dim cleared As Table = Grid("销售模块_客户信息_Table3", "Select * From 科室")
        info.Position = 1
        Assert.Equal(1, hospitals.Position)
        hospitals.Filter = "终端医院名称 = '甲院'"
        info.Position = 0
        info.Position = 1
        Assert.Equal(0, hospitals.Position)
        Host.Raise(info, "Click", Cell(info, 1, "终端医院名称"))
        Assert.Equal({"外科"}, rows.Rows.Select(Function(r) CStr(r("科室名称"))))
        Assert.Equal(0, cleared.Count)
        Host.Raise(info, "DoubleClick", Cell(info, 1, "_Identify"))
        Assert.True(Forms("销售模块_客户信息_医院信息").Opened)
    End Sub

    <Fact>
    Public Sub TheTableOfTheSameDataFollowsTheCurrentRow()
        Start("015_part")
        Exec("create table 计划 (_Identify integer primary key, 名称 text)", "insert into 计划 (名称) values ('a'), ('b'), ('c')")
        Dim plans As Table = Grid("计划", "Select * From 计划")
        plans.Sort = "_Identify desc"
        Dim bench As Table = Host.AddTable("工作台_Table1", plans.DataTable, "015_part")
        bench.Position = 0
        Assert.Equal(2, plans.Position)
        plans.Filter = "名称 <> 'b'"
        bench.Position = 1
        Assert.Equal("a", plans.Current("名称"))
    End Sub

    <Fact>
    Public Sub DoubleClickLoadsTheMissingPlanTablesAndOpensTheReview()
        Start("015_part")
        Exec("create table 销售模块_周计划表 (_Identify integer primary key, 周 text)", "insert into 销售模块_周计划表 (周) values ('w1'), ('w2')",
             "create table 销售模块_周计划明细表 (_Identify integer primary key, 内容 text)", "insert into 销售模块_周计划明细表 (内容) values ('x')")
        Forms.Add("销售模块_销售工作台_审核个人计划")
        Dim plans As Table = Grid("工作台", "Select * From 销售模块_周计划表", "015_part")
        Host.AddTable("销售模块_周计划表", "", "Select * From 销售模块_周计划表").DataTable.LoadFilter = "周 = 'w2'"
        DataTables("销售模块_周计划表").Load()
        Host.Raise(plans, "DoubleClick", Cell(plans, 0, "周"))
        Assert.Single(DataTables("销售模块_周计划表").DataRows)
        Assert.Equal("x", DataTables("销售模块_周计划明细表").DataRows(0)("内容"))
        Assert.True(Forms("销售模块_销售工作台_审核个人计划").Opened)
    End Sub
End Class

Public Class Part016To021Tests

    <Fact>
    Public Sub WarehouseStocktakeStylesCaptionEditorAndButton()
        Start("016_part")
        Exec("create table 仓库 (wId integer, wName text, 盘点日期 datetime)",
             "insert into 仓库 values (5, 'A', '" & Today.AddDays(-1).ToString("yyyy-MM-dd") & "'), (6, 'B', '" & Today.AddMonths(-2).ToString("yyyy-MM-dd") & "'), (7, 'C', null)")
        Dim f As WinForm.Form = Forms.Add("仓库管理")
        CountingButton(f, "button12")
        Dim editor As WinForm.Form = Forms.Add("仓库管理_新增编辑仓库")
        Grid("仓库管理_新增编辑仓库_Table1", "Select * From 仓库")
        Dim t As Table = Grid("仓库管理_Table1", "Select * From 仓库", "016_part")
        Assert.Equal("已盘点", StyleOf(t, 0, "wName"))
        Assert.Null(StyleOf(t, 1, "wName"))
        Assert.Null(StyleOf(t, 2, "wName"))
        Assert.Equal("仓库名称", t.Header(1))
        editor.Show()
        Host.Raise(t, "DoubleClick", Cell(t, 0, "wName"))
        Assert.Equal("编辑|5", Vars("窗口传递参数文本"))
        Assert.True(editor.Opened)
        Host.Raise(t, "Click", Cell(t, 0, "wName"))
        Assert.Equal(1, ClickCounter.Clicks)
    End Sub

    <Fact>
    Public Sub OrderTotalOfEnabledRowsAndSortByPaymentTime()
        Start("017_My")
        Exec("create table 订单 (订单金额 real, enable integer, 付款时间 datetime)",
             "insert into 订单 values (100, 1, '2024-03-01'), (50, 0, '2024-01-01'), (25.5, 1, '2024-02-01')")
        Forms.Add("订单").Controls.Add(Of WinForm.TextBox)("totalAmount")
        Dim t As Table = Grid("订单_Table1", "Select * From 订单", "017_My")
        Assert.Equal("125.5", Forms("订单").Controls("totalAmount").Text)
        Assert.Equal(#1/1/2024#, t.Rows(0)("付款时间"))
        Assert.Equal(#3/1/2024#, t.Rows(2)("付款时间"))
    End Sub

    <Fact>
    Public Sub DeviceLedgerStyles()
        Start("018_part")
        Dim stale As String = Now.AddMonths(-3).ToString("yyyy-MM-dd")
        Exec("create table 设备 (sType text, sSite text, sPower text, extend1 text, sStyleRemarks text, isIdle text, isUseful text, isLabeled text, lastConfirmTime datetime, other text)",
             "insert into 设备 values ('非固', '', '', '', '', '是', '维修中', '', null, '')",
             "insert into 设备 values ('固', '', '', '', '', '否', '正常', '有', '" & stale & "', '')",
             "insert into 设备 values ('固', '', '', '', '', '否', '正常', '无', '" & Today.ToString("yyyy-MM-dd") & "', '')")
        Dim t As Table = Grid("设备", "Select * From 设备", "018_part")
        Assert.Equal("非固", StyleOf(t, 0, "other"))
        Assert.Equal("可编辑", StyleOf(t, 0, "sSite"))
        Assert.Equal("可直接编辑", StyleOf(t, 1, "sPower"))
        Assert.Equal("可直接编辑", StyleOf(t, 1, "extend1"))
        Assert.Equal("可直接编辑", StyleOf(t, 1, "sStyleRemarks"))
        Assert.Equal("闲置", StyleOf(t, 0, "isIdle"))
        Assert.Equal("无法使用", StyleOf(t, 0, "isUseful"))
        Assert.Equal("无标签", StyleOf(t, 0, "isLabeled"))
        Assert.Equal("无标签", StyleOf(t, 2, "isLabeled"))
        Assert.Equal("可直接编辑", StyleOf(t, 1, "isLabeled"))
        Assert.Equal("未确认", StyleOf(t, 0, "lastConfirmTime"))
        Assert.Equal("未确认", StyleOf(t, 1, "lastConfirmTime"))
        Assert.Equal("可直接编辑", StyleOf(t, 2, "lastConfirmTime"))
    End Sub

    <Fact>
    Public Sub AssetListCaptions()
        Start("020_part")
        Exec("create table 资产 (sAssetName, sAssetNum, sCardNum, sDeptNames, sDeptNum, sStyle, sSite, sKeeper, dblValueAndTax, dStartdate, sUnit, sNum, cMakerName, cVenName, sRemark, sCompanyName, sDeviceNum, sFirstDutyName, createTime, sState, sSiteId, sProductNum)")
        Dim t As Table = Grid("资产", "Select * From 资产", "020_part")
        Assert.Equal("固定资产名称", t.Header(0))
        Assert.Equal("存放位置", t.Header(20))
        Assert.Equal("出厂编号", t.Header(21))
    End Sub

    <Fact>
    Public Sub ManagementBonusStylesDrillDownAndDetail()
        Start("021_part")
        Exec("create table 奖金 (id integer, dataType text, balance real, staffId text, staffName text, belongedYear integer, quarter integer)",
             "insert into 奖金 values (4, '补算', 10, 'S1', '甲', 2024, 2), (5, '正常', 20, 'S2', '乙', 2024, 3)",
             "create table 明细 (mainId integer, 内容 text)", "insert into 明细 values (4, 'a'), (5, 'b')")
        For Each f As String In {"管理奖", "销售模块_管理奖调整", "销售模块_管理奖_季度市场变化"}
            Forms.Add(f)
        Next
        Dim detail As Table = Grid("管理奖_Table2", "Select * From 明细")
        Dim t As Table = Grid("管理奖_Table1", "Select * From 奖金", "021_part")
        Assert.Equal("补算", StyleOf(t, 0, "dataType"))
        Assert.Null(StyleOf(t, 0, "balance"))
        Assert.Null(StyleOf(t, 1, "dataType"))
        Host.Raise(t, "DoubleClick", Cell(t, 0, "dataType"))
        Assert.False(Forms("销售模块_管理奖调整").Opened)
        Host.Raise(t, "DoubleClick", Cell(t, 0, "balance"))
        Assert.Equal(4L, Vars("窗口传递参数数字"))
        Assert.True(Forms("销售模块_管理奖调整").Opened)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "staffName"))
        Assert.Equal("2024|3|S2", Vars("窗口传递参数文本"))
        Assert.True(Forms("销售模块_管理奖_季度市场变化").Opened)
        Host.Raise(t, "Click", Cell(t, 1, "id"))
        Assert.Equal({"b"}, detail.Rows.Select(Function(r) CStr(r("内容"))))
    End Sub
End Class

Public Class Part022Tests
    Private ReadOnly pay As Table

    Public Sub New()
        Start("022_part")
        Exec("create table 工资 (beLocked integer, staffStatus text, wageSuggestion text, calWorkDaysNum integer, absentDeduction real, reward real, sickDaysNum real, allowance real, remarks text, bankName text)",
             "insert into 工资 values (1, '在职', '', 22, 0, 0, 0, 0, '', '')",
             "insert into 工资 values (0, '离职', '暂缓', 20, 0, -3, 2, 0, '', '未发放')",
             "insert into 工资 values (0, '', '', 23, 0, 5, 0, 0, '', '')")
        Dim f As WinForm.Form = Forms.Add("工资")
        f.Controls.Add(Of WinForm.TextBox)("应出勤天数").Value = 22
        f.Controls.Add(Of WinForm.TextBox)("label3")
        pay = Grid("工资_Table1", "Select * From 工资", "022_part")
    End Sub

    <Fact>
    Public Sub DrawCellStylesLockedStatusAttendanceAndMoney()
        Assert.Equal("已锁定", StyleOf(pay, 0, "remarks"))
        Assert.Equal("已锁定", StyleOf(pay, 0, "staffStatus"))
        Assert.Equal("白色字体", StyleOf(pay, 0, "reward"))
        Assert.Equal("离职", StyleOf(pay, 1, "staffStatus"))
        Assert.Null(StyleOf(pay, 2, "staffStatus"))
        Assert.Equal("暂缓", StyleOf(pay, 1, "wageSuggestion"))
        Assert.Equal("不满勤", StyleOf(pay, 1, "calWorkDaysNum"))
        Assert.Equal("超勤", StyleOf(pay, 2, "calWorkDaysNum"))
        Assert.Equal("已锁定", StyleOf(pay, 0, "calWorkDaysNum"))
        Assert.Equal("可双击", StyleOf(pay, 2, "absentDeduction"))
        Assert.Equal("大于零", StyleOf(pay, 1, "reward"))
        Assert.Equal("大于零", StyleOf(pay, 2, "reward"))
        Assert.Equal("红色底", StyleOf(pay, 1, "bankName"))
        Assert.Null(StyleOf(pay, 2, "bankName"))
    End Sub

    <Fact>
    Public Sub EditGuardRefusesLockedRowsOtherColumnsAndNonNumbers()
        Dim prepare = Function(row As Integer, col As String) As Boolean
                          Dim e As RowColEventArgs = Cell(pay, row, col)
                          Host.Raise(pay, "PrepareEdit", e)
                          Return e.Cancel
                      End Function
        Assert.True(prepare(0, "remarks"))
        Assert.False(prepare(1, "remarks"))
        Assert.True(prepare(1, "reward"))
        Dim validate = Function(col As String, text As String) As Boolean
                           Dim e As New ValidateEditEventArgs(pay, 1, col, text)
                           Host.Raise(pay, "ValidateEdit", e)
                           Return e.Cancel
                       End Function
        Assert.False(validate("allowance", "-12.5"))
        Assert.True(validate("allowance", "abc"))
        Assert.True(validate("allowance", ""))
        Assert.False(validate("remarks", "abc"))
    End Sub

    <Fact>
    Public Sub AfterFilterShowsTheHeadCount()
        pay.Filter = "beLocked = 0"
        Host.Raise(pay, "AfterFilter", New FilterEventArgs(pay))
        Assert.Equal("当前表格共有2人", Forms("工资").Controls("label3").Text)
    End Sub
End Class
