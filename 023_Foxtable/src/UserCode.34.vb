' Event handlers for a Foxtable application's forms, all in the shared UserCode module. Most of
' them act on the grid named after the form plus "_Table1" (or "_Table2"), setting its filter,
' load filter, subtotals or data source. Picker handlers fill fixed Vars keys before calling Show
' or Open: the calling window, the source fields and the receiving controls, and for the custom
' query form also the columns, header widths and row condition. Several handlers only click
' another button, so one routine serves more than one trigger. Option Compare Text makes string
' comparisons such as the "销售" checks case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Script
Imports Foxtable.Extension
Imports System.IO
Imports System.Math
Imports System.Data.OleDb
Imports System.Web.Mail
Imports Foxtable.WinForm
Imports System.Net.Mail
Imports System.Web

Partial Public Module UserCode

	Public Sub APd5q2km83mN7Plmm(ByVal e As Foxtable.ControlEventArgs)
		' Delegates to the 年月变更 button so this trigger reruns the same routine.
		e.Form.Controls("年月变更").PerformClick

	End Sub
	Public Sub Ascb1cQs2X0a3ov7P(ByVal e As Foxtable.ControlEventArgs)
		Dim dia As New SaveFileDialog
		dia.Filter = "Excel文件|*.xls"
		If dia.ShowDialog() = DialogResult.OK Then
			Dim flag As Foxtable.SaveExcelFlags = New Foxtable.SaveExcelFlags
			' VisibleOnly keeps hidden rows and columns out of the file, and RowNumber and
			' CellStyle carry the grid's numbering and formatting into it.
			flag.RowNumber = True
			flag.CellStyle = True
			flag.VisibleOnly = True
			tables(e.Form.Name & "_Table1").SaveExcel(dia.FileName, "Sheet1", flag)
			'另存后打开文件
			Dim ps As New Foxtable.Process
			' Runs only when the user confirmed the dialog, so the file has just been written.
			ps.File = dia.FileName
			ps.Start()
		End If

	End Sub
	Public Sub AMFnP7bRdzVBgmXqL(ByVal e As Foxtable.ControlEventArgs)
		Dim Min, Max As Integer
		Min = 2018
		Max = Year(Now)
		Dim years As String
		' years starts as Nothing, which concatenates as empty. In 2020 the loop builds
		' "|2018|2019|2020", and Trim then drops the leading separator.
		For i = Min To Max
			years = years & "|" & i
		Next i
		e.Sender.ComboList = years.Trim("|"c)

	End Sub
	Public Sub AyPffXmJse7vsMF5n(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Close
	End Sub
	Public Sub Aaqs0Oe8FFVXpufyF(ByVal e As Foxtable.ControlEventArgs)
		Forms("采购管理_请购执行进度表_通知管理_新增").Show()

	End Sub
	Public Sub AHXlJbPN1cwaF4u6A(ByVal e As Foxtable.ControlEventArgs)
		' The group box caption follows the chosen type: purchase uses the audit date range, and
		' anything else uses the document date range.
		If e.Sender.text = "采购" Then
			e.Form.Controls("GroupBox1").text = "请购审核起止日期"
		Else
			e.Form.Controls("GroupBox1").text = "请购单据起止日期"
		End If

	End Sub
	Public Sub AFvbPLe0vnZcezyMP(ByVal e As Foxtable.FormEventArgs)
		Tables("销量模块_销量统计_统计表_Table1").DataSource = DataTables("销量统计表2")
	End Sub
	Public Sub AFq2iLIBxwKlM9WF9(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Controls("Button2").PerformClick
	End Sub
	Public Sub ArFfzIfy3xNWKMojf(ByVal e As Foxtable.ControlEventArgs)
		' Shown on entry and hidden by the next handler, so the hint is visible only while the
		' control is active.
		e.Sender.ShowToolTip("此处填写上月销量总金额,单位万!不清楚销量的,可填估计值或0")
	End Sub
	Public Sub AAG3c2gvsj6VsmaLz(ByVal e As Foxtable.ControlEventArgs)
		'将控件的提示隐藏
		e.Sender.HideToolTip()
	End Sub
	Public Sub Au8XPiLY2tj4vFmeq(ByVal e As Foxtable.ControlEventArgs)
		REM 设置收件人地址
		Dim mailTo As String = "staff@company.example"

		REM 设置发件人用户名或者地址
		Dim mailFrom As String = "staff@company.example"

		REM 实例化邮件对象并设置收件人地址和发件人用户名
		Dim smtp As New SmtpClient(companyMailHost)
		' Sends one plain-text message with a single attachment. The attachment file must exist,
		' or building it throws before anything is sent.
		Dim MailObj As New System.Net.Mail.MailMessage(mailFrom, mailTo)

		REM 常规方式发送纯文本邮件    
		MailObj.Subject = "testtitle"
		MailObj.Body = "testcontent"


		REM 邮件附件
		Dim oAttach As System.Net.Mail.Attachment = New System.Net.Mail.Attachment("d:\9999测试test.jpg")
		MailObj.Attachments.Add(oAttach)


		REM 设置发件人帐户的密码    
		smtp.UseDefaultCredentials = False
		smtp.Credentials = New System.Net.NetworkCredential("account@company.example", "<SMTP_PASSWORD>")

		REM 发送邮件
		Try
			' Finally disposes the message and client even if Send throws. The exception still
			' propagates, so the success box below appears only after a send that did not throw.
			smtp.Send(MailObj)
		Finally
			MailObj.Dispose()
			smtp.Dispose()
		End Try

		MessageBox.Show("发送成功!")
	End Sub
	Public Sub Aa4o9LZJulEEdg2sF(ByVal e As Foxtable.ControlEventArgs)
		With Tables(e.Form.Name & "_Table1")
			'设置小计组
			.SubtotalGroups.Clear()
			.GroupAboveData = True
			.TreeVisible = True
			.SpillNode = True
			Dim sbsg1 As Foxtable.SubtotalGroup
			sbsg1 = New Foxtable.SubtotalGroup
			sbsg1.Aggregate = Foxtable.AggregateEnum.Sum
			' Groups on "no" and sums "amount". {0} in the caption is replaced by each group's
			' value.
			sbsg1.GroupOn = "no"
			sbsg1.TotalOn = "amount"
			sbsg1.Caption = "{0} 小计"
			.SubtotalGroups.Add(sbsg1)
			'执行小计
			.Subtotal()
		End With
		'合并重复单元格
		With Tables(e.Form.Name & "_Table1")
			.MergeMode = 2
			.MergeCols.Clear()
			' Only the "no" column merges, so repeated order numbers collapse into one cell beside
			' their subtotal tree.
			.MergeCols.Add("no")
			.AllowMerge = True
		End With
	End Sub
	Public Sub AHqEsDq8AwicjmvmP(ByVal e As Foxtable.ControlEventArgs)
		Vars("通用模块_传递窗口名称") = e.Form.Name
		Vars("通用模块_传递数据来源字段") = "员工姓名" + "|" + "员工编号"
		Vars("窗口传递人员字段") = "员工姓名" + "," + "员工编号" + "," + "公司邮箱" + "," + "职员身份"
		Vars("窗口传递人员字段表头") = "员工编号" + "|" + "100" + "|" + "员工姓名" + "|" + "100" + "|" + "职员身份" + "|" + "80"
		' Limits candidates to staff in service who are general or deputy managers or who hold the
		' demand-request permission tag.
		Vars("窗口传递人员字段条件") = "(职位 in ('总经理','副总经理')  or 授权 like '%【招聘_人才中心_招聘管理_需求提出权限】%') and 雇佣状态  = '在职'"
		Vars("通用模块_传递控件接收字段") = "requestStaffName|requestStaffId"
		Forms("通用模块_人员信息_全自定义查询").Show()


	End Sub
	Public Sub AXL1D7aK2j2bPGunE(ByVal e As Foxtable.ControlEventArgs)
		With Tables(e.Form.Name & "_Table1").DataTable
			' Reloads every row whose _Identify is not null, replacing any narrower earlier load
			' filter.
			.LoadFilter = " _Identify is not null "
			.Load
		End With
	End Sub
	Public Sub ABMVAvfQMVENh7QLb(ByVal e As Foxtable.ControlEventArgs)

	End Sub
	Public Sub ALTuBQ6fINg7UeYJY(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Close()
	End Sub
	Public Sub AgPE2o0bRNLLROzEQ(ByVal e As Foxtable.FormEventArgs)

		' The Do loop tests after the body, so 医院名称1 through 医院名称7 each receive their own number;
		' all seven controls must exist.
		Dim i As Integer = 1
		Do
			e.Form.Controls("医院名称" & i).text = i
			i = i + 1
		Loop Until i > 7
	End Sub
	Public Sub AogSi5EejhGVvWsU6(ByVal e As Foxtable.ControlEventArgs)
		Vars("通用模块_传递窗口名称") = "商务模块_畅点领料_新增领料"
		Vars("通用模块_传递数据来源字段") = "员工编号" + "|" + "员工姓名"
		Vars("通用模块_传递控件接收字段") = "负责人工号" + "|" + "负责人"
		Forms("通用模块_人员信息_查询").Open()
	End Sub
	Public Sub Apnro9aNxvui3pmxw(ByVal e As Foxtable.ControlEventArgs)
		Vars("窗口传递人员字段") = "员工编号,员工姓名"
		Vars("窗口传递人员字段表头") = "员工编号" + "|" + "100" + "|" + "员工姓名" + "|" + "100"
		Vars("窗口传递人员字段条件") = " 职员身份='销售' "
		Vars("通用模块_传递窗口名称") = e.Form.Name
		Vars("通用模块_传递数据来源字段") = "员工编号"
		Vars("通用模块_传递控件接收字段") = "oldStaffId"
		Forms("通用模块_人员信息_全自定义查询").Show()
	End Sub
	Public Sub AaM1DEyVYtWGmnjTg(ByVal e As Foxtable.ControlEventArgs)
		Forms("仓库管理_设备物料类别查看").Show()

	End Sub
	Public Sub A9oYr4ALbNuQfg7vt(ByVal e As Foxtable.ControlEventArgs)
		Dim stateType As Integer = Tables("V招聘模块_招聘人才库").Current("状态")
		' Rows with no value at the hired node have not passed hiring and cannot be marked as
		' dropped.
		If Tables("V招聘模块_招聘人才库").Current.IsNull("节点统计_已录用待安排") Then
			MsgBox("当前人员尚未经过录用节点,无法标记为脱落")
			Return
		End If
		Dim job As String = Tables("V招聘模块_招聘人才库").Current("职位")
		' Sales positions need one of the four permissions. The non-sales branch adds no checks.
		If Functions.Execute("简历库判断销售非销售", job) = "销售" Then
			If (Functions.Execute("ZMQX", "招聘_人才中心_简历库_销售招聘专员") _
					Or Functions.Execute("ZMQX", "招聘_人才中心_简历库_培训专员") _
					Or Functions.Execute("ZMQX", "招聘_人才中心_简历库_销售人事副经理") Or Functions.Execute("ZMQX", "招聘_人才中心_简历库_模块权限管理")) Then

			Else
				MsgBox("仅【销售招聘专员】【培训专员】【销售人事副经理】有【脱落】标记权限")
				Return
			End If
			'销售招聘专员限制
			If Functions.Execute("ZMQX", "招聘_人才中心_简历库_销售招聘专员") And Not Functions.Execute("ZMQX", "招聘_人才中心_简历库_销售人事副经理") Then
				If stateType = 10 Or stateType = 13 Or stateType = 24 Or stateType = 25 Then

				Else
					MsgBox("销售招聘专员仅能从【已录用通知待安排】【建议安排预上岗】【可通知预上岗】【已通知预上岗】环节将销售标记为脱落")
					Return
				End If
			End If
			'培训专员限制
			If Functions.Execute("ZMQX", "招聘_人才中心_简历库_培训专员") Then
				' A training specialist may act only at states 15 to 18.
				If stateType = 15 Or stateType = 16 Or stateType = 17 Or stateType = 18 Then

				Else
					MsgBox("培训专员仅能从【已通知德清培训】【德清培训中】【培训后待上岗】【上岗考核中】环节将销售标记为脱落")
					Return
				End If
			End If

		ElseIf Functions.Execute("简历库判断销售非销售", job) = "非销售" Then


		End If

		' Reached only when every applicable check passed, which reveals the group where the drop
		' is recorded.
		e.Form.Controls("GroupBox3").Visible = True

	End Sub

	Public Sub Ap0sYzJfdvLuq7cIn(ByVal e As Foxtable.ControlEventArgs)
		' Doubling single quotes keeps a typed apostrophe from breaking the filter expression.
		Tables("劳资人事_市场分配_Table1").Filter = " 市场负责员工 like '%" & Replace(e.Sender.text, "'", "''") & "%' "
	End Sub

	Public Sub AROTo75cwJsXD1GsS(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Controls("工号").text = ""
		e.Form.Controls("区域").text = ""
		e.Form.Controls("医院").text = ""
	End Sub
	Public Sub A8Ifa4ZoV4EsvXXJw(ByVal e As Foxtable.ControlEventArgs)
		If e.Form.Controls("职员身份").value = "销售" Then

			' The position list depends on the identity, so sales staff get sales titles only.
			CType(e.Form.Controls("职位"), Foxtable.WinForm.ComboBox).ComboList = "销售总监|销售经理|区域经理|销售组长|协调代表|销售代表"

		Else
			CType(e.Form.Controls("职位"), Foxtable.WinForm.ComboBox).ComboList = "总经理|副总经理|董事会秘书|总监|经理|副经理|主管|组长|副组长|助理|员工"

		End If
	End Sub
	Public Sub A2MRhPx19RsT9JksL(ByVal e As Foxtable.ControlEventArgs)
		' Text converts to Integer, so an empty or non-numeric year or month throws here.
		Dim yearNum As Integer = e.Form.Controls("年").text
		Dim monthNum As Integer = e.Form.Controls("月").text
		Dim d1 As Date
		Dim d2 As Date
		d1 = New DateTime(yearNum, monthNum, 1)
		' The last day comes from DaysInMonth. For 2024 and 2 it gives 29, so the range is
		' 2024-02-01 to 2024-02-29.
		d2 = New DateTime(yearNum, monthNum, System.DateTime.DaysInMonth(yearNum, monthNum))
		Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 日期 >= '" & d1 & "' And 日期 <= '" & d2 & "'   "
		Tables(e.Form.Name & "_Table1").DataTable.Load()
	End Sub
	Public Sub AloMgMo2FucwaOH6E(ByVal e As Foxtable.ControlEventArgs)
		' Resetting the flag and the passed ID and table name keeps a later open from picking up
		' stale values.
		Vars("编辑器校验") = 0
		Vars("官网招聘编辑传递ID") = ""
		Vars("官网招聘编辑传递表名") = ""
		e.Form.Close()
	End Sub
	Public Sub AedLrFf76MEGBVG65(ByVal e As Foxtable.ControlEventArgs)
		Vars("编辑器校验") = 1
	End Sub
	Public Sub Ap3lIamEht9103xTA(ByVal e As Foxtable.ControlEventArgs)
		Vars("窗口传递参数文本") = "非销售"
		Forms("假期管理_年假管理").Show()
	End Sub


	Public Sub AnpJyq6fJWE1iWLKk(ByVal e As Foxtable.ControlEventArgs)
		' Stops when there is no current row or its pictureUrl is blank, so the viewer always gets
		' a non-empty address.
		If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
			MsgBox("没有数据")
			Return
		Else
			With Tables(e.Form.Name & "_Table1").Current
				If .Item("pictureUrl").trim <> "" Then
					Vars("窗口传递参数文本") = .Item("pictureUrl").trim
				Else
					MsgBox("没有图片")
					Return
				End If
			End With

		End If
		Forms("代表管理_考勤签到管理_查看大图").Show()

	End Sub
	Public Sub AbanbYVDg6BLIeZ3k(ByVal e As Foxtable.FormEventArgs)
		Dim fn As String = "工作汇报管理"
		' The tree is built from the 工作汇报管理 form's table, so that form must already be open.
		If Forms(fn).Opened = True Then

		Else
			MsgBox("系统错误")
			Return
		End If
		With CType(e.Form.Controls("TreeView1"), Foxtable.WinForm.TreeView)
			' Builds nested nodes by splitting the 架构 column on "|".
			.CreateTree(Tables(fn & "_Table1").DataTable, "架构", "|", "", "")
			.ExpandAll()
			For Each nd As Foxtable.WinForm.TreeNode In .AllNodes
				' Select Case True takes the first match, so gray for no main department wins over
				' submission status. Other rows keep the default color.
				Select Case True
					Case nd.DataRow("是否有主科室") = "无"
						nd.Backcolor = Color.Gray
					Case nd.DataRow("是否提交") = "否"
						nd.Backcolor = Color.Red
					Case nd.DataRow("是否提交") = "是"
						nd.Backcolor = Color.LimeGreen
					Case Else
				End Select
			Next
		End With
	End Sub

	Public Sub AV72T12IVZumBOvDt(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Controls("District1").value = ""
	End Sub
	Public Sub A21S5mVR7OnpSUquj(ByVal e As Foxtable.ControlEventArgs)
		' Loads the region table on first use only.
		If DataTables.Contains("基础档案_行政区域") = False Then
			DataTables.Load("基础档案_行政区域")
		End If

		Dim province As String = e.Form.Controls("Province1").Value
		' Offers only the cities of the chosen province.
		e.Sender.ComboList = DataTables("基础档案_行政区域").GetComboListString("市", "省 = '" & province & "'", "")

	End Sub

	Public Sub Adyqqa3SKdd6BXlZE(ByVal e As Foxtable.ControlEventArgs)
		'更新代办数据并加载待审核数据
		Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = " a.状态 = '待审核' "
		Tables(e.Form.Name & "_Table2").DataTable.Load()
	End Sub
	Public Sub Ajq4KCkkrk0ezvuhi(ByVal e As Foxtable.ControlEventArgs)
		With Tables("V招聘模块_招聘人才库_Table1").DataTable
			'定义变量保存加载页数
			Dim page As Integer = .LoadPage
			'页数大于0时减1
			If .LoadPage > 0 Then
				.LoadPage = page - 1
				'还原加载设置
				.LoadOver = "_Identify"
				.LoadReverse = True
				.Load()
				'显示当前页数
				e.Form.Controls("TextBox1").Value = (.LoadPage + 1) & "/" & .TotalPages
			End If
		End With
	End Sub
	Public Sub AStPvcgnFLAlo1KnO(ByVal e As Foxtable.FormEventArgs)
		Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
		
	End Sub
	Public Sub APGxziAJozp3gndgf(ByVal e As Foxtable.FormEventArgs)
		' Defaults the start date to the first of the current month, then clicks button1 so the
		' form opens already loaded.
		e.Form.Controls("startTime").value = New DateTime((Now.Year), Now.Month, 1)
		With Tables(e.Form.Name & "_Table1")
			.DataTable.DataCols("scanning_time").SetDateTimeFormat(Foxtable.DateTimeFormatEnum.DateOnly)
			Functions.Execute("表头中文化函数", .Name)
		End With
		e.Form.Controls("button1").performClick
	End Sub
	Public Sub AfBV0SSnkLzPQjujt(ByVal e As Foxtable.ControlEventArgs)
		' One box matches either staff ID or name, as a substring of either.
		Tables(e.Form.Name & "_Table1").Filter = "staffId like '%" & Replace(e.Sender.Text, "'", "''") & "%' or staffName like '%" & Replace(e.Sender.Text, "'", "''") & "%'  "
	End Sub
	Public Sub AH2wBgbKHvLrVXsh2(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Controls("button2").performClick

	End Sub
	Public Sub AUAgaB745jmYKQXeQ(ByVal e As Foxtable.ControlEventArgs)
		
		With Tables(e.Form.Name & "_Table1")
			' Shows only rows already marked as notified.
			.Filter="beFinished = '已通知'"
		End With
	End Sub
End Module
