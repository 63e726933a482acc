' Event handlers for Foxtable forms, each receiving the form's event argument and working on that
' form's controls and on its grids, which are found by the form name plus "_Table1", "_Table2" and
' so on. Several handlers hand values to other forms through the shared Vars dictionary, setting
' keys before showing a form; one load handler reads such a key back for its picture box. Others
' chain behaviour by calling PerformClick on another button, so their result depends on that
' button's own handler. Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text
Imports System
Imports System.IO
Imports System.Math
Imports System.Web.HttpUtility
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports Foxtable
Imports Foxtable.Json
Imports Foxtable.Web

Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Web

Imports C1.Win.C1Command
Imports C1.C1Excel
Imports Foxtable.Web.Util
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Drawing
Imports System.Windows.Forms
Imports Foxtable.Service
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports C1.C1Report
Imports Foxtable.Entities
Imports C1.Win.C1FlexGrid
Imports System.Web.Script.Serialization

Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports KWModule.UserFunCode
Namespace  Foxtable
Partial Public Module UserCode

	Public Sub ASXVNDRf9F8YoH94Y(ByVal e As Foxtable.ControlEventArgs)'删除按钮-生产_电力监控_扭矩系数_分批次输入_Form1
		' Current is Nothing when no row is selected, so the guard keeps the delete from running
		' on no row.
		If Tables(e.Form.Name &"_Table1").Current Is Nothing Then Exit Sub
		' Only rows whose 状态 is not 已归档 are deleted, and Save writes the deletion back straight
		' away.
		If  Tables(e.Form.Name &"_Table1").Current("状态") <> "已归档" Then 
			Tables(e.Form.Name &"_Table1").Current.Delete()
			Tables(e.Form.Name &"_Table1").Save()
		Else 
			MessageBox.Show("已归档数据无法删除,如需删除请先撤销归档") 
		End If 
	End Sub

	Public Sub AVOJBGG2YMiPNCs1g(ByVal e As Foxtable.FormEventArgs)'加载完成-人员信息_个人信息_修改信息_Form1
		Dim w1 as WinForm.PictureBox = e.Form.Controls("PictureBox1")
		' The image path comes from Vars("窗口传递参数文本"), so the form that opens this one must set
		' that key first.
		w1.ImageFile=vars("窗口传递参数文本")
		w1.SizeMode = 3
		System.Windows.Forms.Application.DoEvents()
	End Sub

	Public Sub ABVBNdtQsaq7EPNFL(ByVal e As Foxtable.ControlEventArgs)'打开报表按钮-按钮_按钮组图片_Form1
		Functions.Execute("打开窗口通用方法","生产_电力监控_报表",1)
	End Sub

	Public Sub A7NB89MmqvqNTKtBq(ByVal e As Foxtable.ControlEventArgs)'用友数据导入-用友数据导入-供应商费用管理-菜单
		Forms("供应商管理_用友数据导入").Show(Int32.MaxValue,Int32.MaxValue)
	End Sub

	Public Sub Ag1sN8KnIbm6lijRn(ByVal e As Foxtable.ControlEventArgs)'年月选择-下拉框_Form1
		Dim year as integer = e.Form.Controls("年度").value
		Dim month as integer = e.Form.Controls("月份").value
		' With year 2000 and month 5 the filter becomes "归属年 = 2000 and 归属月 = 5"; the trailing
		' empty string adds nothing.
		Tables(e.Form.Name &"_Table1").Filter="归属年 = "&year &" and 归属月 = "&month &""
		' Newest period first, then by employee number and start date within each period.
		Tables(e.Form.Name &"_Table1").Sort="归属年 desc,归属月 desc,员工编号 asc,开始日期 asc"
	End Sub

	Public Sub AX1BKHBKOOE3VuCgN(ByVal e As Foxtable.ControlEventArgs)'人员查询-按钮-任务名片管理-任务更新
		' The picker form gets the fields to list, a header spec of name|width pairs, a filter for
		' employees still employed, this form's name, the source field 员工编号 and the target control
		' 发件人工号 on this form.
		Vars("窗口传递人员字段")="员工编号,员工姓名"
		Vars("窗口传递人员字段表头")="员工编号|100|员工姓名|100"
		Vars("窗口传递人员字段条件")="雇佣状态='在职'"
		Vars("通用模块_传递窗口名称")=e.Form.Name
		Vars("通用模块_传递数据来源字段")="员工编号"
		Vars("通用模块_传递控件接收字段")="发件人工号"
		Forms("通用模块_人员信息_全自定义查询").Show(Int32.MaxValue,Int32.MaxValue)
	End Sub

	Public Sub AmBkPAJDLWN5xMRAL(ByVal e As Foxtable.ControlEventArgs)'取消按钮-短信箱堆栈-人员信息_个人信息_修改信息_Form1
		e.Form.Close()
	End Sub

	Public Sub A8vGfXtkF4dxHziFC(ByVal e As Foxtable.ControlEventArgs)'复杂筛选按钮-复杂筛选-生产_电力监控_使用明细_Form1
		Forms("固定资产模块_复杂筛选").Show(Int32.MaxValue,Int32.MaxValue)
	End Sub

	Public Sub AkmZ5sJKI8W82XX2z(ByVal e As Foxtable.ControlEventArgs)'下载按钮触发-下载-生产_生产管理松下下料分配计算_带选择删除_Form1
		Dim w1 as WinForm.Button = e.Form.Controls("button9")
		' Reuses button9's download logic rather than repeating it here.
		w1.PerformClick 
	End Sub

	Public Sub AoLq2BIMDkwAF6ZhD(ByVal e As Foxtable.ControlEventArgs)'客户搜索-文本框-_删除员工选中数据_Form1
		' Only non-empty text triggers button1; clearing the box triggers nothing.
		IF e.Sender.Text <> "" then
		e.Form.Controls("button1").PerformClick()
		End if
	End Sub

	Public Sub A0yNWTd7knBKlJ095(ByVal e As Foxtable.ControlEventArgs)'导出按钮-导出按钮-医院数据查询-往期数据查询
		Dim dlg As New SaveFileDialog()
		dlg.Filter = "Excel文件|*.xls"
		If dlg.ShowDialog = DialogResult.OK Then
			Dim flags As New SaveExcelFlags()
			flags.RowNumber = True
			flags.CellStyle = True
			' Only visible rows and columns are exported, with row numbers and cell styles.
			flags.VisibleOnly = True
			Tables(e.Form.Name &"_Table1").SaveExcel(dlg.FileName, "Sheet1", flags)
			Dim p As New Process()
			' Opening the saved path through Process hands it to whatever program the system
			' associates with the extension.
			p.File = dlg.FileName 
			p.Start()
		End If
	End Sub

	Public Sub AumQ7CUhC0iQC8NNZ(ByVal e As Foxtable.TreeViewEventArgs)'树控件进入子节点事件-树形-基础信息_AE个人资料_Form1
		' Writes the chosen node's Name into the drop-down box hosting this form and closes the
		' drop-down.
		e.Form.DropDownBox.Value = e.Node.Name
		e.Form.DropDownBox.CloseDropdown
	End Sub

	Public Sub A9IMIy9Ak7PNGe5Pi(ByVal e As Foxtable.ControlEventArgs)'去年当前季度销量-多行文本-生产_生产管理_生产订单管理_生产意向_Form1
		' A zero value leaves the target untouched; otherwise it is raised 30 percent, so 200
		' gives 260.
		If e.Form.Controls("去年当前季度销量").value<>0 Then
		e.Form.Controls("季度增长30需发货").value=e.Form.Controls("去年当前季度销量").value * 1.3
		End If 
	End Sub

	Public Sub Al6ILOGEr2sQhlWpw(ByVal e As Foxtable.FormEventArgs)'加载完成-模板中文化-生产_生产管理_物料管理_物料表头设置_Form1
		' cl0 and cl1 are parallel arrays of 14 entries each: column cl0(i) gets caption cl1(i),
		' so both must keep the same order and length.
		Dim cl0 As String() = {"cCusCode","cCusName","cd1Num","cd2Num","cd3Num","cd4Num","cd5Num","cd1NumAlert","cd2NumAlert","cd3NumAlert","cd4NumAlert","cd5NumAlert","updateTime","province"}
		Dim cl1 As String() = {"客户编号","客户名称","登记库存_1号","登记库存_2号","登记库存_3号","登记库存_4号","登记库存_5号","预警库存_1号","预警库存_2号","预警库存_3号","预警库存_4号","预警库存_5号","更新日期","省份"}
		For i As Integer = 0 To cl0.Length - 1
			Tables(e.Form.Name &"_Table1").Cols(cl0(i)).Caption =cl1(i) 
		Next 
		' Rebuilds the grid header so the new captions take effect.
		Tables(e.Form.Name &"_Table1").DataTable.BuildHeader()
		With Tables(e.Form.Name &"_Table1")
			' Only registers the 库存紧张 style; rows show it only where other code assigns that
			' style.
			.DataTable.AddUserStyle("库存紧张",Color.Red,Color.Black)
		End With 
	End Sub
	
	Public Sub A3Ldhd5S6EnEJXsPh(ByVal e As Foxtable.ControlEventArgs)'押金金额-输入框_Form1
		Dim deposit As Double = e.Sender.value 
		' Zero and negative deposits pass; 50 is rejected and e.Cancel refuses the entry, while
		' -50 is accepted.
		If deposit > 0 Then 
			Msgbox("该处押金不能为正值") 
			e.Cancel = True
		End If 
	End Sub

	Public Sub AdCEuSWvXfTuWCHHX(ByVal e As Foxtable.ControlEventArgs)'模板id-下拉框-_模板id属性触发_Form1
		Dim w1 As String = e.Sender.value 
		Dim selected As String = w1
		' The value is read as "prefix|id"; a 新增 prefix leaves templeteId unchanged, any other
		' writes the part after the bar, so "A|17" gives 17.
		Dim prefix As String = selected.Split("|")(0) 
		If prefix = "新增" Then 

		Else 
			e.Form.Controls("templeteId").value = w1.Split("|")(1)
		End If 
	End Sub

	Public Sub AFmc2VStemVYAaRJy(ByVal e As Foxtable.FormEventArgs)'加载完成-刷新-人员信息-发短信查询_Form1
		' The refresh click runs first so the grid has data before the header localisation
		' function is applied to it.
		e.Form.Controls("刷新").PerformClick()
		Functions.Execute("表头中文化函数",e.Form.Name &"_Table1")
	End Sub

	Public Sub AL30ZfAJ1eC5x3XKB(ByVal e As Foxtable.ControlMouseEventArgs)'清理剪切板-大表格-基础设置-客户信息修改
	    ' An empty context menu plus disabled shortcuts removes right-click and keyboard copy and
	    ' paste on the base control.
	    e.Sender.Basecontrol.ContextMenu = New System.Windows.Forms.ContextMenu
		e.Sender.BaseControl.ShortcutsEnabled=False 
	End Sub

	Public Sub A49zDqjPSGBeUg0aT(ByVal e As Foxtable.ControlEventArgs)'增加条件-按钮-生产_电力监控_使用明细_Form1
		Dim tbl as Table
		tbl = Tables(e.Form.Controls("tableName").text)
		Dim fieldName As String = e.Form.Controls("fieldName").text
		Dim fieldCondition As WinForm.ComboBox = e.Form.Controls("fieldCondition")
		Dim Condition1 As String = fieldName
		Dim Condition2 As String = fieldCondition.Text
		Dim Condition3 As String = e.Form.Controls("fieldParameter").text 
		' Field, relation and parameter are checked in that order, and the first empty one stops
		' the handler.
		If fieldName = "" Then
			MsgBox("字段不能为空") 
			Exit Sub
		ElseIf Condition2 = "" Then
			MsgBox("关系不能为空") 
			Exit Sub
		ElseIf Condition3 = "" Then
			MsgBox("条件参数不能为空") 
			Exit Sub
		End If
		' Doubling single quotes keeps the parameter inside its quoted literal: O'Neil becomes
		' O''Neil.
		Condition3 = Condition3.Replace("'", "''")
		'判断字段类型以及条件参数正确性
		If tbl.Cols(fieldName).IsNumeric OR tbl.Cols(fieldName).IsDate Then
			If tbl.Cols(fieldName).IsNumeric Then
				If IsNumeric(Condition3) Then
				Else
					MsgBox("条件参数需要是数值") 
					Exit Sub
				End If
			ElseIf tbl.Cols(fieldName).IsDate Then
				If IsDate(Condition3) Then
				Else
					MsgBox("条件参数需要是日期,日期格式为xxxx-xx-xx") 
					Exit Sub
				End If	
			End If
			Select Case Condition2 
				Case "大于" 
					Condition1 = Condition1 & ">" & "'" & Condition3 & "'"
				Case "大于等于" 
					Condition1 = Condition1 & ">=" & "'" & Condition3 & "'"
				Case "等于" 
					Condition1 = Condition1 & "=" & "'" & Condition3 & "'"
				Case "小于等于" 
					Condition1 = Condition1 & "<=" & "'" & Condition3 & "'"
				Case "小于" 
					Condition1 = Condition1 & "<" & "'" & Condition3 & "'"
				Case Else 
					MsgBox("状态错误") 
					Exit Sub
			End Select
		ElseIf tbl.Cols(fieldName).IsString Then
			Select Case Condition2 
				Case "等于"
					Condition1 = Condition1 & "=" & "'" & Condition3 & "'"
				Case "包含" 
					Condition1 = Condition1 & " like " & "'%" & Condition3 & "%'"
				Case Else 
					MsgBox("状态错误") 
					Exit Sub
			End Select
		End If 
		e.Form.Controls("condition").text = Condition1 
		
		' Each accepted condition is appended as a new row of _Table2 holding the raw inputs and
		' the built expression; the row is not saved here.
		Dim currentCondition As Row = Tables(e.Form.Name & "_Table2").AddNew()
		currentCondition("fieldName") = e.Form.Controls("fieldName").text
		currentCondition("fieldCondition") = e.Form.Controls("fieldCondition").text
		currentCondition("fieldParameter") = e.Form.Controls("fieldParameter").text 
		currentCondition("condition") = e.Form.Controls("condition").text

	End Sub

	Public Sub AWS5PtxLU0JiSci9M(ByVal e As Foxtable.FormEventArgs)'加载完成-副本-生产_电力监控_使用明细_Form1
		' Clicking button3 on load runs that button's handler as part of opening the form.
		e.Form.Controls("button3").performClick() 
	End Sub

	Public Sub AvGG78A1tESDHjtHG(ByVal e As Foxtable.ControlEventArgs)'页面刷新-重新加载-基础设置-客户信息修改
		If Vars("直接下属工号数组") <> "" Then 
			' Vars("直接下属工号数组") is dropped inside In (...), so it must already be a comma-separated
			' list formatted for the filter.
			Tables(e.Form.Name &"_下属待审计划").DataTable.LoadFilter = " [代表工号] In (" & Vars("直接下属工号数组") & ")      "
			Tables(e.Form.Name &"_下属待审计划").DataTable.LoadOrder = "工作周 desc "
			Tables(e.Form.Name &"_下属待审计划").DataTable.Load()
		Else
			' With no subordinates, the filter on a null _Identify is used so that no subordinate
			' rows are loaded.
			Tables(e.Form.Name &"_下属待审计划").DataTable.LoadFilter = " _Identify is null" 
			Tables(e.Form.Name &"_下属待审计划").DataTable.LoadOrder = "工作周 desc "
			Tables(e.Form.Name &"_下属待审计划").DataTable.Load()
		End If 
	End Sub

	Public Sub AsrZuijGTNqxdWtQ1(ByVal e As Foxtable.ControlEventArgs)'输入框固定去空格-文本框-_文本框自动加空格_Form1
		' Trimming on every change keeps leading and trailing spaces out of the value.
		e.Sender.value=e.Sender.value.trim() 
	End Sub

	Public Sub Af7bL9wKjIqv97zQT(ByVal e As Foxtable.FormEventArgs)'加载完成-带高亮显示-生产_电力监控_使用明细_Form1
		Tables(e.Form.Name &"_Table1").DataTable.AddUserStyle("超限额",Color.DarkOrange, Color.Black)
		' AddMonths(-1) handles the year change, so in January the controls get December of the
		' previous year.
		e.Form.Controls("y").Value = DateTime.Now.AddMonths(-1).Year
		e.Form.Controls("m").Value = DateTime.Now.AddMonths(-1).Month
		e.Form.Controls("Button1").Text = "汇总" & DateTime.Now.AddMonths(-1).Year & "年" & DateTime.Now.AddMonths(-1).Month & "月费用数据"
		Functions.Execute("表头中文化函数",e.Form.Name &"_Table1")
		' Data is fetched only after the month fields, button caption and headers are set.
		e.Form.Controls("获取数据").PerformClick
	End Sub 

	Public Sub A2MEyesjccgib2tbO(ByVal e As Foxtable.ControlEventArgs)'打印-按钮-生产_电力监控_使用明细_Form1
		Dim dlg As New SaveFileDialog()
		dlg.Filter = "Excel文件|*.xlsx"
		If dlg.ShowDialog = DialogResult.OK Then
			' Copies the template from the project's Attachments folder, overwriting any file at
			' the chosen path, then opens the copy.
			Filesys.CopyFile(ProjectPath &"Attachments\流向表导入模板.xlsx", dlg.FileName, True)
			Dim p As New Process()
			p.File = dlg.FileName
			p.Start()
		End If
	End Sub

	Public Sub AyT8EHtw8x6t43CdR(ByVal e As Foxtable.ControlEventArgs)'查询绑定-查询-生产_电力监控_使用明细_Form1
		' Reloads using whatever LoadFilter the table already has.
		Tables(e.Form.Name & "_Table1").DataTable.Load()
	End Sub

	Public Sub AK42mfRsTKwVqJHhd(ByVal e As Foxtable.ControlEventArgs)'查看当前行详情-按钮-假期管理_假期_Form1
		Dim currentRow As Row = Tables(e.Form.Name & "_Table3").Current
		If currentRow IsNot Nothing Then 
			' Builds "工号|condition": 工号 E01, 年份 2000, 月份 3 give "E01|belongedYear = '2000' and
			' belongedMonth =3".
			Vars("窗口传递参数文本")= currentRow("工号") & "|belongedYear = '" & currentRow("年份") & "' and belongedMonth =" & currentRow("月份") 
			Forms("假期管理_假期查看").Show(Int32.MaxValue,Int32.MaxValue)
		Else 
			MessageBox.Show("请先选中要查看的员工！") 
		End If 
	End Sub

	Public Sub ADWr0TrpcO90atI86(ByVal e As Foxtable.ControlEventArgs)'_文本框不为空或触发_Form1
		' Only sets the valuechange flag to 1; nothing here resets it.
		e.Form.Controls("valuechange").Value = 1 
	End Sub


	Public Sub AZI66BMuNny0d9SPr(ByVal e As Foxtable.ControlEventArgs)'导出-按钮-内勤模块_纯销明细汇总_Form1
		Dim dlg As New SaveFileDialog()
		dlg.Filter = "Excel文件|*.xls"
		If dlg.ShowDialog = DialogResult.OK Then
			Dim flags As New SaveExcelFlags()
			flags.RowNumber = True
			flags.CellStyle = True
			flags.VisibleOnly = True
			Tables(e.Form.Name &"_Table1").SaveExcel(dlg.FileName, "Sheet1", flags)
			' Both grids go into one workbook, the second table on Sheet2.
			Tables(e.Form.Name &"_Table2").SaveExcel(dlg.FileName, "Sheet2", flags)


			Dim p As New Process()
			p.File = dlg.FileName
			p.Start()
		End If
	End Sub

	Public Sub ACcBWUkOACwL5klPM(ByVal e As Foxtable.FormEventArgs)'加载完成-标题改变-内勤模块_纯销明细筛选_Form1
		' Loads the table only if it is not loaded yet, so an open table keeps its rows.
		If Not DataTables.Contains("内勤模块_纯销明细") Then 
			DataTables.Load("内勤模块_纯销明细") 
		End If 
		' The title joins hospital, department and doctor from the current row of 基础档案_终端客户, so
		' that table needs a current row.
		e.Form.Text = Tables("基础档案_终端客户").Current("终端医院名称")&" "&Tables("基础档案_终端客户").Current("科室名称")&" "&Tables("基础档案_终端客户").Current("医生名称") 
		Dim strFileName As String = ProjectPath & "Attachments/ShowTmp"
		e.Form.Controls("WebBrowser1").address = strFileName & ".htm"

	End Sub

    Public Sub AsP0e1YKOyJ16hRC7(ByVal e As Foxtable.ControlEventArgs)'关闭按钮-关闭按钮-邮件推送_邮件推送
        ' Every mail-related Vars key is cleared and 编辑器校验 reset to 0 before closing, so the next
        ' opening of the mail form does not reuse these values.
        vars("编辑器校验") = 0
        vars("发件人") = ""
        vars("收件人") = ""
        vars("抄送人") = ""
        vars("密抄") = ""
        vars("邮件标题") = ""
        vars("邮件内容") = ""
        vars("邮件概述") = ""
        vars("附件路径") = ""
        vars("邮件发送传递窗口名") = ""
        e.Form.Close()
    End Sub

End Module
End Namespace
