' Event handlers for Foxtable forms, which find their grids by the form name plus "_Table1" or
' "_Table2". Some handlers pass values to other forms through shared Vars entries before opening
' them. Others reload grids through LoadFilter, filter loaded rows, or enable, color and fill
' controls. The CSV import reads the file, adds one string column per header field, and copies
' each later line into rows added in advance, splitting lines with CsvLineFields. Option Compare
' Text makes "=" string comparisons in this module ignore case.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

	Public Sub AUuLzNbTV11GYjTqr(ByVal e As Foxtable.ControlEventArgs)'button8 事件	导入人员分组关系
		' Runs button6's click handler first, before the file dialog opens.
		e.Form.Controls("button6").performClick()

		Dim openfile As New OpenFileDialog
		Dim path As String
		openfile.Filter = "csv文件|*.csv"
		' If the dialog is cancelled, the handler stops and the table is left as it was.
		If openfile.ShowDialog() = DialogResult.OK Then
			path = openfile.FileName
		Else
			Exit Sub
		End If
		' Every "=" is removed from the whole text, inside values as well. Trim drops the trailing
		' line break, so no empty last line is imported.
		Dim txt As String = FileSys.ReadAllText(path, System.Text.Encoding.Default).Replace("=", "").Trim

		Dim tbl As Table = Tables(e.Form.Name & "_Table1")

		Dim str As String = txt
		' Lines are split on line feed only, so a carriage return stays on each line until the
		' header fields and data lines are trimmed.
		Dim lines() As String = str.Split(Chr(10))
		Dim field() As String
		Dim items As New Dictionary(Of Integer, String)

		Dim subitem As String
		Dim line As Integer
		Dim subitemIndex As Integer
		Dim index As Integer = 0

		For Each subitem In CsvLineFields(lines(0))
			items.Add(index, subitem.Trim)
			index += 1
		Next
		' The header is checked before any column is added, so a rejected file leaves the table's
		' columns unchanged.
		If items.ContainsValue("店铺名称") Then
		Else
			MsgBox("所导入的表非淘宝主表,请检查")
			Exit Sub
		End If

		' The 导入结果 column is added first, then one column per header field in file order.
		tbl.DataTable.DataCols.Add("导入结果", GetType(String), 50)
		For Each subitem In items.Values
			tbl.DataTable.DataCols.Add(subitem, GetType(String), 200)
		Next
		Dim currentRow As Row
		tbl.AddNew(lines.Length - 1)
		For line = 1 To lines.Length - 1
			currentRow = tbl.Rows(line - 1)
			field = CsvLineFields(lines(line).Trim)
			For Each subitemIndex In items.Keys
				' Field positions follow the header's positions. A line with fewer fields than the
				' header raises an index error here.
				currentRow.Item(items(subitemIndex)) = field(subitemIndex)
			Next
		Next


		e.Form.Controls("当前数据").text = "主表"
	End Sub

	''' <summary>The fields of one CSV line: split on the commas outside double quotes, with the quotes dropped.</summary>
	Private Function CsvLineFields(ByVal line As String) As String()
		' A comma splits only when an even number of quotes follows it up to the end of the line.
		' For example, a,"b,c",d splits after a (two quotes follow) and after the closing quote
		' (none follow), but not inside "b,c" (one follows). After the quotes are removed this
		' gives a, b,c and d.
		Return System.Text.RegularExpressions.Regex.Split(line, ",(?=(?:[^""]*""[^""]*"")*[^""]*$)").Select(Function(f) f.Replace("""", "")).ToArray()
	End Function

	Public Sub AFWvs6wUFowmNRGco(ByVal e As Foxtable.ControlEventArgs)'button9 事件	储值库存调用
		Forms("lantavex_投融汇_数据").Show(Int32.MaxValue, Int32.MaxValue)
	End Sub

	Public Sub ATZOljeJ8EA8N6qMV(ByVal e As Foxtable.FormEventArgs)'固定资产变更与使用 加载事件	为编号赋值
		' The id comes from the shared Vars entry, which a caller sets before opening this form,
		' as the 薪资确认单 handler below does for its own form.
		e.Form.Controls("id").value = Vars.Var("窗口传递参数数字")
	End Sub

	Public Sub AS6bXIej3lHtB6WxJ(ByVal e As Foxtable.FormEventArgs)'固定资产使用责任人变更 加载事件	传递固定资产序列号 后台公式需要
		' The title and old duty name are read from the current row of 固定资产管理's grid, so that form
		' must be open.
		If Forms("固定资产管理").Opened = False Then
			MsgBox("参数错误")
			e.Form.Close()
			Exit Sub
		End If
		Dim tbl As Table = Tables("固定资产管理_Table1")
		Dim currentRow As Row = tbl.Current
		e.Form.Text = currentRow.Item("sAssetName") & "使用责任人变更"
		e.Form.Controls("sFirstDutyNameOld").text = currentRow.Item("sFirstDutyName")
	End Sub

	Public Sub AiKUgPc2tA6pcWGrN(ByVal e As Foxtable.ControlEventArgs)'返回按钮 Click事件	返回按钮
		e.Form.Controls("parm").Value = ""
		Dim tbl As Table = Tables(e.Form.Name & "_Table1")
		' Rows flagged as deleted are excluded, and the newest id is loaded first.
		tbl.DataTable.LoadFilter = "beDel=0 "
		tbl.DataTable.LoadOrder = "id desc "
		tbl.DataTable.Load()
	End Sub

	Public Sub AuJicbEmLOx65kkUL(ByVal e As Foxtable.ControlEventArgs)'按钮2 Click事件	 邮箱查询
		For Each r As Row In Tables("直销系统_流转单").Rows


			' A quote in the 工号 is doubled so it stays inside the SQL literal.
			Dim dr As Foxtable.DataRow = DataTables("直销系统_销售通讯录").SQLFind("   工号 = '" & Replace(Convert.ToString(r.Item("工号")), "'", "''") & "'     ", "", 0)
			If dr IsNot Nothing Then r.Item("邮箱") = dr.Item("公司邮箱")

			' The email is trimmed whether or not a match was found. Without a match, it keeps its
			' previous value.
			r.Item("邮箱") = Trim(r.Item("邮箱"))
		Next

		MessageBox.Show("完成!")
	End Sub

	Public Sub A37Xo7rJ8qfOHZSed(ByVal e As Foxtable.ControlEventArgs)'导出人员评估 Click事件	导出人员评估
		Forms("代表管理_导出人员评估").Show(Int32.MaxValue, Int32.MaxValue)
	End Sub

	Public Sub AZg6jTzwEWz6Pz1iv(ByVal e As Foxtable.ControlEventArgs)'Form事件	导入空数据	（员工编号，员工姓名，入职日期，离职日期，职位）
		Dim y As String = e.Form.Controls("y").value
		Dim m As String = e.Form.Controls("m").value

		Dim dtable1 As Foxtable.DataTable = Tables(e.Form.Name & "_Table1").DataTable
		' Loads only staff who have left in the chosen year and month, are of the 销售 type, and
		' have no evaluation payment and no counted work days.
		dtable1.LoadFilter = "a.staffStatus like '离职%' and a.belongedYear ='" & Replace(y, "'", "''") & "' and a.belongedMonth = '" & Replace(m, "'", "''") & "' and (a.evaluatePayment is null or  a.evaluatePayment = 0 ) and (a.calWorkDaysNum is null or a.calWorkDaysNum =0) and a.staffType = '销售'"
		Tables(e.Form.Name & "_Table1").DataTable.Load()

		Dim dtable2 As Foxtable.DataTable = Tables(e.Form.Name & "_Table2").DataTable
		dtable2.LoadFilter = "a.remarks <> '非销售' and b.staffStatus like '离职%' and b.belongedYear ='" & Replace(y, "'", "''") & "' and b.belongedMonth = '" & Replace(m, "'", "''") & "' "
		Tables(e.Form.Name & "_Table2").DataTable.Load()
	End Sub

	Public Sub ADCkLHeavKJ8tR2mN(ByVal e As Foxtable.ControlEventArgs)'Button2 事件	置空		办事处名称
		e.Form.Controls("办事处名称").text = ""
	End Sub

	Public Sub ApBoCgCfS2RJ6FeYS(ByVal e As Foxtable.TreeViewEventArgs) '筛选控件1 NodeClick事件	全部市场

		' Only the node named 全部市场 removes the load filter. Other nodes do nothing here.
		If e.Form.Controls("TreeView1").SelectedNode.name = "全部市场" Then
			Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = ""
			Tables(e.Form.Name & "_Table1").DataTable.Load()
		End If

	End Sub

	Public Sub AQrzQ1VhvZHl3zOFM(ByVal e As Foxtable.TreeViewEventArgs)'筛选控件2 NodeClick事件	省份内容
		' The first node at its level shows all loaded rows through an always-true filter. Any
		' other node keeps rows whose 省份 equals the node's name.
		If e.Node.Index = 0 Then
			Tables(e.Form.Name & "_Table1").Filter = " 1=1"
		Else

			Tables(e.Form.Name & "_Table1").Filter = " 省份 = '" & e.Node.Name & "' "
		End If
	End Sub

	Public Sub ADpVwuLwl8LjvL0Zr(ByVal e As Foxtable.TreeViewEventArgs)'筛选控件3 NodeClick事件	员工编号
	End Sub

	Public Sub AaPmvtFaMvLlNizCQ(ByVal e As Foxtable.ControlEventArgs)'高级筛选 Click事件	高级筛选
		' The 高级筛选 form reads the target table's name from this Vars entry.
		Vars.Var("窗口传递参数文本") = e.Form.Name & "_Table1"
		Forms("高级筛选").Show(Int32.MaxValue, Int32.MaxValue)
	End Sub

	Public Sub Afj8fVahLuA09T55o(ByVal e As Foxtable.ControlEventArgs)'删除筛选条件 事件	删除筛选条件
		Dim condition As String
		Dim join As String
		If Tables(e.Form.Name & "_Table2").Current Is Nothing = True Then
			MsgBox("当前没有行,无法删除")
			Exit Sub
		End If

		' The row is deleted before the conditions are rebuilt, so the removed condition is not in
		' the joined text.
		Tables(e.Form.Name & "_Table2").Current.Delete()

		Dim tb As Table
		tb = Tables(e.Form.Name & "_Table2")

		join = e.Form.Controls("connectCondition").text
		' With one row the connector is ignored, and with no rows conditionTotal is cleared. With
		' several rows and a connector such as "and", rows "a>1" and "b<2" give "a>1 and b<2".
		' Otherwise conditionTotal is left as it was.
		If tb.Rows.Count <= 1 Or (tb.Rows.Count > 1 And join <> "") Then
			Dim r As Row
			Dim lstRows As New List(Of String)
			For Each r In tb.Rows
				lstRows.Add(r.Item("condition"))
			Next
			condition = String.Join(" " & join & " ", lstRows.ToArray)
			e.Form.Controls("conditionTotal").text = condition
		Else

			condition = ""
		End If


	End Sub

	Public Sub AftLfwFNBm03ZnDOn(ByVal e As Foxtable.FormEventArgs)'Form事件	时间赋值
		' The default range runs from one month before today to yesterday, with times dropped.
		e.Form.Controls("startDate").value = Now.AddMonths(-1).Date
		e.Form.Controls("endDate").value = Now.AddDays(-1).Date
	End Sub

	Public Sub ApFOUC4uChvojJTyW(ByVal e As Foxtable.ControlEventArgs)'Button1 Click事件	选择代表
		' Both pipe-separated lists have six entries in the same order, for example 员工编号 beside
		' 代表工号.
		Vars.Var("通用模块_传递窗口名称") = "内勤模块_费用计算_维护费新增"
		Vars.Var("通用模块_传递数据来源字段") = "员工编号|员工姓名|上级编号|上级姓名|部门分组|工作地点"
		Vars.Var("通用模块_传递控件接收字段") = "代表工号|代表姓名|负责人工号|负责人姓名|区域|城市"
		Forms("通用模块_人员信息_查询").Open(Int32.MaxValue, Int32.MaxValue)

	End Sub

	Public Sub ABjHEJ8t2G9YNBatN(ByVal e As Foxtable.ControlEventArgs)'子表1导入系统格式整理 事件	子表1导入系统格式整理
		For Each r As Row In Tables(e.Form.Name & "_Table1")
			' Each pass turns two spaces into one, so three spaces become two, not one.
			r.Item("专利号授权公告号与授权公告日") = r.Item("专利号授权公告号与授权公告日").replace("  ", " ")
			r.Item("专利号授权公告号与授权公告日") = r.Item("专利号授权公告号与授权公告日").trim
		Next
	End Sub

	Public Sub AXbByLihKHecu0TRY(ByVal e As Foxtable.ControlEventArgs)'题头 Click事件	查看汇总数据
		Forms("薪资模块_查看其他代扣汇总数据").Show(Int32.MaxValue, Int32.MaxValue)
	End Sub

	Public Sub AUOFjZIDel6nHHEu6(ByVal e As Foxtable.ControlEventArgs) '"操作类型" TextChanged事件	为公司赋值
		Dim mode As String = e.Form.Controls("操作类型").text
		Dim tbl As Table = Tables(e.Form.Name & "_Table1")


		' The form's company is copied to every row for new records, or when the status is 暂存 or
		' 劳资退回.
		If mode = "新增" Or e.Form.Controls("status").text = "暂存" Or e.Form.Controls("status").text = "劳资退回" Then
			For Each r As Row In tbl.Rows
				r.Item("belongedCompany") = e.Form.Controls("belongedCompany").text
			Next
		End If
	End Sub

	Public Sub AyeSV2RPkDgsf5Mpx(ByVal e As Foxtable.ControlEventArgs) 'Form事件	 删除权限控制
		' Edit mode makes the grid editable and disables every listed button except 退出编辑模式.
		Tables(e.Form.Name & "_Table1").AllowEdit = True
		e.Form.Controls("清除未归档数据").Enabled = False
		e.Form.Controls("导入数据").Enabled = False
		e.Form.Controls("导出数据").Enabled = False
		e.Form.Controls("归档").Enabled = False
		e.Form.Controls("撤销归档").Enabled = False
		e.Form.Controls("增加").Enabled = False
		e.Form.Controls("删除").Enabled = False
		e.Form.Controls("进入编辑模式").Enabled = False
		e.Form.Controls("退出编辑模式").Enabled = True
	End Sub

	Public Sub A5V5f6I29gbeJzIpg(ByVal e As Foxtable.ControlEventArgs) 'Button1 事件	创建薪资确认单

		' The fields are checked in order, and only the first empty one is reported.
		If e.Form.Controls("DropBox1").text = "" Then
			MsgBox("职位不能为空")
			Exit Sub
		ElseIf e.Form.Controls("ComboBox2").text = "" Then
			MsgBox("最高学历不能为空")
			Exit Sub
		End If
		' An enabled Button8 is taken to mean the record has been saved.
		If e.Form.Controls("Button8").Enabled = True Then
		Else
			MsgBox("请先点击保存,不要在编辑状态创建薪资确认单")
			Exit Sub
		End If
		Vars.Var("窗口传递参数数字") = e.Form.Controls("_Identify").value
		Forms("V招聘模块_薪资确认单_选择合同类型").Show(Int32.MaxValue, Int32.MaxValue)

	End Sub

	Public Sub A6jN1hm3ICHINWfuh(ByVal e As Foxtable.ControlKeyEventArgs)'兼职顾问面试 KeyDown事件	担保金额
	End Sub

	Public Sub AtDyTVBV0AYj5sAVD(ByVal e As Foxtable.ControlEventArgs)'刷新 Click事件	刷新
		' After the function runs, every node in 招聘人才库's tree is expanded.
		Functions.Execute("刷新简历库状态")
		Dim tv As Foxtable.WinForm.TreeView = Forms("V招聘模块_招聘人才库").Controls("TreeView1")
		tv.ExpandAll()
	End Sub

	Public Sub Aidc5iBNT9wVdu0at(ByVal e As Foxtable.ControlEventArgs)'简历截止日 TextChanged事件	是否显示分配界面
		Dim jobName As String = e.Form.Controls("职位").text
		' Tab index 4 is shown only when the job is classed as 销售.
		If Functions.Execute("简历库判断销售非销售", jobName) = "销售" Then
			e.Form.Controls("TabControl1").tabPages(4).visible = True
		Else
			e.Form.Controls("TabControl1").tabPages(4).visible = False
		End If
	End Sub

	Public Sub AWDvpxJEieYzBNMPf(ByVal e As Foxtable.ControlEventArgs)'取消 Click事件	取消
		' The selection table is unloaded only when its form is no longer open.
		If Forms("V招聘模块_职位选择窗口").Opened = True Then
		Else
			If DataTables.Contains("V招聘模块_职位选择窗口_Table1") Then
				DataTables.Unload("V招聘模块_职位选择窗口_Table1")
			End If
		End If
	End Sub

	Public Sub AG217WO96Y79L5r96(ByVal e As Foxtable.ControlEventArgs)
		For Each r As Row In Tables(e.Form.Name & "_Table1").Rows
			' Marks every row in the grid as checked.
			r.Checked = True
		Next
	End Sub

	Public Sub AmpUB6Q4ItCn5WTwb(ByVal e As Foxtable.ControlEventArgs)'附件 TextChanged事件	改变文件按钮颜色
		' The button is lime while an attachment path is present, and its default color is
		' restored when the path is cleared.
		If e.Sender.text = "" Then
			e.Form.Controls("查看附件").BackColor = Color.Empty
		Else
			e.Form.Controls("查看附件").BackColor = Color.Lime
		End If
	End Sub

	Public Sub AhRDi7udMXdbwnncd(ByVal e As Foxtable.ControlEventArgs) '查询已分配 Click事件	查询已分配
		' Keeps status 14, 17 or 18 and the six listed sales job titles.
		Dim filter1 As String = "(状态  = 14 or 状态 =17 or 状态 =18) and 职位 in ('高级医药代表','销售经理','销售主管','校园大使','医药代表','营销管培生') "
		Dim t1 As Table = Tables(e.Form.Name & "_Table1")

		t1.DataTable.LoadFilter = filter1
		t1.DataTable.Load

		e.Form.Controls("textBox1").Value = ""
	End Sub

	Public Sub ADjq6PzLA31BaaRdj(ByVal e As Foxtable.ControlEventArgs)'电子简历 TextChanged事件	改变文件按钮颜色
		' An empty path leaves the button's color unchanged. Only a non-empty path turns it lime.
		If e.Sender.text = "" Then

		Else
			e.Form.Controls("查看电子简历").BackColor = Color.Lime
		End If
	End Sub

End Module
