' Form and control event handlers for a Foxtable project, each attached to one form, button, tree
' or tab. Most locate their grid by the form name plus a suffix such as "_Table1", then set
' LoadFilter or Filter and reload. Values pass between forms through the shared Vars dictionary:
' one handler stores names, ids or field mappings there, and the form it opens reads them. Option
' Compare Text makes every string comparison here case-insensitive, including the tab-page and
' empty-string tests.
Option Compare Text
Imports Foxtable
Imports Foxtable.Util
Imports System.IO
Imports System.Net.Mail
Imports System.Net
Imports System.Math
Imports Microsoft.Office.Interop
Imports C1.Win.C1Command
Imports C1.C1Report

Partial Public Module UserCode
#Region "SendCollaborationNoticeMail"
	''' <summary>
	''' Takes the recipient from the current row of the activation table, and the subject and HTML
	''' body from this form's controls, then sends the mail with a copy to the sender address. The
	''' Finally block disposes the message and client even when Send throws; in that case the
	''' exception skips the success box and the form stays open.
	''' </summary>
	Public Sub SendCollaborationNoticeMail(ByVal e As Foxtable.ControlEventArgs)
		Vars("编辑器校验") = 0
		Dim smtp As SmtpClient, msg As MailMessage
		Dim strMailto As String
		strMailto = Tables("行政模块_协作系统开通_Table1").Current("公司邮箱")
		'先实例化 smtp
		smtp = New SmtpClient(companyMailHost)
		'实例化邮箱 邮箱（收件人的邮箱）
		msg = New MailMessage("notice@company.example", strMailto)
		msg.From = New MailAddress("notice@company.example", "系统开通通知")
		msg.Subject = e.Form.Controls("邮件标题").text
		msg.CC.Add("notice@company.example")
		msg.IsBodyHtml = True
		'创建邮件Body
		msg.Body = e.Form.Controls("TextBox1").text
		'这是授权
		smtp.UseDefaultCredentials = False
		smtp.Credentials = New NetworkCredential("notice@company.example", "<SMTP_PASSWORD>")
		'发送邮件
		Try
			smtp.Send(msg)
		Finally
			msg.Dispose()
			smtp.Dispose()
		End Try
		MessageBox.Show("协作系统开通通知发送成功!")
		Vars("编辑器校验") = 0
		e.Form.Close()
	End Sub

#End Region

#Region "FilterStaffByIdTextChanged"
	Public Sub FilterStaffByIdTextChanged(ByVal e As Foxtable.ControlEventArgs)
		If e.Sender.Text <> "" Then
			' Quotes are doubled so input like O'Neil stays a valid literal. staffId matches
			' anywhere because of the %…% wildcards, but staffName has no wildcards and matches
			' only when the whole text is equal.
			Tables(e.Form.Name & "_Table1").Filter = "staffId like '%" & e.Sender.Text.Replace("'", "''") & "%' or staffName like '" & e.Sender.Text.Replace("'", "''") & "'"
		Else
			' An always-true filter shows every row again once the box is cleared.
			Tables(e.Form.Name & "_Table1").Filter = "1=1"
		End If

	End Sub
#End Region

#Region "StaffDirectoryLoadCompleted"
	Public Sub StaffDirectoryLoadCompleted(ByVal e As Foxtable.FormEventArgs)

		' Only the part before the first "|" is used; it names the data source for both the
		' connect call and the query.
		Dim dstring As String = Vars("窗口传递参数文本").split("|")(0)
		Functions.Execute("连接用友数据源全部", dstring)

		' dRank builds a "\"-separated path from up to five level codes. With sNum1='01',
		' sNum2='0102' and the rest null, the result is "01 0102" plus trailing blanks, rtrim
		' gives "01 0102", and replace gives "01\0102".
		Dim str As String = "select sName as cDepName,sNum as cDepCode, " & _
		"sName + '(' + sNum + ')' as dName, " & _
		"replace(rtrim( sNum1 + ' ' + isnull(sNum2,'')+ ' ' + isnull(sNum3,'')+ ' ' + isnull(sNum4,'')+ ' ' + isnull(sNum5,'')),' ','\')  as dRank " & _
		"from fa_Departments where iLevel > 0"

		Dim dt As Foxtable.DataTable = Functions.Execute("DataTableSQLSelect", dstring, str, False)

		Dim tr As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
		' dRank is given with "\" as the separator, so each path segment becomes a tree level and
		' dName is the node text.
		tr.GenerateTree(dt, "dRank", "dName", "\", "", "")
		tr.ExpandAll()
	End Sub
#End Region

#Region "MoldInspectionLoadCompleted"
	Public Sub MoldInspectionLoadCompleted(ByVal e As Foxtable.FormEventArgs)
		Dim officeId As String = CType(Vars("科室id"), String)
		' Only rows for the office id held in Vars are loaded; a quote in the id is doubled before
		' it goes into the filter.
		Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "officeId = '" & Replace(officeId, "'", "''") & "'"
		Tables(e.Form.Name & "_Table1").DataTable.Load(True)
		' Newest year first, then newest week within each year.
		Tables(e.Form.Name & "_Table1").Sort = "年度 desc,周数 desc"
		Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
		Tables(e.Form.Name & "_Table1").Cols.Frozen = 3
	End Sub
#End Region

#Region "CancelContractExpiryCalc"
	Public Sub CancelContractExpiryCalc(ByVal e As Foxtable.ControlEventArgs)
		' Discards the unsaved edits on the current contract row before the form closes.
		Tables("劳资人事_劳动合同").Current.Reject()
		e.Form.Close()
	End Sub
#End Region

#Region "ShowSpecialFeeRules"
	Public Sub ShowSpecialFeeRules(ByVal e As Foxtable.ControlEventArgs)

		Forms("点刺_特殊费用规则列表").Show(Integer.MaxValue, Integer.MaxValue)
	End Sub
#End Region

#Region "RegionTreeAfterSelect"
	Public Sub RegionTreeAfterSelect(ByVal e As Foxtable.TreeViewEventArgs)
		' Copies the chosen node's text into the host drop-down box and closes its list.
		e.Form.DropDownBox.Value = e.Node.Text
		e.Form.DropDownBox.CloseDropdown()
	End Sub
#End Region

#Region "MatchSpecialFees"
	Public Sub MatchSpecialFees(ByVal e As Foxtable.ControlEventArgs)

		' If the user declines the confirmation, nothing is changed.
		If Functions.Execute("按钮确定", "该功能将匹配下方表格中的特殊费用数据,耗时较久,是否确认继续") = False Then
			Exit Sub
		End If
		Dim t As Table = Tables(e.Form.Name & "_Table1")
		Forms("进度条").Open(Integer.MaxValue, Integer.MaxValue)
		Dim bar As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")

		' Maximum equals the row count, so one step per row fills the bar exactly after the last
		' row.
		bar.Maximum = t.Rows.Count
		bar.Minimum = 0
		bar.Value = 0

		For Each r As Row In t.Rows
			bar.Value = bar.Value + 1

			' Each visible row's tsFee is overwritten with the value the fee function computes
			' from that row's DataRow.
			r("tsFee") = Functions.Execute("匹配与计算特殊费用", r.DataRow)
		Next
		Forms("进度条").Close()
	End Sub

#End Region

#Region "RefreshResumeInterviews"
	Public Sub RefreshResumeInterviews(ByVal e As Foxtable.FormEventArgs)
		' The refresh button is clicked only when the résumé form is open.
		If Forms("V招聘模块_简历查看new").Opened Then
			Forms("V招聘模块_简历查看new").Controls("刷新面试复试记录").PerformClick
		End If
	End Sub
#End Region

#Region "FinanceBillLoadCompleted"
	Public Sub FinanceBillLoadCompleted(ByVal e As Foxtable.FormEventArgs)
		Dim t As Table = Tables(e.Form.Name & "_Table1")
		' Registers a named style, gray and black, that rows can use.
		t.DataTable.AddUserStyle("已到期", color.Gray, color.Black)

		Functions.Execute("表头中文化函数", t.name)
		' Runs button1's handler so the table is filled before the totals and combo lists are set.
		e.Form.Controls("button1").performclick
		t.Cols("amount").GrandTotal = True
		t.GrandTotal = True

		t.Cols("financeStatus").AllowDirectType = false
		t.Cols("financeStatus").ComboList="正常|已贴现或已转让"

		' The status choices come from the distinct values now stored in the database, and
		' AllowDirectType = False limits entry to those choices.
		Dim dt As Foxtable.datatable=Functions.Execute("SQLExecuteReader","select distinct status from lyg_finance_bill")
		t.Cols("status").AllowDirectType = false
		t.Cols("status").ComboList = dt.GetComboListString("status", "", "")

		e.Form.Controls("endDateStart").value = Now.Date
		e.Form.Controls("financeStatus").text = "正常"

	End Sub
#End Region

#Region "OpenFlowCleaningRules"
	Public Sub OpenFlowCleaningRules(ByVal e As Foxtable.ControlEventArgs)
		forms("商务模块_流向管理_一级到二级流向规则清洗").Open(Integer.MaxValue, Integer.MaxValue)
	End Sub
#End Region

#Region "SaveDistributionTemplate"
	Public Sub SaveDistributionTemplate(ByVal e As Foxtable.ControlEventArgs)
		Dim dig As New SaveFileDialog
		dig.Filter = "Excel文件|*.xlsx"


		If dig.ShowDialog() = DialogResult.OK Then
			' The True argument overwrites any existing file at the chosen path; the copy is then
			' opened with its associated program.
			FileSys.CopyFile(ProjectPath & "Attachments\三级分销匹配模板.xlsx", dig.FileName, True)
			dim p As new Foxtable.Process
			p.file = dig.FileName
			p.start
		End If
	End Sub
#End Region

#Region "OpenSharedAttachment"
	Public Sub OpenSharedAttachment(ByVal e As Foxtable.ControlEventArgs)
		Dim Url As String = "https://erp.company.example/pc-pro/nologin/ShareFilePreview?id=711&shareToken=<SHARE_TOKEN>"
		Dim p As New Foxtable.Process
		p.File = Url
		p.Start()

	End Sub

#End Region

#Region "ResetAttendanceFilter"
	Public Sub ResetAttendanceFilter(ByVal e As Foxtable.ControlEventArgs)
		Dim names As String() = New String() {"userNo", "userName"}
		For Each Cname As String In names
			e.Form.Controls(Cname).Value = ""
		Next Cname

		' "1!=1" matches no rows, so the grid is emptied but keeps its columns.
		Tables(e.Form.Name & "_Table3").DataTable.LoadFilter = "1!=1"
		Tables(e.Form.Name & "_Table3").datatable.load(true)
		e.Form.Controls("sYear").Value = Now.Year
		e.Form.Controls("sMonth").Value = Now.Month
		Dim year As Integer = Now.Year, month As Integer = Now.Month
		' For February 2024 this gives 29, so day1A through day29B get captions and widths.
		Dim count As Integer = System.DateTime.DaysInMonth(year, month)
		Dim t As Table = Tables(e.Form.Name & "_Table3")
		t.DataTable.BuildHeader()
		' Name|width pairs for SetColVisibleWidth; day columns past the month's last day are not
		' added, so they are not listed.
		Dim ColVisibles As String = "区域|70|员工姓名|70|工号|70|年份|70|月份|70|"
		For i As Integer = 1 To count
			t.Cols("day" & i & "A").Caption = "日期_" & i & "_签到"
			t.Cols("day" & i & "B").Caption = "日期_" & i & "_签退"
			t.DataTable.DataCols("day" & i & "A").SetDateTimeFormat(DateTimeFormatEnum.DateAndShortTime)
			t.DataTable.DataCols("day" & i & "B").SetDateTimeFormat(DateTimeFormatEnum.DateAndShortTime)
			ColVisibles = ColVisibles & "day" & i & "A|40|" & "day" & i & "B|40|"
		Next
		t.SetColVisibleWidth(ColVisibles)
		t.Cols.Frozen = 7
	End Sub
#End Region

#Region "ThrottleButtonClick"
	Public Sub ThrottleButtonClick(ByVal e As Foxtable.ControlEventArgs)
		Dim b As Foxtable.WinForm.Control = e.Sender

		If TypeOf b Is Foxtable.WinForm.Button Then
			' Static keeps lastTime between calls of this method only. On the first call it is
			' DateTime.MinValue, so the gap is far over 1000 ms.
			Static lastTime As DateTime
			Dim timeSpan As TimeSpan = Date.Now - lastTime
			lastTime = Date.Now
			If timeSpan.TotalMilliseconds < 1000 Then
				Exit Sub
			End If
		End If

	End Sub
#End Region

#Region "OpenAdministrativeRegions"
	Public Sub OpenAdministrativeRegions(ByVal e As Foxtable.ControlEventArgs)
		Forms("V招聘模块_行政区域").Open(Integer.MaxValue, Integer.MaxValue)
	End Sub
#End Region

#Region "ThrottleRegionButtonClick"
	Public Sub ThrottleRegionButtonClick(ByVal e As Foxtable.ControlEventArgs)
		Dim b As Foxtable.WinForm.Control = e.Sender

		If TypeOf b Is Foxtable.WinForm.Button Then
			Static lastTime As DateTime
			Dim timeSpan As TimeSpan = Date.Now - lastTime
			lastTime = Date.Now
			If timeSpan.TotalMilliseconds < 1000 Then
				Exit Sub
			End If
		End If

	End Sub
#End Region

#Region "LoadResignedStaff"
	Public Sub LoadSpecialResignedStaff(ByVal e As Foxtable.ControlEventArgs)
		' Loads only staff whose 员工编号 appears in the special-resignation table, oldest hire date
		' first.
		Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 员工编号 in (select staffId from lyg_hr_sales_special_resign) "
		Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
		Tables(e.Form.Name & "_table1").DataTable.Load(True)
	End Sub
#End Region

#Region "SalesWorkbenchLoadCompleted"
	Public Sub SalesWorkbenchLoadCompleted(ByVal e As Foxtable.FormEventArgs)
		' A current row must exist in Table1; its hospital and department are copied into a new
		' Table2 row. AddNew makes that row current, so the following assignments go to it.
		If Tables("销售模块_销售工作台_Table1").Current Is Nothing = False Then
			Tables("销售模块_销售工作台_Table2").AddNew()
			Tables("销售模块_销售工作台_Table2").Current("终端医院名称") = Tables("销售模块_销售工作台_Table1").Current("终端医院名称")
			Tables("销售模块_销售工作台_Table2").Current("科室名称") = Tables("销售模块_销售工作台_Table1").Current("科室名称")
			Tables("销售模块_销售工作台_Table2").Current("审核状态") = "待审核"
			Tables("销售模块_销售工作台_Table2").Current("状态") = "正常"
		Else
			MessageBox.Show("请选择客户所属的市场")
		End If
	End Sub
#End Region

#Region "RefreshPowerMonitorDetail"
	Public Sub RefreshPowerMonitorDetail(ByVal e As Foxtable.FormEventArgs)
		If Forms("生产_电力监控_明细").Opened Then
			Forms("生产_电力监控_明细").Controls("刷新数据").PerformClick()
		End If
	End Sub
#End Region

#Region "PickStaffFromMain"
	Public Sub PickStaffFromMain(ByVal e As Foxtable.ControlEventArgs)
		' The picker form reads these values. Source fields and target controls pair up by
		' position: 员工编号→staffId and 员工姓名→staffName.
		Vars("通用模块_传递窗口名称") = e.Form.Name
		Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
		Vars("通用模块_传递控件接收字段") = "staffId|staffName"
		Forms("通用模块_人员信息_快速查询").Open(Integer.MaxValue, Integer.MaxValue)
	End Sub
#End Region

#Region "AddWebsiteJob"
	Public Sub AddWebsiteJob(ByVal e As Foxtable.ControlEventArgs)
		dim rst as boolean	
		' Without this permission the function returns False and no job row is created.
		rst = Functions.Execute("ZMQX","招聘_人才中心_简历库_修改官网招聘岗位")
		If rst  = false then
			msgbox("你没有权限,请找人事主管开通权限")
			exit sub	
		End If
		
		Dim myCommand As New SQLCommand
		myCommand.ConnectionName = "官网数据源"	
		myCommand.CommandText = "Select * from CMS_JOBS"
		' Loads the whole CMS_JOBS table from the website data source so that a row can be added
		' and saved.
		Dim dt As Foxtable.DataTable = myCommand.ExecuteReader(True)	
		'新增岗位 
		Dim dr As Foxtable.DataRow = dt.AddNew
		dr("分类") = "校园招聘"	
		dt.Save		
		' The new row itself is used after saving, since Save fills in its _Identify.
		dim dr2 as Foxtable.DataRow = dr
		' The editor form finds the new job through this id and table name.
		Vars("官网招聘编辑传递ID") = dr2("_Identify")
		Vars("官网招聘编辑传递表名") = "CMS_JOBS"
		Forms("官网招聘模块岗位编辑").Show(Integer.MaxValue, Integer.MaxValue)
		
		' Reloads the job list so the new row appears.
		Tables(e.Form.Name & "_Table3").DataTable.Load(True) 
		
	End Sub
#End Region

#Region "OaDirectoryTabChanged"
	Public Sub OaDirectoryTabChanged(ByVal e As Foxtable.ControlEventArgs)
		Dim vCurrencyPage As String
		vCurrencyPage = e.Sender.SelectedPage.text
		If vCurrencyPage = "下属待审周计划" Then
			If Vars("直接下属工号数组") <> "" Then
				' The Vars text goes straight into In (…), so it must already be a comma-separated
				' list of SQL literals.
				Tables(e.Form.Name & "_下属待审计划").DataTable.LoadFilter = " [代表工号] In (" & Vars("直接下属工号数组") & ")       "
				Tables(e.Form.Name & "_下属待审计划").DataTable.LoadOrder = "工作周 desc "
				Tables(e.Form.Name & "_下属待审计划").DataTable.Load(True)
			Else
				' With no subordinates, a filter on a null identity matches no saved row, so the
				' tab shows empty.
				Tables(e.Form.Name & "_下属待审计划").DataTable.LoadFilter = " _Identify is null"
				Tables(e.Form.Name & "_下属待审计划").DataTable.LoadOrder = "工作周 desc "
				Tables(e.Form.Name & "_下属待审计划").DataTable.Load(True)
			End If
		ElseIf vCurrencyPage = "下属的市场" Then
			If Vars("直接下属工号数组") <> "" Then
				Tables(e.Form.Name & "_下属的市场").DataTable.LoadFilter = " [市场负责员工编号] In (" & Vars("直接下属工号数组") & ")       "
				Tables(e.Form.Name & "_下属的市场").DataTable.LoadOrder = "市场负责员工编号 desc "
				Tables(e.Form.Name & "_下属的市场").DataTable.Load(True)
			Else
				Tables(e.Form.Name & "_下属的市场").DataTable.LoadFilter = " _Identify is null"
				Tables(e.Form.Name & "_下属的市场").DataTable.LoadOrder = "市场负责员工编号 desc "
				Tables(e.Form.Name & "_下属的市场").DataTable.Load(True)
			End If
		ElseIf vCurrencyPage = "下属管理计划" Then
			If Vars("直接下属工号数组") <> "" Then
				Tables(e.Form.Name & "_下属管理计划").DataTable.LoadFilter = " [代表工号] In (" & Vars("直接下属工号数组") & ")       "
				Tables(e.Form.Name & "_下属管理计划").DataTable.LoadOrder = "工作周 desc "
				Tables(e.Form.Name & "_下属管理计划").DataTable.Load(True)
			Else
				Tables(e.Form.Name & "_下属管理计划").DataTable.LoadFilter = " _Identify is null"
				Tables(e.Form.Name & "_下属管理计划").DataTable.LoadOrder = "工作周 desc "
				Tables(e.Form.Name & "_下属管理计划").DataTable.Load(True)
			End If
		End If
	End Sub
#End Region

#Region "CancelCustomer"
	Public Sub CancelCustomer(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Close()
	End Sub
#End Region

#Region "ClearPayslips"
	Public Sub ClearPayslips(ByVal e As Foxtable.ControlEventArgs)
		' Removes every row of the payslip table.
		DataTables("劳资人事_工资条").DataRows.Clear(True)
	End Sub
#End Region


End Module
