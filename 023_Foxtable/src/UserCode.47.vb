' Event handlers for Foxtable forms cover several jobs: switching a form into edit mode, filtering
' and reloading grids, exporting a grid to Excel and opening the file, importing Excel files into
' an intermediate table, and permission-gated actions. Most handlers find their grid by joining
' the form name with "_Table" and a number. The edit and close handlers share the Save button's
' Enabled flag. The edit handler turns it on, and the close handler reads it to decide whether to
' ask before closing.
Option Compare Text
Imports Foxtable
Imports Foxtable.OO_00oOO

Partial Public Module UserCode

	''' <summary>
	''' Sets the readonly property of each listed control to 2 and records edit mode in Vars. It
	''' then enables Save and disables Edit, which is the state the close handler checks.
	''' </summary>
	Public Sub A6Li4gSz0YtqeVhiK(ByVal e As Foxtable.ControlEventArgs) '编辑
		Dim str(11) As String
		str(0) = "姓名"
		str(1) = "院系或部门"
		str(2) = "手机号码"
		str(3) = "固定电话"
		str(4) = "办公地点"
		str(5) = "性格"
		str(6) = "备注"
		str(7) = "邮箱"
		str(8) = "qq"
		str(9) = "传真"
		str(10) = "微信"
		str(11) = "是否属于主要负责老师"
		For Each fieldName As String In str
			e.Form.Controls(fieldName).readonly = 2
		Next
		Vars("学校联系人窗口状态") = "编辑"
		e.Form.Controls("保存").enabled = true
		e.Form.Controls("编辑").enabled = false

	End Sub

	Public Sub AXwBr5W2MjSDzTPIJ(ByVal e As Foxtable.ControlEventArgs) '联动
		Dim keyword As string
		keyword = e.Sender.text
		' Single quotes are doubled, so O'Neil becomes O''Neil inside the literal. An empty
		' keyword gives like '%%', which matches every non-null name.
		Tables(e.Form.Name & "_Table1").Filter = "员工姓名 like '%" & Replace(keyword, "'", "''") & "%'"
	End Sub

	Public Sub AupUQ4cn7RTUngpnn(ByVal e As Foxtable.ControlEventArgs) '关闭
		' While Save is enabled, closing asks for confirmation, and Cancel leaves the form open.
		If e.Form.Controls("保存").Enabled = true Then
			Dim result As DialogResult = MessageBox.Show("是否确认不保存数据关闭?", "确认", MessageBoxButtons.OKCancel)
			If result = DialogResult.OK Then
				e.Form.Close
			End If
		Else
			e.Form.Close
		End If
	End Sub

	Public Sub AZOpRS2hcRAiZ3tME(ByVal e As Foxtable.ControlEventArgs) 'EXCEL导出
		Dim tb As WinForm.TabControl
		Dim i As Integer
		tb = e.Form.Controls("TabControl1")
		' Tab indexes start at 0 while tables are numbered from 1, so tab 0 exports Table1 and tab
		' 2 exports Table3.
		i = tb.SelectedIndex

		Dim sfd As New SaveFileDialog
		sfd.Filter = "Excel文件|*.xls"
		' The default file name is the tab caption followed by a 14-digit timestamp.
		sfd.FileName = DirectCast(tb.selectedPage, C1.win.C1Command.C1DockingTabPage).Text & Format(Now, "yyyyMMddHHmmss")
		If sfd.ShowDialog = DialogResult.OK Then
			Dim f As New SaveExcelFlags
			f.RowNumber = True
			f.CellStyle = True
			' Only visible content is written, with row numbers and cell styles. The saved file is
			' then opened with its associated program.
			f.VisibleOnly = True
			Tables(e.Form.Name & "_Table" & i+1).SaveExcel(sfd.FileName, "Sheet1", f)

			Dim p As New Process
			p.File = sfd.FileName
			p.Start()
		End If
	End Sub

	Public Sub Af7ivzphvYFFMMiDp(ByVal e As Foxtable.FormEventArgs) '打开窗口
		' Only rows whose status is 正常 are fetched when the table loads.
		Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.status = '正常'"
		Tables(e.Form.Name & "_Table1").DataTable.Load

		With Tables(e.Form.Name & "_Table1")
			' Sorting by 宿舍号 keeps equal values next to each other, so their cells can merge.
			.MergeMode = 1
			.MergeCols.Clear
			.MergeCols.Add("宿舍号")
			.MergeSort = "宿舍号"
			.AllowMerge = True
		End With
	End Sub

	Public Sub AzzAiElSh0piEVz4S(ByVal e As Foxtable.ControlEventArgs) '选择市场
		Functions.Execute("打开窗口通用方法", "开发市场管理_选择市场", 1)
	End Sub

	Public Sub AIKv4WgctnI4kYmDf(ByVal e As Foxtable.ControlEventArgs) 'EXCEL导出
		Dim sfd As New SaveFileDialog
		sfd.Filter = "Excel文件|*.xls"
		sfd.FileName = "社保数据" & Format(Now, "yyyyMMddHHmmss")
		If sfd.ShowDialog = DialogResult.OK Then
			Dim f As New SaveExcelFlags
			f.RowNumber = True
			f.CellStyle = True
			f.VisibleOnly = True
			Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", f)

			Dim p As New Process
			p.File = sfd.FileName
			p.Start()
		End If
	End Sub

	Public Sub Apdiu7Vd6VQMAMA5w(ByVal e As Foxtable.ControlEventArgs) '打开密码表
		Dim url As String = "https://erp.example/pc/nologin/ShareFilePreview?id=6179&shareToken=YOUR_SHARE_TOKEN"
		Dim p As New Process
		p.File = url
		p.Start
	End Sub

	Public Sub AHq51SphHtjnaLZpJ(ByVal e As Foxtable.ControlEventArgs) '查询
		e.Form.Controls("ComboBox1").text = ""
		e.Form.Controls("ComboBox2").text = ""
		e.Form.Controls("TextBox1").text = ""
		e.Form.Controls("TextBox2").text = ""


		' Works on CurrentTable rather than the form's own table. It clears the four input boxes
		' and the load filter, then reloads.
		CurrentTable.DataTable.LoadFilter = ""

		CurrentTable.DataTable.Load
	End Sub

	Public Sub AIWg33o03iGy0DOxu(ByVal e As Foxtable.FormEventArgs) '按钮显隐
		' The button is only ever shown here, never hidden, so without permission it keeps its
		' designed visibility.
		If Functions.Execute("ZMQX","销售专用_文档_入职必读_上传") Then '模板上传
			e.Form.Controls("模板上传").visible = true
		End If
	End Sub

	Public Sub AUlft7UyjhAAc0IdN(ByVal e As Foxtable.ControlEventArgs) '销售培训后待上岗
		' The Then branch is empty, so the handler continues only when the permission check
		' passes. Otherwise it shows a message and exits.
		If Functions.Execute("ZMQX","招聘_人才中心_简历库_销售培训后待上岗状态") Then
		Else
			MsgBox("你没有权限,请联系人事主管开通开权限")
			Exit Sub
		End If

		dim jobs As string  = Forms("V招聘模块_简历查看new").Controls("职位").text
		
		If Functions.Execute("简历库判断销售非销售",jobs) = "销售" Then
		Else
			MsgBox("该状态仅支持销售")
			Exit Sub
		End If
		
		
		' The clicked button's name becomes the status on the other form, so each button name must
		' be a valid status value.
		Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
		
		e.Form.close
	End Sub

	Public Sub Axna4q9ebikEjEHeA(ByVal e As Foxtable.ControlEventArgs) '清空历史数据
		If Not DataTables.Contains("销量中间表") Then
			DataTables.Load("销量中间表")
		End If
		' The clear and reload run before the dialog opens, so they happen even if the user
		' cancels.
		DataTables("销量中间表").DataRows.Clear(true)
		DataTables("销量中间表").Load(true)
		Dim ofd As New OpenFileDialog
		ofd.Filter = "Excel2007|*.XLSX|Excel文件|*.xls"
		ofd.Multiselect=true
		If ofd.ShowDialog = DialogResult.OK Then
			For Each str As String In ofd.FileNames
				Dim dataMerger As New Merger
				dataMerger.SourcePath = str
				' Only names containing ".xlsx", in any letter case, are read as Excel2007; every
				' other file is read with the older Excel format.
				If  str.ToLower().Contains(".xlsx")
					dataMerger.Format = "Excel2007"
				Else
					dataMerger.Format = "Excel"
				End If
				' Each chosen file is read from its sheet named Sheet1 and merged into 销量中间表, one
				' file after another.
				dataMerger.SourceTableName = "Sheet1$"
				dataMerger.DataTableName = "销量中间表"
				dataMerger.Merge
			Next


		End If
	End Sub

	Public Sub AIx4yQj4uoMqYTPfv(ByVal e As Foxtable.ControlEventArgs) 'EXCEL导出
		Dim sfd As New SaveFileDialog
		sfd.Filter = "Excel文件|*.xls"
		If sfd.ShowDialog = DialogResult.OK Then
			Dim f As New SaveExcelFlags
			f.RowNumber = True
			f.CellStyle = True
			f.VisibleOnly = True
			Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", f)

			Dim p As New Process
			p.File = sfd.FileName
			p.Start()
		End If
	End Sub

	Public Sub AKVL4xvYLHtGe7h3O(ByVal e As Foxtable.ControlEventArgs) '查询
		Dim p As String = e.Form.Controls("parm").Text
		Dim sql As String
		' Starting with "1=1" lets every optional clause below begin with "and".
		sql = "1=1 "
		If p <> "" Then
			sql = sql & " and (doctor_name like '%" & Replace(p, "'", "''") & "%' or patient_id like '%" & Replace(p, "'", "''") & "%' ) "
		End If
		If e.Form.Controls("s").Value IsNot Nothing Then
			sql+="and createTime>='" & e.Form.Controls("s").Value & "' "

		End If
		If e.Form.Controls("e").Value IsNot Nothing Then
			' The end date moves to the next day's midnight and uses a strict less-than. An end of
			' the 5th therefore becomes createTime < the 6th 00:00, which keeps the whole 5th.
			sql+="and createTime<'" & CDate(e.Form.Controls("e").Value).Date.AddDays(1) & "' "
		End If
		If e.Form.Controls("checkBox1").checked Then
			' Keeps only doctors whose id appears in yyw_doctor_check.
			sql+= " and doctor_id in (select doctor_id from yyw_doctor_check) "
		End If


		Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = sql

		Tables(e.Form.Name & "_Table1").DataTable.Load
	End Sub

	Public Sub AbLpbbmz86caChyX2(ByVal e As Foxtable.ControlEventArgs) 'ESC关闭
		' Discards unsaved changes on the current row of a fixed, named table, not the sender
		' form's table, before closing.
		Tables("销售模块_客户信息_Table3").Current.Reject
		e.Form.Close
	End Sub

End Module
