Partial Public Module UserCode
    '内勤模块_费用计算_数据源_Table1_BeforeFillData 前
    Sub ApecaILavajImjVpJ(e As Foxtable.ControlEventArgs)
        Dim yyyy As Integer = e.Form.Controls("y").value
        Dim MM As Integer = e.Form.Controls("m").value
        Dim sql = e.Form.Controls("sql").text
        ' Swaps the 条件 placeholder in the query text held by the sql control for a filter on one
        ' year and month. For example, with y set to a year and m set to 3, the month part becomes
        ' "month(DispatchList.dDate) = 3". Every later query reuses that same template text with a
        ' different condition.
        Dim commandText As String = sql.replace("条件", "year(DispatchList.dDate) = " & yyyy & " And month(DispatchList.dDate) = " & MM)
        Dim table As Foxtable.Table = Foxtable.Tables(e.Form.Name & "_Table1")
        table.Fill(commandText, "用友数据源", True)
        Dim thisYear As Foxtable.DataTable
        Dim lastYearQuarter As Foxtable.DataTable
        Dim thisYearQuarter As Foxtable.DataTable
        Dim lastYearToMonth As Foxtable.DataTable
        Dim lastYear As Foxtable.DataTable

        ' The division is floating-point, so Floor maps months to quarters 1 to 4. For example,
        ' month 5 gives Floor(4/3 + 1) = Floor(2.33) = 2, and month 12 gives Floor(11/3 + 1) = 4.
        ' This matches the numbering of the datePart(quarter, …) conditions used further down.
        Dim quarter As Integer = Math.Floor((MM - 1) / 3 + 1)

        ' fieldNames and captions are parallel arrays paired by index, so they must keep the same
        ' length and order. If captions were shorter, the loop would run past its end.
        Dim fieldNames() As String = New String(15) {"dDate", "cCusName", "cSOCode", "cCusDefine1", "cDepName", "moneySum", "changdi1", "changdi2", "changdi3", "changdi4", "changdi5", "dianci", "bloodPrick", "discountSum", "cSTName", "customerType"}
        Dim captions() As String = New String(15) {"发货日期", "客户名称", "销售订单编号", "付款方式", "销售部门", "价税合计", "销售出库_1号", "销售出库_2号", "销售出库_3号", "销售出库_4号", "销售出库_5号", "销售出库_点刺", "销售出库_采血针", "返利", "销售类型", "客户类型"}
        Dim j As Integer
        For j = 0 To fieldNames.Length - 1
            table.Cols(fieldNames(j)).Caption = captions(j)
        Next
        ' Money columns show two decimals, and the quantity columns show whole numbers.
        table.DataTable.DataCols("moneySum").SetFormat("0.00")
        table.DataTable.DataCols("changdi1").SetFormat("0")
        table.DataTable.DataCols("changdi2").SetFormat("0")
        table.DataTable.DataCols("changdi3").SetFormat("0")
        table.DataTable.DataCols("changdi4").SetFormat("0")
        table.DataTable.DataCols("changdi5").SetFormat("0")
        table.DataTable.DataCols("dianci").SetFormat("0")
        table.DataTable.DataCols("bloodPrick").SetFormat("0")
        table.DataTable.DataCols("discountSum").SetFormat("0.00")
        ' Rebuilds the header from the captions just assigned, so it has to run after the caption
        ' loop.
        table.DataTable.BuildHeader()
        ' Column visibility and widths come from the text of the header control.
        table.SetColVisibleWidth(e.Form.Controls("header").text)
        ' These totals are computed over the rows of the selected month that were just filled into
        ' the grid, split by the sales type in cSTName.
        e.Form.Controls("畅迪合计").value = table.Compute("Sum(moneySum)", "cSTName = '畅迪销售'")
        e.Form.Controls("点刺合计").value = table.Compute("Sum(moneySum)", "cSTName = '畅点销售'")
        e.Form.Controls("采血针合计").value = table.Compute("Sum(moneySum)", "cSTName = '采血针销售'")
        e.Form.Controls("销售合计").value = table.Compute("Sum(moneySum)", "")
        e.Form.Controls("返利合计").value = table.Compute("Sum(discountSum)", "")

        MsgBox(e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & yyyy - 1 & " And month(DispatchList.dDate) = " & MM))

        ' The prior year's same month is fetched as a separate DataTable through the shared
        ' DataTableSQLSelect function, so the grid itself is left unchanged.
        lastYear = Foxtable.Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & yyyy - 1 & " And month(DispatchList.dDate) = " & MM), False)
        ' The figure is net sales, meaning the price-and-tax total minus the rebate total.
        e.Form.Controls("去年销量").value = lastYear.Compute("Sum(moneySum)", "") - lastYear.Compute("Sum(discountSum)", "")

        e.Form.Controls("月度对比").text = "月度对比(" & MM & "月)"
        e.Form.Controls("季度对比").text = quarter & "季度对比"
        ' Covers the whole quarter that contains the chosen month, for last year and then this
        ' year, so the two quarter figures line up.
        lastYearQuarter = Foxtable.Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & yyyy - 1 & " And datePart(quarter,DispatchList.dDate) = " & quarter), False)
        e.Form.Controls("去年当前季度销量").value = lastYearQuarter.Compute("Sum(moneySum)", "") - lastYearQuarter.Compute("Sum(discountSum)", "")
        thisYearQuarter = Foxtable.Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & yyyy & " And datePart(quarter,DispatchList.dDate) = " & quarter), False)
        e.Form.Controls("今年当前季度销量").value = thisYearQuarter.Compute("Sum(moneySum)", "") - thisYearQuarter.Compute("Sum(discountSum)", "")
        ' Only the year is filtered here, so this total covers every month of the chosen year.
        thisYear = Foxtable.Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & yyyy), False)
        e.Form.Controls("今年合计").value = thisYear.Compute("Sum(moneySum)", "") - thisYear.Compute("Sum(discountSum)", "")
        ' Uses month <= MM, which gives last year's year-to-date. For example, month 5 covers
        ' January through May of the previous year.
        lastYearToMonth = Foxtable.Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & yyyy - 1 & " And month(DispatchList.dDate) <= " & MM), False)
        e.Form.Controls("上年同期").value = lastYearToMonth.Compute("Sum(moneySum)", "") - lastYearToMonth.Compute("Sum(discountSum)", "")
    End Sub
    '内勤模块_费用计算_数据源_Table1_BeforeFilter 前
    Sub Acksoc4NdZAnIELPy(e As Foxtable.ControlEventArgs)
        ' The same search text is matched against name, company email and staff number. Doubling
        ' each single quote keeps a quote in the search text from ending the Like literal early.
        Foxtable.Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  公司邮箱  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%' or  员工编号  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'    "

    End Sub
    '内勤模块_费用计算_数据源_AfterLoad 后
    Sub AwAdfLHlpYzJKewoo(e As Foxtable.FormEventArgs)
        ' Raises the 查询 button's own click handler as soon as the form loads, as if the user had
        ' clicked it.
        e.Form.Controls("查询").PerformClick()
    End Sub
    '内勤模块_费用计算_数据源_a_Click 点击
    Sub AzXUMDEIKxmiHgEVE(e As Foxtable.ControlEventArgs)
        Foxtable.Forms("内勤模块_费用计算_维护费新增").Open()
    End Sub
    '内勤模块_费用计算_数据源_Button11_Click 点击
    Sub AKXmgxRLU2jpfImWI(e As Foxtable.ControlEventArgs)
        Foxtable.Forms("仓库管理_设备物料类别查看").Show
    End Sub
    '内勤模块_费用计算_数据源_Button13_Click 点击
    Sub AyXVtgmAkOUxqN2fD(e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            ' The flags must be set before SaveExcel. Only visible columns are written, together
            ' with row numbers and cell styles.
            Dim Flag As New Foxtable.SaveExcelFlags() '指定保存Excel的标志
            Flag.RowNumber = True '包含行号
            Flag.CellStyle = True
            Flag.VisibleOnly = True '只保存显示列

            Foxtable.Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", Flag) '保存Excel，表格名仍为Sheet1

            ' Opens the saved workbook with whatever program the system associates with the file.
            Dim p As Foxtable.Process = New Foxtable.Process
            p.File = dlg.FileName
            p.Start()
        End If

    End Sub
    '内勤模块_费用计算_数据源_Button8_Click 点击
    Sub AgisuBasrRrgsXxNt(e As Foxtable.ControlEventArgs)
        ' Forwards the click, so this button behaves exactly like button9.
        e.Form.Controls("button9").performClick()
    End Sub
    '内勤模块_费用计算_数据源_AfterLoad_1 后
    Sub A994R0KfbBEMlcMYR(e As Foxtable.FormEventArgs)
        ' Reads the numeric value that the opening window left in the shared 窗口传递参数数字 variable.
        e.Form.Controls("id").value = Foxtable.Vars("窗口传递参数数字")
        Dim table As Foxtable.Table = Foxtable.Tables(e.Form.Name & "_Table1")

    End Sub
    '内勤模块_费用计算_数据源_AfterLoad_2 后
    Sub Aod167cPNpeHj7gSW(e As Foxtable.FormEventArgs)
        '查医院&科室
        Dim id As Integer = Foxtable.Tables("V招聘模块_招聘人才库").Current("_Identify")
        ' Both keys come from the current row of the talent pool table. The query below matches on
        ' either the staff number or the ID.
        Dim c As Integer = Foxtable.Tables("V招聘模块_招聘人才库").Current("工号")
        Dim sqlCommand As New Foxtable.SQLCommand()
        sqlCommand.ConnectionName = "hrnew"
        sqlCommand.CommandText = "select h.终端医院名称 as 医院名称,k._Identify as 科室编号,k.科室名称 from 基础档案_销售人员分配市场表 x inner join 基础档案_终端医院 h on x.医院编号 = h._Identify inner join 基础档案_终端科室 k on x.科室编号 = k._Identify  where x.工号 = " & c & " or x.ID = " & id
        Dim dt As Foxtable.DataTable = sqlCommand.ExecuteReader()

    End Sub
    '内勤模块_费用计算_数据源_Button9_Click 点击
    Sub AvSF0FdCD86G3eYj8(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
    '内勤模块_费用计算_数据源_a_Click_1 点击
    Sub AQtrldt7RXiVsIWEW(e As Foxtable.ControlEventArgs)
        ' Packs this form's name and the column name cVenName, separated by |, into the shared
        ' text variable that the supplier picker can read.
        Foxtable.Vars("窗口传递参数文本") = e.Form.Name & "|cVenName"
        Foxtable.Functions.Execute("打开窗口通用方法", "物料管理_选择供应商", 1)
    End Sub
    '内勤模块_费用计算_数据源_Button4_Click 点击
    Sub ASn04V6XNkRxWt6tE(e As Foxtable.ControlEventArgs)
        '打开新增客户窗口
        Foxtable.Forms("商务模块_客户管理_新增客户").Open()
    End Sub
    '内勤模块_费用计算_数据源_Form_Closed 关闭
    Sub AQxGhPdAaoEqqcY8h(e As Foxtable.ControlEventArgs)
        '提示功能关闭
        MsgBox("功能关闭")
    End Sub
    '内勤模块_费用计算_数据源9_AfterNodeSelect 选定节点
    Sub Aeq9ppPPdozvNCj2J(e As Foxtable.TreeViewEventArgs)
        Dim table1 As Foxtable.Table = Foxtable.Tables(e.Form.Name & "_Table1")
        Dim fields As String() = New String(2) {"province", "city", "fullname"}
        Dim arrField As String() = fields
        ' The node level is used as an index into fields. Level 0 filters exactly on province and
        ' level 1 exactly on city. Level 2 uses a Like match on fullname. For example, selecting a
        ' level-1 node gives the filter city = '<that row's city>'.
        If (e.Node.Level < 2) Then
            table1.Filter = arrField(e.Node.Level) & " = '" & e.Node.DataRow(arrField(e.Node.Level)) & "'"
        Else
            table1.Filter = arrField(e.Node.Level) & " like '%" & e.Node.DataRow(arrField(e.Node.Level)) & "%'"
        End If
    End Sub


    '薪资模块_薪资变更管理_列表_Button17_Click 点击
    Sub AJiXffTswSdRFEiO7(e As Foxtable.ControlEventArgs)
        ' Setting 新增 before the window is shown lets the edit window know it is opened for a new
        ' record.
        Foxtable.Vars("窗口传递参数文本") = "新增"
        Foxtable.Forms("薪资模块_薪资变更管理_编辑").Show()
    End Sub
    '内勤模块_费用计算_数据源_Form_FormClosed 关闭
    Sub AjxDjiODNtViXBVUJ(e As Foxtable.ControlEventArgs)
        ' The picker's DataTable is unloaded only when that window is not open, so an open picker
        ' keeps its data.
        If Foxtable.Forms("V招聘模块_职位选择窗口").Opened = True Then

        Else
            If Foxtable.DataTables.Contains("V招聘模块_职位选择窗口_Table1") Then
                Foxtable.DataTables.Unload("V招聘模块_职位选择窗口_Table1")
            End If

        End If
    End Sub
    '内勤模块_费用计算_数据源_Form_Activated 激活
    Sub AdX06oNtl0E79ytK2(e As Foxtable.FormEventArgs)
        Dim dt As DateTime = Now()
        ' Going back 17 days picks the payroll month. On the 10th of a month this lands in the
        ' previous month, but on the 20th it stays in the current one. AddDays also carries the
        ' year back when the date lands in the previous January's December.
        Dim dt2 As DateTime = dt.AddDays(-17)
        Dim year As Integer = dt2.Year
        Dim month As Integer = dt2.Month

        ' belongedYear is compared as a quoted string, while belongedMonth is compared as a
        ' number.
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.belongedYear = '" & year & "' and a.belongedMonth = " & month
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.Load(True)

        Foxtable.Tables(e.Form.Name & "_Table1").AllowEdit = True

        ' This is the same parallel-array pattern as above, with 26 fields paired to 26 captions
        ' by index.
        Dim fieldNames() As String = New String(25) {"belongedYear", "belongedMonth", "staffId", "staffName", "belongedCompany", "socialSecurityType", "SS_basic", "SS_old_company", "SS_old_person", "SS_job_company", "SS_job_person", "SS_med_company", "SS_med_person", "SS_born_company", "SS_damage_company", "SS_total_company", "SS_total_person", "accumulateFundType", "AF_basic", "AF_person", "AF_company", "socialSecurityTypeDet", "accumulateFundTypeDet", "payment_SS", "payment_AF", "payment_service"}
        Dim captions As String() = New String(25) {"年", "月", "员工编号", "员工姓名", "所属公司", "社保类型", "社保基数", "社保明细_养老金_单位", "社保明细_养老金_个人", "社保明细_失业金_单位", "社保明细_失业金_个人", "社保明细_医疗保险_单位", "社保明细_医疗保险_个人", "社保明细_生育保险_单位", "社保明细_工伤保险_单位", "社保明细_社保小计_单位", "社保明细_社保小计_个人", "公积金类型", "公积金基数", "公积金明细_公积金_个人", "公积金明细_公积金_公司", "社保明细_社保类型", "公积金明细_公积金类型明细", "做入工资社保", "做入工资公积金", "做入工资服务费"}
        Dim i As Integer
        For i = 0 To fieldNames.Length - 1

            Foxtable.Tables(e.Form.Name & "_Table1").Cols(fieldNames(i)).Caption = captions(i)
        Next
        ' The header is rebuilt only after every caption is set, so it reflects the new names.
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.BuildHeader

    End Sub
    '内勤模块_费用计算_数据源_f_Click 点击
    Sub A29T3drdssPPpPux3(e As Foxtable.ControlEventArgs)
        '放弃销售员修改
        Foxtable.Tables("基础档案_权限目录").Current.Reject()
        ' The current row of 基础档案_权限目录 has its edits rejected before the form closes, so the
        ' discarded change does not stay on the row.
        e.Form.Close()
    End Sub
End Module
