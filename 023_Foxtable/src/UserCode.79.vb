' Event handlers for Foxtable forms: one puts a department form into edit mode, others set up a
' merged grid, open attendance forms after a permission check, fill a text template, export or
' chart a table, pass a tree node's id back to another form, and mark list rows as deleted. Most
' handlers work on the table named after the form plus "_Table1". The tree picker and whatever
' opened it share data through Vars entries. Option Compare Text makes the string comparisons here
' case-insensitive.
Option Compare Text
Imports System.Windows.Forms
Imports Foxtable
Imports System.IO
Partial Public Module UserCode

    ''' <summary>
    ''' Enters edit mode: the 增加/修改/删除/撤销/反撤 buttons and TreeView1 are turned off, and only 放弃 or 保存
    ''' can leave this state.
    ''' </summary>
    Sub AcjFdhHOFZiYlZVLi(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("增加").Enabled = False
        e.Form.Controls("修改").Enabled = False
        e.Form.Controls("删除").Enabled = False
        e.Form.Controls("撤销").Enabled = False
        e.Form.Controls("反撤").Enabled = False
        e.Form.Controls("放弃").Enabled = True
        e.Form.Controls("保存").Enabled = True
        ' 部门代码 stays locked, so in this state only 部门名称, 使用 and 选择 can be edited.
        e.Form.Controls("部门代码").enabled = False
        e.Form.Controls("部门名称").enabled = True
        e.Form.Controls("使用").enabled = True
        e.Form.Controls("选择").enabled = True
        e.Form.Controls("TreeView1").enabled = False
    End Sub


    Sub ADxTIES1iukI3I0R1(ByVal e As Foxtable.FormEventArgs)
        With Tables(e.Form.Name & "_Table1")
            ' MergeSort on 分类 puts equal values next to each other, so each category merges into
            ' one block instead of several runs.
            .MergeMode = Foxtable.MergeModeEnum.All
            .MergeCols.Clear()
            .MergeCols.Add("分类")
            .MergeSort = "分类"
            .AllowMerge = True
            .AutoSizeRows(2)
        End With
    End Sub
    Sub AOY3bD2SD4TKY1KcI(ByVal e As Foxtable.ControlEventArgs)
        ' Returns at once when Functions.Execute("ZM禁止连击") returns True.
        If Functions.Execute("ZM禁止连击") Then Return
        ' The Then branch is empty on purpose: passing either check falls through to Show. Or does
        ' not short-circuit, so both checks always run.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤专员") Or Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤架构管理") Then
        Else
            MsgBox("你没有权限")
            Return
        End If

        Forms("考勤管理_非销请假管理").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub
    Sub AJmflqobAIoeotgyU(ByVal e As Foxtable.ControlEventArgs)
        ' The caption is built as "生成" + y + "年" + quarter + drugType + "人员盘点数据".
        e.Form.Controls("Button1").Text = "生成" & e.Form.Controls("y").Value & "年" & e.Form.Controls("quarter").Value & e.Form.Controls("drugType").Value & "人员盘点数据"
    End Sub

    Sub AEIk0O4LZmzRRoSTt(ByVal e As Foxtable.ControlEventArgs)

        ' Starts as Nothing, and &= treats Nothing as an empty string.
        Dim subordinateNames As String
        Dim list1 As WinForm.ListBox = e.Form.Controls("协调下属列表")
        For i As Integer = 0 To list1.Items.Count - 1
            Dim item = list1.Items(i)
            ' Any existing entry whose employee number equals the current employee number counts
            ' as a duplicate, and nothing is added.
            If CStr(item).Split("|")(0) = CStr(Tables(e.Form.Name & "_Table1").Current("员工编号")) Then
                MessageBox.Show("该员工已选取")
                Exit Sub
            End If
        Next
        ' Each list entry is stored as "员工编号|员工姓名".
        list1.Items.Add(Tables(e.Form.Name & "_Table1").Current("员工编号") & "|" & Tables(e.Form.Name & "_Table1").Current("员工姓名"))
        Dim list11 As WinForm.ListBox = e.Form.Controls("协调下属列表")
        For i As Integer = 0 To list11.Items.Count - 1
            subordinateNames &= "|" & list11.Items(i)
        Next

        ' Removes every digit, then collapses "||" into ",". For numeric ids, "12|张三" and "34|李四"
        ' become "|12|张三|34|李四", then "||张三||李四", then ",张三,李四", keeping the leading comma.
        subordinateNames = subordinateNames.Replace(0, "")
        subordinateNames = subordinateNames.Replace(1, "")
        subordinateNames = subordinateNames.Replace(2, "")
        subordinateNames = subordinateNames.Replace(3, "")
        subordinateNames = subordinateNames.Replace(4, "")
        subordinateNames = subordinateNames.Replace(5, "")
        subordinateNames = subordinateNames.Replace(6, "")
        subordinateNames = subordinateNames.Replace(7, "")
        subordinateNames = subordinateNames.Replace(8, "")
        subordinateNames = subordinateNames.Replace(9, "")
        subordinateNames = subordinateNames.Replace("||", ",")
        ' Clearing 操作类型 and setting it back changes its text twice, so its change handler runs
        ' again while its final value stays the same.
        Dim operationType As String = e.Form.Controls("操作类型").text
        e.Form.Controls("操作类型").text = ""
        e.Form.Controls("操作类型").text = operationType
        ' Placeholders are replaced inside 基础模板 itself, so one filled on an earlier run is no
        ' longer there to replace.
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级编号]", e.Form.Controls("上级编号").value)
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[下属姓名列表]", subordinateNames)
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[生效日期]", Format(e.Form.Controls("生效日期").value, "yyyy年MM月dd日"))
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[职务]", e.Form.Controls("职务").value)
        ' An empty 上级姓名 falls back to "营销中心".
        If e.Form.Controls("上级姓名").value = "" Then
            e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级姓名]", "营销中心")
        Else
            e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级姓名]", e.Form.Controls("上级姓名").value)
        End If
        e.Form.Controls("TextBox1").text = e.Form.Controls("基础模板").text
        Vars("编辑器校验") = 0
    End Sub

    Sub A0be4pL3ob6WYr1J8(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        ' If the dialog is cancelled, nothing is written.
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim flags As New Foxtable.SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", flags)
            ' Starting a Process on the saved path opens the file in the program associated with
            ' .xls.
            Dim p As New Foxtable.Process
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub

    Sub Al5IG1I89jpd8jr7Q(ByVal e As Foxtable.FormEventArgs)
        Dim today As Date = Date.Now().Date()
        Dim beforeMonth As Date = Date.Now.AddDays(-30).Date
        e.Form.Controls("startDate").value = beforeMonth
        e.Form.Controls("endDate").value = today
        Dim sql As String = e.Form.Controls("sql").text
        ' The literal "条件" in the SQL text becomes a 30-day range. Both dates are joined into the
        ' SQL as text and sit at midnight.
        sql = sql.Replace("条件", "DispatchList.dDate >= '" & beforeMonth & "' and DispatchList.dDate <= '" & today & "'")
        Tables(e.Form.Name & "_Table1").Fill(sql, "用友数据源", True)
        Dim p As Table = Tables(e.Form.Name & "_Table1")
        Dim chart As WinForm.Chart = e.Form.Controls("Chart1")
        chart.ChartType = Foxtable.ChartTypeEnum.Line
        chart.SeriesList.Clear()
        Dim s As Foxtable.WinForm.ChartSeries = chart.SeriesList.Add
        ' One point per row, and X is just the row index.
        s.Length = p.Rows.Count
        Dim m As Integer = 0
        For i As Integer = 0 To s.Length - 1
            s.X(i) = i
            s.Y(i) = p.Rows(i)("dailyTotalMoney")
            Dim d As Date = p.Rows(i)("dDate")
            Dim mm As Integer = d.Month
            ' m starts at 0, so the first point always shows its month. After that the month
            ' appears only where it changes: rows dated 30, 31, 1 are labelled "30 n月", "31", " 1
            ' n+1月". This assumes the rows come back in date order.
            If mm <> m Then
                chart.AxisX.SetValueLabel(i, " " & d.Day & vbNewLine & d.Month & "月")
                m = mm
            Else
                chart.AxisX.SetValueLabel(i, d.Day.ToString())
            End If
        Next
        ' Without this, the custom value labels set above are not shown.
        chart.AxisX.AnnoWithLabels = True
    End Sub

    Sub AVNIeowqJrrbP6WaE(ByVal e As Foxtable.FormEventArgs)
        With Tables(e.Form.Name & "_Table1")
            ' Shows the newest createTime first.
            .Sort = "createTime desc"
        End With
    End Sub

    Sub AP5XGzMGmCgCxJJxZ(ByVal e As Foxtable.TreeViewEventArgs)
        Dim targetFrom As String = Vars("通用模块_传递数据来源字段")
        Dim targetTo As String = Vars("通用模块_传递控件接收字段")
        ' The two Vars hold pipe-separated lists. arry_targetTo must have at least as many entries
        ' as arry_targetFrom.
        Dim arry_targetFrom() As String = targetFrom.Split("|")
        Dim arry_targetTo() As String = targetTo.Split("|")
        Dim row As Foxtable.DataRow = e.Node.DataRow
        For i As Integer = 0 To arry_targetFrom.Length - 1
            ' Every target control gets the node row's id, whatever source field is listed.
            Forms(Vars("通用模块_传递窗口名称")).Controls(arry_targetTo(i)).text = row.Item("id")
        Next
        ' The shared Vars are cleared before closing, so the next picker call starts with no
        ' targets.
        Vars("通用模块_传递窗口名称") = ""
        Vars("通用模块_传递数据来源字段") = ""
        Vars("通用模块_传递控件接收字段") = ""
        e.Form.Close()
    End Sub

    Sub A070xMrC1S6IGrWnl(ByVal e As Foxtable.ControlEventArgs)
        ' Shows only rows whose enabled equals 1.
        Tables(e.Form.Name & "_Table1").Filter = "enabled = 1"
    End Sub

    Sub A49Opu0De2cT1yiMI(ByVal e As Foxtable.ControlEventArgs)
        ' Runs button2's Click handler as if it had been clicked.
        e.Form.Controls("button2").performClick()
    End Sub

    Sub AozRqgC7jMD2NH3Xr(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZM禁止连击") Then Return
        ' Requires the 考勤专员 permission, or Functions.Execute("是否非销考勤主管") returning True.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤专员") Or Functions.Execute("是否非销考勤主管") Then
            Functions.Execute("打开窗口通用方法", "考勤管理_生成非销考勤表", 3)
        Else
            MsgBox("您没有权限")
        End If
    End Sub

    Sub ATLaJW3hVDDjc52su(ByVal e As Foxtable.ControlEventArgs)
        ' Writes to the current row of V招聘模块_招聘人才库, not to this form's table.
        Tables("V招聘模块_招聘人才库").Current.Item("状态") = 15
        e.Form.Close()
    End Sub


    ''' <summary>
    ''' Soft delete: the DataRow kept in the item's Tag is flagged beDel = 1 and saved, and only the
    ''' list item is removed.
    ''' </summary>
    Sub AhHxheN1B0KgKDQgn(ByVal e As Foxtable.ControlEventArgs)
        Dim lv As WinForm.ListView = e.Form.Controls("ListView1")
        Dim lvr As Foxtable.WinForm.ListViewRow
        If Not lv.Current() Is Nothing Then
            Dim res As DialogResult = MessageBox.Show("是否确认删除?", "确认", MessageBoxButtons.OKCancel)
            If res = DialogResult.OK Then
            Else
                Exit Sub
            End If
            lvr = lv.Current
            Dim r As Foxtable.DataRow = lvr.Tag
            r.Item("beDel") = 1
            ' Saving comes before lvr.Delete, so if Save throws, the item stays visible.
            r.Save()
            lvr.Delete()
        Else
            MsgBox("未选中行")
        End If
    End Sub
End Module
