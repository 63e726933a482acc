Option Compare Text
Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Entities
Imports Foxtable.Events
Imports Foxtable.WinForm
Imports Newtonsoft.Json
Imports C1.C1Zip
Imports System.IO
Imports Microsoft.Office.Interop
Partial Public Module UserCode

    ''' <summary>
    ''' Builds a LoadFilter for this form's Table1 from the hire-date range and the behr dropdown,
    ''' then reloads it from the database. The conditions are joined with AND, so each criterion
    ''' that is set narrows the result.
    ''' </summary>
    Public Sub AEeJDUGjKtLvnE8Vh(e As Foxtable.ControlEventArgs)

        Dim filter As New List(Of String) '过滤条件
        ' This condition is always added first, so String.Join never yields an empty filter, even
        ' when every other control is left unset.
        filter.Add("a._Identify is not null")
        '入职日期开始时间
        If e.Form.Controls("enterDateStart").value > #2000-1-1# Then
            ' A date value not later than 2000-01-01 counts as unset and adds no condition. The
            ' value is placed as quoted text, so its text form must be one the database accepts as
            ' a date.
            filter.Add("a.入职日期> ='" & e.Form.Controls("enterDateStart").value & "'")
        End If
        '入职日期结束时间
        If e.Form.Controls("enterDateEnd").value > #2000-1-1# Then
            filter.Add("a.入职日期 <= '" & e.Form.Controls("enterDateEnd").value & "'")
        End If
        'behr = 全部 oro空时，不进行查询入职不入职数据
        If e.Form.Controls("behr").value = "" Or e.Form.Controls("behr").value = "全部" Then
            'behr = 是 入职人员
        ElseIf e.Form.Controls("behr").value = "是" Then
            ' An empty value or 全部 adds no condition. 是 maps to behr = 1 and 否 maps to behr = 0.
            ' Any other text also adds nothing.
            filter.Add("a.behr = 1")
        ElseIf e.Form.Controls("behr").value = "否" Then
            filter.Add("a.behr = 0")
        End If
        Dim t = Tables(e.Form.Name & "_Table1")
        ' For example, a start date with behr 是 gives "a._Identify is not null AND a.入职日期>
        ' ='<start>' AND a.behr = 1".
        t.DataTable.LoadFilter = String.Join(" AND ", filter.ToArray)
        ' Setting LoadFilter alone does not refresh the rows. Load re-queries the table with the
        ' new filter.
        t.DataTable.Load()
    End Sub
    Public Sub ArYmlMfu2POrRqV8s(e As Foxtable.ControlEventArgs)
        ' The shared master-number variable is cleared before closing, so a window opened later
        ' does not see this record's value.
        Vars("通用模块_传递主数据编号") = ""
        e.Form.Close()
    End Sub
    Public Sub AmUaal3SdTT1xhpnM(e As Foxtable.ControlEventArgs)
        ' These Vars configure the generic staff lookup form. They set the fields to show, the
        ' header as name|width pairs, a row condition for active employees, and the return path:
        ' 员工编号 is written into this form's staffId control. They are set before Show so they are
        ' in place when that form opens.
        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递人员字段条件") = "雇佣状态='在职' "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号"
        Vars("通用模块_传递控件接收字段") = "staffId"
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub
    '变更状态gird
    Public Sub A0iDqDg2Qmn7aAfYL(e As Foxtable.ControlEventArgs)
        Dim constatus As String = e.Form.Controls("status").text
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        t.Filter = "status = '提交'"
        If constatus = "" Then
            t.Filter = ""
        Else
            ' The control holds a comma-separated list. Commas become quote-comma-quote, so
            ' "提交,退回" yields status in ('提交','退回'). Empty text clears the filter and shows every
            ' row.
            t.Filter = " status in ('" & constatus.Replace(",", "','") & "')"
        End If
    End Sub
    Public Sub AgbWGDxYir3VM3wNz(e As Foxtable.ControlEventArgs)
        Forms("代表管理_赠礼记录列表").Show()
    End Sub
    Public Sub AHQGolqj5PG2XmIZF(e As Foxtable.ControlEventArgs)
        ' Reacts to page selection by page text. 变更记录 fills the record control from 查询记录 using
        ' resourceId and 500. 确认记录 sets 确认记录变更 to 1. All other pages do nothing.
        If e.Sender.SelectedPage.text = "变更记录" Then
            e.Form.Controls("record").value = Functions.Execute("查询记录", e.Form.Controls("resourceId").text, 500)
        ElseIf e.Sender.SelectedPage.text = "关联文件" Then
        ElseIf e.Sender.SelectedPage.text = "确认记录" Then
            e.Form.Controls("确认记录变更").value = 1
        Else

        End If
    End Sub

    Public Sub A3TFtZOs8ZBrXe4CG(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
    Public Sub AvxFq8grZ2cZEf9s6(e As Foxtable.FormEventArgs)
        ' Requires 角色权限管理_Table1 to have a current row when this form loads.
        e.Form.Controls("Label2").text = Tables("角色权限管理_Table1").Current("角色名称")
    End Sub
    Public Sub Ayi2PVeymAChtseMf(e As Foxtable.FormEventArgs)
        ' Copies the hospital and department from the current customer row, then enables 保存 and 取消
        ' so the form starts editable.
        e.Form.Controls("终端医院名称").text = Tables("网络推广网络客户_Table1").Current("终端医院名称")
        e.Form.Controls("科室名称").text = Tables("网络推广网络客户_Table1").Current("科室名称")

        e.Form.Strips("工具栏1").Items("保存").Enabled = True
        e.Form.Strips("工具栏1").Items("取消").Enabled = True
    End Sub
    Public Sub AA92smiZDOQfO1wUd(e As Foxtable.ControlEventArgs)
        ' Switches the form into edit mode. The email fields and suffix become editable, Button1
        ' is disabled and Button2 is enabled.
        e.Form.Controls("公司邮箱").Enabled = True
        e.Form.Controls("公司邮箱状态").Enabled = True
        e.Form.Controls("Button1").Enabled = False
        e.Form.Controls("Button2").Enabled = True
        e.Form.Controls("后缀").Enabled = True

    End Sub
    Public Sub AHUYqqcZuS9oUV36u(e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_table5").Current Is Nothing Then
            MessageBox.Show("必须选中一条记录!")
        Else
            Dim result As DialogResult

            result = MessageBox.Show("确认删除吗?", "提示",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Question)


            If result = DialogResult.Yes Then
                ' This is a soft delete: the row stays in the table with 状态 set to 已删除. Save
                ' writes the change, then Load re-queries so the grid shows the stored state.
                Tables(e.Form.Name & "_table5").Current("状态") = "已删除"
                Tables(e.Form.Name & "_table5").Save()
                Tables(e.Form.Name & "_table5").DataTable.Load()
            End If

        End If

    End Sub
    Public Sub A9FRuEnZ6rUtbRhC7(e As Foxtable.ControlEventArgs)
        ' Passes the form name and its Table1 name as one "|"-separated string to 通用窗口显示.
        Vars("窗口传递参数") = e.Form.Name & "|" & e.Form.Name & "_Table1"
        Dim colNames As String = ""
        Dim excludeNames As String = ""
        Dim dc As DataCol
        ' Builds a pipe-terminated list of Table1's column names. For example, columns 编号 and 姓名
        ' give "编号|姓名|".
        For Each dc In Tables(e.Form.Name & "_Table1").DataTable.DataCols
            If Not excludeNames.Contains(dc.Name) Then
                colNames &= dc.Name & "|"
            End If
        Next
        Vars("数据列") = colNames
        Forms("通用窗口显示").Open()
    End Sub
    Public Sub ARDDseVxLXezdNCH2(e As Foxtable.ControlEventArgs)

        '合同开始日期控件不为空，试用期限不为空
        If e.Form.Controls("合同开始日期").text <> "" And e.Form.Controls("试用期限").text <> "" Then
            ' The text is converted implicitly to a Date and to a month count, so non-numeric 试用期限
            ' throws. AddMonths clamps to month end: a start on January 31 plus 1 month gives the
            ' last day of February.
            Dim endtime As Date = e.Form.Controls("合同开始日期").text
            e.Form.Controls("试用到期日期").Text = endtime.AddMonths(e.Form.Controls("试用期限").text)
        End If
    End Sub
    Public Sub ArwMlOodB8pVUrPSN(e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub
    Public Sub AiwWiW7WqsPm1lQPD(e As Foxtable.FormEventArgs)
        ' Defaults the year and month controls to the current date when the form loads.
        e.Form.Controls("belongedYear").value = Now.Year
        e.Form.Controls("belongedMonth").value = Now.Month
    End Sub

    Public Sub AxEqWQc6aGYIY2U7q(e As Foxtable.ControlEventArgs)
        Forms("代表管理_考勤签到管理_统计").Show()
    End Sub

    Public Sub AEKPp1gVU88ZV0Vbb(e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub AMJwhDGgrrVyaXkiy(e As Foxtable.ControlEventArgs)
        ' Runs button7's own click handler instead of repeating its logic here.
        Dim b As Foxtable.WinForm.Button = e.Form.Controls("button7")
        b.PerformClick()
    End Sub

    Public Sub AsyKLnTzBMzIVR6Vv(e As Foxtable.ControlEventArgs)

        ' Loads only employees whose 员工编号 appears in the staffId column of another table, ordered
        ' by earliest hire date. The subquery runs on the database side.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 员工编号 in (select staffId from lyg_hr_sales_special_resign) "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AeTF27Acn8vnSUvk0(e As Foxtable.ControlEventArgs)
        MsgBox("请让销售员自己通过琅琊阁系统重置密码")
    End Sub

    Public Sub Alkr60TcTuATKrBlQ(e As Foxtable.ControlEventArgs)
        Vars("编辑器校验") = 1
    End Sub

    Public Sub AmS5Pmf9LkBVx2jHl(e As Foxtable.ControlEventArgs)
        ' Reject discards unsaved edits to the current row. A current row must exist.
        Tables(e.Form.Name & "_table1").Current.Reject()
    End Sub

    Public Sub Atr0jijRaIq3GKZS5(e As Foxtable.ControlEventArgs)
        ' The domain is appended only when the text lacks it, and the status is set to 正常 at the
        ' same time. Text that already contains the domain keeps its current status.
        If e.Form.Controls("公司邮箱").text.contains("@company.example") Then
        Else
            e.Form.Controls("公司邮箱").text = e.Form.Controls("公司邮箱").text & "@company.example"
            e.Form.Controls("公司邮箱状态").text = "正常"
        End If
    End Sub
    Public Sub AkPByb0wzdWBeBsQF(e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_table1")
        If t.Current Is Nothing Then
            MsgBox("请先选择要开始盘点的仓库")
            Return
        End If
        ' The return above ensures a warehouse row is selected before wId is read. The value is
        ' handed to the 盘点记录 form through Vars.
        Dim wId As Integer = t.Current("wId")
        Vars("窗口传递参数数字") = wId
        Forms("仓库管理_盘点记录").Show()
    End Sub

    Public Sub AxBvAFw0EfEMGsuuq(e As Foxtable.ControlEventArgs)
        MessageBox.Show(Tables(e.Form.Name & "_Table1").GetColVisibleWidth)
        e.Form.Controls("TextBox1").text = Tables(e.Form.Name & "_Table1").GetColVisibleWidth
    End Sub
    Public Sub AtMskiscQZvhcBkwv(e As Foxtable.ControlEventArgs)
        ' Either permission key is enough. VB's Or does not short-circuit, so ZMQX is called for
        ' both keys.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤专员") Or Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤劳资主管") Then

        Else
            MsgBox("你没有权限")
            Return
        End If
        Forms("考勤管理_生成非销考勤表").Show()
    End Sub
    Public Sub AO3y3k7gLz183me4C(e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            Syscmd.Row.MoveUp()
            ' After the row is moved, the current row of the active table is saved.
            CurrentTable.Current.Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub

    Public Sub AmApym7xweweXIYdr(e As Foxtable.ControlEventArgs)
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2018)
    End Sub
    Public Sub Azmdxl18HKPJjomyV(e As Foxtable.ControlEventArgs)
        Dim d As New SaveFileDialog
        d.Filter = "Excel文件|*.xls"
        If d.ShowDialog = DialogResult.OK Then
            ' The export includes row numbers and cell styles, limited to what is visible. The
            ' file is then opened with its associated program.
            Dim flag = New SaveExcelFlags
            flag.RowNumber = True
            flag.CellStyle = True
            flag.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(d.FileName, "Sheet1", flag)
            Dim p As New Foxtable.Process
            p.File = d.FileName
            p.Start()
        End If
    End Sub
    Public Sub Ai1FHtO9Kq4q3x9G4(e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数数字") = e.Form.Controls("id").Value
        Forms("销售模块_个体工商户管理_文件上传").Show()
    End Sub

    Public Sub ArhAndlHzrbuVaqWe(e As Foxtable.ControlEventArgs)
        ' Save here writes only the current row, with 分配状态 cleared.
        Tables(e.Form.Name & "_Table4").Current("分配状态") = ""
        Tables(e.Form.Name & "_Table4").Current.Save()
    End Sub

    Public Sub AHHsv0YA3ydHY9cOS(e As Foxtable.ControlEventArgs)
        ' The keyword goes through EscapeLikeFilterText before it is placed between the %
        ' wildcards. A row matches when any of the four columns contains it and 所属部门代码 is null.
        Dim kw As String = EscapeLikeFilterText(e.Form.Controls("TextBox1").text)
        Tables(e.Form.Name & "_Table2").Filter = "  (员工编号  Like '%" & kw & "%'  or 部门分组  Like '%" & kw & "%'  or  员工姓名  Like '%" & kw & "%'  or 公司邮箱  Like '%" & kw & "%') and 所属部门代码 is null "
    End Sub

    Public Sub Ad1SyDF7PbaVNUhVc(e As Foxtable.ControlEventArgs)
        ' 获取搜索内容
        Dim searchText As String = e.Form.Controls("TextBox1").text
        ' An empty search leaves the selection unchanged.
        If searchText = "" Then
            Return
        End If
        ' 获取树对象
        Dim tree As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        ' 初始索引
        Dim index As Integer = -1
        ' 开始索引
        Dim start As Integer = -1
        ' 当前节点是否有效
        If tree.SelectedNode IsNot Nothing Then
            ' 获取节点
            Dim current As String = tree.SelectedNode.FullName
            ' Finds the selected node's position in AllNodes by FullName, so the search resumes
            ' after it. With no selection, start stays -1 and the scan begins at index 0.
            Dim i As Integer = 0
            ' 获取当前选中的Node
            While i <= tree.AllNodes.Count - 1
                If tree.AllNodes(i).FullName = current Then
                    start = i
                    Exit While
                End If

                i += 1
            End While
        End If
        ' 获取从开始节点到末尾的索引
        For i = start + 1 To tree.AllNodes.Count - 1
            ' 获取树节点
            Dim node As Foxtable.WinForm.TreeNode = tree.AllNodes(i)

            ' String.IndexOf is case-sensitive and is not affected by Option Compare Text. Any
            ' substring hit selects the node and scrolls it into view.
            If node.Text.IndexOf(searchText) >= 0 Then
                tree.SelectedNode = node
                node.EnsureVisible()
                index = i
                Exit For
            End If
        Next

        ' 如果没有找到，需要查找开始索引前面的节点
        If index = -1 Then
            ' Wraps around to the nodes before start. For example, with 5 nodes and start 3, the
            ' search checks index 4, then 0 to 2. The selected node itself is never rechecked, so
            ' when it is the only match the selection stays put.
            For i = 0 To start - 1
                ' 获取树节点
                Dim node As Foxtable.WinForm.TreeNode = tree.AllNodes(i)
                If node.Text.IndexOf(searchText) >= 0 Then
                    tree.SelectedNode = node
                    node.EnsureVisible()
                    Exit For
                End If
            Next
        End If
        ' Returns focus to the tree after the search.
        tree.Select()
    End Sub
End Module
