' Event handlers for several Foxtable forms: they filter, load, sort or export grid tables, open
' other forms and hand values on through Foxtable.Vars. Most handlers find their grid by appending
' "_Table1" (or _Table2 to _Table4) to the name of the form that raised the event, so one handler
' serves any form named that way. The search handlers build filter strings from typed text. They
' double each single quote so the text stays inside a quoted literal. Option Compare Text makes
' the VB string comparisons here, such as <> "", = "全部" and <> "GUID", ignore case.
Option Compare Text

Partial Public Module UserCode

    Public Sub ApvRzLJFiVtrve0qy(ByVal e As Foxtable.ControlEventArgs)        '显示Form后发生
        ' Each unit of 畅迪1号 to 畅迪3号 adds 7 days, 畅迪4号 adds 14 and 畅迪5号 adds 21, counted from 日期.
        ' For example, 畅迪1号=2 and 畅迪4号=1 with the rest at 0 gives 2*7+1*14 = 28 days after 日期.
        e.Form.Controls("预计用药时间").value = e.Form.Controls("日期").value.adddays(e.Form.Controls("畅迪1号").value * 7 + e.Form.Controls("畅迪2号").value * 7 + e.Form.Controls("畅迪3号").value * 7 + e.Form.Controls("畅迪4号").value * 14 + e.Form.Controls("畅迪5号").value * 21)

    End Sub


    Public Sub A6VjyuO3MpDvwDnvL(ByVal e As Foxtable.ControlEventArgs)       '删除按钮单击事件
        ' Deletion needs a selected row. Without one, Current("姓名") in the prompt below has no row
        ' to read.
        If Foxtable.Tables("劳资模块_人员合同_合同管理_table1").Current Is Nothing Then
            MessageBox.Show("必须选中一条客户记录!")
            Exit Sub
        End If

        Dim h As DialogResult = MessageBox.Show("确认删除该" & Foxtable.Tables("劳资模块_人员合同_合同管理_table1").Current("姓名") & "吗?", "提示", _
                             MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If h = DialogResult.Yes Then        '确认要删除,调用删除方法
            '尝试删除
            Foxtable.Tables("劳资模块_人员合同_合同管理_table1").Current.Delete
            ' Save writes the deletion to the database, then Load(True) reloads the table under
            ' its current LoadFilter.
            Foxtable.Tables("劳资模块_人员合同_合同管理_table1").Save
            Foxtable.Tables("劳资模块_人员合同_合同管理_table1").DataTable.Load(True)
        End If
    End Sub


    Public Sub AAVzuOvqGaQh7P9Sb(ByVal e As Foxtable.ControlEventArgs)        '单击后发生
        Foxtable.Functions.Execute("自动同步打卡数据")

    End Sub


    Public Sub AH1QuiAayVSBXVBoW(ByVal e As Foxtable.ControlEventArgs)        '单击后发生

        Foxtable.Vars("窗口传递参数文本") = "新增"
        Foxtable.Forms("文档类目管理_新增").Show()

    End Sub


    Public Sub A2jPTLin1CHUu80cT(ByVal e As Foxtable.ControlEventArgs)        '获得焦点后发生

        e.Sender.ShowToolTip("例:XX银行XX省XX市分行XX支行")

    End Sub


    Public Sub A2WsDQvHOf1IT6LPV(ByVal e As Foxtable.ControlEventArgs)        '失去焦点后发生

        e.Sender.hideToolTip()

    End Sub


    Public Sub AVAfFLMCRixVUfdm2(ByVal e As Foxtable.ControlEventArgs)        '值改变后发生
        Dim para, status, archiveName, company As String

        ' Only the keyword has its quotes doubled, because it is placed inside Like '%...%'
        ' literals.
        para = Replace(e.Form.Controls("para").Value, "'", "''")
        status = e.Form.Controls("status").Value
        archiveName = e.Form.Controls("archiveName").Value
        company = e.Form.Controls("company").Value

        Dim filter As New List(Of String)        'filter存放筛选的关键字
        ' "1=1" keeps the joined filter valid when every input is empty, and in that case it
        ' matches all rows.
        filter.Add("1=1")
        '替代原来的按钮单击
        If para <> "" Then        '关键字
            Dim keyValueList As String() = New String() {"no", "responsibleStaffName", "recipientStaffName", "remarks", "content"}
            Dim filterList As New List(Of String)


            '所有字段筛选
            For Each key As String In keyValueList
                filterList.Add(key & " Like '%" & para & "%'")
            Next

            ' The keyword matches if any one of the five fields contains it, so those terms are
            ' ORed in parentheses before being ANDed with the rest. For para "abc" and status "x",
            ' the result is: 1=1 and (no Like '%abc%' OR ... OR content Like '%abc%') and
            ' status='x'.
            filter.Add("(" & String.Join(" OR ", filterList.ToArray()) & ")")
        End If
        If status <> "" Then
            filter.Add("status='" & status & "'")
        End If

        If archiveName <> "" Then
            filter.Add("archiveName ='" & archiveName & "'")
        End If
        If company <> "" Then
            filter.Add("company='" & company & "'")
        End If

        ' When checked, this keeps only rows whose responsible person has left or has a recorded
        ' resignation request.
        If e.Form.Controls("责任人异常").checked Then
            filter.Add("(雇佣状态='离职' or 提出离职时间 is not null) ")
        End If

        '根据窗口名称找表名
        foxtable.Tables(e.form.Name & "_Table1").Filter = String.Join(" and ", filter.ToArray())
        foxtable.Tables(e.form.Name & "_Table1").Sort = "orderno desc,no desc,createTime desc"
    End Sub


    Public Sub AL6Ro5PaD3ThSMIQh(ByVal e As Foxtable.ControlEventArgs)        '单击后发生
        Foxtable.Forms("办事处_房租计算_历史房租").Show()


    End Sub


    Public Sub AeTLRPqGhx2fYaHoQ(ByVal e As Foxtable.ControlEventArgs)        '值改变后发生

        ' This is a substring match on 市场负责员工. Empty text gives Like '%%', which shows every row
        ' with a non-null value.
        Foxtable.Tables("劳资人事_市场分配_Table1").Filter = " 市场负责员工 like '%" & Replace(e.Sender.text, "'", "''") & "%' "

    End Sub


    Public Sub AV7EtAGypqZZ17VTr(ByVal e As Foxtable.ControlEventArgs)        '单击后发生
        e.Form.Controls("工号").text = ""
        e.Form.Controls("区域").text = ""
        e.Form.Controls("医院").text = ""

    End Sub


    Public Sub AAXXgpz6lsbsxFCP9(ByVal e As Foxtable.ControlEventArgs)        '单击后发生

        ' The same escaped text is matched against both 姓名 and 手机, so either field can satisfy the
        ' search.
        Foxtable.Tables(e.Form.Name & "_Table1").Filter = "  姓名  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  or 手机  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  "
    End Sub


    Public Sub AHne5egcZsqW8fMAC(ByVal e As Foxtable.TabPageChangingEventArgs)        '标签页切换中发生
        '查询记录
        If e.NewIndex = 3 Then      '操作记录

            e.Form.Controls("操作记录").text =  Foxtable.Functions.Execute("查询记录",Foxtable.Tables("G劳资模块_销售离职流程表_Table2").Current("resourceId"))

        End If
    End Sub


    Public Sub A5wap8iQxWgyGg1NR(ByVal e As Foxtable.ControlEventArgs)        '单击后发生

        Foxtable.Forms("商务模块_流向管理新_库存预警").Show()

    End Sub


    Public Sub A4ZG0H8Xfmcsimb0R(ByVal e As Foxtable.ControlEventArgs)        '值改变后发生
        Dim vaule As String = Replace(e.Sender.text, "'", "''")
        Dim filter As String
        Dim filterList() As String
        filterList = New String() {"员工姓名", "员工编号", "部门分组"}
        For Each s As String In filterList
            filter &= " or " & s & " like '%" & vaule & "%'"
        Next
        filter = filter.Trim().Trim("o"c).Trim("r"c)

        Foxtable.Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub


    Public Sub AQN07cH9bwlwlI9OI(ByVal e As Foxtable.ControlEventArgs)        '窗体加载时发生

        Dim table As Foxtable.Table
        table = Foxtable.Tables(e.Form.Name & "_Table1")
        ' From form load on, only rows with is_visible = 1 appear in the grid.
        table.Filter = "is_visible = 1"

    End Sub


    Public Sub AwdIwfxbl8lz4dITF(ByVal e As Foxtable.ControlEventArgs)        '单击后发生
        Foxtable.Functions.Execute("打开窗口通用方法", "销售模块_个体工商户管理", 1)
    End Sub


    Public Sub ANmmIi5jwvKf8SB2v(ByVal e As Foxtable.FormEventArgs)        '窗体显示时发生
        Dim cbl As Foxtable.WinForm.CheckedListBox
        cbl = e.Form.Controls("CheckedListBox1")
        Dim col As Foxtable.DataCol
        ' Each column name of 考试统计表 becomes a checklist item. GUID is left out, matched without
        ' regard to case.
        For Each col In Foxtable.DataTables("考试统计表").DataCols
            If col.Name <> "GUID" Then
                cbl.Items.Add(col.Name)
            End If
        Next
    End Sub


    Public Sub AURsjpajm9ONdToUQ(ByVal e As Foxtable.ControlEventArgs)        '值改变后发生

        Dim year As String
        Dim month As String
        Dim filter As String
        year = e.Form.Controls("年度").text
        month = e.Form.Controls("月份").text
        e.Form.Controls("y").text = year
        e.Form.Controls("m").text = month
        ' Val turns the text into a number, so empty or non-numeric text becomes 0, for example
        ' "a.年度= 0 and a.月份 = 0". The same filter is then used for all three tables.
        filter = "a.年度= " & Val(year) & " and " & "a.月份 = " & Val(month)

        ' LoadFilter must be set before Load(True), because Load fetches rows using the filter
        ' already set.
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.Load(True)
        Foxtable.Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = filter

        Foxtable.Tables(e.Form.Name & "_Table2").DataTable.Load(True)

        Foxtable.Tables(e.Form.Name & "_Table3").DataTable.LoadFilter = filter

        Foxtable.Tables(e.Form.Name & "_Table3").DataTable.Load(True)


    End Sub


    Public Sub Ah8yMBExpReThDZ1f(ByVal e As Foxtable.ControlEventArgs)        '值改变后发生

        Dim vaule As String = Replace(e.Sender.text, "'", "''")
        Foxtable.Tables(e.Form.Name & "_table1").Filter = "员工姓名 like '%" & vaule & "%' or 员工编号 like '%" & vaule & "%'"

    End Sub


    Public Sub AmTiMhuo9glupd7nA(ByVal e As Foxtable.ControlEventArgs)        '单击后发生

        ' Reject drops unsaved edits on the current week-plan row. The detail table is then
        ' reloaded from the database so its rows match again.
        Foxtable.Tables("销售模块_周计划表").Current.Reject
        Foxtable.Tables("销售模块_周计划明细表").DataTable.Load(False)
        e.Form.Close

    End Sub


    Public Sub AXlemVt4RPTAmeBzN(ByVal e As Foxtable.ControlEventArgs)        '单击后发生

        Foxtable.Tables("新增快递单_Table1").AddNew

    End Sub


    Public Sub AOILfLUgjG6ynZKLJ(ByVal e As Foxtable.ControlEventArgs)        '单击后发生
        Dim sd As New SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        ' Nothing is exported if the dialog is cancelled.
        If sd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sef As New Foxtable.SaveExcelFlags
            sef.RowNumber = True
            sef.CellStyle = True
            ' VisibleOnly exports only what the grid currently shows. RowNumber and CellStyle also
            ' write row numbers and cell formatting.
            sef.VisibleOnly = True
            foxtable.Tables(e.Form.Name & "_Table1").SaveExcel(sd.FileName, "Sheet1", sef)

            ' Starting a process with the file path opens the saved workbook in the program
            ' associated with .xls.
            Dim pc As New Foxtable.Process
            pc.File = sd.FileName
            pc.Start()
        End If
    End Sub


    Public Sub AV9aTRoYcB6MJSrmD(ByVal e As Foxtable.ControlEventArgs)        '弹出窗口被关闭时发生
        Dim id As Integer
        id = e.Form.Controls("id").value
        ' The id is read from the popup's control when it closes and passed to the member update
        ' function.
        Foxtable.Functions.Execute("更新项目成员", id)

    End Sub


    Public Sub AxiS4mfGHvsKcBQCQ(ByVal e As Foxtable.ControlEventArgs)        '值改变后发生
        Dim vaule As String = Replace(e.Sender.text, "'", "''")
        Dim filter As String
        Dim filterList() As String
        filterList = New String() {"工号", "姓名", "部门"}
        For Each s As String In filterList
            filter &= " or " & s & " like '%" & vaule & "%'"
        Next
        ' filter starts as " or a like ... or b like ...". Trim drops the leading space,
        ' Trim("o"c) and Trim("r"c) strip the leading o and r, and a single harmless space is
        ' left. The string ends with a quote, so its tail is untouched.
        filter = filter.Trim().Trim("o"c).Trim("r"c)

        Foxtable.Tables(e.Form.Name & "_Table1").Filter = filter

        Foxtable.Tables(e.Form.Name & "_Table2").Filter = filter
        ' Table3 names the department column 部门分组. Replace rewrites each 部门 in the filter, turning
        ' "部门 like" into "部门分组 like".
        Foxtable.Tables(e.Form.Name & "_Table3").Filter = filter.Replace("部门", "部门分组")
        Foxtable.Tables(e.Form.Name & "_Table4").Filter = filter

    End Sub


    Public Sub AxKyLJOl8dUZScTEv(ByVal e As Foxtable.ControlEventArgs)        '单击后发生
        If e.Form.Controls("belongedYear").text = "" Then
            MsgBox("请选择年份")
        Else
            ' A year is required. The month is optional, and "全部" or blank means the whole year.
            Dim year As Integer = e.Form.Controls("belongedYear").value
            Dim month As Integer

            Dim lists As New List(Of String)
            Dim startTime, endTime As DateTime

            If e.Form.Controls("belongedMonth").text = "全部" Or e.Form.Controls("belongedMonth").text = "" Then
                startTime = New DateTime(year, 1, 1)
                endTime = startTime.AddYears(1)
            Else
                month = e.Form.Controls("belongedMonth").value
                startTime = New DateTime(year, month, 1)
                ' The range is half-open, from the first of the month up to but not including the
                ' first of the next. AddMonths rolls month 12 into the next year.
                endTime = startTime.AddMonths(1)
            End If


            ' The dates are concatenated as text, so their format follows the current culture.
            lists.Add("kr.planDate >=  '" & startTime & "'")
            lists.Add("kr.planDate < '" & endTime & "'")

            Dim filter As String = String.Join(" AND ", lists.ToArray())
            With Foxtable.Tables(e.Form.Name & "_Table1")
                .DataTable.LoadFilter = filter
                .DataTable.Load(True)
                ' The sort is applied after the reload so it covers the newly loaded rows.
                .Sort = "sFirstDutyStaffId,sAssetName,sStyleRemarks,deviceId asc"
            End With
        End If

    End Sub


    Public Sub ARNbMfwLGgOFhpK34(ByVal e As Foxtable.ControlEventArgs)        '单击后发生
        ' This records which form opened the drop-down window so the popup can write back to it.
        Foxtable.Vars("下拉窗口传递窗口名") = e.Form.Name
    End Sub


    Public Sub AFQ1mE19N43n9RoC1(ByVal e As Foxtable.ControlEventArgs)        '单击后发生
        Foxtable.Vars("通用模块_传递窗口名称") = "内勤模块_费用计算_维护费新增"
        ' The two pipe-separated lists pair up by position: source field 员工编号 fills control 代表工号,
        ' 员工姓名 fills 代表姓名, and so on for all seven.
        Foxtable.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|上级编号|上级姓名|部门分组|工作地点|入职日期"
        Foxtable.Vars("通用模块_传递控件接收字段") = "代表工号|代表姓名|负责人工号|负责人姓名|区域|城市|入职日期"
        Foxtable.Forms("通用模块_人员信息_查询").Open()
    End Sub


    Public Sub ACdkpROYOX2y8xyWf(ByVal e As Foxtable.ControlEventArgs)
        ' Both name fields must be filled before only the current row is saved. Either check
        ' failing stops the save and leaves the form open.
        If Foxtable.Tables("商务模块_品名矫正").Current.Item("导入品名") Is Nothing Or Foxtable.Tables("商务模块_品名矫正").Current.Item("导入品名") = "" Then
            MessageBox.Show("导入品名不可为空!")
            Exit Sub
        End If

        If Foxtable.Tables("商务模块_品名矫正").Current.Item("官方品名") Is Nothing Or Foxtable.Tables("商务模块_品名矫正").Current.Item("官方品名") = "" Then
            MessageBox.Show("官方品名不可为空!")
            Exit Sub
        End If

        Foxtable.Tables("商务模块_品名矫正").Current.Save
        e.Form.close

    End Sub


    Public Sub AbF1Bg3GuVnPAKkG8(ByVal e As Foxtable.ControlEventArgs)        '单击后发生
        e.Form.Controls("XTstaffName").value = ""
        e.Form.Controls("XTstaffId").value = ""
    End Sub


    Public Sub ADdBZqcUDrmkYuz2X(ByVal e As Foxtable.FormEventArgs)        '显示Form后发生
        ' Table1 shows requirements in progress and Table2 shows pending bugs. Each is loaded with
        ' its own filter and then sorted newest first.
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "class = '需求' and status = '处理中'"
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.Load(True)
        Foxtable.Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
        Foxtable.Tables(e.Form.Name & "_Table1").AutoSizeRows(2)

        Foxtable.Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "class = 'bug' and status = '待处理'"
        Foxtable.Tables(e.Form.Name & "_Table2").DataTable.Load(True)
        Foxtable.Tables(e.Form.Name & "_Table2").Sort = "createTime desc"
        Foxtable.Tables(e.Form.Name & "_Table2").AutoSizeRows(2)
    End Sub


    Public Sub A2JxO4uZ4XBbv9kpd(ByVal e As Foxtable.ControlEventArgs)        '值改变后发生
        Dim vaule As String = Replace(e.Sender.text, "'", "''")
        Dim filter As String
        Dim filterList() As String
        filterList = New String() {"companyName", "companyShortName"}
        For Each s As String In filterList
            filter &= " or " & s & " like '%" & vaule & "%'"
        Next

        ' This is the same leading " or " stripping as above. With companyName first, the trims
        ' stop at the space before it.
        filter = filter.Trim().Trim("o"c).Trim("r"c)

        Foxtable.Tables(e.Form.Name & "_Table1").Filter = filter

    End Sub

End Module
