' A module of Foxtable form event handlers. Each Sub receives the event args of a control or form
' and works on the form named by e.Form.Name, mostly through tables named after it ("_Table1",
' "_Table2", "_table5"). Handlers either hand values to another window through the shared Vars
' before calling Show, reload a table by setting LoadFilter and then calling Load, edit and save
' the current row, or build a print preview or grouped summary table. Some handlers run other
' buttons' handlers through PerformClick. Option Compare Text makes = and <> on strings ignore
' case.
Option Compare Text
Imports Foxtable
Imports Foxtable.OO_00oOO

Partial Public Module UserCode
    ''' <summary>
    ''' The field list, a header string pairing each field with a number, a filter and the calling
    ''' form and control names must all be in Vars before Show, because they are the only inputs
    ''' passed to the lookup window.
    ''' </summary>
    Sub AnFR5T70oew1c3Ohl(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递人员字段条件") = " 职员身份='非销售' "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号"
        Vars("通用模块_传递控件接收字段") = "recipientStaffId"
        Forms("通用模块_人员信息_全自定义查询").Show
    End Sub

    Sub A1gAYcjs7IEprOz3u(ByVal e As Foxtable.ControlEventArgs)
        ' The mode text "新增" is placed in Vars before the approval form is shown.
        Vars("窗口传递参数文本") = "新增"
        Forms("劳资档案_人员档案_合同审批_新增").Show()
    End Sub

    Sub A2W0Ku3WVIl0kgJRv(ByVal e As Foxtable.ControlEventArgs)
        Dim ofd As New OpenFileDialog
        ' Each filter entry pairs a display name with semicolon-separated patterns. Only the
        ' chosen path is written, and cancelling leaves fileLocation unchanged.
        ofd.Filter = "pdf文件|*.pdf|图形文件|*.bmp;*.jpg;*.gif|word文件|*.doc;*.docx|ppt文件|*.ppt;*.pptx|excel文件|*.xls;*.xlsx"
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            e.Form.Controls("fileLocation").text = ofd.FileName
        End If
    End Sub

    Sub ApeuIBKdYoy2yieJJ(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_进销存").Show
    End Sub

    Sub AjqHmwTiwSvTIzLZt(ByVal e As Foxtable.ControlEventArgs)
        ' The preview table has four rows: row 0 holds the headers, row 1 is a data template, row
        ' 2 is a per-year subtotal and row 3 is a grand total.
        Dim Preview As New PrintDoc
        Dim table As New C1.C1Preview.RenderTable
        Dim faTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' The order of these names fixes the column positions: the subtotal and total rows below
        ' put sums in columns 3 and 4, which must stay 合计 and 出纳实际支付金额.
        Dim mergeFields() As String = New String() {"实际报销年份", "实际报销月份", "负责人姓名", "合计", "出纳实际支付金额"}
        '设置所有单元格的边框颜色
        table.Style.GridLines.All = New C1.C1Preview.LineDef(Color.Gray)

        '设置行和列的间距可以加强表格的可读性
        table.CellStyle.Spacing.All = 1
        ' For each field, a header cell is written, the column width is copied from the grid
        ' column's PrintWidth, and a Fields binding expression is placed in row 1.
        For i As Integer = 0 To mergeFields.Length - 1
            table.Cells(0, i).Text = mergeFields(i)
            '设置列宽
            table.Cols(i).Width = faTable.Cols(mergeFields(i)).PrintWidth

            table.Cells(1, i).Text = "[Fields!" & mergeFields(i) & ".Value]"
        Next
        table.Cells(2, 0).Text = "小计"
        ' SpanCols = 3 merges columns 0 to 2, so the label covers year, month and name and leaves
        ' columns 3 and 4 for the sums.
        table.Cells(2, 0).SpanCols = 3
        table.Cells(2, 3).Text = "[Aggregates!合计金额小计.Value]"
        table.Cells(2, 4).Text = "[Aggregates!出纳实际支付小计.Value]"

        table.Cells(3, 0).Text = "总计"
        table.Cells(3, 0).SpanCols = 3
        table.Cells(3, 3).Text = "[Aggregates!合计金额总计.Value]"
        table.Cells(3, 4).Text = "[Aggregates!出纳实际支付总计.Value]"




        '定制表头文字样式
        table.Rows(0).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
        ' Row 0 is marked as a header group with TableHeaderEnum.All, so it repeats on each
        ' printed page.
        table.RowGroups(0, 1).Header = C1.C1Preview.TableHeaderEnum.All
        ' RowGroups(1, 2) spans rows 1 and 2. Grouping it by year makes each year render its
        ' detail rows followed by its subtotal row.
        Dim bodyGroup As C1.C1Preview.TableVectorGroup = table.RowGroups(1, 2)
        bodyGroup.DataBinding.DataSource = BindTables(e.Form.Name & "_Table1")
        bodyGroup.DataBinding.Grouping.Expressions.Add("Fields!实际报销年份.Value")
        ' The Group aggregates restart for every year group and feed row 2. The None aggregates
        ' sum over all bound rows and feed row 3.
        Preview.DataSchema.Aggregates.Add(New C1.C1Preview.DataBinding.Aggregate("合计金额小计", "Fields!合计.Value", bodyGroup.DataBinding, C1.C1Preview.DataBinding.RunningEnum.Group, C1.C1Preview.DataBinding.AggregateFuncEnum.Sum))
        Preview.DataSchema.Aggregates.Add(New C1.C1Preview.DataBinding.Aggregate("出纳实际支付小计", "Fields!出纳实际支付金额.Value", bodyGroup.DataBinding, C1.C1Preview.DataBinding.RunningEnum.Group, C1.C1Preview.DataBinding.AggregateFuncEnum.Sum))
        Preview.DataSchema.Aggregates.Add(New C1.C1Preview.DataBinding.Aggregate("合计金额总计", "Fields!合计.Value", bodyGroup.DataBinding, C1.C1Preview.DataBinding.RunningEnum.None, C1.C1Preview.DataBinding.AggregateFuncEnum.Sum))
        Preview.DataSchema.Aggregates.Add(New C1.C1Preview.DataBinding.Aggregate("出纳实际支付总计", "Fields!出纳实际支付金额.Value", bodyGroup.DataBinding, C1.C1Preview.DataBinding.RunningEnum.None, C1.C1Preview.DataBinding.AggregateFuncEnum.Sum))

        bodyGroup = Nothing
        '绑定数据源
        table.RowGroups(1, 1).DataBinding.DataSource = BindTables(e.Form.Name & "_Table1")
        Preview.Body.Children.Add(table)
        Preview.Preview()
    End Sub

    Sub Ad3SQ6GO5GgnrWVrS(ByVal e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled so the keyword cannot end the SQL literal. FindRow matches the
        ' keyword in any of eight text columns, and its result moves the table's Position.
        Dim keyword As String = Replace(e.Form.Controls("TextBox1").text, "'", "''")
        Tables(e.Form.Name & "_Table1").Position = Tables(e.Form.Name & "_Table1").FindRow(" 省份  Like '%" & keyword & "%'  or 区域  Like '%" & keyword & "%'  or 经理  Like '%" & keyword & "%'  or  人员  Like '%" & keyword & "%' or 促销市场  Like '%" & keyword & "%' or 兼管市场  Like '%" & keyword & "%' or 正在开发市场  Like '%" & keyword & "%'  or 待开发市场  Like '%" & keyword & "%'    ")


    End Sub

    Sub AddiRGKgCNUsn4jmE(ByVal e As Foxtable.ControlEventArgs)
        Dim filter As String = "1=1 "
        Dim sYear, sMonth As String
        Dim sDate As Date
        sYear = e.Form.Controls("sYear").Value
        sMonth = e.Form.Controls("sMonth").Value

        '判断年份以及月份是否为空
        If sYear = "" Then
            sDate = Date.Now
            sYear = sDate.Year
            e.Form.Controls("sYear").Value = sYear
        End If
        If sMonth = "" Then
            sDate = Date.Now
            sMonth = sDate.Month
            e.Form.Controls("sMonth").Value = sMonth
        End If

        '刷选条件
        sDate = New Date(sYear, sMonth, 1)
        ' The range is half-open: it starts at the 1st of the month and stops before the 1st of
        ' the next month. For month 12, AddMonths rolls the end into January of the next year.
        filter = filter & " and applicationDate>='" & sDate & "' and applicationDate<'" & sDate.AddMonths(1) & "' "
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        ' Sort is applied after Load, so the newly loaded rows appear with the latest
        ' applicationDate first.
        Tables(e.Form.Name & "_Table1").Sort = "applicationDate desc"
    End Sub

    ''' <summary>
    ''' On each timer tick, a countdown held in the button's text is decreased. For example "3"
    ''' becomes "2", then "1", then "0", and on the next tick the label is restored, the timer stops
    ''' and the button is enabled again. Text that does not start with a digit is left as it is.
    ''' </summary>
    Sub A1rakTzHyXnb3o9F3(ByVal e As Foxtable.FormEventArgs)
        Dim bu As Foxtable.WinForm.Button = e.Form.Controls("button2")
        Dim buText As String = bu.Text
        If Char.IsDigit(buText(0)) Then
            Dim number As Integer = CInt(buText)
            If number = 0 Then
                bu.Text = "发送验证码"
                e.Form.TimerEnabled = False
                bu.Enabled = True
            Else
                number -= 1
                bu.text = CStr(number)
            End If
        End If

    End Sub

    Sub AgH6915NuoO3jpBpp(ByVal e As Foxtable.ControlEventArgs)
        ' The row can only be deleted if the ZMQX permission check passes and all four market
        ' fields of the current row are empty.
        If Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
                MsgBox("请选择删除行")
                Exit Sub
            End If
            If Tables(e.Form.Name & "_Table1").Current("促销市场") = "" And Tables(e.Form.Name & "_Table1").Current("开发市场") = "" And Tables(e.Form.Name & "_Table1").Current("兼管市场") = "" And Tables(e.Form.Name & "_Table1").Current("待开发市场") = "" Then
            Else
                MessageBox.Show("清除前必须先清除该条目分配的市场")
                Exit Sub
            End If
            ' Save after Delete writes the removal back to the data source.
            Tables(e.Form.Name & "_Table1").Current.Delete()
            Tables(e.Form.Name & "_Table1").Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub

    Sub Afx6PJ05l3jScEcEN(ByVal e As Foxtable.ControlEventArgs)
        ' An empty box skips the reload, so the rows already loaded stay in place.
        If e.Form.Controls("TextBox1").text <> "" Then
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 员工姓名 like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' "
            Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If
    End Sub

    Sub Ag1um0Hz0PsyWPvaC(ByVal e As Foxtable.ControlEventArgs)
        If Tables("直销系统_快递管理").Current("收件人") <> "" Then
            ' Only staff whose status is 在职 or 新入职 match the name. The same SQLFind is run again
            ' for each copied field, and the two phone numbers are joined with "/".
            If DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & Replace(Tables("直销系统_快递管理").Current("收件人"), "'", "''") & "' and (在职状态='在职' or 在职状态='新入职')    ") IsNot Nothing Then
                Tables("直销系统_快递管理").Current("收件地址") = DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & Replace(Tables("直销系统_快递管理").Current("收件人"), "'", "''") & "' and (在职状态='在职' or 在职状态='新入职')    ")("地址")
                Tables("直销系统_快递管理").Current("收件人联系电话") = DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & Replace(Tables("直销系统_快递管理").Current("收件人"), "'", "''") & "' and (在职状态='在职' or 在职状态='新入职')    ")("公司电话") & "/" & DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & Replace(Tables("直销系统_快递管理").Current("收件人"), "'", "''") & "' and (在职状态='在职' or 在职状态='新入职')    ")("个人电话")
                Tables("直销系统_快递管理").Current("区域") = DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & Replace(Tables("直销系统_快递管理").Current("收件人"), "'", "''") & "' and (在职状态='在职' or 在职状态='新入职')    ")("省份")
                Dim address As String = Tables("直销系统_快递管理").Current("收件地址")
                ' The address is split at its markers. "A省B市C区D" gives province A, city B and
                ' district C. If there is no 省, the city is taken from the start and 区 is searched
                ' only after 市. If neither pattern fits, nothing is written.
                If address.Contains("省") And address.Contains("市") And address.Contains("区") Then
                    Tables("直销系统_快递管理").Current("收件省") = address.Substring(0, address.IndexOf("省"))
                    Tables("直销系统_快递管理").Current("收件市") = address.Substring(address.IndexOf("省") + 1, address.IndexOf("市") - address.IndexOf("省") - 1)
                    Tables("直销系统_快递管理").Current("收件区") = address.Substring(address.IndexOf("市") + 1, address.IndexOf("区") - address.IndexOf("市") - 1)
                ElseIf address.Contains("市") AndAlso address.IndexOf("区", address.IndexOf("市")) > -1 Then
                    Tables("直销系统_快递管理").Current("收件市") = address.Substring(0, address.IndexOf("市"))
                    Tables("直销系统_快递管理").Current("收件区") = address.Substring(address.IndexOf("市") + 1, address.IndexOf("区", address.IndexOf("市")) - address.IndexOf("市") - 1)
                End If
            Else
                MessageBox.Show("不存在该员工,或该员工已离职")
            End If
        Else
            MessageBox.Show("没有联系人")
        End If
    End Sub

    Sub AXGn18MU7z9wIy01G(ByVal e As Foxtable.ControlEventArgs)
        ' Rows are grouped by ten columns and five columns are summed. Only rows whose 匹配结果 is
        ' '匹配成功' are included. Build creates the DataTable 销量统计表, which Table2 then displays.
        Dim builder As New Foxtable.GroupTableBuilder("销量统计表", DataTables(e.Form.Name & "_Table1"))
        '然后添加分组列
        builder.Groups.AddDef("终端医院")
        builder.Groups.AddDef("终端科室")
        builder.Groups.AddDef("库存点名称")
        builder.Groups.AddDef("年")
        builder.Groups.AddDef("月")
        builder.Groups.AddDef("报销人")
        builder.Groups.AddDef("报销人工号")
        builder.Groups.AddDef("hospitalId")
        builder.Groups.AddDef("officeId")
        builder.Groups.AddDef("storageId")
        '再添加统计列
        builder.Totals.AddDef("纯销1号", False)
        builder.Totals.AddDef("纯销2号", False)
        builder.Totals.AddDef("纯销3号", False)
        builder.Totals.AddDef("纯销4号", False)
        builder.Totals.AddDef("纯销5号", False)
        '设置筛选条件
        builder.Filter = "匹配结果 = '匹配成功'"
        '生成数据表
        builder.Build()

        Tables(e.Form.Name & "_Table2").DataSource = DataTables("销量统计表")
    End Sub

    Sub A4PATBTaG4oNOw9Lt(ByVal e As Foxtable.ControlEventArgs)
        ' Only employees with the status 在职 are loaded, sorted by hire date from oldest to newest.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 劳资雇佣状态  = '在职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Sub A4baopLyThluqnQgQ(ByVal e As Foxtable.ControlEventArgs)
        Dim doctorId As Integer
        Dim row As Foxtable.Row

        Dim faList As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        If faList.Current Is Nothing Then
            MsgBox("未选中数据")
            Exit Sub
        End If
        row = faList.Current
        ' The default flag is cleared only when the row has one and is not the table's only row.
        ' The row is saved before 更新医生类型 runs for the form's doctor_id, and then button1's handler
        ' is run.
        If row.Item("is_default") = 0 Then
            MsgBox("已经是非默认数据,无需变更")
            Exit Sub
        End If
        If faList.Rows.Count = 1 Then
            MsgBox("当前仅有1个分组,无法去除默认标记")
            Exit Sub
        End If

        row.Item("is_default") = 0
        row.Item("last_update_time") = Now
        row.Save()

        doctorId = e.Form.Controls("doctor_id").value
        Functions.Execute("更新医生类型", doctorId)

        e.Form.Controls("button1").performClick()
    End Sub

    Sub AnuwNG8jxzfbo2g7J(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("page").Value = e.Form.Controls("page").Value - 1

    End Sub

    Sub AAwhRgL0DuoeiRb7b(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "物料管理_查看物料信息变更表", 1)
    End Sub

    Sub AbrfYa9pNK6dBZhUf(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_table5").DataTable.Load()
    End Sub

    Sub Ak5YnjRdhqmxyuclG(ByVal e As Foxtable.ControlEventArgs)
        Dim id As Integer = e.Form.Controls("id").value
        ' id moves forward by one and stops at 1126. At 1125 a click gives 1126, and the next
        ' click only shows the message. Either way, focus then moves to ratio.
        If id >= 1126 Then
            MsgBox("已经是最后一张了")
        Else
            id += 1
            e.Form.Controls("id").value = id
        End If
        e.Form.Controls("ratio").Select()


    End Sub

    Sub AMIgM4e0gCkK7zfCN(ByVal e As Foxtable.ControlEventArgs)
        ' This handler only forwards the event by running Button1's click handler.
        e.Form.Controls("Button1").PerformClick()
    End Sub

    Sub AjTFvJY8kGmMWVKFA(ByVal e As Foxtable.ControlEventArgs)
        ' Setting beLocked to 1 and saving just that row locks Table2's current row. A missing
        ' selection or a row that is already locked exits early with a message.
        If Tables(e.Form.Name & "_Table2").Current Is Nothing Then
            MsgBox("未选中行")
            Exit Sub
        End If
        If Tables(e.Form.Name & "_Table2").Current("beLocked") = 1 Then
            MsgBox("已经锁定,无需重复锁定")
            Exit Sub
        End If
        Tables(e.Form.Name & "_Table2").Current("beLocked") = 1
        Tables(e.Form.Name & "_Table2").Current.Save()
    End Sub


End Module
