Option Compare Text

Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.IO
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Web.Mail
Imports Microsoft.Office.Interop
Imports Foxtable
Imports Foxtable.Util
Imports Newtonsoft


Partial Public Module UserCode


	''' <summary>
	''' 预览打印员工清单
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AvJwLRDGp49mHZZ7O(ByVal e As Foxtable.ControlEventArgs)
		' Builds a print table whose row 0 holds the six column captions and whose later rows hold
		' the employee data, then opens it in print preview.
		Dim names As String()
		Dim doc As New Foxtable.PrintDoc
		Dim rt As New C1.C1Preview.RenderTable
		Dim tbl As Foxtable.Table = Tables("基础档案_员工")
		names = New String() {"员工编号", "员工姓名", "部门代码", "性别", "雇佣状态", "人员类别"}
		rt.Width = "Auto"
		rt.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
		rt.Style.Font = tbl.Font
		' Each pass handles one column: it writes the header, copies the width and alignment from
		' the table column, then fills that column for every row. Table row r goes to print row
		' r+1 because row 0 is the header, so 3 employees give print rows 0 to 3.
		For c As Integer = 0 To names.Length - 1
			rt.Cells(0, c).Text = names(c)
			rt.Cells(0, c).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
			rt.Cols(c).Width = tbl.Cols(names(c)).PrintWidth
			' Numeric and date columns are right-aligned across the whole print column; the header
			' cell keeps its own centre alignment from the earlier line.
			If tbl.Cols(names(c)).IsNumeric OrElse tbl.Cols(names(c)).IsDate Then
				rt.Cols(c).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
			End If
			For r As Integer = 0 To tbl.Rows.Count - 1
				rt.Cells(r + 1, c).Text = tbl.Rows(r)(names(c))
			Next
		Next
		rt.Style.GridLines.All = New C1.C1Preview.LineDef(Color.Gray)
		rt.CellStyle.Spacing.All = 0.5
		rt.Rows(0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
		' Marks the first row as a header for every page, so it repeats whenever the wide table
		' splits across pages.
		rt.RowGroups(0, 1).Header = C1.C1Preview.TableHeaderEnum.All
		doc.Body.Children.Add(rt)
		doc.Preview()
	End Sub

	''' <summary>
	''' 导出社保数据
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AkI4Llomdxv82tRia(ByVal e As Foxtable.ControlEventArgs)
		' Exports the form's Table1 to Excel and then opens the saved file.
		Dim save As New System.Windows.Forms.SaveFileDialog
		save.Filter = "Excel文件|*.xls"
		' The default file name ends in a 14-digit stamp of year, month, day, hour, minute and
		' second, so repeated exports are not given the same name.
		save.FileName = "社保数据" & Format(Now, "yyyyMMddHHmmss")
		If save.ShowDialog() = Windows.Forms.DialogResult.OK Then
			Dim flag As New SaveExcelFlags
			flag.RowNumber = True
			flag.CellStyle = True
			' With VisibleOnly set, only rows left visible by the current filter are written, with
			' row numbers and cell styles.
			flag.VisibleOnly = True
			Tables(e.Form.Name & "_Table1").SaveExcel(save.FileName, "Sheet1", flag)
			Dim p As New Foxtable.Process
			' The Process is started with the saved file as its target, so the file opens in
			' whatever program handles .xls files.
			p.File = save.FileName
			p.Start()
		End If
	End Sub
	''' <summary>
	''' 考勤表下主任意选的时候，正常载入所有数据
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AOAzI3YFpuEi8EA14(ByVal e As Foxtable.ControlEventArgs)
		Dim table1 = Tables(e.Form.Name & "_Table1")
		' "1=1" is true for every row, so this clears any earlier filter and shows all loaded
		' rows.
		table1.Filter = "1=1"
	End Sub
	''' <summary>
	''' 打印签字的考勤表
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AlhkVXyEAzjCrDvl0(ByVal e As Foxtable.ControlEventArgs)
		Dim year As String = e.Form.Controls("y").text
		Dim month As String = e.Form.Controls("m").text


		Dim printInfo1 As PrintInfo
		printInfo1 = Tables(e.Form.Name & "_Table2").PrintInfo

		' The title joins the texts of the y and m controls, and the subtitle names the employee
		' in Table1's current row.
		printInfo1.Title = year & "年" & month & "月考勤表"
		printInfo1.SubTitle = "考勤主管:" & Tables(e.Form.Name & "_Table1").Current("员工姓名")
		printInfo1.LandScape = True
		printInfo1.PaperKind = Printing.PaperKind.A4
		printInfo1.FitIntoPage = True
		Tables(e.Form.Name & "_Table2").Print(True, True)

	End Sub
	''' <summary>
	''' 根据选择的设备sn编号，在数据库取数据
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub APvHHurUviUYcO5x7(ByVal e As Foxtable.ControlEventArgs)
		' Validates the device list and date range, fills the SQL template from the sql control,
		' loads the result into Table1, then runs follow-up steps.
		Dim device_id As String
		Dim startDate As Date
		Dim endDate As Date

		device_id = e.Form.Controls("device_id").text
		' A text shorter than 5 characters counts as no valid selection.
		If device_id.Length < 5 Then
			MsgBox("选择设备异常")
			Exit Sub
		End If
		' Device IDs are separated by commas, so "SN1,SN2,SN3" counts as 3; more than 6 is
		' refused.
		Dim device_count = device_id.Split(",").Length

		If device_count > 6 Then
			MsgBox("无法同时选择超过6个设备")
			Exit Sub
		End If


		startDate = e.Form.Controls("startDate").value
		' An empty date control converts to the default Date, which is below this bound, so this
		' one check catches both a missing and a too-early start.
		If startDate < #2025/5/1# Then
			MsgBox("不能没有开始时间,且不能小于2025.5.1")
			Exit Sub
		End If
		endDate = e.Form.Controls("endDate").value
		If endDate < #2025/5/1# Then
			MsgBox("不能没有结束时间,且不能小于2025.5.1")
			Exit Sub
		End If
		If endDate < startDate Then
			MsgBox("起止时间异常")
			Exit Sub
		End If

		Dim strSql As String


		strSql = e.Form.Controls("sql").text
		' The end date is moved one day forward to the following midnight. The device list becomes
		' a quoted IN-style list: single quotes are doubled, then each comma becomes "','", so
		' "A,B" turns into 'A','B'.
		strSql = strSql.Replace("*startDate*", e.Form.Controls("startDate").value.Date).Replace("*endDate*", e.Form.Controls("endDate").value.adddays(1).Date).Replace("*deviceId*", "'" & device_id.Replace("'", "''").Replace(",", "','") & "'")

		Dim table = Tables(e.Form.Name & "_Table1")
		' Loads from the "factory" data source; after that, button1 is clicked and the
		' header-caption function runs on the refreshed table.
		table.Fill(strSql, "factory", True)
		e.Form.Controls("button1").performClick()

		Foxtable.Functions.Execute("表头中文化函数", table.Name)
	End Sub

	''' <summary>
	''' 保存table3的内容为excel
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AewvDTEJhuKLX4KzB(ByVal e As Foxtable.ControlEventArgs)
		' Same export as the other Excel export, but for Table3 and with no default file name.
		Dim save As New System.Windows.Forms.SaveFileDialog
		save.Filter = "Excel文件|*.xls"
		If save.ShowDialog() = Windows.Forms.DialogResult.OK Then
			Dim flag As New SaveExcelFlags
			flag.RowNumber = True
			flag.CellStyle = True
			flag.VisibleOnly = True
			Tables(e.Form.Name & "_Table3").SaveExcel(save.FileName, "Sheet1", flag)
			Dim p As New Foxtable.Process
			p.File = save.FileName
			p.Start()
		End If
	End Sub
	''' <summary>
	''' 生成薪资里，设置按部门分组的内容
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AVtF8dDvdy2KHld7k(ByVal e As Foxtable.ControlEventArgs)
		Dim table = Tables("薪资模块_生成薪资_Table1")
		' Existing groups are cleared first, so clicking again rebuilds the groups and does not
		' stack duplicates.
		table.SubtotalGroups.Clear()
		table.GroupAboveData = True
		table.TreeVisible = True
		table.SpillNode = True
		Dim group As Foxtable.SubtotalGroup
		group = New SubtotalGroup()
		group.Aggregate = Foxtable.AggregateEnum.Sum
		group.GroupOn = "工资部门"
		group.TotalOn = "记录数,基本工资,计薪天数,缺勤应扣,病假天数,病假工资,考勤罚扣,工资调整,加班工资,考核工资"
		' "{0}" is replaced by the group's value, so a department named X gets the caption "X 小计".
		' The second group sums the same columns by company.
		group.Caption = "{0} 小计"
		table.SubtotalGroups.Add(group)

		group = New SubtotalGroup()
		group.Aggregate = Foxtable.AggregateEnum.Sum
		group.GroupOn = "所属公司"
		group.TotalOn = "记录数,基本工资,计薪天数,缺勤应扣,病假天数,病假工资,考勤罚扣,工资调整,加班工资,考核工资"
		group.Caption = "{0} 小计"
		table.SubtotalGroups.Add(group)
	End Sub


	''' <summary>
	''' 省市区通用过滤
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AtSgpjUnXrhsGlrJU(ByVal e As Foxtable.ControlEventArgs)
		' Builds one OR filter that matches the typed text anywhere in four columns; the text
		' first passes through EscapeLikeFilterText before it goes into the LIKE pattern.
		Dim v As String = EscapeLikeFilterText(e.Sender.text)
		Dim filterStr As String
		For Each colName As String In New String() {"province", "endName", "thirdSalor", "hospitalCode"}   '定义过滤列名集合
			filterStr &= " or " & colName & " like '%" & v & "%'"
		Next

		' The string starts as "or province like ..." and ends with a quote. Trimming 'o' and then
		' 'r' removes only the leading "or" and leaves the column name. An empty input gives '%%',
		' which matches every non-null value.
		filterStr = filterStr.Trim.Trim("o"c).Trim("r"c)   '去掉第一个or
		Tables(e.Form.Name & "_Table1").Filter = filterStr   '过滤结果
	End Sub
	''' <summary>
	''' 导出excel table1
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AH8Q972lmo1pi9GvM(ByVal e As Foxtable.ControlEventArgs)
		' Same export pattern, applied to Table1 without a default file name.
		Dim save As New System.Windows.Forms.SaveFileDialog
		save.Filter = "Excel文件|*.xls"
		If save.ShowDialog() = Windows.Forms.DialogResult.OK Then
			Dim flag As New SaveExcelFlags
			flag.RowNumber = True
			flag.CellStyle = True
			flag.VisibleOnly = True
			Tables(e.Form.Name & "_Table1").SaveExcel(save.FileName, "Sheet1", flag)
			Dim p As New Foxtable.Process
			p.File = save.FileName
			p.Start()
		End If
	End Sub
	Public Sub Af14BaxBSz2OBOgu0(ByVal e As Foxtable.ControlEventArgs)
		' Four prompt lines joined by line breaks are shown as one tooltip; the next handler hides
		' it again.
		Dim toolTipText As String = "是否前任或下任主任或学组带头人"
		toolTipText += vbCrLf & "与哪些同事上下级关系特别好或不好"
		toolTipText += vbCrLf & "与哪些科室外或院外同行关系特别好或者不好"
		toolTipText += vbCrLf & "有哪些同学同乡亲戚在任重要岗位或重要市场"
		e.Sender.ShowToolTip(toolTipText)
	End Sub

	Public Sub A4bhlRwj2b9ajD4bj(ByVal e As Foxtable.ControlEventArgs)
		e.Sender.HideToolTip()
	End Sub
	''' <summary>
	''' 生成到期合同的人员名单
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AxVwFzbF3wb1nECw7(ByVal e As Foxtable.ControlEventArgs)
		' Switches to the second tab, then loads sales staff whose labour or service contracts end
		' within the window.
		e.Form.Controls("TabControl1").SelectedIndex = 1
		' 使用当前时间构造一个 DateTime。
		Dim startDate As New DateTime(Today.Year, Today.Month, 1)
		' From the first day of the current month, three months ahead: any day in month M gives
		' the first day of month M+3.
		Dim Date1 = startDate.AddMonths(3)
		' Excludes staff listed in the special-resign table and keeps only employed sales staff
		' whose contract type is 劳动合同 or 劳务合同. The cutoff uses the DateTime's default string form.
		Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.员工编号 not in  (select staffId from ralrinor_hr_sales_special_resign) and a.雇佣状态='在职' and a.职员身份 ='销售' and (c.contractType= '劳动合同' or c.contractType = '劳务合同') And c.endDate < '" & Date1 & "'"
		Tables(e.Form.Name & "_Table1").DataTable.Load(True)
		Dim cols = New String() {"endDate"}
		Dim capstions = New String() {"到期日期"}
		For i As Integer = 0 To cols.Length - 1
			Tables(e.Form.Name & "_Table1").Cols(cols(i)).Caption = capstions(i)
		Next
		' Captions are set before BuildHeader so that the rebuilt header shows 到期日期. The next line
		' limits the visible columns to the five listed.
		Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
		Tables(e.Form.Name & "_Table1").SetColVisibleWidth("员工编号|-1|员工姓名|-1|endDate|-1|人员类别|-1|劳动合同类型|-1")
	End Sub
	''' <summary>
	''' 控制自动任务按键提前按下
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AlaCvYpkhtMr4mlQB(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Controls("筛选").PerformClick()

	End Sub
	''' <summary>
	''' 定位到库存交接的时候，自动查找装箱单下的明细数据
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub AddZCSjL0T5m5lu8o(ByVal e As Foxtable.ControlEventArgs)
		Dim filterValue As String

		If e.Sender.Value = "" Then
			' An empty selection loads no rows through a filter that is always false.
			filterValue = "1!=1"
		Else
			' Single quotes in the value are doubled. Only archived, undeleted records from that
			' archive are loaded, then sorted by orderNo and then no, both descending.
			filterValue = "book.archiveName ='" & CStr(e.Sender.Value).Replace("'", "''") & "' and book.beDel=0 and book.status = '归档'"
		End If
		Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filterValue
		Tables(e.Form.Name & "_Table1").DataTable.Load(True)
		Tables(e.Form.Name & "_Table1").Sort = "orderNo desc,no desc"
	End Sub

	Public Sub ALxZY1Eq9mIeWk5I4(ByVal e As Foxtable.ControlEventArgs)
		Tables("商务模块_客户管理_新增客户_Table1").AddNew()

	End Sub

	Public Sub AS5InRf2bmbAjIdzX(ByVal e As Foxtable.ControlEventArgs)
		' The current row's unsaved edits are rejected before the form closes.
		Tables("基础档案_终端医院").Current.Reject()
		e.Form.Close()
	End Sub

	Public Sub AT2juRfzAEZp81yY1(ByVal e As Foxtable.ControlEventArgs)
		Dim table2 = Tables(e.Form.Name & "_Table2")
		Dim connectCondition As String = e.Form.Controls("connectCondition").text

		' Requires a built condition; when Table2 has more than one row, an OR/AND choice is also
		' required before the condition is applied to the table named in tableName.
		If e.Form.Controls("conditionTotal").text = "" Then
			MsgBox("未添加条件")
			Exit Sub
		End If

		If table2.Rows.Count > 1 And connectCondition = "" Then
			MsgBox("需要选择条件关系,是OR还是AND")
			Exit Sub
		End If

		Dim tableName As String = e.Form.Controls("tableName").text
		Tables(tableName).Filter = e.Form.Controls("conditionTotal").text
	End Sub
	Public Sub AM1zniGZ6CQke7jfx(ByVal e As Foxtable.ControlEventArgs)
		' The window opens only when ZMQX returns true for this key.
		If Functions.Execute("ZMQX", "销售协调_市场_销量数据管理_打开") Then
			Functions.Execute("打开窗口通用方法", "销售模块_授权卡管理", 1)
		Else
		End If
	End Sub

	Public Sub AjF5ZCpGdy2oUa9Ar(ByVal e As Foxtable.FormEventArgs)
		Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
	End Sub

	Public Sub A3c6ybxMxwbwIA1Er(ByVal e As Foxtable.ControlEventArgs)
		Dim table = Tables(e.Form.Name & "_Table1")
		' Shows only rows whose result differs from cInvNum.
		table.Filter = "result <> cInvNum"
	End Sub

	Public Sub Adlowmo371jp1u8nQ(ByVal e As Foxtable.ControlEventArgs)
		' Same OR-filter technique as the four-column filter, here over customer code and name.
		Dim v As String = EscapeLikeFilterText(e.Sender.text)

		Dim filterStr As String
		For Each colName As String In New String() {"cCusCode", "cCusName"}   '定义过滤列名集合
			filterStr &= " or " & colName & " like '%" & v & "%'"
		Next

		filterStr = filterStr.Trim.Trim("o"c).Trim("r"c)   '去掉第一个or
		Tables(e.Form.Name & "_Table1").Filter = filterStr   '过滤结果
	End Sub
	''' <summary>
	''' 定义弹出窗口名称到操作人全称中
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Public Sub ALQfR7b0rOpPNQDHE(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Text = e.Form.Controls("operate").Value
	End Sub
	Public Sub AqBwSbqzVMgpNe3Yc(ByVal e As Foxtable.TreeViewEventArgs)
		' Copies the chosen node's row id and its depth in the tree into the id and level
		' controls.
		e.Form.Controls("id").text = e.Node.DataRow.Item("id")
		e.Form.Controls("level").text = e.Node.Level
	End Sub


	Public Sub AXsPNMZmn2D0O0h7N(ByVal e As Foxtable.ControlEventArgs)
		' Discards unsaved edits to the current customer row, then closes.
		Tables("销售模块_客户信息_Table3").Current.Reject()
		e.Form.Close()
	End Sub

	Public Sub AYtbc8bzxvcgZnYLs(ByVal e As Foxtable.ControlEventArgs)
		' 合计 is the sum of nine expense fields.
		e.Form.Controls("合计").value = e.Form.Controls("上月扣款").value + e.Form.Controls("差旅费").value + e.Form.Controls("电话费").value + e.Form.Controls("培训费用").value + e.Form.Controls("市内交通").value + e.Form.Controls("其他").value + e.Form.Controls("维护费_办事处房租").value + e.Form.Controls("维护费_办事处其他费用").value + e.Form.Controls("维护费_市场维护费").value
		If e.Form.Controls("维护费_市场维护费").value <> 0 Then
			' The ratio is formatted to two decimals, so 150 / 600 gives "0.25". A zero divisor
			' clears the field instead of dividing.
			e.Form.Controls("百分比").value = Format(e.Form.Controls("非凭卡消费金额").value / e.Form.Controls("维护费_市场维护费").value, "0.00")
		Else
			e.Form.Controls("百分比").value = Nothing
		End If
	End Sub

	Public Sub Ar1R5Ztekie9XyVd5(ByVal e As Foxtable.ControlEventArgs)
		' The calling form's name is stored in the shared Vars before the customer picker opens,
		' so the picker can read it.
		Vars("窗口传递参数文本") = e.Form.Name
		Functions.Execute("打开窗口通用方法", "财务模块_承兑汇票管理_选择客户", 1)
	End Sub

	Public Sub AGIJPfQ6WWN7bSI0I(ByVal e As Foxtable.DropListViewRowEventArgs)
		' Setting Add to False stops rows being added from the drop-down list view.
		e.Add = False
	End Sub
End Module
