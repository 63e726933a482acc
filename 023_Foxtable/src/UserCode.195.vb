' Event handlers for Foxtable forms and controls: they set up a Gantt chart, build filter strings
' from input controls, swap button images and open other forms. Handlers pass values to each other
' through the shared Vars entries "窗口传递参数文本" and "窗口传递参数数字", which must be set before the target
' form loads. Most handlers find their grid as the table named e.Form.Name & "_Table1". Option
' Compare Text makes string "=" and "<>" comparisons here case-insensitive.
Option Compare Text
Imports Foxtable
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Foxtable.Events
Imports System
Imports C1.C1Excel
Imports System.Security.Cryptography
Imports System.Web
Imports AesForJwm.AES
Imports Newtonsoft.Json
Imports XYJ
Imports C1.C1Pdf
Imports System.Math
Imports PDFView

Partial Public Module UserCode


''' <summary>
''' Inverting the Gantt chart puts the task names on the X axis and the time on the date-typed Y
''' axis. Bars outside the MinDate to MaxDate range are clipped.
''' </summary>
Public Sub ALaCiDgl1PXmdjwoV(e As Foxtable.FormEventArgs) '窗体加载事件
	Dim chart1 As Foxtable.WinForm.Chart = e.Form.Controls("Chart1")
	chart1.ChartType = Foxtable.ChartTypeEnum.Gantt
	chart1.InVerted = true
	chart1.AxisY.DateType = true
	chart1.AxisY.AnnoFormatString = "yyyy-MM"
	chart1.AxisY.MinDate = #1/1/2009#
	chart1.AxisY.MaxDate = #4/30/2011#
	'隐藏Ｘ轴的网格线
	chart1.AxisX.GridMajorVisible = False
	With chart1.SeriesList
		.AddGanttSeries("任务一", #1/1/2009#, #3/9/2010#)
		.AddGanttSeries("任务二", #1/23/2010#, #2/14/2010#)
		.AddGanttSeries("任务三", #1/21/2010#, #2/24/2010#)
		' The overload that takes two arrays draws one bar per start/end pair, so this task shows
		' two separate segments.
		.AddGanttSeries("任务四", New Date() {#1/22/2010#, #2/28/2010#}, New Date() {#2/12/2010#, #3/24/2010#})
		.AddGanttSeries("任务五", New Date() {#2/13/2010#, #3/8/2010#}, New Date() {#3/5/2010#, #3/31/2010#})
		.AddGanttSeries("任务六", #3/15/2010#, #4/20/2010#)
		.AddGanttSeries("任务七", #4/6/2010#, #4/30/2010#)
		.AddGanttSeries("任务8", #1/1/2011#, #3/9/2011#)
		.AddGanttSeries("任务9", #1/23/2011#, #2/14/2011#)
		.AddGanttSeries("任务10", #1/21/2011#, #2/24/2011#)
		.AddGanttSeries("任务11", New Date() {#1/22/2011#, #2/28/2011#}, New Date() {#2/12/2011#, #3/24/2011#})
		.AddGanttSeries("任务12", New Date() {#2/13/2011#, #3/8/2011#}, New Date() {#3/5/2011#, #3/31/2011#})
		.AddGanttSeries("任务13", #3/15/2011#, #4/20/2011#)
		.AddGanttSeries("任务14", #4/6/2011#, #4/30/2011#)
		.AddGanttSeries("任务9", #1/23/2011#, #2/14/2011#)
		.AddGanttSeries("任务10", #1/21/2011#, #2/24/2011#)
		.AddGanttSeries("任务11", New Date() {#1/22/2011#, #2/28/2011#}, New Date() {#2/12/2011#, #3/24/2011#})
		.AddGanttSeries("任务12", New Date() {#2/13/2011#, #3/8/2011#}, New Date() {#3/5/2011#, #3/31/2011#})
		.AddGanttSeries("任务13", #3/15/2011#, #4/20/2011#)
		.AddGanttSeries("任务14", #4/6/2011#, #4/30/2011#)
		.AddGanttSeries("任务12", New Date() {#2/13/2011#, #3/8/2011#}, New Date() {#3/5/2011#, #3/31/2011#})
		.AddGanttSeries("任务13", #3/15/2011#, #4/20/2011#)
		.AddGanttSeries("任务14", #4/6/2011#, #4/30/2011#)
		.AddGanttSeries("任务9", #1/23/2011#, #2/14/2011#)
		.AddGanttSeries("任务10", #1/21/2011#, #2/24/2011#)
		.AddGanttSeries("任务11", New Date() {#1/22/2011#, #2/28/2011#}, New Date() {#2/12/2011#, #3/24/2011#})
		.AddGanttSeries("任务12", New Date() {#2/13/2011#, #3/8/2011#}, New Date() {#3/5/2011#, #3/31/2011#})
		.AddGanttSeries("任务13", #3/15/2011#, #4/20/2011#)
		.AddGanttSeries("任务14", #4/6/2011#, #4/30/2011#)
		.AddGanttSeries("任务12", New Date() {#2/13/2011#, #3/8/2011#}, New Date() {#3/5/2011#, #3/31/2011#})
		.AddGanttSeries("任务13", #3/15/2011#, #4/20/2011#)
		.AddGanttSeries("任务14", #4/6/2011#, #4/30/2011#)
		.AddGanttSeries("任务9", #1/23/2011#, #2/14/2011#)
		.AddGanttSeries("任务10", #1/21/2011#, #2/24/2011#)
		.AddGanttSeries("任务11", New Date() {#1/22/2011#, #2/28/2011#}, New Date() {#2/12/2011#, #3/24/2011#})
		.AddGanttSeries("任务12", New Date() {#2/13/2011#, #3/8/2011#}, New Date() {#3/5/2011#, #3/31/2011#})
		.AddGanttSeries("任务13", #3/15/2011#, #4/20/2011#)
		.AddGanttSeries("任务14", #4/6/2011#, #4/30/2011#)
		.AddGanttSeries("任务12", New Date() {#2/13/2011#, #3/8/2011#}, New Date() {#3/5/2011#, #3/31/2011#})
		.AddGanttSeries("任务13", #3/15/2011#, #4/20/2011#)
		.AddGanttSeries("任务14", #4/6/2011#, #4/30/2011#)
		.AddGanttSeries("任务9", #1/23/2011#, #2/14/2011#)
		.AddGanttSeries("任务10", #1/21/2011#, #2/24/2011#)
		.AddGanttSeries("任务11", New Date() {#1/22/2011#, #2/28/2011#}, New Date() {#2/12/2011#, #3/24/2011#})
		.AddGanttSeries("任务12", New Date() {#2/13/2011#, #3/8/2011#}, New Date() {#3/5/2011#, #3/31/2011#})
		.AddGanttSeries("任务13", #3/15/2011#, #4/20/2011#)
		.AddGanttSeries("任务14", #4/6/2011#, #4/30/2011#)
		' Labels each bar with its dates in month format, for example "3月".
		.AddGanttLabels("M月")
	End With
End Sub

Public Sub AcOc2SBSvPSpHpomh(e As Foxtable.ControlEventArgs) '按钮鼠标单击事件
	OO_00oOO.Forms("薪资模块_查看其他代扣汇总数据").Show
End Sub

Public Sub AL0eD2VERVE2YR1z1(e As Foxtable.ControlEventArgs) '控件值改变事件
	Dim combobox01 As Foxtable.WinForm.Combobox = e.Form.Controls("ComboBox01")
	' Clears the chosen city first so that a city from the previous province cannot remain once
	' the list is rebuilt.
	OO_00oOO.Tables("招聘人才库").Current("建议城市") = ""
	' Fills the city list only with the 县市 values whose 省市 matches the selected 建议省份.
	combobox01.ComboList = OO_00oOO.DataTables("阿瓜人事模块_行政区域").GetComboListString ("县市", " 省市 ='" & OO_00oOO.Tables("招聘人才库").Current("建议省份") & "'  ")
End Sub

Public Sub A5WKea1EQI80cJqJf(e As Foxtable.FormEventArgs) '窗体加载事件
	e.Form.Controls("staffId").text = OO_00oOO.Vars("窗口传递参数文本")
End Sub

Public Sub AZt1oBgdyLmNQycCM(e As Foxtable.ControlEventArgs) '控件值改变事件
	Dim table1 As Table= OO_00oOO.Tables(e.Form.Name & "_Table1")
	
	' Builds the first day of the month chosen in the "y" and "m" controls, so the filter keeps
	' rows that start before that month.
	Dim BeginDate As Date=New Date(e.Form.Controls("y").value,e.Form.Controls("m").value,1)
	
	table1.Filter = "开始日期 <'" & BeginDate & "'"
End Sub

Public Sub AvBYofdB5MPqbmmYY(e As Foxtable.ControlEventArgs) '按钮鼠标单击事件
	' Resets 编辑器校验 before rejecting the current row's pending edits and closing the form.
	OO_00oOO.Vars.Var("编辑器校验")=0
	OO_00oOO.Tables("基础档案_终端医院").Current.Reject()
	e.Form.Close()
End Sub

Public Sub AsqST2QDdIW8WgfyV(e As Foxtable.ControlEventArgs) '按钮鼠标单击事件
	Dim code(), cd_list(), filter, where1 As String
	' The filter is delivered to the order query form's "condition" control, so that form must
	' already be open.
	If Not OO_00oOO.Forms("医易网_订单查询").Opened Then
		MessageBox.Show("请先打开查询列表!")
		Exit Sub
	End If
	
	code={"医生编号","患者编号"}
	cd_list={"订单号","患者姓名","医生姓名","收货人","联系电话","详细地址","staffId","staffName","province","hospitalName","officeName","drug_type"}
	
	filter=""
	For Each cd As String In cd_list
		' Empty controls add no clause. Each clause begins with "and", so the assembled text also
		' begins with "and".
		If e.Form.Controls.Item(cd).Text = "" Then Continue For
		' Text fields match as substrings with like '%…%'. Single quotes are doubled so the input
		' stays inside the literal.
		filter+="and "&cd &" like '%"&Replace(CStr(e.Form.Controls.Item(cd).Text), "'", "''")&"%' "
	Next

	For Each cd As String In code
		If e.Form.Controls.Item(cd).Text = "" Then Continue For
		' The doctor and patient codes must match exactly, not as substrings.
		filter+="and "&cd &"='"&Replace(CStr(e.Form.Controls.Item(cd).Text), "'", "''")&"' "
	Next


	' The empty branch skips a date that is not set. Only dates that are set add a bound.
	If e.Form.Controls("开始付款日期").value is Nothing
	else
		filter+=" and 付款时间 >= '"&e.Form.Controls("开始付款日期").value &"'"
	End If
	
	If e.Form.Controls("结束付款日期").value is Nothing
	else

		' Adding one day and using "<" includes the whole end date, whatever its time of day.
		filter+=" and 付款时间 < '"&e.Form.Controls("结束付款日期").value.adddays(1)&"'"
	End If
	
''''筛选条件 
	OO_00oOO.Forms("医易网_订单查询").Controls("condition").Value = filter
	' Hides the form instead of closing it, which keeps the entered criteria for the next search.
	e.Form.Visible=false
End Sub

Public Sub AK78ZzNtoHlMGzZPN(e As Foxtable.FormEventArgs) '窗体加载事件
	Dim problemId As Integer = OO_00oOO.Vars("窗口传递参数数字")

	e.Form.Controls("problemId").Value = problemId
	' Clicks 刷新详情 once problemId is set, so the details load for the id passed in.
	e.Form.Controls("刷新详情").PerformClick()

	
End Sub

Public Sub AYx6wVJJIcWbbhoJG(e As Foxtable.ControlEventArgs) '控件鼠标进入事件
	e.Sender.Image = OO_00oOO.GetImage("editEnter.png")
End Sub

Public Sub AM3ipRrj4qLhZ8vMG(e As Foxtable.ControlEventArgs) '控件鼠标离开事件
	e.Sender.Image = OO_00oOO.GetImage("editLeave.png")
End Sub

Public Sub As5Q8Ze8ExDjI2Qn7(e As Foxtable.ControlEventArgs) '按钮鼠标单击事件
	If OO_00oOO.DataTables.Contains("V招聘模块_培训成绩导入内部表") = false Then
		OO_00oOO.DataTables.Load("V招聘模块_培训成绩导入内部表")
	End If
	' Clears the rows of the internal import table so each import starts empty. The table is
	' loaded first only if it is absent.
	OO_00oOO.DataTables("V招聘模块_培训成绩导入内部表").DataRows.Clear(true)
	OO_00oOO.Forms("V招聘模块_导入培训成绩").Show
End Sub

Public Sub AtRRcaUdCfg8v85jm(e As Foxtable.ControlEventArgs) '控件文本改变事件
	Dim str1 As String = e.Sender.text
	Dim s, ss, colNames(1) As String
	Dim trimmed As String
	colNames(0)="cCusCode"
	colNames(1)="cCusName"
	
	For Each ss In colNames 
		' For the text "ab", this builds " or cCusCode like '%ab%' or cCusName like '%ab%'".
		s &=" or "&ss & " like '%"& Replace(str1, "'", "''") &"%'"
	Next
	trimmed=s.Trim
	' Trim removes the outer spaces, Trim("o") the leading o, and Trim("r") the r. This leaves "
	' cCusCode like …". A column name that begins with o or r would lose letters here.
	trimmed = trimmed.Trim("o")
	s = trimmed.Trim("r")
	OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = s
End Sub

Public Sub AZ2koQEnusG8gNLSV(e As Foxtable.FormEventArgs) '窗体加载事件
	dim cols as string()
	Dim names as string()
	e.Form.Controls("窗口传递参数文本").text=OO_00oOO.Vars("窗口传递参数文本")
	cols={"cVenName"}
	names={"供应商名称"}
	' cols and names are parallel arrays and must have the same length.
	for i as int32=0 to cols.length-1
		OO_00oOO.Tables(e.Form.Name & "_Table1").Cols(cols(i)).Caption = names(i)
	Next
	' Rebuilds the grid header so the new captions show.
	OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
End Sub

Public Sub AntdNpTSpu0INH5JR(e As Foxtable.ControlEventArgs) '按钮鼠标单击事件
	' The LoadFilter "1=1" matches every row, so Load fetches the whole table.
	OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter="1=1"
	OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
End Sub

Public Sub AbZHlYCGDKn6t1Nxn(e As Foxtable.ControlEventArgs) '按钮鼠标单击事件
	If OO_00oOO.DataTables.Contains("商务模块_商业公司进出存") = false Then
		OO_00oOO.DataTables.Load("商务模块_商业公司进出存")
	End If
	OO_00oOO.Forms("商务模块_流向管理_商业公司历史进出存").Show
End Sub

Public Sub Ai1a1Q54uKgO7EEuI(e As Foxtable.ControlEventArgs) '按钮鼠标单击事件
	Const formname As String = "假期管理_育儿假管理"
	OO_00oOO.Vars.Var("窗口传递参数文本") = "全部"
	' The var is set before the call, so the 育儿假 form can read "全部" when it opens.
	OO_00oOO.Functions.Execute("打开窗口通用方法", formname, 2)
End Sub

Public Sub AH5gvKtElSVZMKOa5(e As Foxtable.ControlEventArgs) '按钮鼠标单击事件
	Dim isEnabled As String
	Dim num1 As Integer = 0
	Dim button3 As Foxtable.WinForm.Button = e.Form.Controls("button3")
	For Each r As Foxtable.Row In OO_00oOO.Tables(e.Form.Name & "_Table1").Rows
		num1 = num1 + 1
		' The counter stops the loop on its 4000th row, so at most 3999 rows are examined per
		' click.
		If num1 = 4000 Then
			Exit For
		End If
		
		isEnabled = r("isEnabled")
		' Skips rows whose isEnabled is already set.
		If isEnabled = "是" Or isEnabled = "否" Then
			Continue For
		End If
		
		' An internship row is processed only if the company, the start date (compared by day) and
		' the staff category all match the agreement.
		If r("contractType") = "实习协议" 
			If r("belongedCompany") <>r("劳动合同类型") Then
				Continue For
			End If
			If r("startDate").Date <> r("劳务实习协议签订日期").Date Then
				Continue For
			End If
			
			If r("人员类别") <> "实习协议" Then
				Continue For
			End If
			
			
			OO_00oOO.Tables(e.Form.Name & "_Table1").Select(r.Index, 1)
			' DoEvents processes the pending selection change before button3's click handler runs
			' on the selected row.
			Application.DoEvents()
			button3.PerformClick()
		End If
		
	Next
End Sub

Public Sub AbRZxRyzooYgcQXP8(e As Foxtable.ControlEventArgs) '按钮鼠标单击事件
	' The handler at 150 reads this same var on form load.
	OO_00oOO.Vars.Var("窗口传递参数数字")=34901
	OO_00oOO.Forms("修改记录查询").Show
	
End Sub

End Module
