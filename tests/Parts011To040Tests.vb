Imports Foxtable
Imports Xunit

''' <summary>A control event handler that the host's part binds a button to, counting its clicks.</summary>
Public Module ClickCounter
    ''' <summary>
    ''' Shared by every test that calls CountingButton. It is reset there, so read it only after
    ''' that call.
    ''' </summary>
    Public Clicks As Integer

    ''' <summary>
    ''' Bound by name from CountingButton; each Click raised on the button adds one.
    ''' </summary>
    Public Sub CountClick(ByVal e As ControlEventArgs)
        Clicks += 1
    End Sub

    ''' <summary>Adds a button whose Click runs CountClick, and starts the count afresh.</summary>
    Public Sub CountingButton(ByVal f As WinForm.Form, ByVal name As String)
        ' Loads the Tests part before the button is bound to CountClick by name.
        Host.LoadPart("Tests")
        f.Controls.Add(Of WinForm.Button)(name).Bind("Click", "CountClick")
        ' Reset after binding, so the count covers only clicks made by the test that follows.
        Clicks = 0
    End Sub
End Module

Public Class Part011Tests
    Private ReadOnly flow As Table
    ''' <summary>
    ''' Thirty-two columns. city, the last one at index 31, is expected to get the caption 城市.
    ''' </summary>
    Private Shared ReadOnly cols As String = "belongedYear, belongedMonth, province, firstSalor, secondSalor, thirdSalor, cd1Num, cd2Num, cd3Num, cd4Num, cd5Num, cCusCode, cCusType, moneyTotal, moneyTotalFinal, cd1Price, cd2Price, cd3Price, cd4Price, cd5Price, source, status, endName, back1, back2, back3, back4, back5, backMoneyTotal, hospitalCode, cRemark, city"

    Public Sub New()
        Start("011_My")
        ' The May 浙江 row is a reversed (红冲) direct-supply row; the June 安徽 row is normal
        ' distribution. After loading, the June row sorts first, so grid row 0 is 安徽 and row 1 is
        ' 浙江.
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
        ' moneyTotalFinal is styled on row 0. The direct-supply and reversal styles land only on
        ' row 1, the 浙江 row.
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
        ' Widths are set for the first four columns, in this order; cCusCode gets none.
        Assert.Equal({"belongedYear", "belongedMonth", "province", "city"}, flow.ColWidths.Keys.Take(4))
        Assert.False(flow.ColWidths.ContainsKey("cCusCode"))
        Assert.Equal("安徽", flow.Current("province"))
        ' Reloading an empty table leaves no current row at all.
        Exec("delete from 流向")
        flow.DataTable.Load()
        Assert.Null(flow.Current)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheCustomerOrTheFlowDetail()
        Forms("商务模块_客户数据").Show()
        ' Row 1's firstSalor passes customer code C1 and opens the customer form. endName on row 0
        ' passes year, month and the three salesmen joined by bars.
        Host.Raise(flow, "DoubleClick", Cell(flow, 1, "firstSalor"))
        Assert.Equal("C1", Vars("窗口传递参数文本"))
        Assert.True(Forms("商务模块_客户数据").Opened)
        Host.Raise(flow, "DoubleClick", Cell(flow, 0, "endName"))
        Assert.Equal("2024|6|丁|戊|己", Vars("窗口传递参数文本"))
        Assert.True(Forms("商务模块_流向数据新_查询流向明细").Opened)
    End Sub
End Class

Public Class Part012And032Tests
    ''' <summary>
    ''' Both parts under test share this schema, so each theory case runs against identical data.
    ''' </summary>
    Private Const Columns As String = "wId integer, cInvId integer, cInvName text, cInvNum real, cInvUnit text, cInvNum2 real, cInvUnit2 text, cInvUnit2Num integer, beBatch text, batchNum text, inspectionStatus text, fileId integer, 物料图片 text"

    Private Function Stock(ByVal part As String) As Table
        Start(part)
        ' Item 10 has quantity 25 at 12 盒 per 箱, batch B'1 and a pending inspection. Item 20 has
        ' no second unit and fileId 9.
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
        ' 25 at 12 per 箱 splits as 2 × 12 + 1, giving 2箱1盒. With no second unit, 3.5 stays whole
        ' and keeps its unit.
        Assert.Equal("2箱1盒", t.Rows(0)("数量解析"))
        Assert.Equal("3.5袋", t.Rows(1)("数量解析"))
        Assert.Equal(300, t.ColWidths("cInvName"))
        Assert.True(t.Cols("batchNum").Visible)
        ' A second load must not split the text again, so the value is still 2箱1盒.
        t.DataTable.Load()
        Assert.Equal("2箱1盒", t.Rows(0)("数量解析"))
    End Sub

    <Theory, InlineData("012_part"), InlineData("032_My")>
    Public Sub DoubleClickOpensTheStockLogOrTheMaterialCard(ByVal part As String)
        Dim t As Table = Stock(part)
        Host.Raise(t, "DoubleClick", Cell(t, 0, "cInvNum"))
        ' wId, cInvId and batchNum are joined by bars. The second row is not batch-managed and has
        ' an empty batch, so it passes only wId and cInvId.
        Assert.Equal("1|10|B'1", Vars("窗口传递参数文本"))
        Assert.True(Forms("物料管理_库存管理_库存变动记录").Opened)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "cInvNum"))
        Assert.Equal("2|20", Vars("窗口传递参数文本"))
        Host.Raise(t, "DoubleClick", Cell(t, 1, "cInvName"))
        ' The name column passes cInvId as a number and opens the material card. The log form
        ' opened earlier stays open.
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
        Assert.True(t.Cols("物料图片").Visible)
        ' fileId 0 stops at a message and leaves the viewer closed. fileId 9 passes the source
        ' field name and the id.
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
        ' Both departments belong to hospital 3, and only 17 is primary. Of 17's two records, b is
        ' marked deleted.
        Exec("create table 科室 (id integer, hospitalId integer, officeId integer, fullname text, bePrimary integer)",
             "insert into 科室 values (17, 3, 17, '甲院内科', 1), (18, 3, 18, '甲院外科', 0)",
             "create table 记录 (officeId integer, beDel integer, 内容 text)",
             "insert into 记录 values (17, 0, 'a'), (17, 1, 'b'), (18, 0, 'c')")
        For Each f As String In {"市场", "市场管理_新增编辑科室", "市场管理_新增编辑医院"}
            Forms.Add(f)
        Next
        Forms("市场").Show()
        ' Part 013 reloads 市场_Table3 and part 019 reloads 市场_Table66, so both grids are created
        ' for either case.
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
        ' Only department 17's undeleted record a remains.
        Assert.Equal({"a"}, Tables(detail).Rows.Select(Function(r) CStr(r("内容"))))
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheDepartmentEditorAndClosesThePage()
        Dim t As Table = Departments("013_part")
        Host.Raise(t, "DoubleClick", Cell(t, 0, "fullname"))
        ' Part 013 passes mode, hospitalId 3 and 17 joined by bars, plus 17 as a number, then
        ' closes the page.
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
        ' On the same row, part 019 opens a different editor per column. fullname opens the
        ' hospital editor with one number; bePrimary opens the department editor with two.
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
        ' Shares the hospitals DataTable, so both grids are views of the same rows.
        Dim info As Table = Host.AddTable("销售模块_客户信息_Table1", hospitals.DataTable, "014_part")
        Dim rows As Table = Grid("销售模块_客户信息_Table2", "Select * From 科室")
        Dim cleared As Table = Grid("销售模块_客户信息_Table3", "Select * From 科室")
        info.Position = 1
        ' Row 1 in the info view (O'Hara) moves the hospitals view to O'Hara as well.
        Assert.Equal(1, hospitals.Position)
        hospitals.Filter = "终端医院名称 = '甲院'"
        info.Position = 0
        ' O'Hara is filtered out of the hospitals view, so that view keeps 甲院 at position 0
        ' instead of moving.
        info.Position = 1
        Assert.Equal(0, hospitals.Position)
        info.Filter = "_Identify is null"
        ' An empty view has no row to follow, so hospitals stays put.
        info.Position = 0
        Assert.Equal(0, hospitals.Position)
        info.Filter = ""
        info.Position = 1
        Host.Raise(info, "Click", Cell(info, 1, "终端医院名称"))
        Assert.Equal({"外科"}, rows.Rows.Select(Function(r) CStr(r("科室名称"))))
        ' The click reloads Table2 with O'Hara's 外科 and empties Table3, which started with both
        ' departments.
        Assert.Equal(0, cleared.Count)
        Host.Raise(info, "DoubleClick", Cell(info, 1, "_Identify"))
        Assert.True(Forms("销售模块_客户信息_医院信息").Opened)
    End Sub

    <Fact>
    Public Sub TheTableOfTheSameDataFollowsTheCurrentRow()
        Start("015_part")
        Exec("create table 计划 (_Identify integer primary key, 名称 text)", "insert into 计划 (名称) values ('a'), ('b'), ('c')")
        Dim plans As Table = Grid("计划", "Select * From 计划")
        ' Sorted descending, so the bench's row 0 (_Identify 1, a) sits at position 2 in plans.
        plans.Sort = "_Identify desc"
        Dim bench As Table = Host.AddTable("工作台_Table1", plans.DataTable, "015_part")
        bench.Position = 0
        Assert.Equal(2, plans.Position)
        plans.Filter = "名称 <> 'b'"
        ' Bench row 1 is b, which the filter hides in plans, so plans stays on a.
        bench.Position = 1
        Assert.Equal("a", plans.Current("名称"))
        bench.Filter = "_Identify is null"
        bench.Position = 0
        Assert.Equal("a", plans.Current("名称"))
    End Sub

    <Fact>
    Public Sub DoubleClickLoadsTheMissingPlanTablesAndOpensTheReview()
        Start("015_part")
        Exec("create table 销售模块_周计划表 (_Identify integer primary key, 周 text)", "insert into 销售模块_周计划表 (周) values ('w1'), ('w2')",
             "create table 销售模块_周计划明细表 (_Identify integer primary key, 内容 text)", "insert into 销售模块_周计划明细表 (内容) values ('x')")
        Forms.Add("销售模块_销售工作台_审核个人计划")
        Dim plans As Table = Grid("工作台", "Select * From 销售模块_周计划表", "015_part")
        ' Pre-loads the weekly plan table with w2 only; the detail table is not added beforehand.
        Host.AddTable("销售模块_周计划表", "", "Select * From 销售模块_周计划表").DataTable.LoadFilter = "周 = 'w2'"
        DataTables("销售模块_周计划表").Load()
        Host.Raise(plans, "DoubleClick", Cell(plans, 0, "周"))
        ' The existing table still holds a single row. The detail table, absent before, now exists
        ' with its row x.
        Assert.Single(DataTables("销售模块_周计划表").DataRows)
        Assert.Equal("x", DataTables("销售模块_周计划明细表").DataRows(0)("内容"))
        Assert.True(Forms("销售模块_销售工作台_审核个人计划").Opened)
    End Sub
End Class

Public Class Part016To021Tests

    <Fact>
    Public Sub WarehouseStocktakeStylesCaptionEditorAndButton()
        Start("016_part")
        ' Stocktake dates are yesterday, two months ago and none; only the first is styled 已盘点.
        Exec("create table 仓库 (wId integer, wName text, 盘点日期 datetime)",
             "insert into 仓库 values (5, 'A', '" & Today.AddDays(-1).ToString("yyyy-MM-dd") & "'), (6, 'B', '" & Today.AddMonths(-2).ToString("yyyy-MM-dd") & "'), (7, 'C', null)")
        Dim f As WinForm.Form = Forms.Add("仓库管理")
        ' A Click on a grid row is expected to click button12 exactly once.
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
        ' Sorted ascending by payment time: January first, March last.
        Assert.Equal(#1/1/2024#, t.Rows(0)("付款时间"))
        Assert.Equal(#3/1/2024#, t.Rows(2)("付款时间"))
    End Sub

    <Fact>
    Public Sub DeviceLedgerStyles()
        Start("018_part")
        Dim stale As String = Now.AddMonths(-3).ToString("yyyy-MM-dd")
        ' Row 0 is non-fixed, idle, under repair, unlabelled and never confirmed. Row 1 is fixed,
        ' labelled 有 and confirmed three months ago. Row 2 is fixed, labelled 无 and confirmed
        ' today.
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
        ' An empty label and 无 both count as unlabelled; 有 gets the editable style.
        Assert.Equal("无标签", StyleOf(t, 2, "isLabeled"))
        Assert.Equal("可直接编辑", StyleOf(t, 1, "isLabeled"))
        Assert.Equal("未确认", StyleOf(t, 0, "lastConfirmTime"))
        ' A null confirmation and a three-month-old one are both styled 未确认; today's is not.
        Assert.Equal("未确认", StyleOf(t, 1, "lastConfirmTime"))
        Assert.Equal("可直接编辑", StyleOf(t, 2, "lastConfirmTime"))
    End Sub

    <Fact>
    Public Sub AssetListCaptions()
        Start("020_part")
        ' Twenty-two untyped columns. sSiteId at index 20 and sProductNum at index 21 are the last
        ' two captions checked.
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
        ' On a 补算 row, dataType is styled but double-clicking it opens nothing. balance opens the
        ' adjustment form with id 4.
        Host.Raise(t, "DoubleClick", Cell(t, 0, "dataType"))
        Assert.False(Forms("销售模块_管理奖调整").Opened)
        Host.Raise(t, "DoubleClick", Cell(t, 0, "balance"))
        Assert.Equal(4L, Vars("窗口传递参数数字"))
        Assert.True(Forms("销售模块_管理奖调整").Opened)
        Host.Raise(t, "DoubleClick", Cell(t, 1, "staffName"))
        ' staffName on row 1 passes year, quarter and staffId joined by bars.
        Assert.Equal("2024|3|S2", Vars("窗口传递参数文本"))
        Assert.True(Forms("销售模块_管理奖_季度市场变化").Opened)
        Host.Raise(t, "Click", Cell(t, 1, "id"))
        ' The click loads only the detail rows whose mainId equals the clicked id 5.
        Assert.Equal({"b"}, detail.Rows.Select(Function(r) CStr(r("内容"))))
    End Sub
End Class

Public Class Part022Tests
    Private ReadOnly pay As Table

    Public Sub New()
        Start("022_part")
        ' Row 0 is locked. Row 1 has left, is deferred, worked 20 days, has sick days and a bank
        ' note. Row 2 worked 23 days.
        Exec("create table 工资 (beLocked integer, staffStatus text, wageSuggestion text, calWorkDaysNum integer, absentDeduction real, reward real, sickDaysNum real, allowance real, remarks text, bankName text)",
             "insert into 工资 values (1, '在职', '', 22, 0, 0, 0, 0, '', '')",
             "insert into 工资 values (0, '离职', '暂缓', 20, 0, -3, 2, 0, '', '未发放')",
             "insert into 工资 values (0, '', '', 23, 0, 5, 0, 0, '', '')")
        Dim f As WinForm.Form = Forms.Add("工资")
        ' Required attendance is 22 days. 20 is styled 不满勤 and 23 is styled 超勤, while the locked
        ' row shows 已锁定 instead.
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
        ' Locked row 0 refuses remarks, which row 1 allows; row 1 refuses reward.
        Assert.True(prepare(0, "remarks"))
        Assert.False(prepare(1, "remarks"))
        Assert.True(prepare(1, "reward"))
        Dim validate = Function(col As String, text As String) As Boolean
                           Dim e As New ValidateEditEventArgs(pay, 1, col, text)
                           Host.Raise(pay, "ValidateEdit", e)
                           Return e.Cancel
                       End Function
        ' allowance accepts a negative decimal but refuses text and an empty entry; remarks takes
        ' any text.
        Assert.False(validate("allowance", "-12.5"))
        Assert.True(validate("allowance", "abc"))
        Assert.True(validate("allowance", ""))
        Assert.False(validate("remarks", "abc"))
    End Sub

    <Fact>
    Public Sub AfterFilterShowsTheHeadCount()
        pay.Filter = "beLocked = 0"
        ' Two unlocked rows remain after the filter.
        Assert.Equal("当前表格共有2人", Forms("工资").Controls("label3").Text)
    End Sub
End Class

Public Class Part026To030Tests

    <Fact>
    Public Sub LeaveRemainingAnniversaryStylesAndViewer()
        Start("026_My")
        Dim lastMonth As String = Today.AddMonths(-1).ToString("yyyy-MM-dd")
        ' Remaining leave is 10 − 3 = 7 on row 0, while row 1's −1 − 3 comes out as 0. The rows
        ' also cover a leaver, a start last month, and a one-year date that is already set.
        Exec("create table 假期 (员工编号 text, 年度 integer, 雇佣状态 text, 年假天数 integer, 年假合计天数 integer, 年假剩余天数 integer, 开始工作日期 datetime, 工作满一年日 datetime)",
             "insert into 假期 values ('E1', 2024, '离职', 10, 3, null, '2020-03-01', null)",
             "insert into 假期 values ('E2', 2024, '在职', -1, 3, null, '2020-03-01', null)",
             "insert into 假期 values ('E3', 2024, '在职', 5, 0, null, '" & lastMonth & "', null)",
             "insert into 假期 values ('E4', 2024, '在职', 5, 0, null, '1899-12-31', '2001-01-01')")
        Forms.Add("假期管理")
        Forms.Add("假期管理_假期查看")
        Dim t As Table = Grid("假期管理_Table1", "Select * From 假期", "026_My")
        Assert.Equal(7L, t.Rows(0)("年假剩余天数"))
        Assert.Equal(0L, t.Rows(1)("年假剩余天数"))
        Assert.Equal("年假剩余列", StyleOf(t, 0, "年假剩余天数"))
        Assert.Equal("红色", StyleOf(t, 0, "雇佣状态"))
        Assert.Null(StyleOf(t, 1, "雇佣状态"))
        Assert.Null(StyleOf(t, 0, "工作满一年日"))
        ' A start of 2020-03-01 fills 2021-03-01. Row 3's existing 2001-01-01 is kept despite its
        ' own start date.
        Assert.Equal(#3/1/2021#, t.Rows(0)("工作满一年日"))
        Assert.Equal("红色", StyleOf(t, 1, "工作满一年日"))
        Assert.Equal("红色", StyleOf(t, 2, "工作满一年日"))
        Assert.Null(StyleOf(t, 3, "工作满一年日"))
        Assert.Equal(#1/1/2001#, t.Rows(3)("工作满一年日"))
        Host.Raise(t, "DoubleClick", Cell(t, 0, "员工编号"))
        ' The employee id and a year filter are joined by a bar.
        Assert.Equal("E1|annualYear = 2024", Vars("窗口传递参数文本"))
        Assert.True(Forms("假期管理_假期查看").Opened)
    End Sub

    <Fact>
    Public Sub ClickCopiesTheColumnConfigIntoTheEditor()
        Start("027_part")
        ' 是否默认 1 checks RadioButton1. 0 checks RadioButton2 and clears RadioButton1.
        Exec("create table 配置 (标题 text, 数据列 text, 是否默认 integer)", "insert into 配置 values ('甲', 'a', 1), ('乙', 'b', 0)")
        Dim f As WinForm.Form = Forms.Add("配置")
        f.Controls.Add(Of WinForm.TextBox)("标题")
        f.Controls.Add(Of WinForm.TextBox)("显示列名")
        f.Controls.Add(Of WinForm.RadioButton)("RadioButton1")
        f.Controls.Add(Of WinForm.RadioButton)("RadioButton2")
        Dim t As Table = Grid("配置_Table1", "Select * From 配置", "027_part")
        Host.Raise(t, "Click", Cell(t, 0, "标题"))
        Assert.Equal("甲", f.Controls("标题").Text)
        Assert.Equal("a", f.Controls("显示列名").Text)
        Assert.True(f.Controls("RadioButton1").Checked)
        Host.Raise(t, "Click", Cell(t, 1, "标题"))
        Assert.Equal("b", f.Controls("显示列名").Text)
        Assert.True(f.Controls("RadioButton2").Checked)
        Assert.False(f.Controls("RadioButton1").Checked)
    End Sub

    <Fact>
    Public Sub DormRentComparisonStyles()
        Start("028_part")
        ' 甲 drops from 500 to 0 (移出) and 乙 rises from 0 to 500 (新入). 丙 keeps rent at 300 but
        ' deposit rises from 200 to 300, so the totals, 600 against 500, are flagged as well.
        Exec("create table 宿舍 (员工姓名 text, 雇佣状态 text, 本月_租押金 real, 上月_租押金 real, 本月_租金 real, 上月_租金 real, 本月_押金 real, 上月_押金 real)",
             "insert into 宿舍 values ('甲', '离职', 0, 500, 0, 300, 0, 200)",
             "insert into 宿舍 values ('乙', '在职', 500, 0, 300, 0, 200, 0)",
             "insert into 宿舍 values ('丙', '在职', 600, 500, 300, 300, 300, 200)")
        Dim t As Table = Grid("宿舍", "Select * From 宿舍", "028_part")
        Assert.Equal("离职", StyleOf(t, 0, "雇佣状态"))
        Assert.Equal("移出", StyleOf(t, 0, "员工姓名"))
        Assert.Equal("新入", StyleOf(t, 1, "员工姓名"))
        Assert.Null(StyleOf(t, 2, "员工姓名"))
        Assert.Null(StyleOf(t, 1, "本月_租金"))
        Assert.Null(StyleOf(t, 2, "本月_租金"))
        Assert.Equal("不同", StyleOf(t, 2, "本月_押金"))
        Assert.Equal("不同", StyleOf(t, 2, "上月_租押金"))
    End Sub

    <Fact>
    Public Sub CourierListHighlightWaybillFormsAndNoteTooltip()
        Start("029_My")
        Exec("create table 快递 (快递公司 text, 寄件备注 text)", "insert into 快递 values ('顺丰快递', '加急'), ('平邮', ''), ('申通快递', ''), ('韵达', '')")
        For Each f As String In {"快递", "基础工具顺丰快递单", "基础工具平邮快递单", "基础工具申通快递单"}
            Forms.Add(f)
        Next
        Dim t As Table = Grid("快递_Table1", "Select * From 快递", "029_My")
        t.Position = 1
        ' The current row turns sky blue and list mode is on.
        Assert.Equal(Color.SkyBlue, t.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(t.ListMode)
        ' Each of the three known companies opens its own waybill form; 韵达 gets a message instead.
        Host.Raise(t, "DoubleClick", Cell(t, 0, "快递公司"))
        Host.Raise(t, "DoubleClick", Cell(t, 1, "快递公司"))
        Host.Raise(t, "DoubleClick", Cell(t, 2, "快递公司"))
        Assert.True({"基础工具顺丰快递单", "基础工具平邮快递单", "基础工具申通快递单"}.All(Function(f) Forms(f).Opened))
        Assert.Equal({"不可识别的快递公司类型!"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 3, "快递公司"))))
        Host.Raise(t, "Click", Cell(t, 0, "快递公司"))
        Assert.Equal("加急", t.ToolTip)
        ' The clicked row's note becomes the tooltip, shown for 20000 ms.
        Assert.Equal(20000, t.ToolTipDuration)
    End Sub

    <Fact>
    Public Sub FollowUpMilestoneStatusColours()
        Start("030_My")
        ' First week is past and done. Six months is still two days ahead although marked done.
        ' The two get different styles, and the remark column gets none.
        Exec("create table 回访 (第一周 datetime, 第一周状态 text, 六个月 datetime, 六个月状态 text, 备注 text)",
             "insert into 回访 values ('2001-01-01', '完成', '" & Today.AddDays(2).ToString("yyyy-MM-dd") & "', '完成', '')")
        Dim t As Table = Grid("回访", "Select * From 回访", "030_My")
        Assert.Equal("状态完成", StyleOf(t, 0, "第一周"))
        Assert.Equal("状态", StyleOf(t, 0, "六个月"))
        Assert.Null(StyleOf(t, 0, "备注"))
    End Sub
End Class

Public Class Part031To036Tests

    <Fact>
    Public Sub DoubleClickFillsTheHospitalAndItsDepartmentsFromHrnew()
        Dim dir As String = Start("031_part")
        ' Departments come from a second connection named hrnew.
        Connections.Add("hrnew", IO.Path.Combine(dir, "hrnew.db"))
        Call New SQLCommand With {.ConnectionName = "hrnew", .CommandText = "create table 基础档案_终端科室 (_Identify integer primary key, 科室名称 text, 终端医院编号 integer)"}.ExecuteNonQuery()
        Call New SQLCommand With {.ConnectionName = "hrnew", .CommandText = "insert into 基础档案_终端科室 values (1, '内科', 12), (2, '儿科', 13), (3, '外科', 12)"}.ExecuteNonQuery()
        Exec("create table 医院 (ID text, 医院名称 text)", "insert into 医院 values ('12', '甲院'), ('x', '乙院')")
        Dim f As WinForm.Form = Forms.Add("AssignMarketing")
        f.Controls.Add(Of WinForm.TextBox)("txtHospital")
        Dim combo As WinForm.ComboBox = f.Controls.Add(Of WinForm.ComboBox)("comboK")
        Dim t As Table = Grid("AssignMarketing_tbH", "Select * From 医院", "031_part")
        Host.Raise(t, "DoubleClick", Cell(t, 0, "医院名称"))
        Assert.Equal("12.甲院", f.Controls("txtHospital").Value)
        ' Hospital 12 matches 内科 and 外科 through 终端医院编号, each listed as id.name. 儿科, at 13, is left
        ' out.
        Assert.Equal({"1.内科", "3.外科"}, combo.Items)
        t.Position = 1
        Host.Raise(t, "DoubleClick", Cell(t, 1, "医院名称"))
        Assert.Equal("x.乙院", f.Controls("txtHospital").Value)
        ' Hospital x matches no department, so the combo is emptied.
        Assert.Equal(0, combo.Items.Count)
    End Sub

    <Fact>
    Public Sub CheckingRowsAppendsAndRemovesValuesInTheCallersControls()
        Start("033_part")
        Exec("create table 人员 (姓名 text, 编号 text)", "insert into 人员 values ('a', '1'), ('b', '2'), ('c', '3')")
        Dim f As WinForm.Form = Forms.Add("调用")
        f.Controls.Add(Of WinForm.TextBox)("names")
        f.Controls.Add(Of WinForm.TextBox)("ids")
        ' Source fields and target controls pair up by position across the bars. Values are joined
        ' with the comma in form 调用.
        Vars("通用模块_传递数据来源字段") = "姓名|编号"
        Vars("通用模块_传递控件接收字段") = "names|ids"
        Vars("通用模块_传递多选分割符") = ","
        Vars("通用模块_传递窗口名称") = "调用"
        Dim t As Table = Grid("选择", "Select * From 人员", "033_part")
        Dim check = Sub(row As Integer, value As Boolean)
                        t.Rows(row).Checked = value
                        Host.Raise(t, "AfterCheckRow", Cell(t, row, "姓名"))
                    End Sub
        check(0, True)
        check(1, True)
        check(2, True)
        ' Checking row 0 a second time does not add a second a.
        check(0, True)
        Assert.Equal("a,b,c", f.Controls("names").Value)
        Assert.Equal("1,2,3", f.Controls("ids").Value)
        check(1, False)
        Assert.Equal("a,c", f.Controls("names").Value)
        check(0, False)
        Assert.Equal("c", f.Controls("names").Value)
        check(2, False)
        ' Removing the last value leaves null, not an empty string.
        Assert.Null(f.Controls("names").Value)
        Assert.Null(f.Controls("ids").Value)
    End Sub

    <Fact>
    Public Sub DoubleClickLinksTheResumeToTheHiringRequestOnce()
        Start("034_part")
        Exec("create table 招聘模块_销售招聘需求_关联候选人 (requestId integer, resumeId integer)",
             "create table 简历 (_Identify integer primary key, 姓名 text)", "insert into 简历 values (8, '王五')")
        Dim detail As WinForm.Form = Forms.Add("招聘模块_销售招聘需求_详情")
        CountingButton(detail, "Button1")
        detail.Show()
        Dim f As WinForm.Form = Forms.Add("招聘模块_销售招聘需求_详情_关联候选人")
        f.Controls.Add(Of WinForm.TextBox)("requestId").Value = 5
        f.Controls.Add(Of WinForm.TextBox)("job").Text = "医药代表"
        Dim t As Table = Grid("招聘模块_销售招聘需求_详情_关联候选人_Table1", "Select * From 简历", "034_part")
        Dim links = Function() New SQLCommand With {.CommandText = "select count(*) from 招聘模块_销售招聘需求_关联候选人 where requestId = 5 and resumeId = 8"}.ExecuteScalar()
        ' Cancelling the confirmation adds no link and does not click Button1.
        Assert.Equal({"是否将【医药代表】岗位跟候选人【王五】进行关联?"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "姓名")), DialogResult.Cancel))
        Assert.Equal(0L, links())
        Assert.Equal(0, ClickCounter.Clicks)
        ' Confirming shows two messages, inserts one link for request 5 and resume 8, and clicks
        ' Button1 once.
        Assert.Equal(2, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "姓名"))).Count)
        Assert.Equal(1L, links())
        Assert.Equal(1, ClickCounter.Clicks)
        ' A repeat shows one message and adds no second link, yet it still clicks Button1.
        Assert.Single(MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "姓名"))))
        Assert.Equal(1L, links())
        Assert.Equal(2, ClickCounter.Clicks)
    End Sub

    <Fact>
    Public Sub MarketStaffAllocationStylesHighlightAndNotes()
        Start("035_part")
        ' Row 0 holds two statuses separated by a semicolon and is styled 已分配. A null status gets
        ' no style.
        Exec("create table 人员 (分配状态 text)", "insert into 人员 values ('已分配;临时代管'), ('待分配'), ('临时代管'), (null)")
        Forms.Add("全国市场")
        Forms.Add("管理模块_全国市场人员管理_市场备注")
        Dim staff As Table = Grid("全国市场_table4", "Select * From 人员", "035_part")
        Assert.Equal("已分配", StyleOf(staff, 0, "分配状态"))
        Assert.Equal("待分配", StyleOf(staff, 1, "分配状态"))
        Assert.Equal("临时代管", StyleOf(staff, 2, "分配状态"))
        Assert.Null(StyleOf(staff, 3, "分配状态"))
        staff.Position = 2
        Assert.Equal(Color.SkyBlue, staff.DataTable.SysStyles("CurrentRow").BackColor)
        Assert.True(staff.ListMode)
        Host.Raise(staff, "DoubleClick", Cell(staff, 0, "分配状态"))
        Assert.True(Forms("管理模块_全国市场人员管理_市场备注").Opened)
    End Sub

    <Fact>
    Public Sub PatentPickerPassesTheIdOnlyToAnOpenDetailForm()
        Start("036_part")
        Exec("create table 专利 (id integer)", "insert into 专利 values (42)")
        Dim detail As WinForm.Form = Forms.Add("证券模块_专利数据_详情")
        detail.Controls.Add(Of WinForm.TextBox)("priorId")
        Dim picker As WinForm.Form = Forms.Add("专利选择")
        picker.Show()
        Dim t As Table = Grid("专利选择_Table1", "Select * From 专利", "036_part")
        ' With the detail form closed, the pick shows 系统错误, keeps the picker open and writes
        ' nothing.
        Assert.Equal({"系统错误"}, MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, 0, "id"))))
        Assert.True(picker.Opened)
        Assert.Null(detail.Controls("priorId").Value)
        detail.Show()
        picker.Show()
        Host.Raise(t, "DoubleClick", Cell(t, 0, "id"))
        ' With the detail form open, id 42 goes into priorId and the picker closes.
        Assert.Equal(42L, detail.Controls("priorId").Value)
        Assert.False(picker.Opened)
    End Sub
End Class

Public Class Part037To040Tests

    <Fact>
    Public Sub SignInDashboardCountsOnTimeAndListsTheStaffNotSignedIn()
        Start("037_My")
        Dim day As String = Today.ToString("yyyy-MM-dd")
        ' Today's sign-ins are at 07:59:00, 08:00:59 and 08:30:00. That makes three in total, with
        ' the first two counted as normal.
        Exec("create table 签到 (staffId text, createTime datetime)",
             "insert into 签到 values ('03125', '" & day & " 07:59:00'), ('E''2', '" & day & " 08:00:59'), ('E3', '" & day & " 08:30:00')",
             "create table 员工 (员工编号 text, 职员身份 text, salesSign integer)",
             "insert into 员工 values ('03125', '销售', 1), ('E''2', '销售', 1), ('E3', '销售', 1), ('E4', '销售', 1), ('E5', '非销售', 1), ('E6', '销售', 0)")
        Dim f As WinForm.Form = Forms.Add("签到")
        f.Controls.Add(Of WinForm.TextBox)("今日签到人数")
        f.Controls.Add(Of WinForm.TextBox)("正常签到人数")
        Dim staff As Table = Grid("签到_Table3", "Select * From 员工")
        Dim signIns As Table = Grid("签到_Table2", "Select * From 签到", "037_My")
        Assert.Equal("3", f.Controls("今日签到人数").Text)
        Assert.Equal("2", f.Controls("正常签到人数").Text)
        ' Of the sales staff with salesSign 1, only E4 has not signed in. E5 is not sales and E6
        ' has salesSign 0.
        Assert.Equal({"E4"}, staff.Rows.Select(Function(r) CStr(r("员工编号"))))
        Assert.Equal({"员工编号", "签到时间"}, signIns.Header)
    End Sub

    <Fact>
    Public Sub WithNoSignInsTheStaffListAndHeadingsStay()
        ' With no sign-ins the count reads 0, the staff list keeps its one row and the caption
        ' stays staffId.
        Start("037_My")
        Exec("create table 签到 (staffId text, createTime datetime)", "create table 员工 (员工编号 text, 职员身份 text, salesSign integer)",
             "insert into 员工 values ('E4', '销售', 1)")
        Dim f As WinForm.Form = Forms.Add("签到")
        f.Controls.Add(Of WinForm.TextBox)("今日签到人数")
        Dim staff As Table = Grid("签到_Table3", "Select * From 员工")
        Dim signIns As Table = Grid("签到_Table2", "Select * From 签到", "037_My")
        Assert.Equal("0", f.Controls("今日签到人数").Text)
        Assert.Equal(1, staff.Count)
        Assert.Equal("staffId", signIns.Cols("staffId").Caption)
    End Sub

    <Fact>
    Public Sub PersonalityTestPickerTakesOnlyAValidRecentRecord()
        Start("038_part")
        Dim recent As String = Today.AddMonths(-1).ToString("yyyy-MM-dd")
        ' Row 1 is valid: 40 characters of result, 16 of AI answer, started a month ago. Rows 2 to
        ' 4 each break one rule: 39 characters, 15 characters, and seven months old.
        Exec("create table 测试 (_Identify integer primary key, 结果 text, ai_answer text, 开始时间 datetime, 结果统计 text)",
             "insert into 测试 values (1, '" & New String("A"c, 40) & "', '" & New String("b"c, 16) & "', '" & recent & "', 'ABCD')",
             "insert into 测试 values (2, '" & New String("A"c, 39) & "', '" & New String("b"c, 16) & "', '" & recent & "', 'x')",
             "insert into 测试 values (3, '" & New String("A"c, 40) & "', '" & New String("b"c, 15) & "', '" & recent & "', 'x')",
             "insert into 测试 values (4, '" & New String("A"c, 40) & "', '" & New String("b"c, 16) & "', '" & Today.AddMonths(-7).ToString("yyyy-MM-dd") & "', 'x')")
        Dim f As WinForm.Form = Forms.Add("测试")
        f.Controls.Add(Of WinForm.TextBox)("新四型结果")
        f.Controls.Add(Of WinForm.TextBox)("testId")
        Dim t As Table = Grid("测试_Table1", "Select * From 测试", "038_part")
        Dim pick = Function(row As Integer) MessageBoxes.Answer(Sub() Host.Raise(t, "DoubleClick", Cell(t, row, "结果")))
        Assert.Equal({"四型测试数据异常,需要40个字符,无法选择该数据"}, pick(1))
        Assert.Equal({"AI测试数据异常,需要16个英文字符,无法选择该数据"}, pick(2))
        Assert.Equal({"无法选择半年前的数据"}, pick(3))
        ' The three refusals leave testId empty.
        Assert.Equal("", f.Controls("testId").Text)
        Assert.Empty(pick(0))
        ' The valid pick copies 结果统计 and the row id.
        Assert.Equal("ABCD", f.Controls("新四型结果").Text)
        Assert.Equal("1", f.Controls("testId").Text)
    End Sub

    <Fact>
    Public Sub PlcDevicesAlreadyAddedAreMarkedAndOpenTheMonitor()
        Start("039_part")
        ' P'1 is already in the added list; P2 is not.
        Exec("create table 设备 (device_id text)", "insert into 设备 values ('P''1'), ('P2')", "create table 已添加 (device_id text)", "insert into 已添加 values ('P''1')")
        Forms.Add("PLC").Show()
        Forms.Add("生产_PLC监控_明细")
        Grid("PLC_Table2", "Select * From 已添加")
        Dim t As Table = Grid("PLC_Table1", "Select * From 设备", "039_part")
        Assert.Equal("已添加", StyleOf(t, 0, "device_id"))
        Assert.Null(StyleOf(t, 1, "device_id"))
        Host.Raise(t, "DoubleClick", Cell(t, 1, "device_id"))
        Assert.Equal("P2", Vars("窗口传递参数文本"))
        Assert.True(Forms("生产_PLC监控_明细").Opened)
        ' The double-click passes P2, opens the monitor and closes the PLC form.
        Assert.False(Forms("PLC").Opened)
    End Sub

    <Fact>
    Public Sub PermissionKeyListsItsRolesAndGeneratesTheGuard()
        Start("040_part")
        ' The non-empty fields are joined by underscores: row 0 gives 销售_工作台 and row 1 gives
        ' 销售_工作台_周计划_审核. Row 2 has no group.
        Exec("create table 权限 (分组 text, 模块 text, 窗口 text, 权限 text)",
             "insert into 权限 values ('销售', '工作台', '', ''), ('销售', '工作台', '周计划', '审核'), ('', '工作台', '', '')",
             "create table 角色 (角色 text, 权限集 text)",
             "insert into 角色 values ('r1', '【销售_工作台】【人事】'), ('r2', '【销售_工作台_周计划_审核】'), ('r3', '【人事】')")
        Dim f As WinForm.Form = Forms.Add("权限")
        f.Controls.Add(Of WinForm.TextBox)("TextBox1")
        Dim roles As Table = Grid("权限_Table2", "Select * From 角色")
        Dim t As Table = Grid("权限_Table1", "Select * From 权限", "040_part")
        Host.Raise(t, "Click", Cell(t, 0, "分组"))
        ' r1 holds 【销售_工作台】. r2 contains that text only inside a longer bracketed key and is not
        ' listed.
        Assert.Equal({"r1"}, roles.Rows.Select(Function(r) CStr(r("角色"))))
        ' Row 0 has no window, so the generated guard opens an empty form name.
        Assert.StartsWith("If Functions.Execute(""ZMQX"",""销售_工作台"") then" & vbCrLf & "Forms("""").open", f.Controls("TextBox1").Text)
        t.Position = 1
        Host.Raise(t, "Click", Cell(t, 1, "分组"))
        Assert.Equal({"r2"}, roles.Rows.Select(Function(r) CStr(r("角色"))))
        Assert.Equal("If Functions.Execute(""ZMQX"",""销售_工作台_周计划_审核"") then" & vbCrLf & "Forms(""周计划"").open" & vbCrLf & "Forms(""周计划"").show" & vbCrLf &
                     "else" & vbCrLf & "messagebox.show(""您没有执行该项操作的权限!"")" & vbCrLf & "end if", f.Controls("TextBox1").Text)
        t.Position = 2
        Host.Raise(t, "Click", Cell(t, 2, "分组"))
        ' Row 2's empty group leaves the role list from the previous click as it was.
        Assert.Equal({"r2"}, roles.Rows.Select(Function(r) CStr(r("角色"))))
    End Sub
End Class
