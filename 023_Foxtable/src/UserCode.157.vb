' Event handlers for several Foxtable forms live in this one module. The main handlers draw a
' random sample of active sales staff into a form's table, export a table to Excel and open the
' file, import the first sheet of a workbook into a table rebuilt with string columns, and hand
' values to other forms through the shared Vars store before opening them. Most handlers find
' their tables by joining the form name with "_Table1" or "_Table2", so each form must have tables
' named that way. Option Compare Text makes every string = and <> in this module ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    '销售考晴勤_增加销售
    Public Sub AlejQ2XNrSuH9iyS2(ByVal e As Foxtable.ControlEventArgs)

        ' Only the count query runs through this command; each Fill call sends its own select
        ' against the same data source.
        Dim cmd As New SQLCommand
        cmd.ConnectionName = "瓜道士数据源"
        Dim staffCount As Integer
        Dim 入职起始时间, 入职截止时间 As Date

        Dim sampleSize As Integer
        Dim rate As Double = e.Form.Controls("scale").Value

        ' Only ratios in (0, 1] pass: 0 or 1.5 shows the message and returns before any query
        ' runs.
        If e.Form.Controls("scale").Value <= 0 Or e.Form.Controls("scale").Value > 1 Then
            MessageBox.Show("比例范围在0-1,请重新输入")
            Return
        End If

        ' The two checkboxes choose one of four population filters. checkrange adds an 入职日期 range
        ' from the two date pickers, and an unchecked checkpeople also limits 职位 to two values.
        If e.Form.Controls("checkpeople").Checked And e.Form.Controls("checkrange").Checked Then

            入职起始时间 = e.Form.Controls("DateTimePicker1").Value

            入职截止时间 = e.Form.Controls("DateTimePicker2").Value
            '在职人数
            cmd.CommandText = "select count(员工编号) from {基础档案_员工} where 雇佣状态 = '在职' and  入职日期 between '" & 入职起始时间 & "'and '" & 入职截止时间 & " ' And 职员身份 = '销售'"
            staffCount = cmd.ExecuteScalar
            '设置在职抽比例数据
            sampleSize = staffCount * rate
            ' "top N … order by newid()" returns N random rows. The where clause matches the count
            ' query, so the sample is the chosen fraction of the same population. The dates are
            ' joined in as text in their default string form.
            Tables(e.Form.Name & "_Table1").Fill("Select top " & sampleSize & " [_Identify],[省份],[城市],[员工姓名],[员工编号],[入职日期],[负责内勤],[通讯电话] From {基础档案_员工} where 入职日期 between '" & 入职起始时间 & "'" & "And '" & 入职截止时间 & "' And 雇佣状态 = '在职' and 职员身份 = '销售' order by newid()", "瓜道士数据源")

        ElseIf e.Form.Controls("checkpeople").Checked And e.Form.Controls("checkrange").Checked = False Then
            '在职总人数
            cmd.CommandText = "select count(员工编号) from {基础档案_员工} where 雇佣状态 = '在职' and 职员身份 = '销售'"
            staffCount = cmd.ExecuteScalar
            sampleSize = staffCount * rate
            Tables(e.Form.Name & "_Table1").Fill("Select top " & sampleSize & " [_Identify],[省份],[城市],[员工姓名],[员工编号],[入职日期],[负责内勤],[通讯电话] From {基础档案_员工} where 雇佣状态 = '在职' and 职员身份 = '销售' order by newid()", "瓜道士数据源")
        ElseIf e.Form.Controls("checkpeople").Checked = False And e.Form.Controls("checkrange").Checked Then
            入职起始时间 = e.Form.Controls("DateTimePicker1").Value
            入职截止时间 = e.Form.Controls("DateTimePicker2").Value
            cmd.CommandText = "select count(员工编号) from {基础档案_员工} where 入职日期 between '" & 入职起始时间 & "'and '" & 入职截止时间 & "' And 职员身份 = '销售'and 雇佣状态 = '在职' and (职位 = '销售代表' or 职位 = '协调代表')"
            '所有的总人数
            staffCount = cmd.ExecuteScalar
            sampleSize = staffCount * rate
            Tables(e.Form.Name & "_Table1").Fill("Select top " & sampleSize & " [_Identify],[省份],[城市],[员工姓名],[员工编号],[入职日期],[负责内勤],[通讯电话] From {基础档案_员工} where 入职日期 between '" & 入职起始时间 & "'" & "And '" & 入职截止时间 & "' And 雇佣状态 = '在职' and 职员身份 = '销售' and (职位 = '销售代表' or 职位 = '协调代表') order by newid()", "瓜道士数据源")
        Else
            '未选中任何选项时设置为默认所有的总人数
            cmd.CommandText = "select count(员工编号) from {基础档案_员工} where 职员身份 = '销售'and 雇佣状态 = '在职' and (职位 = '销售代表' or 职位 = '协调代表')"
            staffCount = cmd.ExecuteScalar
            sampleSize = staffCount * rate
            ' This branch selects [协调人员] where the other branches select [负责内勤], so the filled
            ' table gets a different column set here.
            Tables(e.Form.Name & "_Table1").Fill("Select top " & sampleSize & " [_Identify],[省份],[城市],[员工姓名],[员工编号],[入职日期],[协调人员],[通讯电话] From {基础档案_员工} where 雇佣状态 = '在职' and 职员身份 = '销售' and (职位 = '销售代表' or 职位 = '协调代表') order by newid()", "瓜道士数据源")
        End If
    End Sub

    '费用计算_纯销添加
    Public Sub AZkVMfjVMKtbRhanc(ByVal e As Foxtable.ControlEventArgs)
        Forms("内勤模块_费用计算_增加纯销").Open()
    End Sub

    ''' <summary>
    ''' Clearing LoadFilter before Load makes both tables reload without any row restriction.
    ''' </summary>
    Public Sub AkZSbJi9miPSsCCzx(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        Tables(e.Form.Name & "_table1").DataTable.Load()

        Tables(e.Form.Name & "_table2").DataTable.LoadFilter = ""
        Tables(e.Form.Name & "_table2").DataTable.Load()

    End Sub

    ''' <summary>
    ''' The export continues only when the ZMQX function returns True for this permission name.
    ''' </summary>
    Public Sub A3TE9nbLhN4LQjD36(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方

        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调主管") Then

        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        ' The layout string holds name|width pairs. SetColVisibleWidth shows the listed columns at
        ' those widths, and with VisibleOnly set below, this decides which columns are exported.
        Dim ColWidth As String = "省份|60|员工编号|40|员工姓名|60|在职状态|50|工资结算建议|50|起始日|70|截止日|70|出勤天数|40|计薪天数|40|产假天数|40|事假天数|40|旷工天数|40|病假天数|40|年假天数|40|其他带薪假天数|40|值班天数|40|备注|100|入职日期|70|离职日期|70|迟到扣款|40|旷工扣款|40|周计划扣款|40|考试扣款|40|罚扣合计|40|奖励|40|周计划情况|70|考试成绩|40|考核工资|60|协调主管备注|70|协调人员|70"
        Tables(e.Form.Name & "_Table2").SetColVisibleWidth(ColWidth)
        ' The filter is cleared so the export contains every loaded row.
        Tables(e.Form.Name & "_Table2").Filter = ""

        Dim dlg As New SaveFileDialog()

        dlg.Filter = "Excel文件|*.xls"

        If (dlg.ShowDialog() = DialogResult.OK) Then

            Dim flag As New SaveExcelFlags
            flag.RowNumber = True
            flag.CellStyle = True
            flag.VisibleOnly = True
            Tables(e.Form.Name & "_Table2").SaveExcel(dlg.FileName, "销售考勤表", flag)

            ' The saved workbook is opened straight away in its associated program.
            Dim p As New Foxtable.Process
            p.File = dlg.FileName
            p.Start()

        End If

        ' After export, a second layout is applied. It swaps 省份 for 部门名称 and leaves out 协调人员, so
        ' the on-screen view differs from the exported one.
        Dim ColWidth1 As String = "部门名称|70|员工编号|40|员工姓名|60|在职状态|50|工资结算建议|50|起始日|70|截止日|70|出勤天数|40|计薪天数|40|产假天数|40|事假天数|40|旷工天数|40|病假天数|40|年假天数|40|其他带薪假天数|40|值班天数|40|备注|100|入职日期|70|离职日期|70|迟到扣款|40|旷工扣款|40|周计划扣款|40|考试扣款|40|罚扣合计|40|奖励|40|周计划情况|70|考试成绩|40|考核工资|60|协调主管备注|70"
        Tables(e.Form.Name & "_Table2").SetColVisibleWidth(ColWidth1)
        Tables(e.Form.Name & "_Table2").Sort = "在职状态"
    End Sub

    Public Sub AxLkeKr5t0Gianh23(ByVal e As Foxtable.FormEventArgs)
        '事件代码请写在此行下方
        Vars("窗口传递参数文本") = ""
    End Sub

    Public Sub ApauJvKpMI2a5j8mv(ByVal e As Foxtable.FormEventArgs)
        '事件代码请写在此行下方
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        Dim startDate As Date = Now().Date
        ' This loads only rows created today. Both bounds are strict, so a row stamped exactly at
        ' today's midnight is left out.
        t.DataTable.LoadFilter = "createTime > '" & startDate.Date & "' and createTime < '" & Now().AddDays(1).Date & "'"
        t.DataTable.Load()
    End Sub

    Public Sub AScHkm17zA7AH4BF0(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        e.Form.Controls("button6").text = "汇总" & e.Form.Controls("belongedYear").value & "年" & e.Form.Controls("belongedMonth").value & "月流向数据"
        e.Form.Controls("button7").text = "导入" & e.Form.Controls("belongedYear").value & "年" & e.Form.Controls("belongedMonth").value & "月流向明细数据"
    End Sub

    Public Sub ApaefugsUAB64LMnx(ByVal e As Foxtable.FormEventArgs)
        '事件代码请写在此行下方
        Dim co As Foxtable.WinForm.ComboBox = DirectCast(e.Form.Controls("省市"), Foxtable.WinForm.ComboBox)
        ' The drop-down list is built from the values found in the 省市 column of the terminal-flow
        ' table.
        co.ComboList = DataTables("商务模块_终端流向").GetComboListString("省市", "", "")
    End Sub

    '窗体内勤模块_权限管理_增加权限
    Public Sub A2jwHUF3DfEscBzAO(ByVal e As Foxtable.ControlEventArgs)

        Forms("基础档案_权限管理_增加权限").Open()

    End Sub


    '内勤模块_招聘计划管理_增加招聘计划
    Public Sub ADMIjLDTMjBA0w2Rq(ByVal e As Foxtable.ControlEventArgs)
        ' While a group manager name is entered, the work-location control is locked.
        If e.Form.Controls("分组管理人姓名").text <> "" Then
            e.Form.Controls("工作地点").Enabled = False
        Else
            e.Form.Controls("工作地点").Enabled = True
        End If
    End Sub

    Public Sub A3AGFGQPpwuj1Y2Ms(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方

        Dim str As String = e.Sender.text
        ' Trim and then Replace remove every ordinary space, inner ones too, so " A B " becomes
        ' "AB". Tabs are left in place.
        str = str.Trim.Replace(" ", "")
        e.Sender.text = str

    End Sub

    Public Sub AiGv4eTGDR9mvrRJ9(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        Tables("基础档案_终端科室").Current.Reject()
        e.Form.Close()
    End Sub


    Public Sub ADgU3qxSKRRm3LP7R(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        MsgBox("功能关闭")
    End Sub

    '区域小组完成率
    Public Sub AYrqzDkM5IQVg0Vpk(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        Forms("销售报表_区域小组完成率_市场").Show()
    End Sub

    '窗口销售模块_未授权卡号分配
    Public Sub A6qmLuo4fr3ZVGtV2(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        Forms("销售模块_授权卡关联个体工商户选择").Show()
    End Sub

    Public Sub AWQuuAinVOLChRT2w(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        Vars("窗口传递参数数字") = e.Form.Controls("wId").value
        Forms("物料管理_出库选择库存物料").Show()
    End Sub

    '出库窗体年份 省份 县区下拉
    Public Sub AnhiJeImyY6vhweXb(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)
    End Sub

    Public Sub Ax5ech0NR8lkePTD8(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方

        Dim t As Table = Tables(e.Form.Name & "_Table1")

        ' All rows and then all columns are removed before the file is chosen, so cancelling the
        ' dialog leaves the table empty and without columns.
        t.DataTable.DeleteFor("")

        ' Column names are copied into a list first, because deleting columns while looping over
        ' t.Cols would change the collection being looped over.
        Dim list1 As New List(Of String)

        For Each cl In t.Cols
            list1.Add(cl.Name)
        Next

        For Each s In list1
            t.DataTable.DataCols.Delete(s)
        Next


        Dim ofd1 As New OpenFileDialog
        Dim fileName As String
        ofd1.Filter = "Excel文件|*.xls;*.xlsx"
        If ofd1.ShowDialog = DialogResult.OK Then
            fileName = ofd1.FileName
        Else
            Exit Sub
        End If

        ' Row scanning stops at 20000 data rows at most.
        Dim count As Integer = 20000

        Dim book As New XLS.Book(fileName)
        Dim shIndex = 0
        Dim sh As XLS.Sheet = book.Sheets(shIndex)

        Dim colTitle As New Dictionary(Of Integer, String)

        ' The result column is added before the sheet's columns, so it is always the first column.
        t.DataTable.DataCols.Add("导入结果", GetType(String), 50)

        Dim y2 As Integer
        ' Headers are read from row 0, columns 0 to 80, and reading stops at the first blank
        ' header. Each header becomes a string column, and a repeated header makes colTitle.Add
        ' throw.
        For y As Integer = 0 To 80
            Dim co1 = sh(0, y).Text.Trim()
            If co1 = "" Then
                y2 = y
                Exit For
            End If
            colTitle.Add(y, co1)
            t.DataTable.DataCols.Add(co1, GetType(String), 100)
        Next

        Dim x, j As Integer

        ' Rows are scanned down column 0 from row 1. j ends on the first blank row: with data in
        ' rows 1–3 and row 4 blank, j = 4 and 3 rows are added.
        For j = 1 To count

            If sh(j, 0).Text = "" Then
                Exit For
            End If

        Next

        ' j = 1 means row 1 is already blank and there is no data, so nothing is added.
        If j > 1 Then
            t.AddNew(j - 1)
        Else
            Exit Sub
        End If

        Dim r1 As Row
        ' Sheet row x fills table row x − 1, because sheet row 0 holds the headers.
        For x = 1 To j - 1
            r1 = t.Rows(x - 1)
            For Each y As Integer In colTitle.Keys
                r1(colTitle(y)) = sh(x, y).Text.Trim
            Next
        Next

        e.Form.Controls("当前数据").text = "明细表"

    End Sub

    Public Sub A1rB32zztaj4XV7od(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        e.Sender.ComboList = Functions.Execute("查询公共列表数据值", e.Sender.name, "office")
    End Sub

    Public Sub Axodn3oPvQhWGDFME(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方

        e.Sender.ComboList = "全部|非关闭|" & Functions.Execute("SQLExecuteReader", "select distinct status from lyg_silkarmor_order").getcomboliststring("status")


    End Sub

    Public Sub AtzFEyxehrhnfWHk4(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方


        e.Form.Controls("jobSure").value = 1
    End Sub

    Public Sub AmFtbnJUvb8ke3GnU(ByVal e As Foxtable.FormEventArgs)
        '事件代码请写在此行下方
        Dim ch As Foxtable.WinForm.CheckedListBox = e.Form.Controls("CheckedListBox1")
        ' Every column name except GUID becomes a checkable item. Under Option Compare Text,
        ' "guid" in any case is skipped too.
        For Each co As DataCol In DataTables("考试统计表").DataCols
            If co.Name = "GUID" Then Continue For
            ch.Items.Add(co.Name)
        Next

    End Sub

    Public Sub AbA2QhHpkLqXADdmp(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        e.Form.Close()
    End Sub

    Public Sub AjjvxMuMicVX5fO5G(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.DataTable = Tables("V招聘模块_招聘人才库_Table1").DataTable
        ' Pages are counted from zero, so TotalPages − 1 is the last page. The reload is skipped
        ' when that page is already loaded.
        If dt.LoadPage < dt.TotalPages - 1 Then
            dt.LoadPage = dt.TotalPages - 1
            dt.LoadOver = "_Identify"
            dt.LoadReverse = True
            dt.Load()
            ' The page box shows the last page as "N/N".
            e.Form.Controls("TextBox1").Value = dt.TotalPages & "/" & dt.TotalPages
        End If

        dt = Nothing

    End Sub

    Public Sub ADhSnxGSaq4oZayuf(ByVal e As Foxtable.ControlEventArgs)
        '事件代码请写在此行下方
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "staffId|staffName"

        Forms("通用模块_人员信息_快速查询").Open()
    End Sub
End Module
