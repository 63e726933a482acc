' Event handlers for Foxtable forms and controls. The expense form's Load copies the current row
' of 内勤模块_费用计算_维护费管理_Table1 into same-named controls, then locks them. Another Load filters and
' loads the form's own table and adds a row style. A list handler turns a frequency choice into a
' month count and an icon. A GotFocus handler writes selection settings into OO_00oOO.Vars and
' then opens a multi-select form. A drop handler limits list size and blocks duplicates. Option
' Compare Text makes the "=" string comparisons below case-insensitive.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
    '--------------------------------------------------------------------------------------
	'内勤模块_费用计算_维护费_Form3窗体的Load事件
	Public Sub AnjlAGRR2PgX71mfS(ByVal e As Foxtable.FormEventArgs)
		' Each control takes the matching column of the table's current row, so the table must
		' have a current row when this form loads, and every control name must exist on the form.
		e.Form.Controls("区域").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("区域")
		e.Form.Controls("变更记录").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("变更记录")
		e.Form.Controls("办事处名称").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("办事处名称")
		e.Form.Controls("备注").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("备注")
		e.Form.Controls("差旅费").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("差旅费")
		e.Form.Controls("城市").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("城市")
		e.Form.Controls("代表工号").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("代表工号")
		e.Form.Controls("代表姓名").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("代表姓名")
		e.Form.Controls("电话费").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("电话费")
		e.Form.Controls("非凭卡消费金额").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("非凭卡消费金额")
		e.Form.Controls("负责人工号").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("负责人工号")
		e.Form.Controls("负责人姓名").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("负责人姓名")
		e.Form.Controls("合计").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("合计")
		e.Form.Controls("卡号").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("卡号")
		e.Form.Controls("扣款").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("扣款")
		e.Form.Controls("年").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("年")
		e.Form.Controls("培训费用").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("培训费用")
		e.Form.Controls("其他").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("其他")
		e.Form.Controls("百分比").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("百分比")
		e.Form.Controls("上月扣款").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("上月扣款")
		e.Form.Controls("维护费_办事处房租").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("维护费_办事处房租")
		e.Form.Controls("市内交通").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("市内交通")
		e.Form.Controls("维护费_办事处其他费用").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("维护费_办事处其他费用")
		e.Form.Controls("维护费_市场维护费").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("维护费_市场维护费")
		e.Form.Controls("信息费").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("信息费")
		e.Form.Controls("医院").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("医院")
		e.Form.Controls("月").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("月")
		e.Form.Controls("月份").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("月份")
		e.Form.Controls("财务专员备注").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("财务专员备注")
		e.Form.Controls("出纳实际支付").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("出纳实际支付")
		e.Form.Controls("二级财务专员审核").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("二级财务专员审核")
		e.Form.Controls("单据张数").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("单据张数")
		e.Form.Controls("一级营销中心审核").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("一级营销中心审核")
		e.Form.Controls("三级财务主管审核").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("三级财务主管审核")
		e.Form.Controls("营销中心备注").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("营销中心备注")
		e.Form.Controls("原报销金额").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("原报销金额")
		e.Form.Controls("上月扣款").text=OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("上月扣款")
		' Button6 is disabled only for rows whose 状态 is 已审; for any other status it keeps its
		' designer state.
		If OO_00oOO.Tables("内勤模块_费用计算_维护费管理_Table1").Current("状态")="已审" Then
			e.Form.Controls("Button6").enabled=false
		End If
		
		
		' This list holds every field filled above except 变更记录, so that control stays editable
		' while all the others become read-only.
		Dim array()As String = {"办事处名称","备注","差旅费","城市","代表工号","代表姓名","电话费","非凭卡消费金额","负责人工号","负责人姓名","合计","卡号","扣款","年","培训费用","其他","百分比","区域","上月扣款","市内交通","维护费_办事处房租","维护费_办事处其他费用","维护费_市场维护费","信息费","医院","月","月份","财务专员备注","出纳实际支付","单据张数","二级财务专员审核","三级财务主管审核","一级营销中心审核","营销中心备注","原报销金额"}		
		Dim strs as String
		For Each strs In array
			e.Form.Controls(strs).Enabled=false
		Next
		' These four buttons are disabled whatever the status, unlike Button6.
		e.Form.Controls("Button1").Enabled = false
		e.Form.Controls("Button4").Enabled = false
		e.Form.Controls("Button2").Enabled = false
		e.Form.Controls("Button3").Enabled = false
	End Sub
    '--------------------------------------------------------------------------------------
    
	
		
	'内勤模块_代表管理_生日维护 添加标准的Click事件
	Public Sub ADbeca2osvnB8lJ1t(ByVal e As Foxtable.ControlEventArgs)
		OO_00oOO.Forms("代表管理_二号单添加标准").Show(Integer.MaxValue,Integer.MaxValue)
	End Sub
    
    
    
	
	'Form1_Form窗体的Load事件
	Public Sub AH3F8ZBQxLS0KaY8H(ByVal e As Foxtable.FormEventArgs)
		' The table name is built as "<form name>_Table1", so this handler serves any form that
		' follows that naming. LoadFilter is set before Load so the load uses it, which brings in
		' only rows whose _Identify is not null.
		OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
		OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load
		' Adds a user style named 当前行 with red and black colours, then makes it bold.
		OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("当前行",System.Drawing.Color.Red,System.Drawing.Color.Black)
		OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("当前行").FontBold=True
	End Sub
	
	'会议室预约_ListView1列表框选择值更改后的事件
	Public Sub AN4Ue1Mdci7arLjDt(ByVal e As Foxtable.ControlEventArgs)
		Dim freq as integer
		' Empty text sets the month count to 0 and leaves keepFreqIcon as it was.
		If e.Sender.text = "" Then
		    e.Form.Controls("keepFreqMonth").value = 0
		ElseIf e.Sender.text.StartsWith("1年") Then
			e.Form.Controls("keepFreqMonth").value = 12
			e.Form.Controls("keepFreqIcon").text = "★"
		Else
		    ' Only the first character is converted to Integer: "3个月" gives 3 and the ▲ icon.
		    ' Counts other than 1, 2, 3 or 6 set the month value but leave the icon unchanged.
		    freq = e.Sender.text.SubString(0,1)
		    e.Form.Controls("keepFreqMonth").value = freq
			If freq = 1 Then
				e.Form.Controls("keepFreqIcon").text = "◆"
			ElseIf freq = 2 Then
				e.Form.Controls("keepFreqIcon").text = "■"
			ElseIf freq = 3 Then
				e.Form.Controls("keepFreqIcon").text = "▲"	
			ElseIf freq = 6 then
				e.Form.Controls("keepFreqIcon").text = "●"
			End If		
		End If
	End Sub
	
	'内勤模块_代表基础资料_代表轮岗记录_代表轮岗记录添加 员工姓名的GotFocus事件
	Public Sub AXQ2kY4W16rfUAP4Q(ByVal e As Foxtable.ControlEventArgs)
		' All of these Vars are written before Show is called, so the selection form is opened
		' with its settings already in place. Query fields are comma-separated, headers alternate
		' name|width, and picked values are joined with ",".
		OO_00oOO.Vars("窗口传递查询字段") = "员工编号,员工姓名"
		OO_00oOO.Vars("窗口传递显示字段表头") = "员工编号|100|员工姓名|100"
		OO_00oOO.Vars("窗口传递查询条件") = " 雇佣状态='在职' "
		OO_00oOO.Vars("通用模块_传递窗口名称") = e.Form.Name
		OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
		OO_00oOO.Vars("通用模块_传递控件接收字段") = "抄送人工号|抄送人姓名"
		OO_00oOO.Vars("通用模块_传递多选分割符") = ","
		OO_00oOO.Vars("窗口传递数据表名") = "基础档案_员工"
		OO_00oOO.Forms("实验记录本_通用_数据多选").Show(200,200)
	End Sub

	'数据挂载区的DropListView事件
	Public Sub AsCfVNcGEiH1TLMrG(ByVal e As Foxtable.DropListViewRowEventArgs)	
		With DirectCast(e.Sender, Foxtable.WinForm.ListView)
			' The 20-row limit applies only to drops from another list, so rows can still be
			' reordered within a full list.
			If .Rows.Count >= 20 AndAlso e.Source.Name <> .Name Then
				MessageBox.Show("最多添加20个菜单!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
				e.cancel = True
				Return
			Else
				' When the drag comes from ListView1, the row is kept there, so ListView1 acts as
				' a source to copy from.
				If e.Source.Name = "ListView1" Then
					e.Delete = False
				End If
				Dim r As Foxtable.WinForm.ListViewRow = e.Source.Rows(e.OLDIndex)
				' Duplicates are matched on row text and checked only for cross-list drops;
				' cancelling stops the row from being added.
				If e.Source.Name <> e.Sender.Name Then
					If e.Sender.Rows.Contains(r.Text) Then
						MessageBox.Show("已存在该菜单!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
						e.cancel = True
					End If
				End If	
			End If
		End With
	End Sub
	

End Module
