Option Compare Text
Imports Foxtable

Public Module UserCode

#Region "销售模块_调岗申请"


#End Region

#Region "销售模块_调岗申请.Save_Click 2024/04/15 08:37:51"
    ''' <summary>
    ''' Validates the transfer-request form, then copies the form's values into the current row of
    ''' the bound table, saves that row and closes the form. Each failed check shows a message,
    ''' moves focus to the empty control and exits before any value is written. Because of this, the
    ''' row is saved only after every required field has passed. The copy assumes the table has a
    ''' current row.
    ''' </summary>
    Public Sub AMhdscYe18x9Awl6s(ByVal e As Foxtable.ControlEventArgs)
        ' The original market department is required whichever handover option is chosen.
        If e.Form.Controls("原市场科室").text = "" Then
            MessageBox.Show("请填写原市场科室")
            e.Form.Controls("原市场科室").Select
            Exit Sub
        End If
        ' A handover of "是" makes the new department and the handover person required. It also
        ' blanks the current province before the copy, so the row stores it empty.
        If e.Form.Controls("原市场是否交接").text = "是" Then
            If e.Form.Controls("新市场科室").text = "" Then
                MessageBox.Show("请填写新市场科室")
                e.Form.Controls("新市场科室").Select
                Exit Sub
            End If
            If e.Form.Controls("交接人").text = "" Then
                MessageBox.Show("请填写交接人")
                e.Form.Controls("交接人").Select
                Exit Sub
            End If
            e.Form.Controls("现省份").text = ""
        End If
        ' A handover of "否" empties the handover and new-market controls before the copy below.
        ' Values typed earlier therefore reach the row as empty strings instead of stale data.
        If e.Form.Controls("原市场是否交接").text = "否" Then
            e.Form.Controls("交接人").text = ""
            e.Form.Controls("交接人电话").text = ""
            e.Form.Controls("交接人工号").text = ""
            e.Form.Controls("新市场").text = ""
            e.Form.Controls("新市场科室").text = ""
            e.Form.Controls("现省份").text = ""
            e.Form.Controls("Button3").text = ""
        End If
        ' These assignments only change the current row in memory. Nothing reaches storage until
        ' Save is called after the last column has been written.
        Tables("销售模块_调岗申请_table1").Current("审核人") = e.Form.Controls("审核人").text
        Tables("销售模块_调岗申请_table1").Current("审核人工号") = e.Form.Controls("审核人工号").text
        Tables("销售模块_调岗申请_table1").Current("审核人意见") = e.Form.Controls("审核人意见").text
        Tables("销售模块_调岗申请_table1").Current("是否通过") = e.Form.Controls("是否通过").text
        Tables("销售模块_调岗申请_table1").Current("调岗类型") = e.Form.Controls("调岗类型").text
        Tables("销售模块_调岗申请_table1").Current("负责人电话") = e.Form.Controls("负责人电话").text
        Tables("销售模块_调岗申请_table1").Current("负责人工号") = e.Form.Controls("负责人工号").text
        Tables("销售模块_调岗申请_table1").Current("负责人姓名") = e.Form.Controls("负责人姓名").text
        Tables("销售模块_调岗申请_table1").Current("交接人") = e.Form.Controls("交接人").text
        Tables("销售模块_调岗申请_table1").Current("交接人电话") = e.Form.Controls("交接人电话").text
        Tables("销售模块_调岗申请_table1").Current("交接人工号") = e.Form.Controls("交接人工号").text
        Tables("销售模块_调岗申请_table1").Current("申请人") = e.Form.Controls("申请人").text
        Tables("销售模块_调岗申请_table1").Current("申请人电话") = e.Form.Controls("申请人电话").text
        Tables("销售模块_调岗申请_table1").Current("申请人工号") = e.Form.Controls("申请人工号").text
        Tables("销售模块_调岗申请_table1").Current("申请说明") = e.Form.Controls("申请说明").text
        Tables("销售模块_调岗申请_table1").Current("现省份") = e.Form.Controls("现省份").text
        Tables("销售模块_调岗申请_table1").Current("新市场科室") = e.Form.Controls("新市场科室").text
        Tables("销售模块_调岗申请_table1").Current("原省份") = e.Form.Controls("原省份").text
        Tables("销售模块_调岗申请_table1").Current("原市场") = e.Form.Controls("原市场").text
        Tables("销售模块_调岗申请_table1").Current("原市场科室") = e.Form.Controls("原市场科室").text
        Tables("销售模块_调岗申请_table1").Current("原市场是否交接") = e.Form.Controls("原市场是否交接").text
        Tables("销售模块_调岗申请_table1").Current("职务") = e.Form.Controls("职务").text
        Tables("销售模块_调岗申请_table1").Current("新市场") = e.Form.Controls("新市场").text
        Tables("销售模块_调岗申请_table1").Current("现省份") = e.Form.Controls("现省份").text
        ' The success message and closing the form happen only after Save returns, so a save that
        ' throws leaves the form open.
        Tables("销售模块_调岗申请_table1").Current.Save
        MessageBox.Show("保存成功")
        e.Form.Close()
    End Sub
#End Region

#Region "销售模块_调岗申请.设岗_ValueChanged 2024/04/15 08:38:44"
    Public Sub ASegN7Rg3rafaag9q(ByVal e As Foxtable.ControlEventArgs)
    End Sub
#End Region

#Region "各种表单.Province_Changed 2024/06/08 11:09:20"
    ''' <summary>
    ''' Handles a province change. It clears District first, so a district from the previous
    ''' province never survives. For the four names held in zhixia, province plus city is already a
    ''' complete selection. The combined text is written into the drop-down box, which then closes.
    ''' If the form named in 下拉窗口传递窗口名 is open, its province and city controls are synchronised too.
    ''' </summary>
    Public Sub AhBiecrEk7VChzXuG(ByVal e As Foxtable.ControlEventArgs)
        Dim selected As String
        e.Form.Controls("District").value = ""

        Dim zhixia As String
        zhixia = "北京市天津市上海市重庆市"

        ' Contains tests for a substring of the joined list. For example, province "上海市" matches,
        ' while any province not in the list skips the whole block and leaves the drop-down open.
        If zhixia.Contains(e.Form.Controls("province").text) Then
            ' For example, province "重庆市" and city "X" give the value "重庆市X".
            selected = e.Form.Controls("province").text & e.Form.Controls("city").text
            Dim formName As String = e.Form.Controls("下拉窗口传递窗口名").text
            e.Form.DropDownBox.Value = selected
            e.Form.DropDownBox.CloseDropdown()
            ' The target form is looked up by the name held in a control, so that control must
            ' contain an existing form's name.
            If Forms(formName).Opened Then
                Forms(formName).Controls("province").text = e.Form.Controls("province").text
                Forms(formName).Controls("city").text = e.Form.Controls("city").text
            End If
        End If

    End Sub
#End Region

#Region "考勤记录.Form_ReadRecord 2024/06/08 11:13:42"
    Public Sub AjEwlV3bZOnRr1ugu(ByVal e As Foxtable.FormEventArgs)
        ' Each time a record is read, the browser control is pointed at a local HTML file with the
        ' Office toolbar turned on.
        Dim wb As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        wb.OfficeToolBar = True
        wb.Address = "C:\我武项目云\书生剑\Attachments\zhexiantu.htm"

    End Sub
#End Region

#Region " .TreeView_DoubleClickItem 2024/06/11 07:50:30"
    ''' <summary>
    ''' Double-clicking moves the selected node one position down and then runs button11's click
    ''' handler, so that handler sees the new order. Focus returns to the tree whether or not a node
    ''' was selected.
    ''' </summary>
    Public Sub A6doUzhyRbZzEiJAo(ByVal e As Foxtable.ControlEventArgs)
        Dim tree As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim node As Foxtable.WinForm.TreeNode = tree.SelectedNode
        If Not node Is Nothing Then
            node.MoveDown()
            e.Form.Controls("button11").performClick()
        End If
        tree.Select()
    End Sub
#End Region

#Region "在编进度表.Click 2024/06/12 15:30:52"
    ''' <summary>
    ''' Sets 是否选中 to 1 on every checked row of Table2. It then filters Table2 by the expression
    ''' typed in 条件汇总 and Table1 by rows where 是否选中 = 1. The marking happens before either filter is
    ''' applied.
    ''' </summary>
    Public Sub AqCHwJWPiiIoDGJj5(ByVal e As Foxtable.ControlEventArgs)
        For Each r As Foxtable.Row In Tables(e.Form.Name & "_Table2").GetCheckedRows
            r("是否选中") = 1
        Next
        Tables(e.Form.Name & "_Table2").Filter = e.Form.Controls("条件汇总").text
        Tables(e.Form.Name & "_Table1").Filter = "是否选中 = 1"

    End Sub
#End Region

#Region "考核分析.MakeSelected_Click 2024/06/14 07:47:03"
    Public Sub A1XVaAa2HkVG7NzOu(ByVal e As Foxtable.ControlEventArgs)
        ' The load filter is SQL that uses the aliases a and b, so the table's load query must
        ' define both. Load then re-reads the rows from the database with this condition, and the
        ' third tab (index 2) is shown.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.员工编号 not in  (select staffId from lyg_hr_sales_special_resign) and a.雇佣状态='在职' and a.职员身份 ='销售' and b.DateNormalWage is null"
        Tables(e.Form.Name & "_Table1").DataTable.Load
        Tables(e.Form.Name & "_Table1").SetColVisibleWidth("员工编号|-1|员工姓名|-1|入职日期|-1|人员类别|-1")
        e.Form.Controls("TabControl1").SelectedIndex = 2

    End Sub
#End Region

#Region "考勤汇总.浏览表2_Click 2024/07/01 10:05:55"
    ''' <summary>
    ''' Exports Table2 to an Excel file chosen by the user and then opens it with Process.
    ''' Cancelling the dialog exports nothing.
    ''' </summary>
    Public Sub A4m8hK63s8mLNfsOo(ByVal e As Foxtable.ControlEventArgs)
        Dim Sfdlg As New SaveFileDialog      ' 实例化保存文件对话框
        Sfdlg.Filter = "Excel文件|*.xls"    ' 设置文件过滤器

        If Sfdlg.ShowDialog() = DialogResult.OK Then
            ' 创建导出选项对象
            Dim Ef As New Foxtable.SaveExcelFlags
            Ef.RowNumber = True             ' 导出行号
            Ef.CellStyle = True             ' 导出单元格样式
            Ef.VisibleOnly = True           ' 只导出可见的行和列
            ' 调用浏览表的导出方法，导出到指定的Excel文件
            Tables(e.Form.Name & "_Table2").SaveExcel(Sfdlg.FileName, "上海考勤表" & e.Form.Controls("年").value & "年" & e.Form.Controls("月份").value & "月", Ef)
            Dim Prs As New Foxtable.Process  ' 创建一个进程
            Prs.File = Sfdlg.FileName        ' 设置进程要执行的文件
            Prs.Start()                      ' 执行文件

        End If
    End Sub
#End Region

#Region "考勤报表_sf111.Text_CaseFieldChanged 2024/08/01 10:53:14"
    ''' <summary>
    ''' Wraps the SQL from sqlBasic in a WHERE clause for the current year and month and two company
    ''' names. In March 2024 it appends "where a.belongedYear =2024 and a.belongedMonth = 3 …". The
    ''' base SQL must therefore have no WHERE of its own and must expose alias a. The outer query
    ''' counts rows per department category and education. The table then merges cells on 部门大类 and
    ''' adds a summed 人数 subtotal per category, captioned with the group value in place of {0}.
    ''' </summary>
    Public Sub AOdus47hhTQIELFP4(ByVal e As Foxtable.ControlEventArgs)
        Dim soruceText = e.Form.Controls("sqlBasic").text
        Dim finalQuery = soruceText & " where a.belongedYear =" & Now.Year & " and a.belongedMonth = " & Now.Month & " and (a.belongedCompany = '浙江我武生物科技股份有限公司' or a.belongedCompany = '浙江我武生物科技股份有限公司上海分公司') "
        Dim str = "select f.部门大类,f.学历,count(*) as 人数 from (" & finalQuery & ") f group by f.部门大类,f.学历"
        Tables(e.Form.Name & "_table1").Fill(str, "精武门最高数据源", True)
        ' Sorting by 部门大类 before merging and subtotalling keeps each category's rows together.
        Tables(e.Form.Name & "_table1").Sort = "部门大类"
        Dim cols = "部门大类|60|学历|60|人数|40|"
        Tables(e.Form.Name & "_table1").SetColVisibleWidth(cols)
        With Tables(e.Form.Name & "_table1")
            ' 设置表对象的合并方式为表合并
            .MergeMode = Foxtable.MergeModeEnum.Table
            ' 清空合并列数组
            .MergeCols.Clear()
            ' 按部门大类列合并
            .MergeCols.Add("部门大类")
            ' 按部门大类列对合并数据排序
            .MergeSort = "部门大类"
            ' 允许列单元格合并
            .AllowMerge = True
        End With
        ' Clearing SubtotalGroups first stops repeated runs from adding the same group again.
        With Tables(e.Form.Name & "_table1")

            ' 清除可能存在的分类汇总组
            .SubtotalGroups.Clear()

            ' 设置不在每组上面显示汇总行
            .GroupAboveData = False

            ' 启用树形显示
            .TreeVisible = True

            ' 设置出现重复节点时，仅第一个出现时显示其内容，其他隐藏
            .SpillNode = True

            ' 创建分类汇总组
            Dim grp As New Foxtable.SubtotalGroup

            ' 设置分类汇总的聚合方式为求和
            grp.Aggregate = Foxtable.AggregateEnum.Sum

            ' 设置分类列
            grp.GroupOn = "部门大类"

            ' 设置汇总的目标列
            grp.TotalOn = "人数"

            ' 设置汇总标题
            grp.Caption = "{0} 小计"

            ' 添加分类汇总组
            .SubtotalGroups.Add(grp)

            ' 执行分类汇总
            .Subtotal(False)
        End With

    End Sub
#End Region

#Region "离职人员诊断表."
    Public Sub ApwZdBJs9d9lVhPpM(ByVal e As Foxtable.ControlEventArgs)
    End Sub
#End Region

#Region "表单_考勤汇总_Sheetbar.OnMouseIn 2024/09/02 15:29:46"
    Public Sub Aj82OuH5OnYUx2Jry(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("该数据自动汇总下表的总计数", 1500)
    End Sub
#End Region

#Region "考勤主管表.EnterCurrent 2024/09/02 15:35:14"
    ''' <summary>
    ''' Guards against a missing current row. Otherwise it passes the row's resourceId to the 查询记录
    ''' function and shows whatever that function returns.
    ''' </summary>
    Public Sub AWaF4zE2psDNo65u0(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("未选中要查看的考勤主管")
        Else
            MsgBox(Functions.Execute("查询记录", Tables(e.Form.Name & "_Table1").Current("resourceId")))
        End If

    End Sub
#End Region

#Region "其他表单.Button3_Click 2024/09/11 11:56:30"
    Public Sub AEj03pVgoyIdZJ80d(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_二号单额度管理").Show(Int32.MaxValue, Int32.MaxValue)

    End Sub
#End Region

#Region "医院分类表.Load 2024/09/13 08:15:52"

#End Region

#Region " .Form_ReadRecord 2024/09/13 13:24:02"
    Public Sub AjA9N6ykk0DMRYfpE(ByVal e As Foxtable.FormEventArgs)
        ' Reading a record runs the 刷新数据 button's click handler, so the form refreshes through the
        ' same code as a manual click.
        e.Form.Controls("刷新数据").performClick()

    End Sub
#End Region

#Region " .Form_ReadRecord 2024/09/13 15:50:42"

#End Region

#Region "客户更新申请.Form_ReadRecord 2024/09/14 09:24:43"
    ''' <summary>
    ''' Applies Chinese headers to Table1 and shows three columns as time only. It registers the 绿色
    ''' and 红色 user styles before running 刷新, so both styles already exist when that handler runs.
    ''' </summary>
    Public Sub ARejcrwurJF9ANGFs(ByVal e As Foxtable.FormEventArgs)
        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        t.Cols("readTime").DataCol.SetDateTimeFormat(Foxtable.DateTimeFormatEnum.Time)
        t.Cols("confirmTime").DataCol.SetDateTimeFormat(Foxtable.DateTimeFormatEnum.Time)
        t.Cols("sendTime").DataCol.SetDateTimeFormat(Foxtable.DateTimeFormatEnum.Time)
        t.DataTable.AddUserStyle("绿色", System.Drawing.Color.Lime, System.Drawing.Color.Black)
        t.DataTable.AddUserStyle("红色", System.Drawing.Color.Red, System.Drawing.Color.Black)
        e.Form.Controls("刷新").performclick
    End Sub
#End Region

#Region " .Form_ReadRecord 2024/09/14 16:56:16"
    Public Sub AaDc3I29wzJMfkP1L(ByVal e As Foxtable.ControlEventArgs)
        ' The filter works from the previous month, not the current one. Months 2 to 7 count as 春招
        ' and every other month as 秋招. For example, in January the previous month is December of
        ' the prior year, so 年度 becomes last year and 类别 becomes 秋招.
        Dim curDate As Date = Date.Today
        Dim monthsAgo As Date = curDate.AddMonths(-1)
        Dim monthsAgoYear As Integer = monthsAgo.Year
        Dim monthsAgoMonth As Integer = monthsAgo.Month
        Dim 类别 As String
        If monthsAgoMonth >= 2 And monthsAgoMonth <= 7 Then
            类别 = "春招"
        Else
            类别 = "秋招"
        End If

        ' The "is null or" clause is needed because a plain <> comparison drops rows whose status
        ' is null. Rows with no status stay visible alongside any status other than 已提交.
        Tables(e.Form.Name & "_Table1").Filter = "年度 = " & monthsAgoYear & " and 类别 = '" & 类别 & "' and (当前状态 is null or 当前状态 <>  '已提交') "

    End Sub
#End Region

#Region " .Form_ReadRecord 2024/08/06 16:56:16"
    Public Sub ATgTG3hluvov7JYSV(ByVal e As Foxtable.ControlEventArgs)
        ' Fills the combo's list with whatever 获取下拉有效年 returns for the argument 2024.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)
    End Sub
#End Region

End Module
