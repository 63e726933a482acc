' Event handlers for Foxtable forms and controls: they show and hide tooltips, fill a mail editor
' from a template, filter, page and lay out grids, import Excel sheets and open other forms. The
' mail editor works in three steps: the load handler fills the title and body and clears the
' "编辑器校验" flag, then a one-second timer writes the body into the web editor once and copies the
' editor's HTML back on every tick. Forms hand parameters to each other through shared Vars
' entries such as "窗口传递参数文本" and "窗口传递参数数字", and the receiving forms read or reset them.
Option Compare Text

Imports Foxtable

Public Partial Module UserCode

	Public Sub AVz3LHgCU3zwJotZo(ByVal e As Foxtable.ControlEventArgs)

		e.Sender.ShowToolTip("例:XX银行XX市分行XX支行")

	End Sub

	Public Sub AxVqLNYE5sbuPnIXF(ByVal e As Foxtable.ControlEventArgs)
		e.Sender.HideToolTip()
	End Sub

	Public Sub ABmvDIWx2n6LesZg4(ByVal e As Foxtable.FormEventArgs)
		' Vars("r") holds the row index into the template table, so without it there is no
		' template to load.
		If Vars("r") Is Nothing Then
			MessageBox.Show("错误的参数传递!")
			Return
		End If
		' Clearing the flag lets the timer push the body into the editor exactly once after the
		' page loads.
		Vars("编辑器校验") = 0
		Dim wb = CType(e.Form.Controls("WebBrowser1"), WinForm.WebBrowser)
		wb.Address = ProjectPath & "Attachments\editor\examples\Simple.html"
		''邮件的原来标题
		Dim r As Foxtable.DataRow = DataTables("ZM_基础档案_邮件模版").DataRows(CInt(Vars("r")))
		e.Form.Controls("邮件标题").text = r("标题")

		' Placeholders are replaced from the current row of 协作系统开通_Table1, so a title "Hi *员工姓名*"
		' becomes "Hi " plus that employee's name.
		e.Form.Controls("邮件标题").text = e.Form.Controls("邮件标题").text.replace("*员工姓名*", Tables("协作系统开通_Table1").Current("员工姓名"))
		''邮件原来内容
		e.Form.Controls("textbox1").text = r("内容")
		e.Form.Controls("textbox1").text = e.Form.Controls("textbox1").text.replace("*员工工号*", Tables("协作系统开通_Table1").Current("员工编号"))
		' The stored password is decrypted before it is substituted, so the body carries the
		' readable password.
		e.Form.Controls("textbox1").text = e.Form.Controls("textbox1").text.replace("*员工密码*", DecryptText(Tables("协作系统开通_Table1").Current("员工密码"), staffPasswordKey1, staffPasswordKey2))

		' The editor's frame exists only after the page has loaded, so the copy into it is left to
		' the timer instead of being done here.
		e.Form.TimerEnabled = True
		e.Form.TimerInterval = 1000
	End Sub

	Public Sub AYIGih6bWeeQGJ4jt(ByVal e As Foxtable.FormEventArgs)
		' Resetting the flag here means the timer refills the editor on the next opening.
		Vars("编辑器校验") = 0
	End Sub

	Public Sub A4PNEw0OuHcjeyskP(ByVal e As Foxtable.FormEventArgs)

		If e.Form.ExistControl("WebBrowser1") Then
			' The frame count stays zero until the page has loaded, and this check avoids indexing
			' a missing frame.
			If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
				' Only the first tick that finds a frame writes the text box into the editor, and
				' setting the flag to 1 keeps later ticks from overwriting the user's edits.
				If Vars("编辑器校验") = 0 Then
					e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("textbox1").text
					Vars("编辑器校验") = 1
				End If

				' Every tick copies the editor HTML back, so the text box follows the latest edit.
				e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
			End If

		End If

	End Sub

	Public Sub AdgpjHoB9IgzzgS0e(ByVal e As Foxtable.ControlEventArgs)

		' Doubling single quotes keeps typed text such as O'Neil (which becomes O''Neil) from
		' ending the filter's string literal.
		Dim txt As String = Replace(CStr(e.Sender.Text), "'", "''")
		Tables(e.Form.Name & "_Table1").Filter = "fullname like '%" & txt & "%' or realname like '%" & txt & "%' or officeName like '%" & txt & "%' "

	End Sub

	Public Sub AeAvapp9yUCbcatA3(ByVal e As Foxtable.ControlEventArgs)

		Dim str As String = "是否前任或下任主任或学组带头人"
		str += vbCrLf + "与哪些同事上下级关系特别好或不好"
		str += vbCrLf + "与哪些科室外或院外同行关系特别好或者不好"
		str += vbCrLf + "有哪些同学同乡亲戚在任重要岗位或重要市场"
		e.Sender.ShowToolTip(str)

	End Sub

	Public Sub ADbE5HnX3LQdtMFDk(ByVal e As Foxtable.ControlEventArgs)
		e.Sender.HideToolTip()
	End Sub

	Public Sub AV9Gm22WoGjm584dg(ByVal e As Foxtable.ControlEventArgs)
		Forms("内勤模块_费用计算_维护费管理").Show(Int32.MaxValue, Int32.MaxValue)

	End Sub

	Public Sub AvINuppFJCaktkIVg(ByVal e As Foxtable.ControlEventArgs)
		Dim no As String = ""
		' A missing current row and an empty "no" both lead to the message below.
		If Tables(e.Form.Name & "_Table1").Current IsNot Nothing Then
			no = Tables(e.Form.Name & "_Table1").Current("no")
		End If
		If no = "" Then
			MessageBox.Show("请先选择需要关联任务书的合集")
			Return
		End If
		' The text has the form "mode|key", for example "新增|A01".
		Vars("窗口传递参数文本") = "新增|" & no
		Vars("窗口传递参数数字") = 0
		Forms("销售模块_医彩任务书_新增").Show(Int32.MaxValue, Int32.MaxValue)

	End Sub

	Public Sub AZbTuALdv0MIgERbd(ByVal e As Foxtable.ControlEventArgs)
		Dim dt As Foxtable.DataTable = Tables("V招聘模块_招聘人才库_Table1").DataTable
		Dim i As Integer = dt.LoadPage
		' LoadPage is zero-based, so with 5 pages, index 3 loads index 4 and shows "5/5", while at
		' index 4 nothing happens.
		If dt.LoadPage < dt.TotalPages - 1 Then
			dt.LoadPage = i + 1
			' Pages are taken in reverse order of _Identify.
			dt.LoadOver = "_Identify"
			dt.LoadReverse = True
			dt.Load()
			e.Form.Controls("TextBox1").Value = CStr(dt.LoadPage + 1) & "/" & CStr(dt.TotalPages)

		End If
	End Sub

	Public Sub AKau0ui6URKyeiqE5(ByVal e As Foxtable.ControlEventArgs)

	End Sub

	Public Sub Az7ji9TyJKWrpJpzR(ByVal e As Foxtable.ControlEventArgs)
		Forms("代表管理_考勤签到管理_统计").Show(Int32.MaxValue, Int32.MaxValue)

	End Sub

	Public Sub AOyKxsp0IBTfDfL0Y(ByVal e As Foxtable.FormEventArgs)
		'此处为初始化代码

		Dim year As Integer = 2021

		' The string is made of name|width pairs, and the loop appends twelve sales and twelve new
		' columns at width 40.
		Dim colWidths As String = "province|-1|staffName|-1|city|-1|hospitalName|200|hospital_formerPlanSales|-1|hospital_formerActualSales|-1|officeName|-1|salesTotal|60|newTotal|60|"
		For i As Integer = 1 To 12
			colWidths = colWidths & "sales" & i & "|40|" & "new" & i & "|40|"
		Next

		Dim t As Table = Tables(e.Form.Name & "_Table1")
		t.SetColVisibleWidth(colWidths)
		For i As Integer = 1 To 12

			t.Cols("sales" & i).Caption = i & "月_销量"

			t.Cols("new" & i).Caption = i & "月_新增"

		Next
		t.Cols("staffName").Caption = "员工姓名"
		t.Cols("province").Caption = "省"
		t.Cols("city").Caption = "市"
		t.Cols("hospitalName").Caption = "医院名称"
		t.Cols("officeName").Caption = "科室名称"
		' With year 2021, these captions read "2020年…".
		t.Cols("hospital_formerPlanSales").Caption = year - 1 & "年计划销量(万元)"
		t.Cols("hospital_formerActualSales").Caption = year - 1 & "年预估销量(万元)"
		t.Cols("salesTotal").Caption = year & "年计划汇总_销量"
		t.Cols("newTotal").Caption = year & "年计划汇总_新增"

		t.BuildHeader()
		' The first four columns stay fixed while the user scrolls across the monthly columns.
		t.Cols.Frozen = 4

		With Tables(e.Form.Name & "_Table1")
			.MergeMode = MergeModeEnum.Compact
			.MergeCols.Clear()
			.MergeCols.Add("staffName")
			.MergeCols.Add("province")
			.MergeCols.Add("city")
			.MergeCols.Add("hospitalName")
			.MergeCols.Add("hospital_formerPlanSales")
			.MergeCols.Add("hospital_formerActualSales")
			' MergeSort matches the Sort set below, so merged cells line up with the row order.
			.MergeSort = "province,staffName,city,hospitalName"
			.AllowMerge = True

		End With
		t = Tables(e.Form.Name & "_Table1")
		' Only rows whose planYear is the text '2021' are loaded.
		t.DataTable.LoadFilter = "planYear = '" & year & "'"
		t.DataTable.Load()
		t.Sort = "province,staffName,city,hospitalName"
		t.Select(0, 4)
	End Sub

	Public Sub AVUTjIe0ONJSzYW7Q(ByVal e As Foxtable.FormEventArgs)
		' The value comes from the opener through the shared number parameter.
		e.Form.Controls("id").value = Vars("窗口传递参数数字")

	End Sub

	Public Sub AVEy5BhceLX1zpDQ3(ByVal e As Foxtable.ControlEventArgs)
		Forms("费控_渠道及价格").Show(Int32.MaxValue, Int32.MaxValue)

	End Sub

	Public Sub AoSRWcDNeH9U3IT5k(ByVal e As Foxtable.FormEventArgs)
		'此处为初始化代码
		Vars("窗口传递参数文本") = ""
		' Both shared parameters are cleared so that values from an earlier opener are not reused.
		Vars("窗口传递参数数字") = 0
	End Sub

	Public Sub AwA4HlmP3DohOw14G(ByVal e As Foxtable.ControlEventArgs)
		DataTables("其他代扣导入内部表").DeleteFor("  ")
		DataTables("其他代扣导入内部表").Load()

		Dim dlg As New OpenFileDialog()
		dlg.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
		dlg.Multiselect = True
		If dlg.ShowDialog() = DialogResult.OK Then
			' Every selected file is merged from Sheet1$, and its format is chosen from the
			' lowercased name: "a.XLSX" contains ".xlsx", so it is read as Excel2007.
			For Each path As String In dlg.FileNames
				Dim mr As New Merger()
				mr.SourcePath = path
				If path.ToLower().Contains(".xlsx") Then
					mr.Format = "Excel2007"
				Else
					mr.Format = "Excel"
				End If
				mr.SourceTableName = "Sheet1$"
				mr.DataTableName = "其他代扣导入内部表"
				mr.Merge()
			Next
		End If
		' The save runs once, after all the files are merged, and also runs when the dialog is
		' cancelled.
		DataTables("其他代扣导入内部表").Save()
	End Sub

	Public Sub Au7hmjzGt8Wxma2D1(ByVal e As Foxtable.ControlEventArgs)
		Vars("通用模块_传递窗口名称") = e.Form.Name
		Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
		Vars("通用模块_传递控件接收字段") = "staffId|staffName"
		' Source fields and receiving controls are paired by position, so 员工编号 goes to staffId and
		' 员工姓名 goes to staffName.
		Forms("通用模块_人员信息_快速查询_带参").Open(Int32.MaxValue, Int32.MaxValue)

	End Sub

	Public Sub Aux3jiL5sOHYXcRnA(ByVal e As Foxtable.ControlEventArgs)
		' The temporary table is emptied first so that only the chosen file's rows remain.
		DataTables("一号单临时表").DataRows.Clear(True)
		Dim dlg As New OpenFileDialog()
		dlg.Filter = "Excel文件|*.xls;*.XLSX"
		dlg.Multiselect = False
		If dlg.ShowDialog() = DialogResult.OK Then
			Dim mr As New Merger()
			mr.SourcePath = dlg.FileName
			If dlg.FileName.ToLower().Contains(".xlsx") Then
				mr.Format = "Excel2007"
			Else
				mr.Format = "Excel"
			End If
			mr.SourceTableName = "Sheet1$"
			mr.DataTableName = "一号单临时表"
			mr.Merge()
		End If
	End Sub

	Public Sub AB4fSWZ5zqVN2DWJD(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Controls("page").Value = e.Form.Controls("page").Value + 1

	End Sub

	Public Sub AlpEQwU9oUkkYseGt(ByVal e As Foxtable.ControlEventArgs)
		With Tables(e.Form.Name & "_Table1")
			.Filter = " status <> '已处理' "
			.Sort = "remarksTime asc"

		End With
	End Sub

	Public Sub Ajs7rc0QmVJnKIgTK(ByVal e As Foxtable.ControlEventArgs)
		' A true result from ZM禁止连击 stops the form from being opened.
		If Functions.Execute("ZM禁止连击") Then
			Return
		End If
		Functions.Execute("打开窗口通用方法", "丝铠订单_淘宝导入", 1)

	End Sub

End Module
