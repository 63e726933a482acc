' Event handlers for Foxtable forms. Load handlers prepare tables: they register named row styles,
' add extra columns, lock columns against editing and run the shared "表头中文化函数" header routine,
' then press the form's refresh button. Click handlers open other forms, page through data, call
' shared functions and export rows to Excel. TextChanged handlers build filter expressions with
' single quotes doubled. Forms pass values to each other through the global Vars collection, which
' must be set before the target form is shown.
Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

Partial Public Module UserCode
	
	Public Sub 代表管理_销售员差旅审批_H5_Load(ByVal e As Foxtable.FormEventArgs)
		' The refresh click runs before textBox1 is set to 待审核, so at that moment the box still
		' holds its previous text.
		e.Form.Controls("刷新").PerformClick()
		e.Form.Controls("textBox1").Text="待审核"
		
		Functions.Execute("表头中文化函数",e.Form.Name+"_Table1")
		Dim t=Tables(e.Form.Name+"_Table1")
		' Registers two named styles on the DataTable, each with a background and a foreground
		' colour, so rows can later be drawn under the names 失效 and 已审核.
		t.DataTable.AddUserStyle("失效",System.Drawing.Color.LightGray,System.Drawing.Color.Black)
		t.DataTable.AddUserStyle("已审核",System.Drawing.Color.Lime,System.Drawing.Color.Black)
	End Sub
	
	Public Sub 代表管理_销售员差旅审批_H5_关闭_Click(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Close()
	End Sub
	
	Public Sub 非销服务月度销售任务_机构包含医院_末页_Click(ByVal e As Foxtable.ControlEventArgs)
		With Tables(e.Form.Name+"_table4").DataTable
			' LoadPage counts from zero, so TotalPages - 1 is the last page. With 5 pages and page
			' 2 loaded, page 4 is loaded and the label reads "5/5". If the last page is already
			' loaded, nothing happens.
			If .LoadPage < .TotalPages - 1 Then
				.LoadPage = .TotalPages - 1
				.Load(True)
				e.Form.Controls("Label1").Text = .TotalPages & "/" & .TotalPages
			End If
		End With
	End Sub
	
	Public Sub 市场安排_总览_查看市场人员需求_Click(ByVal e As Foxtable.ControlEventArgs)
		Forms("市场安排总览_查看市场人员需求").Show
	End Sub
	
	Public Sub 市场安排_总览_确认结清_Click(ByVal e As Foxtable.ControlEventArgs)
		Forms("考勤管理_确认销售结清人员").Show()
	End Sub
	
	Public Sub 市场安排_总览_确认结清_2_Click(ByVal e As Foxtable.ControlEventArgs)
		' 确认 is set before 保存 is clicked, so the save runs with the confirmation flag already at
		' 1.
		e.Form.Controls("确认").value=1
		e.Form.Controls("保存").performClick
	End Sub
	
	Public Sub 手机及卡号管理_导入入口_Click(ByVal e As Foxtable.ControlEventArgs)
		MsgBox("导入入口暂时关闭")
	End Sub
	
	Public Sub 来访费用_上传_Load(ByVal e As Foxtable.FormEventArgs)
		' Makes these columns read-only in the form's table.
		For Each col In {"数据创建时间","区域","寄件人","收件人","重量","价格","快递公司","寄件人联系电话","收件单位","收件地址","收件省","收件市","收件区","收件人联系电话","寄件备注","快递跟踪"}
			DataTables(e.Form.Name+"_Table1").DataCols(col).AllowEdit = False
		Next

	End Sub
	
	Public Sub 手机及卡号管理_Load(ByVal e As Foxtable.FormEventArgs)
	End Sub
	
	Public Sub 手机及卡号管理_统计手机数量_Click(ByVal e As Foxtable.ControlEventArgs)
	' Replaces the table's load filter and reloads it, so the count covers every row with a
	' non-null _Identify and not only the rows loaded earlier. The filter stays in place after the
	' message.
	Tables("内勤模块_手机及卡号管理_Table1").DataTable.LoadFilter = " _Identify is not null "	
	Tables("内勤模块_手机及卡号管理_Table1").DataTable.Load(True)
	MessageBox.Show("当前共有手机" & Tables("内勤模块_手机及卡号管理_Table1").DataTable.DataRows.Count & "部")
	End Sub
	
	Public Sub 市场安排_总览_招聘需求_清空_Click(ByVal e As Foxtable.ControlEventArgs)
		Tables(e.Form.Name + "_Table4").Current("人员需求") = ""
		Tables(e.Form.Name + "_Table4").Current.Save()
	End Sub
	
	Public Sub 部门创建一级分类_V2_单元格更改(ByVal e As Foxtable.ControlEventArgs)
		
		' Doubling single quotes keeps typed text inside the string literal. For example, O'Neil
		' becomes 'O''Neil'. The same text is matched against 分类, 主题 and 文件名.
		Tables(e.Form.Name+"_table1").Filter ="  分类  like '%"+Replace(e.Form.Controls("TextBox1").text, "'", "''")+"%' or 主题  like '%"+Replace(e.Form.Controls("TextBox1").text, "'", "''")+"%' or 文件名  like '%"+Replace(e.Form.Controls("TextBox1").text, "'", "''")+"%' "
	End Sub
	
	Public Sub 外包_客运业务员_Load(ByVal e As Foxtable.FormEventArgs)
	
		' The calling form sets this global before showing this form. Any other value leaves 职员身份
		' unchanged.
		If  Vars("窗口传递参数文本")="销售" Then
			e.Form.Controls("职员身份").text="销售"
		Else If Vars("窗口传递参数文本")="非销售" Then
			e.Form.Controls("职员身份").text="非销售"
		End If
		
		Dim t1 = Tables(e.Form.Name+"_Table1")
		t1.DataTable.AddUserStyle("有效",System.Drawing.Color.Lime,System.Drawing.Color.Black)
	
		
		' The columns are added before the header routine runs, so they already exist when it
		' processes t1. The string column is limited to 10 characters.
		t1.DataTable.DataCols.Add("当前周期_是否有陪护假",GetType(String),10)
		t1.DataTable.DataCols.Add("当前周期_开始日期",GetType(Date))
		t1.DataTable.DataCols.Add("当前周期_结束日期",GetType(Date))
		t1.DataTable.DataCols.Add("当前周期_总天数",GetType(Double))
		t1.DataTable.DataCols.Add("当前周期_已请天数",GetType(Double))
		
		Functions.Execute("表头中文化函数",t1.Name)
		
		Dim t2 = Tables(e.Form.Name+"_Table2")
		Functions.Execute("表头中文化函数",t2.Name)
		
		' The refresh runs last, after the styles and extra columns exist.
		e.Form.Controls("刷新").performClick		
		
		

	End Sub
	
	Public Sub 销售费用_报销管理_V2_申报数据_Click(ByVal e As Foxtable.ControlEventArgs)
		
		Dim t As Table = Tables(e.Form.Name+"_Table1")
		
		' 数据检查
			For Each row1 As Row In Tables(e.Form.Name+"_Table1").Rows
			' A single row whose bank name lacks 交行 stops the export before any workbook is built.
			If row1("付款帐号开户行").contains("交行") then
			else
				messagebox.show("存在非交行的付款,请核对")
				exit sub
			end if
		Next

		 	
		' Apart from 收款银行, each title is also the column name read from the table for that
		' position.
		Dim titles() As String = {"收款人帐号","收款人名称","金额","收款银行","付款用途"}'出纳给的表头
		' The widths match the titles by index, 0 to 4.
		Dim widths()=New Integer(4){300,80,80,80,80}'宽度
		Dim Book As New Foxtable.XLS.Book()
		Dim sheet = Book.Sheets(0)
		
		For cc As Integer = 0 To titles.Length - 1 '为每个列赋宽度
            sheet.Cols(cc).Width = widths(cc)
        Next
		
        ' Table row r goes to sheet row r from 0 onward, so the titles are not written as a header
        ' row.
        For r As Integer = 0 To t.Rows.Count - 1
            For c As Integer = 0 To titles.Length - 1 '为每个格子赋值
                If titles(c) = "收款银行" Then
					' The bank column becomes a code: "A" if the name contains 交通银行, otherwise
					' "B".
					if t.Rows(r).Item("收款银行").contains("交通银行") then
						sheet(r, c).Value = "A"
					else
						sheet(r, c).Value = "B"
					end if
                Else
                	sheet(r, c).Value = t.Rows(r).Item(titles(c))
                End If
			Next  
        Next
		
    '------------导出文件
        Dim dlg As New SaveFileDialog()
        dlg.Filter = "Excel文件|*.xls"
        ' The workbook is saved only if the user confirms the dialog, and the saved file is then
        ' opened.
        If dlg.ShowDialog() = DialogResult.OK Then
            Book.Save(dlg.FileName)
			dim  proc As New Foxtable.Process()
			proc.File = dlg.FileName
			'Start方法启动
			proc.Start()	
		End If

	End Sub
	
	Public Sub 销售费用_报销管理_V3_Table1_TextChanged(ByVal e As Foxtable.ControlEventArgs)
		Dim s As String = Replace(e.Form.Controls("textbox1").text.trim, "'", "''")
		Dim sf As New List(Of String)
		' Each non-empty input adds one condition, and the conditions are joined with "and". For
		' example, s=京 and status "A,B" gives "(matchName like '%京%' Or province like '%京%' Or
		' city like '%京%') and status in ('A','B')". When both inputs are empty, the filter
		' becomes an empty string.
		If s<>"" Then
			Dim t1() = {"matchName","province","city"}
			Dim n As New List(Of String)
			For Each i In t1
				n.add(i+" like '%"+s+"%'")
			Next
			sf.add("("+String.Join(" Or ",n.toArray)+")")
		End If
	
		Dim s1 As String = e.Form.Controls("status").text
		If s1<>"" Then
			' A comma-separated status text is turned into an IN list by wrapping each item in
			' quotes.
			sf.Add("status in ('"+s1.Replace(",","','")+"')")
		End If
		
		Tables(e.Form.Name+"_Table1").Filter = String.Join(" and ",sf.toArray)
	End Sub
	
	Public Sub 消息查询_填入窗口_TextChanged(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Controls("Label12").text=e.Sender.text
	End Sub
	
	Public Sub 调休单_X费计算模式_Click(ByVal e As Foxtable.ControlEventArgs)
		Forms("费控_X费计算模式").Show()
	End Sub
	
	Public Sub 新增外派调休_起草人_关闭_Click(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Close()
	End Sub
	
	Public Sub 调休时长统计_统计_页面跳转_Click(ByVal e As Foxtable.ControlEventArgs)
		' The current row's staffId is stored before the detail form opens, so that form can read
		' it from Vars.
		Vars("窗口传递参数文本")=Tables(e.Form.Name+"_Table1").Current("staffId")
		Forms("非销调休时长统计列表_新增明细").Show()
	End Sub
	
	Public Sub 调休时长统计_人员信息修改_筛选_TextChanged(ByVal e As Foxtable.ControlEventArgs)
		Dim n As String = Replace(e.Sender.text, "'", "''")
		
		tables(e.Form.Name+"_Table1").Filter = "员工编号 like '%"+n+"%' or 员工姓名 like '%"+n+"%' or 公司邮箱 like '%"+n+"%' or 部门分组 like '%"+n+"%'" 

	End Sub
	
	Public Sub 员工参保_减员方式确认_Click(ByVal e As Foxtable.ControlEventArgs)
		
		' Anything other than OK exits without calling the function.
		Dim dresult As DialogResult= MessageBox.Show("是否确认?", "确认", MessageBoxButtons.OKCancel)
		If dresult = DialogResult.OK Then
			Else
				Exit Sub
		End If
		
		Dim id As Integer = e.Form.Controls("id").value
		Dim t1 As String = "封存"
		
		' The function returns JSON text. A code of 0 means failure and shows the error field; any
		' other code clicks button3.
		Dim result As JObject= JObject.Parse(Functions.Execute("公积金减员",id,t1))
		If CInt(result.item("code")) = 0 Then
        	MsgBox(result.item("error"))
    	Else
    		e.Form.Controls("button3").performclick
    	End If

	End Sub
	
	Public Sub 调休时长统计_统计_按人员打开明细_Click(ByVal e As Foxtable.ControlEventArgs)
		' The two field lists are paired by position, split on "|": 员工姓名 goes to inStaffName and
		' 员工编号 goes to inStaffId.
		Vars("通用模块_传递窗口名称") =e.Form.Name 
		Vars("通用模块_传递数据来源字段") ="员工姓名|员工编号"
		Vars("通用模块_传递控件接收字段") ="inStaffName|inStaffId"
		Forms("通用模块_人员信息_快速查询").Show()
	End Sub
	
	Public Sub 代表管理_销售月度考勤表_sMonth_ValueChanged(ByVal e As Foxtable.ControlEventArgs)
		
		' Only months 1 to 12 trigger button1, but the four button captions below are updated for
		' any value.
		If e.Sender.Value >0 and e.Sender.Value <=12 Then
			e.Form.Controls("button1").PerformClick()
		End If
		
		e.Form.Controls("同步考勤基础信息").Text="同步" & e.Form.Controls("sYear").Value &"年"& e.Sender.Value &"月考勤数据"
		e.Form.Controls("计算调休单").Text="计算" & e.Form.Controls("sYear").Value &"年"& e.Sender.Value &"月调休单数据"	
		e.Form.Controls("计算请假单").Text="计算" & e.Form.Controls("sYear").Value &"年"& e.Sender.Value &"月请假单数据"	
		e.Form.Controls("计算差旅单").Text="计算" & e.Form.Controls("sYear").Value &"年"& e.Sender.Value &"月差旅单数据"	
		
	End Sub
	
	Public Sub 代表管理_销售月度考勤表_自动刷新_Click(ByVal e As Foxtable.ControlEventArgs)
		'开启或关闭自动刷新
		If e.Sender.text = "开启自动刷新"
			e.Form.TimerEnabled = true
			e.Sender.text = "关闭自动刷新"
		else
			e.Form.TimerEnabled = False
			e.Sender.text = "开启自动刷新"
		End If
		
	End Sub
	
	Public Sub 代表管理_销售月度考勤表_CheckBox1_ValueChanged(ByVal e As Foxtable.ControlEventArgs)
		' Exactly one pair is enabled at a time: buttons 1 and 3 when the box is checked,
		' otherwise buttons 2 and 4.
		If e.Sender.value=1 then
			e.Form.Controls("button1").Enabled = True
			e.Form.Controls("button3").Enabled = True
			e.Form.Controls("button2").Enabled = False 
			e.Form.Controls("button4").Enabled = False 					
		Else 
			e.Form.Controls("button2").Enabled = True
			e.Form.Controls("button4").Enabled = True
			e.Form.Controls("button1").Enabled = False 
			e.Form.Controls("button3").Enabled = False 				
		End If
	End Sub
	
	Public Sub 代表管理_销售月度考勤表_打开_Click(ByVal e As Foxtable.ControlEventArgs)
		Forms("代表管理_销售月度考勤表").Show()
	End Sub
	
	Public Sub 市场安排_总览_市场分配_筛选_TextChanged(ByVal e As Foxtable.ControlEventArgs)
		Dim s = e.Sender.text
		' Filters a table on another form, named explicitly, rather than this form's own table.
		Tables("劳资人事_市场分配_Table1").Filter =" 市场负责员工 like '%"+Replace(s, "'", "''") +"%' "
	End Sub
	
	Public Sub 代表管理_销售员信息_WH_V2_重置_Click(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Controls("工号").text = ""
		e.Form.Controls("区域").text = ""
		e.Form.Controls("医院").text = ""
	End Sub
	
End Module
