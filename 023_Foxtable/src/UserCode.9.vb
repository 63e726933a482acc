' Event handlers for Foxtable forms and controls, gathered in one module and grouped by the screen
' they serve. Each handler gets its form through e.Form and most reach tables named after that
' form plus a suffix such as "_Table1". Values passed between windows travel through the global
' Vars collection, which other code must fill before these handlers run. Some handlers delegate to
' other buttons through performClick, and some gate an action on Functions.Execute("ZMQX", ...)
' returning true. Option Compare Text makes the = and <> string comparisons in this file
' case-insensitive.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
#Region "权威人士"
    Public Sub Aua9vr7nfpvAIevWC(ByVal e As Foxtable.ControlEventArgs)
        Dim BodyText1 As String = e.Form.Controls("信息账号参数").text
        Dim username As String = (e.Form.Controls("username").text).trim
        Dim cname As String = e.Form.Controls("电脑账号参数").text
        Dim Mybody As String
        ' The username is trimmed first, so a name of only spaces counts as empty and takes the
        ' Else branch.
        If Not username = "" Then
            ' The two templates are nested: *电脑用户名* is filled in the computer-account text, and
            ' that result replaces *电脑账号* in the message. With username "li" and 电脑账号参数
            ' "PC:*电脑用户名*", the marker becomes "PC:li".
            Mybody = BodyText1.Replace("*电脑账号*", cname.Replace("*电脑用户名*", username))
        Else
            ' With no username, the computer-account marker is removed completely rather than
            ' filled with a half-built account line.
            Mybody = BodyText1.Replace("*电脑账号*", "")
        End If
        Mybody = Mybody.Replace("*公司邮箱*", e.Form.Controls("email").text)
        e.Form.Controls("信息账号").text = Mybody
    End Sub
    Public Sub AM6Ec31r9HlylTZP7(ByVal e As Foxtable.ControlEventArgs)
        ' Removes every row of 劳资人事_工资条 and does not depend on anything on the form.
        DataTables("劳资人事_工资条").DataRows.Clear(True)
    End Sub
    Public Sub AnhHh1Ii0KHJh0PuE(ByVal e As Foxtable.FormEventArgs)

    End Sub
    Public Sub APgiC8rhIesRNkyF2(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.enabled = False
        ' Locks storageName and hands further action to button8, while the clicked button disables
        ' itself.
        e.Form.Controls("storageName").ReadOnly = 2
        e.Form.Controls("button8").enabled = True
    End Sub


    Public Sub AOgcUatB2eosV2KUE(ByVal e As Foxtable.ControlEventArgs)
        Dim ctl As Foxtable.WinForm.Control

        ' Every text, combo, numeric combo and date control is made editable (ReadOnly = 0). The
        ' three button lines run once per control, so they give the same result as running them
        ' once, but only if the form has at least one control.
        For Each ctl In e.Form.Controls
            If TypeOf ctl Is Foxtable.WinForm.TextBox Then
                Dim textctl As Foxtable.WinForm.TextBox = ctl
                textctl.ReadOnly = 0
            End If
            If TypeOf ctl Is Foxtable.WinForm.ComboBox Then
                Dim cmbctl As Foxtable.WinForm.ComboBox = ctl
                cmbctl.ReadOnly = 0
            End If
            If TypeOf ctl Is Foxtable.WinForm.NumericComboBox Then
                Dim cmbctl As Foxtable.WinForm.NumericComboBox = ctl
                cmbctl.ReadOnly = 0
            End If
            If TypeOf ctl Is Foxtable.WinForm.DateTimePicker Then
                Dim cmbctl As Foxtable.WinForm.DateTimePicker = ctl
                cmbctl.ReadOnly = 0
            End If

            e.Form.Controls("保存").enabled = True
            e.Form.Controls("提交").enabled = True
            e.Sender.enabled = False
        Next
    End Sub
#End Region

#Region "销售协调_市场_市场安排总览"
    Public Sub Aeb9puWDRN5jN7A4E(ByVal e As Foxtable.FormEventArgs)
        '改为文本 最后的操作动作是什么 如果是编辑就把那天的id传过来。
        Dim operationText As String = Vars("窗口传递参数文本").split("|")(0)
        e.Form.Controls("操作类型").text = operationText
        If operationText = "新增" Then
            Return
        Else
            e.Form.Controls("id").value = Vars("窗口传递参数文本").split("|")(1)
        End If
    End Sub
    Public Sub AnIvno03Kn6HXnclk(ByVal e As Foxtable.ControlEventArgs)
        ' The row is changed and saved only after the permission check passes.
        If Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            ' With no current row the handler exits without a message. Otherwise 人员类别 is set and
            ' saved to the data source straight away.
            If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
            Tables(e.Form.Name & "_Table1").Current.Item("人员类别") = "绿色"
            Tables(e.Form.Name & "_Table1").Current.Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub
    Public Sub AAxM8CTx6wOuiTPy0(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_进销存_库存试算").show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub AyxoQ2JODDXVKWHtX(ByVal e As Foxtable.ControlEventArgs)
        ' The two assignments below write through Current, so they rely on AddNew having made the
        ' new row current. The registration form then opens over that prepared row.
        Tables("行政模块_档案管理_Table6").AddNew()
        Tables("行政模块_档案管理_Table6").Current.Item("操作方式") = "复印"
        Tables("行政模块_档案管理_Table6").Current.Item("状态") = "已结"
        Forms("行政模块_档案管理_操作登记").open(Integer.MaxValue, Integer.MaxValue)
    End Sub

#End Region
    Public Sub AiEQCjI5M46ZnhhF7(ByVal e As Foxtable.ControlEventArgs)
        Dim address As String = "https://erp.example/pc-pro/nologin/ShareFilePreview?id=711&shareToken=SHARE_TOKEN_PLACEHOLDER"

        ' Starts a process on the fixed preview address, with no input from the form.
        Dim p As New Foxtable.Process
        p.File = address
        p.Start()
    End Sub
    Public Sub AqmUowvP2Wg1wLygB(ByVal e As Foxtable.ControlEventArgs)
        ' Runs the handler of the 筛选 button, so this button always filters the same way that
        ' button does.
        e.Form.Controls("筛选").performClick
    End Sub
    '公用刷新按钮
    Public Sub A0txi1iOA5Mzhorz5(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' The condition "1=1" matches every row, so Load fetches the whole table and replaces any
        ' narrower load filter set earlier.
        tb.DataTable.LoadFilter = "1=1"
        tb.DataTable.Load()
    End Sub
#Region "销售协调_地区表"
    Public Sub AYCRhD2Wzhe6GrNae(ByVal e As Foxtable.ControlEventArgs)
        '搜索框筛选
        Dim value As String = e.Sender.text
        Dim filter As String
        Dim fieldNames() As String = {"简拼", "岗位名称"}
        For Each fieldName As String In fieldNames
            ' Single quotes are doubled so the text stays inside the like literal. Each field adds
            ' its own " or " prefix.
            filter += " or " & fieldName & " like '%" & Replace(value, "'", "''") & "%'"
        Next
        ' Trimming strips the leading "or" left by the first prefix. For the input "ab" the filter
        ' becomes the 简拼 and 岗位名称 like '%ab%' clauses joined by one or. An empty input gives '%%',
        ' which matches every non-null value.
        filter = filter.Trim().Trim("or").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub
#End Region


#Region "销售市场管理系统_离职表记录"
    '导出Excel
    Public Sub A937pcKVQLsPibGQB(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Row numbers and cell styles are written, and hidden rows and columns are skipped.
            ' After saving, the file is opened at once.
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table2").SaveExcel(dlg.FileName, "销售离职流程表", flags)
            '打开刚才保存好的Excel文件
            Dim p As New Foxtable.Process
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub
#End Region
#Region "销售基本管理权限_工作安排"
    Public Sub Abw5ka7ANdoJRCniP(ByVal e As Foxtable.FormEventArgs)
        ' The refresh click comes first so the table holds data before the styles and header names
        ' are applied.
        e.Form.Controls("刷新").performClick
        Dim tb As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Each user style is keyed by a status name and paired with a back colour and a fore
        ' colour.
        tb.DataTable.AddUserStyle("已审核", Color.Lime, Color.Black)
        tb.DataTable.AddUserStyle("提交", Color.Orange, Color.Black)
        tb.DataTable.AddUserStyle("已作废", Color.Gray, Color.Black)
        tb.DataTable.AddUserStyle("已停用", Color.Red, Color.Black)

        Functions.Execute("表头中文化函数", tb.Name)
        ' The status box starts by showing both the submitted and the approved states.
        e.Form.Controls("status").text = "提交,已审核"
    End Sub
#End Region


#Region "销售管理_代表量化"
    Public Sub AMCRrMk6UuSsScCzk(ByVal e As Foxtable.ControlEventArgs)
        ' The Vars value is pasted as-is inside In (...), so it must already be a list in the form
        ' the data source accepts. Rows are limited to 已审 records and sorted by 工作周 with the
        ' newest first.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = " [代表工号] In (" & Vars("直接下属工号数组") & ")  and  审核状态 ='已审'    "
        Tables(e.Form.Name & "_Table2").DataTable.LoadOrder = "工作周 desc "
        Tables(e.Form.Name & "_Table2").DataTable.Load()
    End Sub
#End Region
#Region "客户投诉建议"
    Public Sub AYC9ooERbqfRJ8iCg(ByVal e As Foxtable.ControlEventArgs)
        ' 打开管理列表
        Forms("建议反馈_管理列表").show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region

#Region "仓库管理_内勤周统计库存"
    Public Sub Aixe7NCjOtwlfALSo(ByVal e As Foxtable.ControlEventArgs)
        ' Open is called and then Show is called on the same form.
        Forms("内勤模块_费用计算_库存管理").Open(Integer.MaxValue, Integer.MaxValue)
        Forms("内勤模块_费用计算_库存管理").show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region
    Public Sub A5a2rnlyXGuh4dkwQ(ByVal e As Foxtable.ControlEventArgs)
        '关闭窗口
        e.Form.Close()
    End Sub
#Region "销售管理系统_医生信息表"
    Public Sub ALGyXgvWIExDhH3N0(ByVal e As Foxtable.ControlEventArgs)
        Dim value As String = e.Sender.text.trim
        Dim filter As String = ""
        Dim fieldNames() As String = {"rname", "remarks"}
        Dim FilterList As New List(Of String)
        ' An empty search clears the table filter. Otherwise, for "ab" the filter is "rname Like
        ' '%ab%' OR remarks Like '%ab%'".
        If value = "" Then
            filter = ""
        Else
            For Each fieldName As String In fieldNames
                FilterList.Add(fieldName & " Like '%" & Replace(value, "'", "''") & "%'")
            Next
            filter = String.Join(" OR ", FilterList.ToArray)
        End If
        Tables(e.Form.Name & "_Table1").filter = filter
    End Sub


#End Region

#Region "物料管理"

    Public Sub AdaMOkTJrbTbGkq6H(ByVal e As Foxtable.ControlEventArgs)
        '打开批次信息录入
        Dim tb As Foxtable.Table = Tables("物料管理子表")
        If tb.Current Is Nothing Then
            MsgBox("请先选择要设置的数据")
            Exit Sub
        End If
        ' Under Option Compare Text this is a plain text comparison. Any value other than 是 stops
        ' the batch editor from opening.
        If tb.Current("是否批次相关") <> "是" Then
            MsgBox("当前物料非批次相关,无法设置")
            Exit Sub
        End If

        Forms("物料管理_编辑批次信息").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region

#Region "基础档案_客户档案"
    Public Sub AR5MesHaNh6Glo2oy(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog() = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table2").SaveExcel(dlg.FileName, "", flags)
            '打开刚才保存好的Excel文件
            Dim p As New Foxtable.Process
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub
#End Region
#Region "数据导入_通用窗口"
    '在列表中加载Excel工作表的所有行信息
    Public Sub AFFTwGqjF60R6hblJ(ByVal e As Foxtable.ControlEventArgs)
        ' Runs when a sheet is picked. The sheet list itself is filled by AhX1hdWm5qZF7lGtP from
        ' the workbook path in TextBox1.
        If e.Sender.value = "" Then Exit Sub
        Dim tb As Foxtable.Table = Tables(Vars("通用模块_数据导入_表名"))
        Dim tb2 As Foxtable.Table = e.Form.Controls("Table1").Table

        '创建一个 Book 对象.
        Dim book As Foxtable.XLS.Book = New Foxtable.XLS.Book(e.Form.Controls("TextBox1").value)
        Dim sheet As Foxtable.XLS.Sheet = book.Sheets.Item(e.Sender.value)
        '------------------------------------------------
        '循环读取第一行，生成table1的行
        Dim item As String
        Dim i As Integer
        Dim r As Foxtable.Row
        Dim c As Foxtable.Col
        tb2.StopRedraw()
        ' The old rows are cleared so that choosing another sheet replaces the field list rather
        ' than adding to it. StopRedraw and ResumeRedraw wrap the whole rebuild.
        tb2.DataTable.DataRows.Clear(True)
        For i = 0 To sheet.Cols.Count - 1
            '不为空，则生成一行
            If sheet(0, i).Value <> "" Then
                r = tb2.AddNew
                r.Item("来源字段") = sheet(0, i).Value
            End If

        Next
        For Each c In tb.Cols
            ' Builds the list of target columns from the table named in Vars, each column name
            ' after a "|". The ComboList set by the last pass holds all of the names.
            item = item & "|" & c.Name
            tb2.Cols.Item("接收字段").ComboList = item
        Next
        tb2.ResumeRedraw()
    End Sub


    Public Sub AhX1hdWm5qZF7lGtP(ByVal e As Foxtable.ControlEventArgs)
        With e.Form
            ' The check "> ''" passes only when a workbook path has been entered.
            If .Controls("TextBox1").value > "" Then
                '创建一个 Book 对象.
                Dim book As Foxtable.XLS.Book = New Foxtable.XLS.Book(.Controls("TextBox1").value)

                ' The item list is cleared first so a repeated call does not list the sheets
                ' twice.
                e.Sender.items.clear

                Dim i As Integer
                For i = 0 To book.Sheets.Count - 1
                    e.Sender.items.add(book.Sheets(i).Name)
                Next
            End If
        End With
    End Sub
#End Region
#Region "劳资模块_关键人员(扣绩效)管理"
    Public Sub AtFrjsgfrbB4KYBju(ByVal e As Foxtable.ControlEventArgs)
        ' The data source connection runs before the form opens, so the form loads against it.
        Functions.Execute("连接精武门最高数据源")
        '打开窗体
        Forms("劳资模块_人员档案_社保薪资变动表").show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region
#Region "销售管理省_数据导出"
    Public Sub Aa1iEz52e9McsHn7Q(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        dlg.FileName = "销量数据表-" & Format(Now, "yyyyMMddHHmmss")
        If dlg.ShowDialog() = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", flags)
            '打开刚才保存好的Excel文件
            Dim p As New Foxtable.Process
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub
#End Region
#Region "培训班_客户优秀率及明细表"
    Public Sub AZJnb9a5EG47JDQOQ(ByVal e As Foxtable.ControlEventArgs)
        ' Assigning the value to an Integer rounds it. -0.4 becomes 0 and passes the check, while
        ' -0.6 becomes -1 and cancels the entry.
        Dim value As Integer = e.Sender.value
        If value < 0 Then
            MsgBox("该处奖励不能为负值")
            e.Cancel = True
        End If
    End Sub
#End Region
#Region "基础档案_终端科室"
    Public Sub AE9vS9KjRgka5V60e(ByVal e As Foxtable.ControlEventArgs)
        ' Reject undoes the unsaved edits of the current row before the form closes.
        Tables("基础档案_终端科室").Current.Reject()
        e.Form.Close()
    End Sub
#End Region
#Region "销售模块_进销存_库存试算"
    Public Sub AVDATTz9VX7ykWpOz(ByVal e As Foxtable.ControlEventArgs)
        Forms("仓库管理_物料档案").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region
#Region "问卷调查"
    Public Sub A2Cp4c8GHsmc9R2Gi(ByVal e As Foxtable.ControlEventArgs)
        ' Calls the page's getContent script through the underlying browser control and shows the
        ' text it returns.
        Dim outs As String = e.Form.Controls("WebBrowser1").basecontrol().Document().InvokeScript("getContent")
        MessageBox.Show(outs)
    End Sub
#End Region
#Region "合并查处属性"
    Public Sub ASaSQdu4GuEgbOQcI(ByVal e As Foxtable.FormEventArgs)

        ' A zero in Vars("窗口传递参数数字") means no company was passed, so the form closes before
        ' anything uses companyId.
        If Vars("窗口传递参数数字") = 0 Then
            MessageBox.Show("未找到对应公司！")
            e.Form.Close()
            Exit Sub
        Else
            e.Form.Controls("companyId").Value = Vars("窗口传递参数数字")
        End If
    End Sub
#End Region
#Region "客户标签"
    Public Sub AgNKnaSMhEbik3tH9(ByVal e As Foxtable.ControlEventArgs)
        Dim doc As New PrintDoc
        Dim p As New C1.C1Preview.RenderParagraph
        Dim f As New Drawing.Font(p.Style.Font, FontStyle.Bold)

        ' All rows go into a single paragraph as consecutive text pieces, and the separator marks
        ' where each customer ends. With no rows, an empty paragraph is previewed.
        For Each r As Foxtable.Row In Tables(e.Form.Name & "_Table4").Rows
            p.Content.AddText("【客户名称】:")
            p.Content.AddText(r.Item("医生名称"))
            p.Content.AddText("【性格评价】:")
            p.Content.AddText(r.Item("性格评价"))
            p.Content.AddText("===========================================================")

        Next
        doc.Body.Children.Add(p)
        doc.Preview()

    End Sub
#End Region
#Region "权限控制第二版_角色权限表"
    Public Sub Aj8i3tQ1mDW3kJKhd(ByVal e As Foxtable.ControlEventArgs)
        '------------------------------------------
        '按钮安装
        '按钮事件
        '按钮权限判定
        If Functions.Execute("ZMQX", "系统_权限控制_角色权限管理_删除权限") Then

            Forms("删除权限").open(Integer.MaxValue, Integer.MaxValue)
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If

    End Sub
#End Region
    Public Sub AlZKFQTAE6bQpj4qP(ByVal e As Foxtable.ControlEventArgs)
        '一键归零 ，方式为点击归零按钮
        e.Form.Controls("归零").performClick
    End Sub

End Module
