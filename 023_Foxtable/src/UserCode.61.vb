' Event handlers for Foxtable forms, each tied to one control or form-open event, that copy values
' between controls and table rows, reload table data with filter strings built from control
' values, and open or hide other forms. The handlers share no state of their own. They pass data
' through the current row of a named table, the global Vars collection, or named project functions
' run through Functions.Execute. Option Compare Text makes every string comparison in the module
' case-insensitive.
Option Compare Text
Imports System.Data
Imports System.Data.SqlClient
Imports Foxtable
Imports System
Imports System.IO
Imports System.Security.Cryptography
Imports System.IO.Ports
Imports System.Net.Mime.MediaTypeNames
Imports PDFView
Imports Newtonsoft.Json
Imports System.Web
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Module UserCode

	'组织架构_组织架构_添加表格|Change
	Public Sub ArbWuzVeWCB3EpxPh(ByVal e As Foxtable.ControlEventArgs) '管理模块_全国市场人员管理_Table1
		' Copies five text boxes into the current row of the staff table and saves that row at
		' once, before the form closes.
		Tables("管理模块_全国市场人员管理_Table1").Current("部门代码") = e.Form.Controls("部门代码").text
		Tables("管理模块_全国市场人员管理_Table1").Current("上级编号") = e.Form.Controls("上级编号").text
		Tables("管理模块_全国市场人员管理_Table1").Current("上级姓名") = e.Form.Controls("上级姓名").text
		Tables("管理模块_全国市场人员管理_Table1").Current("经理姓名") = e.Form.Controls("经理姓名").text
		Tables("管理模块_全国市场人员管理_Table1").Current("经理工号") = e.Form.Controls("经理工号").text
		Tables("管理模块_全国市场人员管理_Table1").Current.Save()
		e.Form.Close()
	End Sub

	'物料管理_OA物资申请流程数据表|FormOpen
	Public Sub AfwiIAurBXXLAB4dv(ByVal e As Foxtable.FormEventArgs) '物料管理_OA物资申请流程数据表
		e.Form.Controls("button6").performClick '查询
	End Sub

	'基础档案_导航|TreeViewCellClick
	Public Sub AzjmNT7aH0l7XcSxd(ByVal e As Foxtable.TreeViewEventArgs) '基础档案_导航_添加表格
		' Shows the clicked node's row id and its tree depth, so other handlers on this form can
		' tell which node and level are selected.
		e.Form.Controls("id").Text = e.Node.DataRow("id")
		e.Form.Controls("level").Text = e.Node.Level

	End Sub

	'角色管理_角色管理_添加表格|Change
	Public Sub AmDjj7ryJm6GWDIh5(ByVal e As Foxtable.ControlEventArgs) '角色管理_角色状态_Table1
		' Clears the name and company boxes, then reloads only rows whose beDel is 0. The filter
		' therefore ignores whatever was typed before.
		e.Form.Controls("name").Value = "" '角色名称
		e.Form.Controls("company").Value = ""
		Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0"
		Tables(e.Form.Name & "_Table1").DataTable.Load
	End Sub

	Public Sub A96wCR6EJwz3lb7Ow(ByVal e As Foxtable.ControlEventArgs)
		Forms("物料管理_OA物资申请流程数据表").Show()
	End Sub

	'物料管理_OA物资申请数据表_刷新时间|FormOpen
	Public Sub AsRRea8PgTZVUMmcT(ByVal e As Foxtable.FormEventArgs) '物料管理_OA物资申请数据表_刷新时间
		Dim tbl As Table = Tables(e.Form.Name & "_Table1")
		Functions.Execute("表头中文化函数", tbl.Name)
		' The year and month are set before the query button is clicked, so the query reads the
		' current period.
		e.Form.Controls("belongedYear").value = Now.Year '归属年
		e.Form.Controls("belongedMonth").value = Now.Month '归属月
		e.Form.Controls("button2").performClick '查询
		tbl.DataTable.AddUserStyle("设备拓展信息", Color.Gainsboro, Color.Black)
		tbl.DataTable.AddUserStyle("已完成", Color.Lime, Color.Black)
	End Sub

	'设备管理_LYG_设备管理_工号拓展|Click
	Public Sub AekHtDloFpxraDZxZ(ByVal e As Foxtable.ControlEventArgs) '设备管理_LYG_设备管理_LYG_设备管理_工号拓展_Table1
		Dim tbl As Table = Tables(e.Form.Name & "_Table1")
		tbl.DataTable.LoadFilter = "lyg_fa_cards.sKeeperStaffId In ( Select staffId from lyg_fa_cards_experimentStaff) And lyg_fa_cards.sState = '正常' "
		tbl.DataTable.Load
	End Sub

	'销售模块_客户信息与意向录入|Click
	Public Sub AuP6Tbuhc2bni5ghr(ByVal e As Foxtable.ControlEventArgs) '销售模块_客户信息与意向录入
		' Settings for the shared staff lookup form go through Vars. Header text pairs each field
		' with a width. Source fields and receiving controls are matched by position, so 员工编号
		' lands in staffId2 and 员工姓名 in staffName2.
		Vars("窗口传递人员字段") = "员工编号,员工姓名"   '可设置唯一一个控件或者多个控件
		Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"      '和上面字段对应，注意宽度之间需要隔开 
		Vars("窗口传递人员字段条件") = " 职员身份='销售' " '可为空
		Vars("通用模块_传递窗口名称") = e.Form.Name
		Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
		Vars("通用模块_传递控件接收字段") = "staffId2|staffName2"
		Forms("通用模块_人员信息_全自定义查询").Show()
	End Sub

	'销售模块_客户信息与意向录入_离职销售数据表_刷新时间index|FormOpen
	Public Sub AXnqY3bGgfx2z1lx2(e As Foxtable.ControlEventArgs)
		Dim nYear, nMonth As Integer
		nYear = e.Form.Controls("年").value
		nMonth = e.Form.Controls("月").value
		' The filter is by year and month of leaving and by sales staff only.
		Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(离职日期)  = " & nYear & " and month(离职日期) = " & nMonth & " and  职员身份='销售'"
		Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
		Tables(e.Form.Name & "_table1").DataTable.Load
	End Sub

	'医易网_医易网|ButtonClick
	Public Sub AvOLbXBXTnl5VZ2fR(ByVal e As Foxtable.ControlEventArgs) '医易网_订单管理_Table_microMall
		' Stops early unless the order search form is open, because its condition box is cleared
		' further down.
		If Forms("医易网_订单查询").Opened = False Then
			MessageBox.Show("请先打开查询列表！")
			Exit Sub

		End If
		Dim arr() As String = {"订单号","患者姓名","医生姓名","收货人","联系电话","详细地址","staffId", "staffName","province","hospitalName","officeName","drug_type","医生编号","患者编号"}


		For Each s As String In arr
			e.Form.Controls(s).Value = ""
		Next


		Forms("医易网_订单查询").Controls("condition").Value = ""
		' Hides the form rather than closing it, after blanking every listed control.
		e.Form.Visible = False
	End Sub

	'组织架构_组织架构_添加表格|FormOpen
	Public Sub Ai5497GDgPqdrOees(ByVal e As Foxtable.ControlEventArgs) '组织架构_组织架构_添加表格
	
		Dim tree As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")

		DataTables("基础档案_组织架构").Load()
		Dim dt As Foxtable.DataTable = DataTables("基础档案_组织架构")
	
		' Redraw stays off while nodes are rebuilt and comes back on after the loop.
		tree.StopRedraw()
		tree.Nodes.Clear()
	Dim row As Foxtable.DataRow
	Dim node As Foxtable.WinForm.TreeNode

		For Each row In dt.Select("", "部门代码")
			If Not row.IsNull("部门代码") Then
				' Only two-character department codes become top-level nodes. The two-character
				' substring is therefore the whole code, and the node key is the code itself.
				If row("部门代码").Length = 2 Then
					' The manager is added in brackets only when the field is neither Nothing nor
					' empty. Otherwise the label is just code and name.
					If row.Item("负责人") Is Nothing = False And row.Item("负责人") <> "" Then
					node = tree.Nodes.Add(CStr(row("部门代码")), CStr(row("部门代码").Substring(row.Item("部门代码").length-2,2)  & " " & row.item("部门名称") & "(" & row.item("负责人") &")"))
					Else
					node = tree.Nodes.Add(CStr(row("部门代码")), CStr(row("部门代码").Substring(row.Item("部门代码").length-2,2)  & " " & row.item("部门名称")))
					End If
					
					' Child nodes under this root are built by the project function, which gets
					' the node and the whole table.
					Functions.Execute("组织架构目录树", node, dt)
					
				End If
			End If

		Next
		tree.ResumeRedraw()
		' Expands the first top-level node, which is the lowest root code because rows are sorted
		' by 部门代码.
		tree.Nodes(0).Expand()

	End Sub

	'通用模块_运行导入银行模板|Click
	Public Sub AbCN6Si6jnwnNbfWH(ByVal e As Foxtable.ControlEventArgs) '通用模块_运行导入银行模板
		Dim d As New SaveFileDialog
		d.Filter = "Excel文件|*.xlsx"
		If d.ShowDialog = DialogResult.OK Then
			' The True argument overwrites any existing file at the chosen path. The process then
			' opens the copy with the program tied to .xlsx.
			FileSys.CopyFile(ProjectPath & "Attachments\第三方社保导入表头.xlsx", d.FileName, True)
			Dim p As New Foxtable.Process
			p.File = d.FileName
			p.Start

		End If
	End Sub

	'宠物医疗支出数据表_刷新时间|FormOpen
	Public Sub AjfhhEisNOKKy6TlR(ByVal e As Foxtable.FormEventArgs) '宠物医疗支出数据表_刷新时间
		Dim nY, nM As Integer
		nY =2019
		nM = 4
		' Builds the last day of the month. DaysInMonth(2019, 4) is 30, giving 30 April 2019.
		Dim dt As DateTime = new DateTime(nY, nM, DateTime.DaysInMonth(nY, nM ))
		' Puts the quoted date in place of the placeholder in the SQL text. Its format comes from
		' the DateTime-to-string conversion.
		e.Form.Controls("sqlBasic").text = e.Form.Controls("sqlBasic").text.replace("*截止日期*", "'" & dt & "'")
	End Sub

	'管理模块_司库前收计划表_财务核算数据表_已归档|FormOpen
	Public Sub AZnClLnQCgNz7ztNj(ByVal e As Foxtable.ControlEventArgs) '增加
		' Opens in read-only mode: editing is off and every button except 退出编辑模式 is enabled.
		Tables(e.Form.Name & "_Table1").AllowEdit = False
		e.Form.Controls("清除未归档数据").Enabled = True
		e.Form.Controls("导入数据").Enabled = True
		e.Form.Controls("导出数据").Enabled = True
		e.Form.Controls("归档").Enabled = True
		e.Form.Controls("撤销归档").Enabled = True
		e.Form.Controls("增加").Enabled = True
		e.Form.Controls("删除").Enabled = True
		e.Form.Controls("进入编辑模式").Enabled = True
		e.Form.Controls("退出编辑模式").Enabled = False
	End Sub

	'企业管理系统_用户管理_移动端|Click
	Public Sub ArVgCLXMnElL0keMP(ByVal e As Foxtable.ControlEventArgs) '销售模块_产品信息_Table1
	End Sub

	'直销系统_快递管理|AddOnClick
	Public Sub AyH2FuyfusTvMZPeI(ByVal e As Foxtable.ControlEventArgs) '直销系统_快递管理_Table1
		' Fills fixed sender details into the current row of the courier table.
		Tables("直销系统_快递管理").Current("寄件单位") = "示例服务公司"
		Tables("直销系统_快递管理").Current("寄件地址") = "示例路1号示例大厦1楼"
		Tables("直销系统_快递管理").Current("寄件省") = ""
		Tables("直销系统_快递管理").Current("寄件市") = "上海"
		Tables("直销系统_快递管理").Current("快递公司") = "shunfeng"
		Tables("直销系统_快递管理").Current("寄件区") = "徐汇"
		Tables("直销系统_快递管理").Current("寄件人") = "Alex Sample"
		Tables("直销系统_快递管理").Current("寄件人联系电话") = "000-00000000"
	End Sub

	'物流管理_C级仓库详情|FormOpen
	Public Sub AAHCRZWFbLjHdrDTT(ByVal e As Foxtable.ControlEventArgs) '物流管理_C级仓库详情_C级仓库详情
		Dim id as integer = e.Form.Controls("id").value
		Dim tbl As Table = Tables(e.Form.Name & "_Table1")
		' The numeric id is joined straight into the filter, so only that storage's rows load.
		tbl.DataTable.LoadFilter = "storageId  = " & id
		tbl.DataTable.Load
	end sub


	'基础档案_导航编辑
	Public Sub AKZ28eG42wWQmPZoC(ByVal e As Foxtable.ControlEventArgs) '基础档案_导航_Table1
		' Clones the current menu row, then opens the editor form.
		Tables("基础档案_全景菜单").Current.Clone
		Forms("基础档案_导航编辑").Open
	End Sub

	'管理模块_合同履约事件风险评估_v3_HIS医院编码导入
	Public Sub AzUfHEBZSurraTSRI(ByVal e As Foxtable.FormEventArgs) '管理模块_合同履约事件风险评估_v3_HIS医院编码导入
		DataTables("医院编码中间表").DataRows.Clear(true)
	End Sub

	'物料管理_OA物资申请数据_清单管理|AddOnClick
	Public Sub AFgFb1b7GPxA6ebFE(ByVal e As Foxtable.ControlEventArgs) '物料管理_OA物资申请数据_清单管理_Table1
		Dim tbl As Table = Tables("物料管理子表") '数据来源
		' Nothing is selected, so nothing can be deleted.
		If tbl.Current Is Nothing = True Then
			MsgBox("请先选择要删除的数据")
			Exit Sub

		End If
		tbl.Current.DataRow.Delete
	End Sub

	Public Sub AquIVzBVzWjTrKK0L(e As FormEventArgs)    '管理模块_薪资数据表超市_薪资数据表超市
		dim nY,nM as integer
		' Goes back seven days and then one month. On 5 March, minus 7 days is 26 February, and
		' minus one month is 26 January, so the form shows January. From the 8th onward it shows
		' the previous month.
		nY = date.now.addDays(-7).addMonths(-1).year
		nM = date.now.addDays(-7).addMonths(-1).month
		e.Form.Controls("y").value  = nY
		e.Form.Controls("m").value =nM

		e.Form.Text = nY & "年" & nM & "月薪资"
		' Year and month are compared as quoted strings. The Filter is cleared after loading so no
		' earlier filter hides loaded rows.
		Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.beDel = 0 and a.belongedYear = " & "'"& nY & "'" & " and a.belongedMonth = " & "'"& nM & "'"
		Tables(e.Form.Name & "_Table1").DataTable.Load()
		Tables(e.Form.Name & "_Table1").Filter = ""

		Tables(e.Form.Name & "_Table1").SetHeaderRowHeight(60)
		Tables(e.Form.Name & "_Table1").Sort = "员工编号"
		' Working days run from the 1st to the last day of the month. For February 2024 the range
		' is the 1st to the 29th.
		e.Form.Controls("应出勤天数").value = Functions.Execute("工作日天数计算", New DateTime(nY,nM,1),New DateTime(nY,nM,DateTime.DaysInMonth(nY,nM)))
		e.Form.Controls("Label1").Text = CStr(nY) & "年" & CStr(nM) & "月共" & e.Form.Controls("应出勤天数").value & "个工作日"
		' The first two columns stay in view while the table scrolls sideways.
		Tables(e.Form.Name & "_Table1").Cols.Frozen = 2
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("新入职", Color.Lime, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("离职", Color.Red, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("离职结算", Color.Red, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("入离职", Color.Red, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("假期", Color.Orange, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("产假", Color.Yellow, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("暂缓", Color.Red, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("不满勤", Color.Orange, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("超勤", Color.Yellow, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("可双击", Color.Orange, Color.Black)
		Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已锁定", Color.Pink, Color.Black)
		dim bar as  Foxtable.WinForm.navbar = e.form.controls("NavBar1")
		' Always opens on the first nav page.
		bar.selectedPage = bar.NavPages(0) 
	End Sub

	Public Sub ANkQbbDhCUEwnFO1T(e As Foxtable.ControlEventArgs)    '销售模块_畅皓特殊费用管理_全产品
		' Opening is handed to the shared project function with the form name and 1.
		Functions.Execute("打开窗口通用方法", "销售模块_畅皓特殊费用管理", 1)
	End Sub

End Module
