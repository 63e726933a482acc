' Form and control event handlers that load, filter, group and export Foxtable tables. Most
' handlers find their grid by appending "_Table1" (or another suffix) to the calling form's name,
' so they only work on forms whose tables follow that naming. Some handlers set Filter, which acts
' on rows already in memory. Others set DataTable.LoadFilter and then call Load, which re-reads
' rows from the data source. One handler passes field mappings to a quick-search form through Vars
' before opening it. With Option Compare Text, string = and Like comparisons ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
    Public Sub AeMksf71d3vEO9gih(ByVal e As Foxtable.FormEventArgs)
        ' The area table is loaded only when it is not already present, so reopening the form does
        ' not reload it.
        If Not DataTables.Contains("基础档案_行政区域") Then
            DataTables.Load("基础档案_行政区域")
        End If
        Dim trv As WinForm.TreeView = e.Form.Controls("TreeView1")
        ' Builds a four-level tree from the 国, 省, 市 and 县 columns.
        trv.BuildTree("基础档案_行政区域", "国|省|市|县", "", "")
        ' Redraw is suspended while every node is relabelled, and resumed afterwards.
        trv.StopRedraw()
        For Each nd As WinForm.TreeNode In trv.AllNodes
            ' The label is the area code followed directly by the area name. The code is also
            ' stored in Name so that nodes can be looked up by code.
            nd.Text = nd.DataRow("地区编码") & "" & nd.DataRow("地区名称")
            nd.Name = nd.DataRow("地区编码")
        Next
        trv.ResumeRedraw()
        trv.Nodes(0).Expand()
    End Sub

    Public Sub AhRv0uatBcIpZyhT4(ByVal e As Foxtable.ControlEventArgs)
        '生效
        Dim oTable As Foxtable.Table = Tables("薪资模块_薪资变更管理_Table1")
        ' If any row has an empty personType, the handler clicks button9 and then button6 once and
        ' stops scanning before it groups.
        For Each oRow As Row In oTable.Rows
            If oRow("personType") = "" Then
                e.Form.Controls("button9").performClick()
                e.Form.Controls("button6").performClick()
                Exit For
            End If
        Next
        ' Three sum groups are added: changeType, company and personType. The loop below treats
        ' level 0 as personType, level 1 as company and level 2 as changeType. It reads each
        ' group's value back from the status column.
        oTable.SubtotalGroups.Clear()
        oTable.GroupAboveData = True
        oTable.TreeVisible = True
        oTable.SpillNode = True
        Dim Gp As SubtotalGroup
        '设置一个分组
        Gp = New Foxtable.SubtotalGroup
        Gp.Aggregate = AggregateEnum.Sum
        Gp.GroupOn = "changeType"
        Gp.Caption = "{0}"
        oTable.SubtotalGroups.Add(Gp)
        '再设置一个分组
        Gp = New Foxtable.SubtotalGroup
        Gp.Aggregate = AggregateEnum.Sum
        Gp.GroupOn = "company"
        Gp.Caption = "{0}"
        oTable.SubtotalGroups.Add(Gp)

        Gp = New Foxtable.SubtotalGroup
        Gp.Aggregate = AggregateEnum.Sum
        Gp.GroupOn = "personType"
        Gp.Caption = "{0}"
        oTable.SubtotalGroups.Add(Gp)
        oTable.Subtotal()

        Dim r As Row
        ' Rows.Count(True) and Rows(i, True) include the group rows that Subtotal inserted.
        For i As Integer = 0 To oTable.Rows.Count(True) - 1
            r = oTable.Rows(i, True)
            If (r.IsGroup) Then
                ' Locals declared inside a VB loop keep their values across iterations. A level-1
                ' or level-2 row therefore reuses the personType and cpny set by the group rows
                ' above it, because GroupAboveData puts each parent before its children.
                Dim oper As String
                Dim personType As String
                Dim cpny As String
                If r.Level = 0 Then
                    personType = r("status")
                    ' Replaces the caption with a head count and a paymentBasicChange total, each
                    ' computed from the table with matching criteria.
                    r("status") = "【" & personType & "】人数合计:" & oTable.Compute("count(personType)", "personType ='" & personType & "'") & "人;"
                    r("status") = r("status") & "      调整金额合计为:" & oTable.Compute("sum(paymentBasicChange)", "personType ='" & personType & "'") & "元"
                ElseIf r.Level = 1 Then
                    cpny = r("status")
                    r("status") = "【" & cpny & "】中【" & personType & "】人数合计:" & oTable.Compute("count(personType)", "company = '" & cpny & "' And personType ='" & personType & "'") & "人"
                    r("status") = r("status") & "      调整金额合计为:" & oTable.Compute("sum(paymentBasicChange)", "company = '" & cpny & "' And personType ='" & personType & "'") & "元"
                ElseIf r.Level = 2 Then
                    oper = r("status")
                    r("status") = "【" & cpny & "】中【" & personType & "】变更类型为【" & oper & "】人数合计:" & oTable.Compute("count(personType)", "changeType = '" & oper & "' and company = '" & cpny & "' And personType ='" & personType & "'") & "人"
                    r("status") = r("status") & "      调整金额合计为:" & oTable.Compute("sum(paymentBasicChange)", "changeType = '" & oper & "' and company = '" & cpny & "' And personType ='" & personType & "'") & "元"
                End If
            End If
        Next
    End Sub

    Public Sub Aco5H3oudecaq96Fm(ByVal e As Foxtable.ControlEventArgs)
        '上一条
        If Tables(e.Form.Name & "_Table1").Current Is Nothing OrElse Tables(e.Form.Name & "_Table1").Position <= 0 Then Exit Sub
        Tables(e.Form.Name & "_Table1").Position = Tables(e.Form.Name & "_Table1").Position - 1
        Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub

    Public Sub AKmYr90wAG3WZ3Mpf(ByVal e As Foxtable.ControlEventArgs)
        '查询
        Tables(e.Form.Name & "_Table1").Filter = "  员工编号  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 员工姓名  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 公司邮箱  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'    "
    End Sub

    Public Sub AghCId6PHdxTf9gTM(ByVal e As Foxtable.ControlEventArgs)
        'Page_PageShown
        e.Form.Controls("屏蔽离职销售员").checked = False
        ' Loads only active sales staff from the source and sorts them by name in descending
        ' order.
        Tables(e.Form.Name & "_Table33").DataTable.LoadFilter = " 职员身份= '销售' and 雇佣状态='在职' "
        Tables(e.Form.Name & "_Table33").DataTable.Load()
        Tables(e.Form.Name & "_Table33").RepeatFilter("员工姓名")
        Tables(e.Form.Name & "_Table33").Sort = "员工姓名 desc"

        ' The second table is limited to rows with a null id.
        Tables(e.Form.Name & "_Table44").Filter = "id is null"
    End Sub

    Public Sub ABPmzFQXiTvZYFK7W(ByVal e As Foxtable.ControlEventArgs)
        '查询
        If e.Form.Controls("日期").value Is Nothing Then
            MsgBox("请选择日期")
        Else
            Tables(e.Form.Name & "_Table1").Filter = "提交日期 = '" & e.Form.Controls("日期").value & "'"
            Tables(e.Form.Name & "_Table1").Sort = "工单创建人,提交日期 desc"
            Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
        End If
    End Sub

    Public Sub AgLFv5mKk8ErR4iO8(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AtbwfzUFSa9Z1vpEo(ByVal e As Foxtable.ControlEventArgs)
        '搜索
        Dim sValue As String = EscapeLikeFilterText(e.Sender.text)
        Dim strFilter As String
        Dim aFields() As String = {"员工姓名", "员工编号", "公司邮箱"}
        For Each strName As String In aFields
            strFilter = strFilter & " or " & strName & " like '%" & sValue & "%'"
        Next
        ' Strips the leading " or ". For example, " or 员工姓名 like '%张%' ..." trims to "or ...",
        ' then loses "o" and then "r". The trailing "'" stops any trimming at the end.
        strFilter = strFilter.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = strFilter
    End Sub

    Public Sub A0h04E0EK68PYWPNy(ByVal e As Foxtable.ControlEventArgs)
        'ValueChanged
        Dim Value As Date = e.Sender.Value
        ' Any date before 2000-01-01 is cleared to Nothing.
        If Value < #01/01/2000# Then e.Sender.Value = Nothing
    End Sub

    Public Sub A0OXAVMJEJkSJFEyz(ByVal e As Foxtable.ControlEventArgs)
        'ValueChanged
        '1.设置日期时间控件只能选择年月
        Dim Value As Date = e.Sender.Value
        ' Snaps the chosen date to the last day of its month, so 2021-02-10 becomes 2021-02-28. If
        ' the assignment raises ValueChanged again, the month-end date maps to itself.
        If Value > #01/01/2000# Then e.Sender.Value = New Date(Value.Year, Value.Month, Date.DaysInMonth(Value.Year, Value.Month))
    End Sub

    Public Sub AHC08JKZCBttJKuqt(ByVal e As Foxtable.FormEventArgs)
        Dim oTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Shows the three ratio columns as percentages with one decimal place, so 0.125 displays
        ' as 12.5%.
        oTable.DataTable.DataCols("去年计划完成率").SetFormat("0.0%")
        oTable.DataTable.DataCols("今年同比去年计划增长").SetFormat("0.0%")
        oTable.DataTable.DataCols("今年同比去年实际增长").SetFormat("0.0%")

        ' Registers four named styles, each pairing white with one colour, for later use by name.
        oTable.DataTable.AddUserStyle("很低", System.Drawing.Color.White, System.Drawing.Color.Red)
        oTable.DataTable.AddUserStyle("低", System.Drawing.Color.White, System.Drawing.Color.Coral)
        oTable.DataTable.AddUserStyle("高", System.Drawing.Color.White, System.Drawing.Color.Green)
        oTable.DataTable.AddUserStyle("很高", System.Drawing.Color.White, System.Drawing.Color.SpringGreen)

    End Sub

    Public Sub A6E3nYYxh1bZIVdYI(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2018)
    End Sub

    Public Sub AuPxenGS9YkuKEhMc(ByVal e As Foxtable.ControlEventArgs)
        Dim oTable As Foxtable.Table = Tables(e.Form.Name & "_Table3")
        ' Loads import log rows, newest first, only when the selected tab is the upload-record
        ' page.
        If e.Sender.SelectedPage.Text = "电子监管码上传记录" Then
            oTable.DataTable.LoadFilter = "操作内容 = '导入了电子监管码'"
            oTable.DataTable.Load()
            oTable.Sort = "操作时间 desc"
        End If
    End Sub

    Public Sub Azbb8a89Ka7lnpEbu(ByVal e As Foxtable.DropListViewRowEventArgs)
        'DropListView_RowSelect
        e.Add = False
    End Sub

    Public Sub Avl5YD3iWm9E4CUjV(ByVal e As Foxtable.ControlEventArgs)
        'OkButton_Click
        Tables(e.Form.Name & "_Table1").Filter = "is_default = 0 and (staff_id <> staffId or staffId is null)"
    End Sub

    Public Sub A8t5UhISzm7wjIHv7(ByVal e As Foxtable.ControlEventArgs)
        'OkButton_Click
        Dim strFilter As String
        Dim strValue1 As String
        Dim strValue2 As String
        Dim strValue3 As String

        strValue2 = e.Form.Controls("y").Value
        strValue1 = e.Form.Controls("m").Value
        strValue3 = e.Form.Controls("parm").Text
        ' Year and month come from the y and m controls, with quotes doubled. The a., d. and h.
        ' prefixes are passed as-is to the data source query.
        strFilter = "a.beDel=0 and a.belongedYear='" & Replace(strValue2, "'", "''") & "' and a.belongedMonth='" & Replace(strValue1, "'", "''") & "' "
        ' The name clause on realname or fullName is added only when the parm text is non-empty.
        If strValue3 <> "" Then
            strValue3 = Replace(strValue3, "'", "''")
            strFilter = strFilter & " and (d.realname like '%" & strValue3 & "%' or h.fullName like '%" & strValue3 & "%' ) "
        End If

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = strFilter
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub AGpnejvERva4PwPP1(ByVal e As Foxtable.ControlEventArgs)
        'OkButton_Click
        Dim dlg As New SaveFileDialog                 '创建保存对话框
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            Dim SaveFlag As New SaveExcelFlags        '创建设置标记类
            SaveFlag.RowNumber = True                 '自动添加行号
            SaveFlag.CellStyle = True
            ' Exports only visible rows, with row numbers and cell styles, to a sheet named 周汇报统计,
            ' then opens the saved file.
            SaveFlag.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "周汇报统计", SaveFlag)      '保存文件到指定的文件
            Dim oPro As New Foxtable.Process()
            oPro.File = dlg.FileName
            oPro.Start()
        End If
    End Sub

    Public Sub AHuW4LACqAje7x8Wf(ByVal e As Foxtable.ControlEventArgs)
        '小计
        Dim oTable As Foxtable.Table = Tables("薪资模块_查看其他代扣汇总数据_Table1")
        oTable.SubtotalGroups.Clear()
        oTable.GroupAboveData = True
        oTable.TreeVisible = True
        oTable.SpillNode = True
        Dim Gp As SubtotalGroup
        Gp = New Foxtable.SubtotalGroup
        Gp.Aggregate = AggregateEnum.Sum
        Gp.GroupOn = "其他代扣类型"
        ' One group by deduction type, with each caption reading "<type> 小计" and summing the
        ' deduction amount.
        Gp.TotalOn = "其他代扣金额"
        Gp.Caption = "{0} 小计"
        oTable.SubtotalGroups.Add(Gp)
        oTable.Subtotal()
    End Sub

    Public Sub AU4Fxb9LOBXrUnSnh(ByVal e As Foxtable.ControlEventArgs)
        ' Stops the form timer and shows 暂停 in textBox1 as the paused state.
        e.Form.TimerEnabled = False
        e.Form.Controls("textBox1").text = "暂停"
    End Sub

    Public Sub ADLNXheERQHajoHwr(ByVal e As Foxtable.ControlEventArgs)
        '合计
        Dim oTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Adds the Integer totalNum and totalPrice columns on first use, so repeated clicks only
        ' recompute them.
        If oTable.Cols.Contains("totalNum") Then Else oTable.DataTable.DataCols.Add("totalNum", GetType(Integer))
        If oTable.Cols.Contains("totalPrice") Then Else oTable.DataTable.DataCols.Add("totalPrice", GetType(Integer))
        For Each r As Row In oTable.Rows
            ' totalNum is consultNum plus renewNum, and totalPrice is totalNum times price. For
            ' example, 3 + 2 = 5 and 5 × 50 = 250.
            r("totalNum") = r("consultNum") + r("renewNum")
            r("totalPrice") = r("totalNum") * r("price")
        Next
    End Sub

    Public Sub AgnLICVRMQuKdsWjr(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Controls("办事处名称").text = ""
    End Sub

    Public Sub AdQulAA6VekQ54Q9B(ByVal e As Foxtable.ControlEventArgs)
        '快速查询人员
        If e.Form.Controls("操作").text = "新增" Then

        Else
            Dim accountId As Integer = e.Form.Controls("id").value
            If Functions.Execute("是否有修改密码权限", accountId) Then
            Else
                MsgBox("您没有权限")
                Exit Sub
            End If

        End If
        Vars("通用模块_传递窗口名称") = e.Form.Name
        ' Source fields and receiving controls are "|"-separated lists paired by position: 员工编号
        ' goes to accountManagerId and 员工姓名 to accountManagerName.
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "accountManagerId|accountManagerName"
        Forms("通用模块_人员信息_快速查询").Open()
    End Sub

    Public Sub AohYH5aE4TYY1QtO3(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2019)
    End Sub

    Public Sub ATlpp5O6yOR3fB3hx(ByVal e As Foxtable.ControlEventArgs)
        ' Reloads from the source only rows whose b.moneyBeClear is 0.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "b.moneyBeClear =0 "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub AM2guuTbd3oMrAiCP(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub ASknem2JbtxmaUqDA(ByVal e As Foxtable.ControlEventArgs)
        ' Rejects unsaved edits to the current customer row before closing.
        Tables("基础档案_终端客户").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub AlS32r8lhAVdccpL9(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_table1").Current Is Nothing Then
            MessageBox.Show("没有可供删除的数据行!")

        Else

            ' Deletes only after OK and saves at once, so the deletion reaches the data source.
            Dim Result As DialogResult = MessageBox.Show("确认删除?", "确认", MessageBoxButtons.OKCancel)

            If Result = DialogResult.OK Then
                Tables(e.Form.Name & "_table1").Current.Delete()
                Tables(e.Form.Name & "_table1").Save()
            End If

        End If
    End Sub

    Public Sub AVkRCnHrVHowgPvaG(ByVal e As Foxtable.ControlEventArgs)
        ' Trims the text and removes every 省 and 市 character, so " 广东省广州市 " becomes "广东广州".
        e.Sender.text = e.Sender.text.trim().replace("省", "").Replace("市", "")
    End Sub

End Module
