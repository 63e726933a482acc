' A collection of event handlers for Foxtable forms, covering search filters, record loading,
' status changes, permission checks and opening other forms. Most handlers find their grid by
' joining the form name with a suffix such as "_Table1", so each form's table must follow that
' naming. Several handlers pass data between forms through the shared Vars dictionary or by
' writing into another form's controls. Option Compare Text makes plain "=" and "<>" string tests,
' such as the status checks, ignore case.
Option Compare Text
Imports Foxtable
Partial Public Module UserCode
    Public Sub AtG72Saokly4kv9lY(e As Foxtable.ControlEventArgs)
        '职员总览界面按照“全部字段”查询
        Dim strWord As String
        strWord = e.Sender.text
        ' Each apostrophe is doubled so that typed text cannot close the quoted literal in the
        ' filter expression.
        strWord = Replace(strWord, "'", "''")

        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' The same keyword is matched as a substring in four columns, so a row is shown if any one
        ' of them contains it.
        t.Filter = "员工编号 like '%" & strWord & "%' or 员工姓名 like '%" & strWord & "%' or 公司邮箱 like '%" & strWord & "%' or 部门分组 like '%" & strWord & "%'"
    End Sub

    Public Sub AryNMs10AtEwKZKe6(e As Foxtable.ControlEventArgs)
        '窗体打开时表格全部不选中
        Dim t As Table
        t = Tables(e.Form.Name & "_Table1")

        Dim r As Row
        ' Clears the check mark on every visible row, so the form starts with no rows selected.
        For Each r In t.Rows
            r.Checked = False
        Next

    End Sub

    Public Sub AUi0HBwKWRN2B5IPu(e As Foxtable.TreeViewEventArgs)
        '模板选择树形关联:
        '获取节点的文件类型（fileName），如果为空则说明是文件夹，反之说明是模板，在表格加载对应模板的周报
        If e.Node.DataRow.Item("fileName") = "" Then
            Exit Sub
        Else
            '把当前模板带到已填销售模板字段
            e.Form.Controls("templateId").Value = e.Node.DataRow.Item("id")
            '加载符合该模板的周报
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.templateId=" & e.Node.DataRow.Item("id")
            Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If
    End Sub

    Public Sub ASJUeTHzuGAEMLb1N(e As Foxtable.ControlEventArgs)
        '关闭
        e.Form.Close()

    End Sub

    Public Sub AEdOEb6qpgLaCAS05(e As Foxtable.ControlEventArgs)
        ' Or evaluates all three permission checks before combining them; passing any one of them
        ' allows the delete.
        If Not (Functions.Execute("ZMQX", "证券_知识产权_专利模块_编辑") Or Functions.Execute("ZMQX", "证券_知识产权_专利模块_模块权限管理") Or Functions.Execute("ZMQX", "证券_知识产权_专利模块_总权限")) Then
            MsgBox("你没有权限")
            Exit Sub
        End If

        Dim t As Table

        t = Tables(e.Form.Name & "_Table1")

        If t.Current Is Nothing Then
            MsgBox("请先选中要删除的提醒条目")
            Exit Sub
        End If

        '状态为“正常”的状态下，才可以执行删除操作
        If t.Current("status") <> "正常" Then
            MsgBox("当前状态不支持删除")
            Exit Sub

        End If

        Dim dr As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("是否确认删除该提醒?", "确认", System.Windows.Forms.MessageBoxButtons.OKCancel)
        If dr = System.Windows.Forms.DialogResult.OK Then
            ' The delete is soft: the row stays and only its status changes to "已删除" before it is
            ' saved. Cancel leaves the row unchanged.
            t.Current("status") = "已删除"
            t.Current.Save()
        End If

    End Sub

    Public Sub AwzKzYQtMsSYiVHDH(e As Foxtable.ControlEventArgs)
        '年下拉列表自动加载
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2018)

    End Sub

    Public Sub AaPIHJ6WFKtHtRMRu(e As Foxtable.ControlEventArgs)
        '专员会议记录  过滤
        Dim keyWord As String = e.Form.Controls("TextBox1").text

        Dim companyName As String

        Dim strFilters As New List(Of String)
        ' "1=1" starts the list so that the joined filter is always a valid expression. With both
        ' inputs empty the filter is just "1=1" and every row shows; with keyword "Li" it becomes
        ' "1=1 AND (员工编号 Like '%Li%' or 员工姓名 like '%Li%')".
        strFilters.add("1=1")

        '关键字搜索:
        If keyWord = "" Then

        Else
            strFilters.add("(员工编号 Like '%" & Replace(keyWord, "'", "''") & "%' or 员工姓名 like '%" & Replace(keyWord, "'", "''") & "%')")
        End If

        '公司：
        companyName = e.Form.Controls("CompanyName").text
        If companyName = "" Then
        Else
            strFilters.add("所属公司 ='" & Replace(companyName, "'", "''") & "'")
        End If

        Tables(e.Form.Name & "_Table2").Filter = String.Join(" AND ", strFilters.ToArray)

    End Sub

    Public Sub AAiwa65lXblhTaKKb(e As Foxtable.ControlEventArgs)
        '加载上级排序  Hierarchy
        Tables(e.Form.Name & "_Table1").Sort = "Hierarchy"

    End Sub

    Public Sub AAl0W9tZQOFbb8MXt(e As Foxtable.ControlEventArgs)
        e.Form.Close()

    End Sub

    Public Sub AuT5s3ud0FWvcLVGp(e As Foxtable.ControlEventArgs)

        Forms("销量计划数_市场检测").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub A7wbMVyjUYk1OLtIS(e As Foxtable.FormEventArgs)
        ' Loads only rows whose id does not appear as thirdSalorId in the relation table, newest
        ' first. The header function runs after the load so it works on the loaded table.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "id not in (select thirdSalorId from lyg_sales_thirdSalor_relation) "
        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "createTime desc "
        Tables(e.Form.Name & "_Table1").DataTable.Load()

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

    End Sub

    Public Sub AtjRUR41Z2KJPQcDe(e As Foxtable.ControlEventArgs)
        '内推优秀，待面试， 不合格即可
        Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
        e.Form.Close()

    End Sub

    Public Sub Aq1guzlFyGy9Pt3xd(e As Foxtable.ControlEventArgs)
        '经销商关联公司部门：
        Vars("通用模块_传递窗口名称") = "办事处_部门关联关系"
        Vars("通用模块_传递数据来源字段") = "部门代码"
        Vars("通用模块_传递控件接收字段") = "department"

        Forms("通用模块_组织架构_选择").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AXTZoQVUmTGtGUU73(e As Foxtable.ControlEventArgs)
        '通用模块打开收货人查询
        Vars("通用模块_传递窗口名称") = "商务模块_畅点领料_编辑领料"
        ' Both lists are pipe-separated with three entries in the same order, so 员工姓名 lines up
        ' with 收货人, 公司电话 with 收货人电话, and 通讯地址 with 收货地址.
        Vars("通用模块_传递数据来源字段") = "员工姓名|公司电话|通讯地址"
        Vars("通用模块_传递控件接收字段") = "收货人|收货人电话|收货地址"

        Forms("商务模块_收货人查询").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub APb8LXydM7nHoad8L(e As Foxtable.ControlEventArgs)
        e.Form.Close()

    End Sub

    Public Sub AB9cc9oQWxRen5yiO(e As Foxtable.ControlEventArgs)

        '返回主记录编号
        Dim id As Integer
        id = e.Form.Controls("id").Value

        Dim t As Table
        t = Tables(e.Form.Name & "_Table1")

        ' The id is joined as a number, so for id 15 the load filter is "mainId =15" and only
        ' detail rows of that main record load.
        t.DataTable.LoadFilter = "mainId =" & id
        t.DataTable.Load()

    End Sub

    Public Sub AGy5nJlqhGabE5Xh8(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AFwnxuDjqvtLkNv8e(e As Foxtable.ControlEventArgs)
        '工作台，新增患者档案，需要先选择“科室”
        If Tables("销售模块_工作台_我的市场").Current Is Nothing OrElse (Tables("销售模块_工作台_我的市场").Current.Item("终端医院名称") = "" Or Tables("销售模块_工作台_我的市场").Current.Item("科室名称") = "") Then
            System.Windows.Forms.MessageBox.Show("添加患者档案必须先选择对应的科室!")
            Exit Sub
        End If

        Forms("销售模块_工作台_新增患者档案").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub Amr091liiFS8Pghew(e As Foxtable.FormEventArgs)

        Dim dt As Foxtable.DataTable
        dt = DataTables("医易网易积分")

        ' Clears every row of this DataTable in the form event.
        dt.DataRows.Clear()

    End Sub

    Public Sub AnCsFoQ1Iqm0dtHUb(e As Foxtable.ControlEventArgs)
        '辅导计划窗口，“搜索”回车
        Static timelast As DateTime
        ' The Static timelast keeps its value between calls. On the first call it holds the
        ' default DateTime, so the span is huge and the search runs.
        Dim span As TimeSpan = Now - timelast
        ' timelast is updated even when the call is then ignored. With presses at 0, 600 and 1700
        ' ms, the second is skipped (600 < 1000) and the third runs (1700 − 600 = 1100).
        timelast = Now
        If span.TotalMilliseconds < 1000 Then
            Exit Sub
        End If

        ' The real search lives in button4's click handler; pressing Enter just triggers it.
        e.Form.Controls("button4").performClick

    End Sub

    Public Sub AHqI6shlZMkcOU92i(e As Foxtable.ControlEventArgs)
        '下属辅导：
        If Vars("直接下属工号数组") <> "" Then
            Tables(e.Form.Name & "_下属管理计划").DataTable.LoadFilter = " [代表工号] In (" & Vars("直接下属工号数组") & ")      "
            Tables(e.Form.Name & "_下属管理计划").DataTable.LoadOrder = "工作周 desc "
            Tables(e.Form.Name & "_下属管理计划").DataTable.Load()
        Else
            ' When there are no direct reports, this filter is used instead of building an empty
            ' In () list.
            Tables(e.Form.Name & "_下属管理计划").DataTable.LoadFilter = " _Identify is null"
            Tables(e.Form.Name & "_下属管理计划").DataTable.LoadOrder = "工作周 desc "
            Tables(e.Form.Name & "_下属管理计划").DataTable.Load()
        End If

    End Sub

    Public Sub AmtDx54fKsQl7hrF7(e As Foxtable.ControlEventArgs)

        Dim Key As String
        Key = e.Form.Controls("a").text

        Dim tree As Foxtable.WinForm.TreeView
        tree = e.Form.Controls("treeview1")

        Dim st As Integer
        st = e.Form.Controls("startNum").value

        Dim findindex As Integer = -1
        ' The search starts at startNum, so repeated clicks step through the matches.
        ' String.Contains is case-sensitive and is not affected by Option Compare Text.
        For i As Integer = st To tree.AllNodes.Count - 1
            Dim item As Foxtable.WinForm.TreeNode
            item = tree.AllNodes(i)

            If item.Text.Contains(Key) Then

                tree.SelectedNode = item
                item.EnsureVisible()
                findindex = i

                ' Saves the index after the match as the next start. For example, with 10 nodes,
                ' matches at 2 and 8 and a start of 7, one click selects 8 and stores 9; the next
                ' click finds nothing from 9, wraps around, selects 2 and stores 3.
                e.Form.Controls("startNum").value = i + 1
                Exit For
            End If
        Next

        If findindex = -1 Then
            ' The wrap-around scan covers index 0 up to the start. With an empty tree the upper
            ' bound is -1, so neither loop runs and "未找到" is shown.
            For i As Integer = 0 To Math.Min(st, tree.AllNodes.Count - 1)
                Dim item As Foxtable.WinForm.TreeNode
                item = tree.AllNodes(i)

                If item.Text.Contains(Key) Then

                    tree.SelectedNode = item
                    item.EnsureVisible()
                    findindex = i

                    e.Form.Controls("startNum").value = i + 1
                    Exit For
                End If
            Next
        End If


        If findindex = -1 Then
            MsgBox("未找到")
        End If
        ' Gives focus back to the tree so the selected node is highlighted.
        tree.Select()

    End Sub

    Public Sub ANJZwgMtqoa7c1yVW(e As Foxtable.ControlEventArgs)
        '过滤
        Dim oldPerson As String = e.Form.Controls("oldPerson").Value ''办事处专员
        Dim province As String = e.Form.Controls("province").Value   '省份
        Dim city As String = e.Form.Controls("city").Value           '城市
        Dim nameOrNo As String = e.Form.Controls("nameOrNo").Text      '名字或工号
        Dim status As String = e.Form.Controls("status").Value       '状态
        Dim filter As String
        ' "1=1 " lets each condition be added with a leading "and". For example, a province plus a
        ' status gives "1=1 and [省份]='…' and [雇佣状态]='…' ".
        filter = "1=1 "

        If oldPerson <> "" Then
            filter = filter & "and [办事处专员]='" & oldPerson & "' "
        End If
        If province <> "" Then
            filter = filter & "and [省份]='" & province & "' "
        End If
        If city <> "" Then
            filter = filter & "and [城市]='" & city & "' "
        End If
        If nameOrNo <> "" Then
            filter = filter & "and (员工姓名 like '%" & Replace(nameOrNo, "'", "''") & "%' or 员工编号 like '%" & Replace(nameOrNo, "'", "''") & "%' ) "
        End If
        If status <> "" Then
            filter = filter & "and [雇佣状态]='" & status & "' "
        End If

        Tables(e.Form.Name & "_Table1").Filter = filter

    End Sub

    Public Sub AvzB7Gqmqr9pif9lw(e As Foxtable.ControlEventArgs)
        If Not Functions.Execute("ZMQX", "劳资_日常工作_员工业务培训卡_打开") Then
            MsgBox("你没有权限")
            Exit Sub
        End If

        ' Opens the employee card only after the permission function returns true for this key.
        Forms("人事模块_员工业务卡").Show(Int32.MaxValue, Int32.MaxValue)

    End Sub

    Public Sub A4azE1fARtTOsGPnM(e As Foxtable.ControlEventArgs)
        '|全部转化为“,”
        e.Sender.text = e.Sender.text.replace("|", ",")

    End Sub

    Public Sub ApGhiUxV2GlTZnj3h(e As Foxtable.ControlEventArgs)
        Forms("办事处_房租上月比对").Show(Int32.MaxValue, Int32.MaxValue)

    End Sub

    Public Sub AFD3RIFCIShjnlmEc(e As Foxtable.ControlEventArgs)
        ' 商务模块_中文全称
        '保存有效期：
        Select Case e.Form.Controls("保存有效期").SelectedItem
            Case "5年"
                e.Form.Controls("保存有效期").Value = Date.Today.AddYears(5)
            Case "15年"
                e.Form.Controls("保存有效期").Value = Date.Today.AddYears(15)
            Case "永久"
                e.Form.Controls("保存有效期").Value = Nothing
        End Select

    End Sub

    Public Sub A17LUtc8WcJrzVRVe(e As Foxtable.ControlEventArgs)
        '专属培训资料 标记本月新增 ：
        Dim createDate As Date  '行创建时间
        Dim r As Row
        For Each r In Tables(e.Form.Name & "_Table1").Rows
            createDate = r.Item("createDate")
            ' Both month and year are checked, so a row from the same month of an earlier year is
            ' not marked. Rows that do not match keep their current check state.
            If createDate.Month = Now.Month AndAlso createDate.Year = Now.Year Then r.Checked = True
        Next

    End Sub

    Public Sub Au5udQVKdmk7VM6Rf(e As Foxtable.ControlEventArgs)
        '办事处的下拉
        e.Sender.ComboList = Functions.Execute("查询公共列表数据值", e.Sender.name, "office")

    End Sub

    Public Sub AGkF92hwiwXNCz2y5(e As Foxtable.ControlEventArgs)
        '实施问题回访记录中设置已处理状态
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("未选中行")
            Exit Sub
        ElseIf Tables(e.Form.Name & "_Table1").Current.Item("status") = "已处理" Then
            MsgBox("已经处理完毕了")
            Exit Sub
        Else
            Tables(e.Form.Name & "_Table1").Current.Item("status") = "已处理"
            Tables(e.Form.Name & "_Table1").Current.Item("solveTime") = Now
            Tables(e.Form.Name & "_Table1").Current.Save()
            MsgBox("已成功标记为已处理")
        End If
    End Sub

    Public Sub AWKmVK7FldGhrLmx4(e As Foxtable.ControlEventArgs)
        '周别加载下拉 问题跟踪记录
        Dim t As Table = Tables(e.Form.Name & "_Table1")

        ' Only switching to the "问题跟踪记录" page triggers button4's load; other pages do nothing.
        If e.Sender.SelectedPage.Text = "问题跟踪记录" Then
            e.Form.Controls("button4").performClick
        End If


    End Sub

    Public Sub A3RFjEYScVn2Uyezt(e As Foxtable.FormEventArgs)

        '全屏显示
        If Not DataTables.Contains("商务模块_商业流向数据") Then DataTables.Load("商务模块_商业流向数据")
        If Not DataTables.Contains("商务模块_品名矫正") Then DataTables.Load("商务模块_品名矫正")
        e.Form.BaseForm.WindowState = System.Windows.Forms.FormWindowState.Maximized
        e.Form.BaseForm.ShowInTaskbar = True

    End Sub

End Module
