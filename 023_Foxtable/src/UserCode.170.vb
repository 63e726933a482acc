' Event handlers for Foxtable windows, run by button clicks, text changes, tree selections and
' form loads. They read control values and the current row of tables named after the form (form
' name plus "_Table1" or "_Table2"), then filter, load, save, export or print data. Some handlers
' pass a value to the next window through the shared Vars collection before showing it, so the
' target must read that var when it opens, as the form-load handler here does with "窗口传递参数数字".
' Option Compare Text makes the string comparisons below case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode


	Public Sub Afx8QcRwKsKneoMbs(ByVal e As Foxtable.ControlEventArgs)
		Dim days As Integer = e.Form.Controls("standardDay").Value
		' AndAlso stops at the first false test, so blank text is rejected before it is converted
		' for the ">= 0" test, and a zero day count never reaches the division. Example: text 30
		' with standardDay 20 gives 30 / 20 = 1.5.
		If days > 0 AndAlso e.Sender.Text <> "" AndAlso e.Sender.Text >= 0 Then
			e.Form.Controls("commissionRatio").Value = Math.Round(e.Sender.Text / days, 2)
		End If
	End Sub

	Public Sub A9cHarHu9qXQq7b1l(ByVal e As Foxtable.ControlEventArgs)
		Dim dlg As New SaveFileDialog
		dlg.Filter = "Excel文件|*.xls"
		If dlg.ShowDialog = DialogResult.OK Then

			Dim f As New SaveExcelFlags
			f.RowNumber = True	 	 '写入行号
			f.CellStyle = True	 	 '导入样式
			f.VisibleOnly = True	 	 '仅输出可见行 
			' The flags add row numbers, keep cell styles and write only visible rows, so rows
			' hidden by the table's current filter are left out of the file.
			Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", f)

			'导出后自动打开
			Dim p As New Foxtable.Process
			' The saved file is opened with whatever program the system associates with .xls.
			p.File = dlg.FileName
			p.Start()

		End If
	End Sub


	Public Sub AAZ8bPgc5989fgOUc(ByVal e As Foxtable.ControlEventArgs)

		'在不同窗口间传递参数，用于在已打开的窗口中定位记录
		Vars("通用模块_传递窗口名称") = "劳资模块_人员档案_新增员工"
		' The three vars are set before the picker opens so that it knows which window to write
		' back to, which source field to read and which control field receives the value.
		Vars("通用模块_传递数据来源字段") = "部门代码"
		Vars("通用模块_传递控件接收字段") = "所属部门代码"

		Forms("通用模块_组织架构_选择").Open()
	End Sub


	Public Sub A0C9ij7BHVNPlNvJ4(ByVal e As Foxtable.ControlEventArgs)
		'设置窗口传递参数数字
		Vars("窗口传递参数数字") = e.Form.Controls("id").value

		'显示窗口
		Forms("销售模块_畅皓库存卡片_添加三级分销关联").Show()
	End Sub

	Public Sub A40LPXqTcfyQ9hpAL(ByVal e As Foxtable.TreeViewEventArgs)
		Dim t As Table = Tables(e.Form.Name & "_Table1")
		' Tree levels 0, 1 and 2 map to province, city and fullname by array index.
		Dim f() As String = {"province", "city", "fullname"}
		' Single quotes in the value are doubled so the value stays inside the filter literal,
		' e.g. O'Hara becomes 'O''Hara'.
		If e.Node.Level < 2 Then  '非末级节点，精确匹配
			t.Filter = f(e.Node.Level) & " = '" & CStr(e.Node.DataRow(f(e.Node.Level)) & "").Replace("'", "''") & "'"
		Else '末级节点，模糊匹配
			' Leaf nodes match anywhere in fullname through the % wildcards.
			t.Filter = f(e.Node.Level) & " like '%" & CStr(e.Node.DataRow(f(e.Node.Level)) & "").Replace("'", "''") & "%'"
		End If
	End Sub

	Public Sub Ab0ECzsRJ2zvpfU4P(ByVal e As Foxtable.ControlEventArgs)
	End Sub

	Public Sub ARztqQtq64eH3DLel(ByVal e As Foxtable.FormEventArgs)
		Dim cp As System.String
		Dim cj As System.Int32

		' The id arrives through the shared var that other handlers set just before showing a
		' window.
		Dim ic As Integer = CInt(Foxtable.OO_00oOO.Vars.Var("窗口传递参数数字"))
        e.Form.Controls("wId").value = ic
        Dim t As Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Only rows for this id with a positive quantity are loaded.
        t.DataTable.LoadFilter = "a.cInvNum> 0 and a.wId =" & ic
        t.DataTable.Load()

        ' da and ds are parallel arrays, so the caption for da(m) is ds(m); both must keep the
        ' same length and order.
        Dim da() As String = {"cInvName", "cInvStd", "cInvUnit", "cInvNum", "beBatch", "factoryName", "batchNum", "enabledDate", "place", "alias", "inspectionStatus"}
        Dim ds() As String = {"物料名称", "规格", "主单位", "数量", "是否批次相关", "生产厂家", "批号", "有效期", "存放位置", "别名", "质检状态"}
        For m As Integer = 0 To da.Length - 1
            t.Cols(da(m)).Caption = ds(m)
        Next
        ' BuildHeader is called after the captions are set so the header shows them.
        t.DataTable.BuildHeader()
        t.DataTable.DataCols("cInvNum").SetFormat("0.000000")
        ' The added column is filled by the loop below.
        t.DataTable.DataCols.Add("是否已调用", GetType(String))

		t.DataTable.AddUserStyle("待验未放行", Color.Yellow, Color.Black)
		t.DataTable.AddUserStyle("合格已放行", Color.Green, Color.Black)
		t.DataTable.AddUserStyle("不合格不放行", Color.Red, Color.Black)

		Dim dt_sub As Foxtable.DataTable = Foxtable.OO_00oOO.DataTables("物料管理子表")
		' A row is marked "是" only when the sub table holds a row with the same material number
		' and batch number.
		For Each r As Foxtable.Row In t.Rows
			cj = CInt(r("cInvId"))
			cp = CStr(r("batchNum"))
			If dt_sub.Find("物料编号=" & cj & " and 批号 ='" & (cp & "").Replace("'", "''") & "'") IsNot Nothing Then
				r("是否已调用") = "是"
			End If
		Next
		t.DataTable.AddUserStyle("已调用", Color.Lime, Color.Black)
	End Sub

	Public Sub AzbxF7SbQswOOb9Lf(ByVal e As Foxtable.ControlEventArgs)
		Dim days As Integer = e.Form.Controls("standardDay").Value
		If days > 0 AndAlso e.Sender.Text <> "" AndAlso e.Sender.Text >= 0 Then
			e.Form.Controls("commissionRatio3").Value = Math.Round(e.Sender.Text / days, 2)
		End If
	End Sub

	Public Sub AcauV0WgW5N12nEuG(ByVal e As Foxtable.ControlEventArgs)
		Dim step14Date As Date

		step14Date = Tables("G劳资模块_销售离职流程表_Table2").Current("节点14完成日期")
		' A completion date on or before 1/1/2000 counts as "step not done", which also covers an
		' empty date.
		If step14Date.Date <= #1/1/2000# Then
			MsgBox("第14步完成后才能打印")
			Exit Sub
		End If

		Dim strPath As String = Foxtable.OO_00oOO.ProjectPath & "Attachments\销售人员离职结算单模板.doc"
		' The .doc and .pdf outputs share one name built from the current row's job number and
		' name, so printing the same person again reuses those paths.
		Dim strName As String = Foxtable.OO_00oOO.ProjectPath & "Reports\销售员离职流程表_" & Tables("G劳资模块_销售离职流程表_Table2").Current("工号") & "_" & Tables("G劳资模块_销售离职流程表_Table2").Current("姓名") & ".doc"
		Dim strName2 As String = Foxtable.OO_00oOO.ProjectPath & "Reports\销售员离职流程表_" & Tables("G劳资模块_销售离职流程表_Table2").Current("工号") & "_" & Tables("G劳资模块_销售离职流程表_Table2").Current("姓名") & ".pdf"

        Dim Rp As WordReport

        Rp = New WordReport(Tables("G劳资模块_销售离职流程表_Table2"), strPath, strName)
        Dim step12Date As Date

        step12Date = Tables("G劳资模块_销售离职流程表_Table2").Current("节点12完成日期")
        ' If step 12 is not done, its placeholder is replaced with an empty string so the template
        ' marker does not appear in the output.
        If step12Date.Date > #1/1/2000# Then
            Rp.Replace("*节点12经办人*", Tables("G劳资模块_销售离职流程表_Table2").Current("节点12经办人"))
        Else
            Rp.Replace("*节点12经办人*", "")
        End If

        If step14Date.Date > #1/1/2000# Then
            Rp.Replace("*节点14经办人*", Tables("G劳资模块_销售离职流程表_Table2").Current("节点14经办人"))
        Else
            Rp.Replace("*节点14经办人*", "")
        End If

        ' Build fills the template, and the PDF is saved from that result before Quit closes the
        ' report.
        Rp.Build()
        Rp.SaveToPDF(strName2)
        Rp.Quit()

        Dim p As New Foxtable.Process
        p.File = strName2
        p.Start()
    End Sub

	Public Sub A8PlpfFppseq6YU1e(ByVal e As Foxtable.ControlEventArgs)
		Dim t As Table = Tables(e.Form.Name & "_Table2")
		t.DataTable.LoadFilter = "r.id is not null"
		t.DataTable.Load()
	End Sub

	Public Sub AFqFKdjKdMefoz9S5(ByVal e As Foxtable.ControlEventArgs)
		Dim t As Table = Tables(e.Form.Name & "_Table1")
		Dim t2 As Table = Tables(e.Form.Name & "_Table2")
		If t2.Current Is Nothing Then
			MsgBox("未选中数据")
			Exit Sub
		End If
		Dim tree1 As Foxtable.WinForm.TreeView = e.Form.Controls("treeview1")
		' Both keys are read before the row is deleted, because Current no longer holds that row
		' afterwards.
		Dim Keyid2 As Integer = t2.Current("sSiteId")
		Dim Keyid1 As Integer = t2.Current("id")
		' The function receives the record id, then the site id, then 0.
		Functions.Execute("变更存放位置", Keyid1, Keyid2, 0)

		t2.Current.Delete()
		' Table1 is reloaded so it shows the data as it stands after the change.
		t.DataTable.Load()
	End Sub

    Public Sub AEnghkF6CAniQXWiT(ByVal e As Foxtable.ControlEventArgs)
        Forms("商务模块_流向管理新_库存预警_畅皓").Show()
    End Sub

    Public Sub AYW1GXVl6QPiSjyQh(ByVal e As Foxtable.ControlEventArgs)
        '打开窗口
        Functions.Execute("打开窗口通用方法", "薪资模块_历史社保数据", 1)
    End Sub

    Public Sub ANmNF4lpsRA58MHUb(ByVal e As Foxtable.ControlEventArgs)
        ' Each failed check moves focus to the empty control and stops before any row is added.
        If e.Form.Controls("姓名").text = "" Then
            MessageBox.Show("姓名不可为空")
            e.Form.Controls("姓名").Select()
            Exit Sub
        End If
        If e.Form.Controls("关系").text = "" Then
            MessageBox.Show("关系不可为空")
            e.Form.Controls("关系").Select()
            Exit Sub
        End If    
        ' AddNew makes the new row Current, so the assignments below fill that row and Save writes
        ' it.
        Tables("劳资模块_人员档案_编辑员工_table1").AddNew
        Tables("劳资模块_人员档案_编辑员工_table1").Current("出生时间") = e.Form.Controls("出生时间").text
        Tables("劳资模块_人员档案_编辑员工_table1").Current("工作单位") = e.Form.Controls("工作单位").text
        Tables("劳资模块_人员档案_编辑员工_table1").Current("关系") = e.Form.Controls("关系").text
        Tables("劳资模块_人员档案_编辑员工_table1").Current("联系电话") = e.Form.Controls("联系电话").text
        Tables("劳资模块_人员档案_编辑员工_table1").Current("姓名") = e.Form.Controls("姓名").text
        Tables("劳资模块_人员档案_编辑员工_table1").Current("员工编号") = e.Form.Controls("员工编号").text
        Tables("劳资模块_人员档案_编辑员工_table1").Current("职务") = e.Form.Controls("职务").text
        Tables("劳资模块_人员档案_编辑员工_table1").Current.Save
        MessageBox.Show("保存成功")
        e.Form.Close
    End Sub

    Public Sub AyfuqWhaXv8N7k6Cu(ByVal e As Foxtable.ControlEventArgs)
        If Tables("V招聘模块_人事管理_岗位管理").current("岗位分组") is Nothing OR Tables("V招聘模块_人事管理_岗位管理").current("岗位分组") = "" Then
            MessageBox.Show("岗位分组不可为空!")
        ElseIf Tables("V招聘模块_人事管理_岗位管理").current("岗位名称") is Nothing OR Tables("V招聘模块_人事管理_岗位管理").current("岗位名称") = "" Then
            MessageBox.Show("岗位名称不可为空!")
        ElseIf Tables("V招聘模块_人事管理_岗位管理").current("所属部门") is Nothing OR Tables("V招聘模块_人事管理_岗位管理").current("所属部门") = "" Then
            MessageBox.Show("所属部门不可为空!不然发送录用通知缺字段")
        Else
            ' The select also counts the current row itself, so a count above 1 means another row
            ' has the same name, e.g. the current row plus one other gives 2 and the save is
            ' refused.
            Dim q1 As List(Of Foxtable.DataRow) = Tables("V招聘模块_人事管理_岗位管理").DataTable.Select("岗位名称='" & CStr(Tables("V招聘模块_人事管理_岗位管理").current("岗位名称") & "").Replace("'", "''") & "' ")

            If q1.Count > 1 Then
                MessageBox.Show("已有该岗位名称,岗位名称不可重复!")
            Else
                Tables("V招聘模块_人事管理_岗位管理").current.save
                ' After a successful save the table is made read-only and the form closes.
                Tables("V招聘模块_人事管理_岗位管理").AllowEdit=False
                e.Form.Close
            End If

        End If
    End Sub

    Public Sub AVFY5XV8WPbduRMGz(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.SelectedPage.text = "附件" Then
            ' Opening the attachments tab sets the marker to 1.
            e.Form.Controls("关联文件变更标记").text = 1
        End If
    End Sub

    Public Sub A2ur55HlKvJh50VlI(ByVal e As Foxtable.ControlEventArgs)
        ' Runs the other button's click handler instead of repeating its logic.
        e.Form.Controls("协调专员保存并提交2").performClick
    End Sub

    Public Sub AOdZR55JD0Dmt4NwY(ByVal e As Foxtable.ControlEventArgs)
        ' The current row's resourceId is passed to the operation-record window through the shared
        ' var.
        Foxtable.OO_00oOO.Vars.Var("窗口传递参数数字") = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Current("resourceId")
        Foxtable.OO_00oOO.Forms("质量报告书_操作记录").Show()
        Exit Sub
    End Sub

    Public Sub AjC2gFWtoK5Ncvaor(ByVal e As Foxtable.ControlEventArgs)
        ' Loads employees with no company mailbox who are still employed and whose number does not
        ' start with 1, in ascending number order.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 公司邮箱  is null  and 雇佣状态= '在职'  and 员工编号 not like '1%' "
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()
        e.Form.Controls("提示").text = "*当前检索列表为所有未分配邮箱人员"
    End Sub

	Public Sub AWl3WDovuXfbZSVgL(ByVal e As Foxtable.ControlEventArgs)
		'新建分组表
		Dim g As New GroupTableBuilder("销量统计表", DataTables("销售纯销表"))

		'添加分组列
		g.Groups.AddDef("终端医院")
		g.Groups.AddDef("终端科室")
		g.Groups.AddDef("库存点名称")
		g.Groups.AddDef("年")
		g.Groups.AddDef("月")
		g.Groups.AddDef("报销人")
		g.Groups.AddDef("报销人工号")
		g.Groups.AddDef("hospitalId")
		g.Groups.AddDef("officeId")
		g.Groups.AddDef("storageId")

		'添加求和列
		g.Totals.AddDef("纯销1号", False)
		g.Totals.AddDef("纯销2号", False)
		g.Totals.AddDef("纯销3号", False)
		g.Totals.AddDef("纯销4号", False)
		g.Totals.AddDef("纯销5号", False)

		' Only rows whose match result is "匹配成功" enter the grouped totals.
		g.Filter = "匹配结果 = '匹配成功'"
		'生成分组表
		g.Build()
		'绑定表格
		Tables(e.Form.Name & "_Table2").DataSource = DataTables("销量统计表")
	End Sub

	Public Sub ADVI9frSgXWghZhd0(ByVal e As Foxtable.ControlEventArgs)
		' The button's caption is used both in the prompt and as the name of the control to click,
		' so a control named exactly like the caption must exist.
		Dim result As DialogResult = MessageBox.Show("是否要【" & e.Sender.Text & "】？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
		If result = System.Windows.Forms.DialogResult.Yes Then
			e.Form.Controls(CStr(e.Sender.Text)).PerformClick()
		End If
	End Sub

	Public Sub A0jO6EatPWexsHuSv(ByVal e As Foxtable.ControlEventArgs)
        ' Nothing happens when no list item is selected.
        If e.Form.Controls("ListBox1").SelectedItem Is Nothing Then
			Exit Sub
        End If

        Dim p As New Foxtable.Process
		' The selected item is appended to a fixed web folder path and opened with the default
		' handler.
		p.File = "http://www.files-portal.example/WEB2015/sysfile/客户档案/" & e.Form.Controls("ListBox1").SelectedItem
		p.Start()
	End Sub


End Module
