Imports System.IO
Imports Foxtable
Imports Xunit

Public Class Part001Tests
    ''' <summary>
    ''' The employee grid, which is the only grid here given the part name; the records grid is only
    ''' a Click target.
    ''' </summary>
    Private ReadOnly staff As Table

    Public Sub New()
        Start("001_My")
        ' E'1 carries a quote, and two of the three records belong to it. The Click test therefore
        ' shows that the quote survives the filter and that only a and c come back.
        Exec("create table 员工 (_Identify integer primary key, 部门代码 text, 职位 text, 员工姓名 text, 员工编号 text)",
             "insert into 员工 values (7, 'D1', '专员', '张三', 'E''1')",
             "create table 记录 (员工编号 text, 内容 text)",
             "insert into 记录 values ('E''1', 'a'), ('E2', 'b'), ('E''1', 'c')")
        For Each f As String In {"销售协调销售架构管理", "销售协调销售架构管理编辑人员架构", "销售协调销售架构管理查看人员记录", "销售协调销售架构管理编辑人员信息"}
            Forms.Add(f)
        Next
        staff = Grid("销售协调销售架构管理_Table1", "Select * From 员工", "001_My")
        Grid("销售协调销售架构管理_Table3", "Select c.* From 记录 c")
    End Sub

    <Fact>
    Public Sub DoubleClickOnDepartmentOrNameOpensItsEditor()
        Host.Raise(staff, "DoubleClick", Cell(staff, 0, "部门代码"))
        ' The row's _Identify 7, held as a Long.
        Assert.Equal(7L, Vars("V编号传递1"))
        Assert.True(Forms("销售协调销售架构管理编辑人员架构").Opened)
        Host.Raise(staff, "DoubleClick", Cell(staff, 0, "员工姓名"))
        Assert.True(Forms("销售协调销售架构管理编辑人员信息").Opened)
    End Sub

    <Fact>
    Public Sub DoubleClickOnPostWritesTheRecordPageFromTheTemplate()
        Directory.CreateDirectory(ProjectPath & "Attachments")
        Dim template As String = ProjectPath & "Attachments/showSaler"
        File.WriteAllText(template, "<p>/*正文内容*/</p>")
        Host.Raise(staff, "DoubleClick", Cell(staff, 0, "职位"))
        Dim page As String = File.ReadAllText(template & ".htm")
        Assert.StartsWith("<p>员工姓名:张三</br>测试1</br>测试2</br>", page)
        Assert.EndsWith("测试100</br></p>", page)
        Assert.Equal("<p>/*正文内容*/</p>", File.ReadAllText(template))
        Assert.True(Forms("销售协调销售架构管理查看人员记录").Opened)
    End Sub

    <Fact>
    Public Sub ClickLoadsTheEmployeesRecordsEvenWithAQuoteInTheId()
        Host.Raise(staff, "Click", Cell(staff, 0, "员工姓名"))
        Assert.Equal({"a", "c"}, Tables("销售协调销售架构管理_Table3").Rows.Select(Function(r) CStr(r("内容"))))
    End Sub
End Class

Public Class Part002Tests
    Public Sub New()
        Start("002_part")
        ' O'Hara puts a quote into the hospital name that the current-row follow has to match.
        Exec("create table 科室 (_Identify integer primary key, 终端医院名称 text, 科室名称 text)",
             "insert into 科室 (终端医院名称, 科室名称) values ('甲院', '内科'), ('O''Hara', '外科'), ('甲院', '外科')",
             "create table 医院 (_Identify integer primary key, 终端医院名称 text)",
             "insert into 医院 (终端医院名称) values ('甲院'), ('O''Hara')")
        depts = Grid("基础档案_终端科室", "Select * From 科室")
        hospitals = Grid("基础档案_终端医院", "Select * From 医院")
    End Sub

    Private ReadOnly depts, hospitals As Table

    <Fact>
    Public Sub MovingTheCurrentRowFollowsInDepartmentsAndHospitals()
        ' Moving this grid to row 1 (O'Hara, 外科) should move 科室 to the same row and narrow 医院 to
        ' the one matching hospital.
        Dim browser As Table = Grid("浏览", "Select * From 科室", "002_part")
        browser.Position = 1
        Assert.Equal(1, depts.Position)
        Assert.Equal(1, hospitals.Count)
        Assert.Equal("O'Hara", hospitals.Current("终端医院名称"))
        ' Once departments are filtered to 外科, the browser's row 0 (甲院, 内科) is hidden there. 科室
        ' therefore stays on O'Hara, while 医院 still follows to 甲院.
        depts.Filter = "科室名称 = '外科'"
        depts.Position = 0
        browser.Position = 0
        Assert.Equal("O'Hara", depts.Current("终端医院名称"))
        Assert.Equal("甲院", hospitals.Current("终端医院名称"))
    End Sub

    <Fact>
    Public Sub ClickLoadsTheWorkbenchRowsOfTheCurrentHospitalAndDepartment()
        Dim bench As Table = Grid("销售模块_销售工作台_Table13", "Select * From 科室", "002_part")
        Dim rows As Table = Grid("销售模块_销售工作台_Table2", "Select * From 科室")
        ' Row 1 is O'Hara's 外科, so the reloaded workbench holds just that one department.
        bench.Position = 1
        Host.Raise(bench, "Click", Cell(bench, 1, "科室名称"))
        Assert.Equal(1, rows.Count)
        Assert.Equal("外科", rows.Current("科室名称"))
    End Sub
End Class

Public Class Part003Tests
    Private ReadOnly staff As Table

    Public Sub New()
        Start("003_My")
        ' E1 has left, has a matching company and invoice title, and has a non-sales manager. E'2
        ' started on the first of this month and has company A against invoice title B. These
        ' facts drive the four styles below.
        Exec("create table 专员 (员工编号 text, 员工姓名 text, 雇佣状态 text, OACompany text, OA公司发票抬头 text, 入职日期 datetime, 直管干部 text, 直管干部身份 text)",
             "insert into 专员 values ('E1', '甲', '离职', 'A', 'A', '2001-01-01', '乙', '非销售')",
             "insert into 专员 values ('E''2', '丙', '在职', 'A', 'B', '" & Today.ToString("yyyy-MM") & "-01', '丁', '销售')",
             "create table 记录 (staffId text)", "insert into 记录 values ('E''2'), ('E1')")
        Forms.Add("办事处")
        Forms.Add("代表管理_办事处专员_详细信息")
        staff = Grid("办事处_Table1", "Select * From 专员", "003_My")
        Grid("办事处_Table4", "Select a.* From 记录 a")
    End Sub

    <Fact>
    Public Sub DrawCellStylesLeftMismatchedNewAndNonSalesRows()
        Assert.Equal("离职", StyleOf(staff, 0, "雇佣状态"))
        Assert.Equal("非销直管干部", StyleOf(staff, 0, "直管干部"))
        Assert.Equal("合同不一致", StyleOf(staff, 1, "雇佣状态"))
        Assert.Equal("新入职", StyleOf(staff, 1, "员工姓名"))
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheDetailButNotTwiceInASecond()
        ' Waits past the one-second window so that the first double-click counts. The second,
        ' raised at once, is ignored: E'2 stays in the variable and the detail form stays closed.
        Threading.Thread.Sleep(1100)
        Host.Raise(staff, "DoubleClick", Cell(staff, 1, "员工姓名"))
        Assert.Equal("E'2", Vars("窗口传递参数文本"))
        Assert.True(Forms("代表管理_办事处专员_详细信息").Opened)
        Forms("代表管理_办事处专员_详细信息").Close()
        Host.Raise(staff, "DoubleClick", Cell(staff, 0, "员工姓名"))
        Assert.Equal("E'2", Vars("窗口传递参数文本"))
        Assert.False(Forms("代表管理_办事处专员_详细信息").Opened)
    End Sub

    <Fact>
    Public Sub ClickLoadsTheClickedEmployeesRecords()
        Host.Raise(staff, "Click", Cell(staff, 1, "员工姓名"))
        ' Only records whose staffId equals the clicked E'2 load.
        Assert.Equal({"E'2"}, Tables("办事处_Table4").Rows.Select(Function(r) CStr(r("staffId"))))
    End Sub
End Class

Public Class Part004To010Tests

    <Fact>
    Public Sub AssetImportListGetsItsCaptionsAndMarksImportedRows()
        Start("004_My")
        ' Fifteen columns; man1067s, at index 14, gets the caption 备注.
        Dim cols As String = "sAssetName, sAssetNum, sCardNum, sDeptNames, sDeptNum, sStyle, sSite, sKeeper, dblValueAndTax, dStartdate, man1063s, man1064s, man1065s, man1066s, man1067s"
        Exec("create table 资产 (" & cols & ", 是否已导入 text)", "insert into 资产 (sAssetName, 是否已导入) values ('a', '是'), ('b', '否')")
        Forms.Add("导入")
        Dim t As Table = Grid("导入_Table1", "Select * From 资产", "004_My")
        Assert.Equal("固定资产名称", t.Cols("sAssetName").Caption)
        Assert.Equal("单位", t.Cols("man1063s").Caption)
        Assert.Equal("备注", t.Header(14))
        ' Row a, marked 是, gets the imported style; row b, marked 否, gets none.
        Assert.Equal("已导入", StyleOf(t, 0, "sAssetName"))
        Assert.Null(StyleOf(t, 1, "sAssetName"))
    End Sub

    <Fact>
    Public Sub ClickOnAManagerFiltersTheDetailGrid()
        Start("005_part")
        Exec("create table 经理 (managerStaffName text, status text)", "insert into 经理 values ('甲', '在职'), ('O''Neil', '离职'), ('乙', '在职')")
        Forms.Add("经理")
        Dim managers As Table = Grid("经理列表", "Select * From 经理", "005_part")
        ' Ties the list grid to the 经理 form. Clicking the O'Neil row then narrows the detail grid
        ' to that one manager, quote included.
        managers.Form = Forms("经理")
        Dim detail As Table = Grid("经理_Table1", "Select * From 经理")
        managers.Position = 1
        Host.Raise(managers, "Click", Cell(managers, 1, "status"))
        Assert.Equal(1, detail.Count)
        Assert.Equal("O'Neil", detail.Current("managerStaffName"))
    End Sub

    <Fact>
    Public Sub DoubleClickLoadsTheMarketsTheEmployeeIsResponsibleFor()
        Start("006_part")
        Exec("create table 员工 (员工编号 text)", "insert into 员工 values ('E''1')",
             "create table 市场 (市场负责员工编号 text, 名称 text)", "insert into 市场 values ('E''1', 'm1'), ('E2', 'm2')")
        Forms.Add("市场")
        Dim staff As Table = Grid("市场_Table1", "Select * From 员工", "006_part")
        Dim markets As Table = Grid("市场_Table2", "Select * From 市场")
        Host.Raise(staff, "DoubleClick", Cell(staff, 0, "员工编号"))
        ' Only the market whose responsible employee is E'1 appears.
        Assert.Equal({"m1"}, markets.Rows.Select(Function(r) CStr(r("名称"))))
    End Sub

    <Fact>
    Public Sub DistributorPickerWritesTheCallersControlAndCloses()
        Start("007_part")
        Exec("create table 经销商 (thirdSalor text)", "insert into 经销商 values ('丙')")
        Forms.Add("调用").Controls.Add(Of WinForm.TextBox)("经销商")
        Forms.Add("选择").Show()
        Dim picker As Table = Grid("选择_Table1", "Select * From 经销商", "007_part")
        ' The form name and the control name are joined by a bar. The picker writes the value into
        ' that control and closes itself.
        Vars("窗口传递参数文本") = "调用|经销商"
        Host.Raise(picker, "DoubleClick", Cell(picker, 0, "thirdSalor"))
        Assert.Equal("丙", Forms("调用").Controls("经销商").Text)
        Assert.False(Forms("选择").Opened)
        Vars("窗口传递参数文本") = "调用"
        ' Without a control name after the bar, the handler's index into the split text runs past
        ' its end.
        Assert.Throws(Of IndexOutOfRangeException)(Sub() Host.Raise(picker, "DoubleClick", Cell(picker, 0, "thirdSalor")))
    End Sub

    <Fact>
    Public Sub SalesPlanGridStylesTotalsAndMenu()
        Start("008_part")
        ' Row 1 is marked new through its 【新开发】 remark, and row 2 through isNew 是. Row 2 also
        ' leaves formerPlanSales null.
        Exec("create table 计划 (beMarked integer, remarks text, isNew text, salesTotal real, hospital_formerActualSales real, hospital_formerPlanSales real)",
             "insert into 计划 values (0, '', '否', 120, 100, 90), (1, '【新开发】', '否', 121, 100, 80), (1, '', '是', 0, 100, null)")
        Dim f As WinForm.Form = Forms.Add("计划")
        For Each c As String In {"去年计划总数", "去年预估总数", "今年计划总数", "channelRow"}
            f.Controls.Add(Of WinForm.TextBox)(c)
        Next
        Dim t As Table = Grid("计划_Table1", "Select * From 计划", "008_part")
        Assert.Equal("直接主管新增", StyleOf(t, 0, "beMarked"))
        Assert.Equal("销量不达标", StyleOf(t, 0, "salesTotal"))
        Assert.Equal("新开发", StyleOf(t, 1, "salesTotal"))
        Assert.Equal("新开发", StyleOf(t, 2, "salesTotal"))
        ' Last year's plan sums formerPlanSales with the null skipped, 90 + 80 = 170. This year's
        ' sums salesTotal, 120 + 121 + 0 = 241.
        Assert.Equal(170.0, f.Controls("去年计划总数").Value)
        Assert.Equal(241.0, f.Controls("今年计划总数").Value)
        t.DataTable.DeleteFor(t.Rows(0))
        ' Deleting the first row recomputes the totals: plan 80, estimate 100 + 100 = 200 from
        ' formerActualSales, and this year 121.
        Assert.Equal(80.0, f.Controls("去年计划总数").Value)
        Assert.Equal(200.0, f.Controls("去年预估总数").Value)
        Assert.Equal(121.0, f.Controls("今年计划总数").Value)
        Host.Raise(t, "Click", Cell(t, 0, "remarks"))
        ' Clicking a cell writes its column name into channelRow.
        Assert.Equal("remarks", f.Controls("channelRow").Value)
        Dim menu As New BeforeShowContextMenuEventArgs(t)
        Host.Raise(t, "BeforeShowContextMenu", menu)
        Assert.True(menu.Cancel)
    End Sub

    <Fact>
    Public Sub WarehouseListCaptionsAndEditor()
        Start("009_My")
        Exec("create table 仓库 (wId integer, wName text, wKeeperName text, location text, remarks text)", "insert into 仓库 values (5, 'A', 'B', 'C', 'D')")
        Forms.Add("仓库管理").Show()
        Forms.Add("仓库管理_新增编辑仓库")
        Dim t As Table = Grid("仓库管理_Table1", "Select * From 仓库", "009_My")
        Assert.Equal({"wId", "仓库名", "仓库管理员", "位置", "备注"}, t.Header)
        Host.Raise(t, "DoubleClick", Cell(t, 0, "wName"))
        ' Mode and wId are joined by a bar; the editor opens and the list form closes.
        Assert.Equal("编辑|5", Vars("窗口传递参数文本"))
        Assert.True(Forms("仓库管理_新增编辑仓库").Opened)
        Assert.False(Forms("仓库管理").Opened)
    End Sub

    <Fact>
    Public Sub ApprovalStatusDrawsAProgressBar()
        Start("010_part")
        Exec("create table 审批 (状态 text)", "insert into 审批 values ('提交'), ('终审'), ('暂存'), ('其他')")
        Dim t As Table = Grid("审批", "Select * From 审批", "010_part")
        ' Draws the status cell, 102 pixels wide, into a blank bitmap. It then samples the middle
        ' row at x 1, 25, 26, 75 and 76, plus the top edge at (1, 0).
        Dim bar = Function(row As Integer) As Color()
                      Using bmp As New Bitmap(110, 20), g As Graphics = Graphics.FromImage(bmp)
                          Host.Raise(t, "DrawCell", New DrawCellEventArgs(t, row, "状态") With {.Graphics = g, .X = 0, .Y = 0, .Width = 102, .Height = 20})
                          Return {bmp.GetPixel(1, 10), bmp.GetPixel(25, 10), bmp.GetPixel(26, 10), bmp.GetPixel(75, 10), bmp.GetPixel(76, 10), bmp.GetPixel(1, 0)}
                      End Using
                  End Function
        Dim red As Integer = Color.Red.ToArgb(), green As Integer = Color.Green.ToArgb()
        ' 提交 fills red up to x 25, 终审 fills green up to x 75, 暂存 colours only the start, and any
        ' other status draws nothing. Untouched pixels read as ARGB 0, and the top row stays empty
        ' in all four cases.
        Assert.Equal({red, red, 0, 0, 0, 0}, bar(0).Select(Function(c) c.ToArgb()))
        Assert.Equal({green, green, green, green, 0, 0}, bar(1).Select(Function(c) c.ToArgb()))
        Assert.Equal({red, 0, 0, 0, 0, 0}, bar(2).Select(Function(c) c.ToArgb()))
        Assert.Equal({0, 0, 0, 0, 0, 0}, bar(3).Select(Function(c) c.ToArgb()))
    End Sub
End Class
