' Event handlers for Foxtable forms and controls, all in one partial module. Most of them find
' their grid by joining the raising form's name with a suffix such as "_Table1", then change load
' filters, reload, sort, save or enable controls. The largest handler imports comma-separated rows
' from text files inside chosen zip archives into a grid, and a path-check helper keeps extraction
' inside a folder next to the first archive. Several handlers pass pipe-joined text to other forms
' through the shared variable "窗口传递参数文本". Option Compare Text makes the module's = and <> string
' comparisons case-insensitive.
Option Compare Text
Imports System.Data.OleDb
Imports System.IO
Imports C1.C1Zip
Imports Foxtable

Partial Public Module UserCode

	Public Sub AFppQ4pQ2fvrlCsXC(ByVal e As Foxtable.ControlEventArgs)
		' The import runs only when the form's type selector names this exact source type, because
		' fields are copied by position into the grid.
		If e.Form.Controls("table_name").text<>"yyw_mb_hf_split_order" Then
			MsgBox("右侧类型选择错误,请选择【yyw_mb_hf_split_order】")
			Exit Sub		
		End If
		dim dt as table
		dt=Tables(e.Form.Name+"_Table1")
		Dim ofd As New OpenFileDialog
		Dim filepaths() As String
		ofd.Filter = "zip文件|*.zip"
		ofd.Multiselect = True
		If ofd.ShowDialog() = DialogResult.OK Then
			filepaths = ofd.FileNames
		Else
			Exit Sub
		End If
		If filepaths.Length = 0 Then
			MsgBox("没有文件")
			Exit Sub
		End If
		' Every archive is extracted into a "解析" folder under the first selected archive's parent
		' folder, even when the archives come from different folders.
		Dim filepath As String = filepaths(0)
		Dim dirpath As String
		dirpath=FileSys.GetParentPath(filepath)
		dirpath=dirpath+"\解析"
		If FileSys.DirectoryExists(dirpath)Then
		else
			FileSys.CreateDirectory(dirpath)
		End If
		Dim cleared As Boolean = False
		For Each filepath In filepaths
			Dim divpath As String = ""
			Dim zip As New Foxtable.ZipFile()
			zip.Open(filepath)
			For Each filename As String In zip.Files
				' The import takes the first entry that starts with "Div_" and whose extraction
				' target resolves inside the folder. Entry names that climb out through ".."
				' segments are passed over.
				If filename.startswith("Div_") AndAlso IsInsideFolder(dirpath, dirpath+"\"+filename) Then
					divpath = filename
					Exit For
				End If
			Next
			' When an archive has no such entry, the outer loop stops, so later archives are not
			' read and rows already imported from earlier ones stay in the grid.
			If divpath="" then
				MsgBox("未找到Div_开头的文件")
				zip.Close()
				Exit For
			End If
			' The grid is cleared once a Div_ file is found, so each import replaces the previous one.
			If Not cleared Then
				dt.DataTable.DeleteFor("")
				cleared = True
			End If
			zip.Extract(divpath,dirpath+"\"+divpath)
			zip.Close()
			System.Windows.Forms.Application.DoEvents 
			Dim text As String = FileSys.ReadAllText(dirpath+"\"+divpath)
			' This drops everything up to and including the five-character header marker "手续费金额",
			' so the data starts right after the header.
			Text = Text.Remove(0, Text.IndexOf("手续费金额") + 5)
			' Everything from the first "#---" onward is cut off, and the rest is trimmed so blank
			' lines at either end don't become empty rows.
			Text = Text.Remove(Text.IndexOf("#---")).Trim()
	        ' An archive whose body is empty adds no rows, but the grid has already been cleared
	        ' by then.
	        If text = "" Then
				Continue For
			end if
			Dim ss() as string
			' Lines are split on line feeds only, so each element is one data record.
			ss=text.Split(vblf)
			' Redraw is suspended while one archive's rows are added and resumed afterwards.
			dt.StopRedraw()
			dim s as string
			for each s in ss
				dim row as Row
				row=dt.AddNew()
				dim s1() as string
				s1=s.Split(",")
				dim i as integer
				' Fields 0 to 9 fill the grid's first ten columns by position, so the file's
				' column order must match the table's. A line with fewer than ten fields raises an
				' index error.
				For i=0 to 9
					row(i)=s1(i)
				Next
				' A value of "Y" becomes 是, and any other value, including empty, becomes 否.
				if row("is_charge")="Y" then
					row("is_charge")="是"
				Else
					row("is_charge")="否"
				End If
			next
			dt.ResumeRedraw()				
		Next
	End Sub

	''' <summary>
	''' Both paths are made absolute, and the base gets exactly one trailing separator. Because of
	''' that, "D:\x\解析2\f" does not count as inside "D:\x\解析". The comparison is ordinal and ignores
	''' case.
	''' </summary>
	Private Function IsInsideFolder(ByVal baseDir As String, ByVal target As String) As Boolean
		Dim basePath As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
		Dim fullPath As String = Path.GetFullPath(target)
		Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
	End Function

	''' <summary>
	''' Disables a fixed set of twenty named controls, which makes the form read-only.
	''' </summary>
	Public Sub A5SpeICZvAhWaYGPT(ByVal e As Foxtable.ControlEventArgs)
		Dim key() As String={"content","status","startDate","archiveName","endDate","responsibleStaffname","archiveDate","recipientStaffName","collectionDate","currentlocation","company","archiveLocationDetail","department","remarks",
		"projectName","button1","button2","button5","button6","button4"}
		for each s1 as string in key
			e.Form.Controls(s1).Enabled=false
		Next
	End Sub

	''' <summary>
	''' Exports only the visible rows of Table2, with row numbers and cell styles, to a sheet named
	''' 人员年假. The saved file is then opened with its associated program.
	''' </summary>
	Public Sub Ah4Wbg2iqinHKsqUT(ByVal e As Foxtable.ControlEventArgs)
		Dim sfd As New SaveFileDialog
		sfd.Filter = "Excel文件|*.xls"
		If sfd.ShowDialog = DialogResult.OK Then
			Dim se As New Foxtable.SaveExcelFlags
			se.RowNumber = True
			se.CellStyle = True	
			se.VisibleOnly = True
			Tables(e.Form.Name+"_Table2").SaveExcel(sfd.FileName, "人员年假", se)
			Dim wp As New Foxtable.Process
			wp.File = sfd.FileName
			wp.Start()
		End If
	End Sub

	''' <summary>
	''' Sets the year and month pickers to today's values and clicks button3 so that its handler
	''' runs with them. It then registers the lime, red and cyan user styles, each with black text,
	''' on Table2's data table.
	''' </summary>
	Public Sub AtOxRAgf3vG1PpcJL(ByVal e As Foxtable.FormEventArgs)
		e.Form.Controls("belongedYear").value=Now.Year
		e.Form.Controls("belongedMonth").value=Now.Month
		e.Form.Controls("button3").performClick()
		Dim Dt As Foxtable.Table = Tables(e.Form.Name+"_Table2")
		Dt.DataTable.AddUserStyle("lime", Color.Lime, Color.Black)
		Dt.DataTable.AddUserStyle("red", Color.Red, Color.Black)
		Dt.DataTable.AddUserStyle("cyan", Color.Cyan, Color.Black)
	End Sub

	Public Sub AMYqFmuFcBSn6PVKx(ByVal e As Foxtable.ControlEventArgs)
			Functions.Execute("打开窗口通用方法","固定资产管理_用友核对_以用友为基础",1)
		End Sub

	''' <summary>
	''' Both values are cast to Integer, so only numbers go into the filter text. For example, 2023
	''' and 5 give "year(入职日期) = 2023 and month(入职日期) = 5".
	''' </summary>
	Public Sub AVTdP3CJCT8kFTcfY(ByVal e As Foxtable.ControlEventArgs)
	dim year1 as integer=CType(e.Form.Controls("年").value,integer)
	dim month1 as integer=CType(e.Form.Controls("月").value,integer)
	Tables(e.Form.Name+"_table1").DataTable.LoadFilter=" year(入职日期)  = "&year1 & " and  month(入职日期)  = " & month1 & "  "
	Tables(e.Form.Name+"_table1").DataTable.LoadOrder =" 入职日期 asc "
	Tables(e.Form.Name+"_table1").DataTable.Load
	End Sub

	Public Sub A8lsBzQqdsMHS5c50(ByVal e As Foxtable.ControlEventArgs)
		Tables(e.Form.Name+"_Table1").AddNew()
	End Sub

	''' <summary>
	''' Clears the load filter so the whole table is loaded, then removes the grid filter and sorts
	''' by 年, then 月, then 购货单位.
	''' </summary>
	Public Sub Aonocezl08TuvYUVv(ByVal e As Foxtable.ControlEventArgs)
		DataTables("商务模块_商业公司进出存").LoadFilter = ""
		DataTables("商务模块_商业公司进出存").load
		Tables("商务模块_流向管理_商业公司历史进出存_Table1").Filter = "  "
		Tables("商务模块_流向管理_商业公司历史进出存_Table1").Sort = "年,月,购货单位 asc"
	End Sub

	Public Sub Acb489edlHhvuiGlO(ByVal e As Foxtable.FormEventArgs)
	' The shared variable must hold "year|month". Part 0 fills saleYear and part 1 fills
	' saleMonth, and a value without "|" fails on part 1.
	e.Form.Controls("saleYear").value=Vars.Var("窗口传递参数文本").split("|")(0)
	e.Form.Controls("saleMonth").value=Vars.Var("窗口传递参数文本").split("|")(1)
	functions.Execute("表头中文化函数",Tables(e.Form.Name+"_Table1").Name)
	dim dtNew as Table 
	dtNew=Tables(e.Form.Name+"_Table2")
	' Both grids are emptied in memory, so the form opens with no rows.
	dtNew.DataTable.DataRows.Clear
	dim dtOld as table
	dtOld=Tables(e.Form.Name+"_Table1")
	dtOld.DataTable.DataRows.Clear
	End Sub

	Public Sub A2SVmQQlQ0VZNz0Up(ByVal e As Foxtable.ControlEventArgs)
		Dim o As Foxtable.WinForm.Control = e.Sender
		If TypeOf o Is Foxtable.WinForm.Button Then
			' lastTime is Static, so it keeps its value between calls and is updated on every
			' button click. The first comparison is made against DateTime.MinValue.
			Static lastTime As DateTime
			Dim ts As TimeSpan = DateTime.Now - lastTime
			lastTime = DateTime.Now
			If ts.TotalMilliseconds < 1000 Then
				Exit Sub
			End If
		Else
			Exit Sub
		End If
	End Sub

	Public Sub A5CycG6wGOX7qjKQr(ByVal e As Foxtable.ControlEventArgs)
		Dim t As Foxtable.Table

		t = Tables(e.Form.Name+"_Table1")
		If t.Current Is Nothing Then
			MsgBox("未选中行")
			Return
		End If
		' The row at index 0 has no row above it to swap with.
		If t.Current.Index = 0 Then
			MsgBox("该行已经是最上层了")
			Return
		End If

		' 获取当前行的下标
		Dim oldIndex As Integer = t.Current.Index
		' 获取当前行的qOrder
		Dim oldOrder As Integer = t.Current("qOrder")
		' 将当前行的qOrder减1
		t.Current("qOrder") = oldOrder - 1
		' 将上一行的qOrder加1
		t.Rows(oldIndex-1)("qOrder") = oldOrder
		t.Sort = "qOrder"
		t.Select(oldIndex-1,0)
	End Sub

Public Sub ALPKEmHpD4NaTRd7e(ByVal e As Foxtable.FormEventArgs)
	Dim time as DateTime = Now
	Dim m as Integer = time.Month
	' Months 5 to 10 select the half-year review and all other months select the annual review.
	' button1 is clicked afterwards so that it works with the chosen type.
	if  m>4 And m<11  Then
		e.Form.Controls("类型").text = "半年度考评"
	Else
		e.Form.Controls("类型").text = "年度考评"
	End If
	e.Form.Controls("button1").performClick()
End Sub

	Public Sub AjxysQORZB6YMtKI7(ByVal e As Foxtable.ControlEventArgs)
		If e.Form.Controls("DropBox1").text = "" Then
			MsgBox("需要先选择保管人")
			Exit Sub
		End If
		If e.Form.Controls("belongedCompany").text = "" Then
			MsgBox("请先选择所属公司")
			Exit Sub
		End If
		' Passes "keeper|form name|receiver|company" to the detail form, in that order.
		Vars("窗口传递参数文本") = e.Form.Controls("DropBox1").text & "|" & e.Form.Name & "|" & "receiver" & "|" & e.Form.Controls("belongedCompany").text
		Forms("固定资产管理_单据添加明细").Show
	End Sub

	Public Sub AwtlaiABR6f7JGVC6(ByVal e As Foxtable.ControlEventArgs)
		Tables(e.Form.Name+"_Table1").GroupSubtotal(True)
	End Sub

	Public Sub A0DSEqmeaKLZ5hoWL(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Close()
	End Sub

	Public Sub AYuIYaKGySkMV1Aa9(ByVal e As Foxtable.ControlEventArgs)

		Dim dt As Foxtable.Table
		' button1 is clicked before the grid is regrouped. The three sum groups are added in the
		' order province, transMonth, transYear, and all of them total amount.
		e.Form.Controls("button1").performClick()
		dt = Tables(e.Form.Name+"_Table1")
		dt.SubtotalGroups.Clear()
		dt.GroupAboveData = True
		dt.TreeVisible = True
		dt.SpillNode = True


		Dim sg As Foxtable.SubtotalGroup

		sg = New Foxtable.SubtotalGroup
		sg.Aggregate = Foxtable.AggregateEnum.Sum
		sg.GroupOn = "province"
		sg.TotalOn = "amount"
		' 小计的名称必须向下面的例子一样包含 {0}
		sg.Caption = "{0} 小计"
		dt.SubtotalGroups.Add(sg)

		sg = New Foxtable.SubtotalGroup
		sg.Aggregate = Foxtable.AggregateEnum.Sum
		sg.GroupOn = "transMonth"
		sg.TotalOn = "amount"
		' 小计的名称必须向下面的例子一样包含 {0}
		sg.Caption = "{0}月 小计"
		dt.SubtotalGroups.Add(sg)

		sg = New Foxtable.SubtotalGroup
		sg.Aggregate = Foxtable.AggregateEnum.Sum
		sg.GroupOn = "transYear"
		sg.TotalOn = "amount"
		' 小计的名称必须向下面的例子一样包含 {0}
		sg.Caption = "{0}年 小计"
		dt.SubtotalGroups.Add(sg)

		dt.Subtotal()

	End Sub

	Public Sub AuxrAeX7JAbADI8WB(ByVal e As Foxtable.ControlEventArgs)
		' The salary form opens only when ZMQX returns true for this key.
		If Functions.Execute("ZMQX","劳资_日常工作_薪资模块_薪资管理") Then
			Forms("薪资模块_查看非销考核工资").Show
		Else
			MsgBox("你没有权限")
		End If
	End Sub

	Public Sub AmjeLYW0VfF8shsQT(ByVal e As Foxtable.ControlEventArgs)
		' Discards unsaved edits on the current row before the form closes.
		Tables("商务模块_品名矫正").Current.Reject
		e.Form.Close()
	End Sub

	Public Sub AU6pID51xYggg42nU(ByVal e As Foxtable.ControlEventArgs)
	If e.Form.Controls("TreeView1").selectednode Is Nothing Then
		Messagebox.Show("尚未选择节点!")   
	Else
		Vars("窗口") = "销售组织架构管理"
		Forms("组织架构添加子节点").Open
	End If
	End Sub

	Public Sub AcsfO54zyjlB25AKJ(ByVal e As Foxtable.ControlEventArgs)
		' Selecting Table4 first makes it the current table, so the move-up command and the save
		' act on its row.
		e.Form.Controls("Table4").select
		Syscmd.Row.MoveUp
		CurrentTable.Current.save
	End Sub

	Public Sub AymJ10SYNjwhygDue(ByVal e As Foxtable.ControlEventArgs)
	Tables(e.Form.Name+"_Table1").Save
	End Sub

	Public Sub A3I1TptLQtkYhwFk5(ByVal e As Foxtable.ControlEventArgs)
	Vars("窗口传递参数文本") = e.Form.Controls("drugType").Value
	Forms("销售模块_库存管理_试算单个库存点").Show	
	End Sub

	Public Sub AzpBx1UkRxGqxB0Le(ByVal e As Foxtable.ControlEventArgs)
		' Both fields must be filled in. The month count is added to the start date, and AddMonths
		' clamps the day, so a start on the 31st plus one month lands on the last day of a shorter
		' month.
		If e.Form.Controls("合同开始日期").text <> "" And e.Form.Controls("合同期限").text<>""   Then
			Dim contractBeginDate as Date
			contractBeginDate = e.Form.Controls("合同开始日期").text
			e.Form.Controls("合同到期日期").Text=contractBeginDate.AddMonths(e.Form.Controls("合同期限").text)
		End If
		End Sub

Public Sub ANqYka5tFtIJNzG73(ByVal e As Foxtable.ControlEventArgs)
	Tables("新增快递单_Table1").current.delete
End Sub

	Public Sub AgaTlh2Q2WkCYHKj3(ByVal e As Foxtable.ControlEventArgs)
		If Functions.Execute("ZMQX", "销售协调_市场_市场管理_编辑") Then
		Else
			MsgBox("对不起,您没有权限")
			Exit Sub
		End If
		Dim array1() as string = {"shortname", "alias", "grade", "address","jpName","DropBox1"}
		Dim array2() as string = {"fullname", "operationRecord"}
		Dim s As String
		' Enables only the editable fields and the save button, then disables the pressed button.
		For Each s In array1
			e.Form.Controls(s).enabled = True
		Next
		e.Form.Controls("保存").enabled = True
		e.Sender.enabled=false
	End Sub

Public Sub AM9vlj3igZTCu3VJz(ByVal e As Foxtable.ControlEventArgs)
	' The variable is inserted into the IN clause as it stands, so it must already be a
	' comma-separated list in SQL form. Only plans with status 待审 load, newest work week first.
	if vars("直接下属工号数组")<>"" then
		Tables(e.Form.Name+"_下属管理计划").DataTable.LoadFilter = " [代表工号] In (" & Vars("直接下属工号数组") & ")  and  审核状态 ='待审'    "
		Tables(e.Form.Name+"_下属管理计划").DataTable.LoadOrder = "工作周 desc "
		Tables(e.Form.Name+"_下属管理计划").DataTable.Load()
	Else
		' With no subordinate list, the table is loaded with a filter that requires _Identify to
		' be null.
		Tables(e.Form.Name+"_下属管理计划").DataTable.LoadFilter = " _Identify is null"
		Tables(e.Form.Name+"_下属管理计划").DataTable.LoadOrder = "工作周 desc "
		Tables(e.Form.Name+"_下属管理计划").DataTable.Load()
	End If
End Sub

	Public Sub AS56L7YCI0LwPxx13(ByVal e As Foxtable.ControlEventArgs)
		' Loads only rows whose id is not used as standardId by any hospital row with beDel = 0.
		Tables(e.Form.Name+"_Table1").DataTable.LoadFilter="id not in (select standardId from lyg_basic_hospital where beDel=0)"
		Tables(e.Form.Name+"_Table1").DataTable.Load()
	End Sub

	Public Sub AgOvSYSWc9xxthjyG(ByVal e As Foxtable.FormEventArgs)
	' Marks the shared variable as 新增 when the form event fires.
	Vars("窗口传递参数文本")="新增"
	End Sub

	Public Sub AO2lTeWTvJoXwY0IY(ByVal e As Foxtable.ControlEventArgs)
	Functions.Execute("打开窗口通用方法","考勤管理_参考周",1)
End Sub

End Module
