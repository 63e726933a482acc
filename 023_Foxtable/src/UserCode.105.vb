' Event handlers for Foxtable forms that filter, reload, save, export and print table data, and
' switch controls on or off from what the user picks. Most handlers reach their grid by joining
' the form's name with "_Table1", so they work only on forms whose table follows that naming.
' Others write to tables named outright, or fire another button through PerformClick. The only
' state kept between calls is the last-click time in the double-click handler.
Option Compare Text
Imports System.Drawing
Imports System.Windows.Forms
Imports Foxtable

Partial Module UserCode

    ''根据所填写的工作地点。判断分组其他管理人姓名的enable状态
    Public Sub A0LJdhI3awDEvqkFX(ByVal e As Foxtable.ControlEventArgs)
        ' An empty work location leaves the group manager name editable; any text entered there
        ' locks it.
        If e.Form.Controls("工作地点").text = "" Then
            e.Form.Controls("分组管理人姓名").Enabled = True
        Else
            e.Form.Controls("分组管理人姓名").Enabled = False
        End If
    End Sub

    '工作地搜索
    Public Sub ATVesyBH5g9M6Cfze(ByVal e As Foxtable.ControlEventArgs)
        ' Builds one OR filter over four columns. For input Li the result is "storageName like
        ' '%Li%' or hName like '%Li%' or staffName like '%Li%' or staffId like '%Li%'".
        Dim strValue As String = e.Sender.text
        Dim strFilter As String = ""
        ' Doubling single quotes keeps a typed apostrophe from ending the string literal inside
        ' the filter.
        strValue = Replace(strValue, "'", "''")

        Dim strNames() As String = {"storageName", "hName", "staffName", "staffId"}
        For Each strName In strNames
            strFilter = strFilter & " or " & strName & " like '%" & strValue & "%'"
        Next

        ' The loop puts " or " before every term, including the first. Trimming spaces, then the
        ' letters o and r, strips that leading "or". This works only while the first column name
        ' does not start with o or r.
        strFilter = strFilter.Trim().Trim("or").Trim("r")
        Tables.Item(e.Form.Name & "_Table1").Filter = strFilter
    End Sub

    Public Sub Ah7N1DTPg3exRbtVl(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table = Tables.Item(e.Form.Name & "_Table1")
        ' With no selected row there is nothing to refresh, so the handler returns instead of
        ' failing on a null row.
        If dt.Current Is Nothing Then Exit Sub
        dt.Current.Load(True)
    End Sub
    Public Sub AIp1GzdFR31mCatj1(ByVal e As Foxtable.ControlEventArgs)
        ' The load filter is cleared before loading, so the reload brings back all rows rather
        ' than the last filtered subset.
        Tables.Item(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        Tables.Item(e.Form.Name & "_table1").DataTable.Load(True, Nothing)
    End Sub
    '保存信息
    Public Sub AbhzCyZxn22sGhUkR(ByVal e As Foxtable.ControlEventArgs)
        ' The name is checked before the relationship, so only the first missing field is
        ' reported, and focus goes to it.
        If e.Form.Controls("姓名").text = "" Then
            MessageBox.Show("姓名不可为空")
            e.Form.Controls("姓名").select()
        ElseIf e.Form.Controls("关系").text = "" Then
            MessageBox.Show("关系不可为空")
            e.Form.Controls("关系").select()
        Else
            ' Appends a row to a fixed table rather than the form's own table. Each field is
            ' copied as control text, and the table is saved before the form closes.
            Tables.Item("未入职人员档案_编辑_Table1").AddNew
            Tables.Item("未入职人员档案_编辑_Table1").Current.Item("职务") = e.Form.Controls("职务").text
            Tables.Item("未入职人员档案_编辑_Table1").Current.Item("出生时间") = e.Form.Controls("出生时间").text
            Tables.Item("未入职人员档案_编辑_Table1").Current.Item("工作单位") = e.Form.Controls("工作单位").text
            Tables.Item("未入职人员档案_编辑_Table1").Current.Item("关系") = e.Form.Controls("关系").text
            Tables.Item("未入职人员档案_编辑_Table1").Current.Item("联系电话") = e.Form.Controls("联系电话").text
            Tables.Item("未入职人员档案_编辑_Table1").Current.Item("姓名") = e.Form.Controls("姓名").text
            Tables.Item("未入职人员档案_编辑_Table1").Current.Item("政治面貌") = e.Form.Controls("政治面貌").text
            Tables.Item("未入职人员档案_编辑_Table1").Current.Item("证件号码") = e.Form.Controls("证件号码").text
            Tables.Item("未入职人员档案_编辑_Table1").Save
            MessageBox.Show("保存成功")
            e.Form.Close
        End If
    End Sub
    Public Sub AW3a39nWxuFX315D8(ByVal e As Foxtable.ControlEventArgs)
        ' A checked box disables sKeeper; clearing the box enables it again.
        If e.Sender.Checked Then
            e.Form.Controls("sKeeper").Enabled = False
        Else
            e.Form.Controls("sKeeper").Enabled = True
        End If
    End Sub
    Public Sub Abtxxe1qPD3sdGR7F(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_库存管理").show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    '签到管理跳转
    Public Sub A7xdTzW1GDHdjJwp1(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_考勤签到管理").show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    '特殊要求筛选
    Public Sub A5t2YmcVRhbmDHuAt(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table = Tables.Item(e.Form.Name & "_Table1")
        ' Replaces any filter already on the grid, such as one set by the text search.
        dt.Filter = "beSpecial = 1"
        MsgBox("筛选完成")
    End Sub
    '无法取样退厂
    Public Sub AgGQtFCkjgo2neY3Z(ByVal e As Foxtable.ControlEventArgs)

        '权限控制
        If Not CBool(Functions.Execute("ZMQX", "【销售协调_人员_办事处_编辑】")) Then
            MsgBox("你没有权限")
            Exit Sub:End If
        '检查是否选中行
        If Tables.Item(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("请选中行")
            Exit Sub
        End If

        ' Checks run in order: permission, then a selected row, then OK in the confirm dialog.
        ' Failing any one leaves the data untouched.
        Dim MyReturn As DialogResult

        '询问对话框
        MyReturn = MessageBox.Show("是否确认已报废处理?", "提示", MessageBoxButtons.OKCancel)
        If MyReturn = DialogResult.OK Then

        Else
            Exit Sub
        End If

        ' Only the selected row is marked and saved. The table is then fully reloaded so the grid
        ' shows the stored state.
        Tables.Item(e.Form.Name & "_Table1").Current.Item("state") = "报废"
        Tables.Item(e.Form.Name & "_Table1").Current.Save
        Tables.Item(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)
    End Sub


    Public Sub Abx1oXExGVg0fJDWO(ByVal e As Foxtable.ControlEventArgs)
        ' For a labor contract, a renewal with no fixed term disables endDate. A first signing
        ' disables planWage2Date only for sales staff. Any other type disables trialEndDate and
        ' planWage2Date. Other contract kinds disable those same two. This handler only disables
        ' controls.
        If e.Sender.text = "劳动合同" Then
            If e.Form.Controls("laborContractType").value = "续签无固定期限" Then
                e.Form.Controls("endDate").enabled = False
            ElseIf e.Form.Controls("laborContractType").value = "初签" Then
                If e.Form.Controls("personType").text = "销售" Then
                    e.Form.controls("planWage2Date").Enabled = False
                End If
            Else
                e.Form.Controls("trialEndDate").enabled = False
                e.Form.controls("planWage2Date").Enabled = False
            End If
        Else
            e.Form.Controls("trialEndDate").enabled = False
            e.Form.controls("planWage2Date").Enabled = False
        End If
    End Sub

    Public Sub Azg7YBIMTCrXFRbiG(ByVal e As Foxtable.ControlEventArgs)
        Dim MyReturn As DialogResult

        '询问对话框
        MyReturn = MessageBox.Show("是否确认?", "确认", MessageBoxButtons.OKCancel)
        If MyReturn = DialogResult.OK Then

        Else
            Exit Sub
        End If
        ' The form's id value is converted to Integer before it is passed, with the state, to the
        ' external function.
        Dim id As Integer = e.Form.Controls("id").value
        Dim strState As String = "已操作"
        Dim jsonstr = Newtonsoft.Json.Linq.JObject.Parse(Functions.Execute("公积金减员", id, strState))
        ' A JSON code of 0 means failure, and its error text is shown. Any other code fires
        ' button3.
        If CInt(jsonstr("code")) = 0 Then
            MsgBox(jsonstr("error"))
            Exit Sub
        Else
            e.Form.Controls("button3").performclick()
        End If

    End Sub


    Public Sub A5UG4RBBJtsLesZvV(ByVal e As Foxtable.ControlEventArgs)
        Dim doc As New PrintDoc
        Dim g As New C1.C1Preview.RenderTable
        ' Prints a fixed employee table with six chosen columns, whatever form fires the handler.
        Dim dt As Table = Tables.Item("基础档案_员工")    '要导出的数据的名称
        '需要导出的列，根据模板的设计，可自行调整，放在数组里
        Dim cols() As String = {"员工编号", "员工姓名", "部门代码", "性别", "雇佣状态", "人员类别"}
        Dim row As Integer, col As Integer
        g.Width = "Auto"
        g.SplitHorzBehavior = 1
        g.Style.Font = dt.Font      '设置表格的字体
        For col = 0 To cols.Length - 1  '循环输出标题单元格内容
            ' Row 0 of the render table holds the headers, so data row n goes to render row n+1.
            ' Six columns over 100 rows give 101 rows.
            g.Cells(0, col).Text = cols(col)
            g.Cells(0, col).Style.TextAlignHorz = 1
            ' Each printed column takes the print width of the matching grid column.
            g.Cols(col).Width = dt.Cols(cols(col)).PrintWidth   '将列的宽度设置与表格中列的宽度一致
            ' Numeric and date columns get a different horizontal alignment from text columns.
            If dt.Cols(cols(col)).IsNumeric() OrElse dt.Cols(cols(col)).IsDate() Then
                g.Cols(col).Style.TextAlignHorz = 2
            End If
            For row = 0 To dt.Rows.Count - 1    '循环输出所有数据行
                g.Cells(row + 1, col).Text = dt.Rows(row).Item(cols(col))
            Next
        Next
        g.Style.GridLines.All = New C1.C1Preview.LineDef(Color.Gray)    '设置网格线颜色
        g.CellStyle.Spacing.All = 0.5
        g.Rows(0).Style.TextAlignHorz = 1
        g.RowGroups(0, 1).Header = 3    '首行重复
        ' The table is added to the document only after all cells are filled, and then shown as a
        ' preview.
        doc.Body.Children.Add(g)
        doc.Preview()
    End Sub

    Public Sub A4KcDYeIKOjGZ83Oj(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_库存管理_初始化审核列表").show(Integer.MaxValue, Integer.MaxValue)
    End Sub


    '销售计划年份
    Public Sub AJEAM9z5TBF2LucJW(ByVal e As Foxtable.ControlEventArgs)
        ' The year list is rebuilt from the function each time this event fires.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2019)
    End Sub
    '表头中文化
    Public Sub Atzr6cRLJhdZYgf3m(ByVal e As Foxtable.FormEventArgs)
        ' The refresh button is clicked before the headers are renamed, so renaming runs on the
        ' freshly loaded table.
        e.Form.Controls("刷新").PerformClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    ''快速筛选
    Public Sub AWJDopLHkErrUa1hN(ByVal e As Foxtable.ControlEventArgs)
        Dim strValue As String = e.Sender.text
        Dim strFilter As String = ""
        strValue = Replace(strValue, "'", "''")

        ' Same filter building as the location search, over staffId, the employee name column and
        ' cardName.
        Dim strNames() As String = {"staffId", "员工姓名", "cardName"}
        For Each strName In strNames
            strFilter = strFilter & " or " & strName & " like '%" & strValue & "%'"
        Next

        strFilter = strFilter.Trim().Trim("or").Trim("r")
        Tables.Item(e.Form.Name & "_Table1").Filter = strFilter
    End Sub


    Public Sub AqbY7l9flGs362YbE(ByVal e As Foxtable.FormEventArgs)
        Tables.Item("行政模块_档案管理_编辑文件_table1").AddNew
        ' Assumes table5 has a selected row, whose 档案编号 links the new file record to that archive.
        Tables.Item("行政模块_档案管理_编辑文件_table1").Current.Item("档案编号") = Tables.Item("行政模块_档案管理_table5").Current.Item("档案编号")
        Tables.Item("行政模块_档案管理_编辑文件_table1").Current.Item("状态") = "未处理"
        ' AddMonths keeps the day where possible, or clamps it to the target month's last day.
        Tables.Item("行政模块_档案管理_编辑文件_table1").Current.Item("提醒时间") = System.DateTime.Today.addmonths(1)
    End Sub


    '中号追大号
    Public Sub AwSi1zcUAyanKmbsG(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table

        dt = Tables.Item(e.Form.Name & "_Table2")
        Dim StrSQL As String = "select ParentJCode from E9_Track.dbo.TRC_TrackCode_Export where JCode = '*Jcode*'"

        Dim row As Row
        Dim Jcode As String
        Dim LargeCode As String
        Dim dic As New Dictionary(Of String, String)

        ' Fills 大号 for every row of Table2 from the 中号 value. Codes of five characters or fewer
        ' are skipped.
        For Each row In dt.Rows
            Jcode = row.Item("中号")

            If Jcode.Length <= 5 Then Continue For

            ' The dictionary caches each looked-up code, so three rows sharing one 中号 cost a
            ' single query.
            If dic.ContainsKey(Jcode) Then
                row.Item("大号") = dic.Item(Jcode)
            Else
                ' Quotes in the code are doubled before it is placed into the SQL literal.
                LargeCode = Functions.Execute("SQLGetValue", "嘉华数据源", StrSQL.Replace("*Jcode*", Jcode.Replace("'", "''")))
                row.Item("大号") = LargeCode
                dic.Add(Jcode, LargeCode)
            End If
        Next
    End Sub


    Public Sub AKJjvaASs7yJa3PSn(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.text = "初签" Then
            e.Form.Controls("wage1").Visible = True
        Else
            ' Hiding wage1 also clears it, so a value entered for a first signing does not remain
            ' after the type changes.
            e.Form.Controls("wage1").Visible = False
            e.Form.Controls("wage1").value = Nothing
        End If
    End Sub

    '防止连续两次单击
    Public Sub AKxLBDmoTBC6vbeDq(ByVal e As Foxtable.ControlEventArgs)
        Dim c As WinForm.Control = e.Sender
        If TypeOf c Is WinForm.Button Then
            ' Static keeps one timestamp across all calls of this handler, shared by every button
            ' that uses it. On the first call it holds Date's default, so the span is huge.
            Static dtPreClickTime As Date
            Dim dtSpan As TimeSpan = Date.Now - dtPreClickTime
            ' The time is updated before the test, so clicks at 0 ms and 600 ms give a span of 600
            ' ms, below the 1000 ms limit.
            dtPreClickTime = Date.Now
            If dtSpan.totalmilliseconds < 1000 Then
                Exit Sub
            End If
        End If
    End Sub


    Public Sub AsUWc9UvjZjh6lWbu(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "招聘模块_招聘岗位模板", 1)
    End Sub


    Public Sub ApaP9eYbwsxD344SR(ByVal e As Foxtable.ControlEventArgs)
        Dim y, m As String
        y = e.Form.Controls("y").Value
        m = e.Form.Controls("m").Value

        ' The caption combines the selected year and month values.
        e.Form.Controls("Button1").Text = "汇总" & y & "年" & m & "月费用数据"
    End Sub

    Public Sub Amslz1bvXjTEfscpy(ByVal e As Foxtable.ControlEventArgs)
        ' Deletes every row whose _Identify is not null.
        Tables.Item("内部_商务流向_原始流向").DataTable.DeleteFor(" _Identify is not null")
    End Sub

    '导出excel
    Public Sub ABqO1VlmB2C1qpAeT(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New System.Windows.Forms.SaveFileDialog
        ' Only .xls is offered. Row numbers, cell styles and visible columns only are exported.
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim f As New Foxtable.SaveExcelFlags
            f.RowNumber = True
            f.CellStyle = True
            f.VisibleOnly = True
            Tables.Item(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", f)
            ' Opens the saved file right after export, with whatever program handles .xls.
            Dim p As New Foxtable.Process
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub

    ''秒锁
    Public Sub AlB8zIc2Gjs5Gmmrr(ByVal e As Foxtable.ControlEventArgs)
        Dim tp As String = e.Sender.text
        ' Any caption other than 开始, including empty, becomes 开始.
        If tp = "开始" Then
            e.Sender.text = "停止"
        Else
            e.Sender.text = "开始"
        End If
    End Sub

    Public Sub Aup8UwDpFKgGYZzIj(ByVal e As Foxtable.ControlEventArgs)
        ' Runs whatever button3's click handler does.
        e.Form.Controls("button3").performclick()
    End Sub

    Public Sub ANxV2NOHIEroWpeiO(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub ABEuGmEbFRZ7s3PZ6(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub AwHzaI4sGxWddU7ET(ByVal e As Foxtable.ControlEventArgs)
        ' Runs whatever button2's click handler does.
        e.Form.Controls("button2").PerformClick()
    End Sub

End Module
