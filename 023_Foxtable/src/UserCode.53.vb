' Event handlers for Foxtable forms. Each public sub takes a control or form event argument and
' works on tables named by the form name plus a "_TableN" suffix, so it only fits forms whose
' tables follow that naming. The handlers mark or delete the selected row, toggle filters, export
' to Excel, load filtered data and show or hide day columns for a month. Control captions and each
' table's current row act as shared state between clicks. Option Compare Text makes every string
' equality test in the file case-insensitive.
Option Compare Text
Imports Foxtable

Partial Module UserCode
    '-----标记处理中
    Public Sub AbmbXwtpLQg5ObCvF(ByVal e As Foxtable.ControlEventArgs)
        ' Current is Nothing when no row is selected, so this guard comes before any read of the
        ' row.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("未选中行")
        Else
            ' Rows already marked "已处理" are left unchanged, so a finished record cannot be moved
            ' back to in-progress.
            If Tables(e.Form.Name & "_Table1").Current.Item("status") = "已处理" Then
                MsgBox("已经处理完毕了")
                Exit Sub
            End If

            Tables(e.Form.Name & "_Table1").Current.Item("status") = "处理中"
            ' solveTime is overwritten with the current time on every successful mark, and Save
            ' writes this one row at once.
            Tables(e.Form.Name & "_Table1").Current.Item("solveTime") = Now
            Tables(e.Form.Name & "_Table1").Current.Save()
            MsgBox("已成功标记为处理中")
        End If
    End Sub
    Public Sub AgX5qVyD3MLDHZnEX(ByVal e As Foxtable.ControlEventArgs)
        ' The caption is the toggle state: it names the action the next click performs, and each
        ' branch swaps it. For example, "显示所有" clears the filter and the caption becomes "显示启用".
        ' Any other caption does nothing.
        If e.Sender.text = "显示所有" Then
            Tables(e.Form.Name & "_Table3").Filter = ""
            e.Sender.text = "显示启用"
            Tables(e.Form.Name & "_Table3").Sort = "发布时间 desc"
        ElseIf e.Sender.text = "显示启用" Then
            ' Keeps only rows whose 启用 is true; the sort is re-applied in both branches.
            Tables(e.Form.Name & "_Table3").Filter = "启用 = 'true'"
            e.Sender.text = "显示所有"
            Tables(e.Form.Name & "_Table3").Sort = "发布时间 desc"
        End If
    End Sub
    Public Sub Ao6QdqAox1MLyJxAO(ByVal e As Foxtable.ControlEventArgs)
        ' Trims surrounding whitespace from the sender's value and writes it back in place.
        e.Sender.value = e.Sender.value.trim()
    End Sub
    Public Sub A9hLP2ucNkY3mmipl(ByVal e As Foxtable.FormEventArgs)
        ' Needs a current row in 市场安排总览_Table1; its fields are copied into this form's text
        ' controls before any loading.
        With Tables("市场安排总览_Table1")
            e.Form.Controls("省份").text = .Current.Item("省份")
            e.Form.Controls("区域").text = .Current.Item("区域")
            e.Form.Controls("经理").text = .Current.Item("经理")
            e.Form.Controls("人员").text = .Current.Item("人员")
            e.Form.Controls("人员编号").text = .Current.Item("人员编号")
        End With

        With Tables(e.Form.Name & "_Table1")
            ' Captions are set before BuildHeader so the rebuilt header shows the new names.
            .Cols("fullname").Caption = "医院全名"
            .Cols("officeName").Caption = "科室"
            .Cols("marketType").Caption = "市场类型"
            .Cols("marked").Caption = "标记"
            .BuildHeader()
        End With

        With Tables(e.Form.Name & "_Table2")
            .Cols("fullname").Caption = "医院全名"
            .Cols("officeName").Caption = "科室"
            .Cols("marketType").Caption = "市场类型"
            .Cols("alias").Caption = "别名"
            .Cols("shortname").Caption = "简称"
            .Cols("staffId").Caption = "员工编号"
            .Cols("province").Caption = "省份"
            .Cols("city").Caption = "城市"
            .BuildHeader()
        End With

        ' With an empty staff number, rows are loaded under staffId "dkf" plus the overview row's
        ' _Identify (e.g. 12 gives 'dkf12') and only 待开发移入 is enabled. Otherwise rows for that
        ' staff number are loaded and three other move-in buttons are enabled.
        If e.Form.Controls("人员编号").text = "" Then
            Dim staffId As String = Tables("市场安排总览_Table1").Current.Item("_Identify")
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.staffId = 'dkf" & Tables("市场安排总览_Table1").Current.Item("_Identify") & "' and a.beDel = 0   "
            Tables(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)
            e.Form.Controls("待开发移入").enabled = True
        Else
            ' Single quotes are doubled so a quote inside the number stays within the SQL literal.
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.staffId = '" & CStr(e.Form.Controls("人员编号").text).Replace("'", "''") & "' and a.beDel = 0  "
            Tables(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)
            e.Form.Controls("促销移入").enabled = True
            e.Form.Controls("兼管移入").enabled = True
            e.Form.Controls("开发移入").enabled = True
        End If


        ' Table2 gets records without a staffId (null or empty) whose beDel is 0 in both joined
        ' sources a and b.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "a.beDel = 0 and (a.staffId is null or a.staffId = '') and b.beDel = 0 "
        Tables(e.Form.Name & "_Table2").DataTable.Load(True, Nothing)
    End Sub
    Public Sub A1Pr0kiHzLFy6g97r(ByVal e As Foxtable.ControlEventArgs)
        Forms("薪资模块_其他代扣类型管理").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub
    Public Sub AK4B4JzTGisqu1IfG(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Row numbers and cell styles are exported, and only what is visible.
            Dim flg As New Foxtable.SaveExcelFlags()
            flg.RowNumber = True
            flg.CellStyle = True
            flg.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", flg)

            ' Starting a process with the saved path as its file opens the exported workbook right
            ' after saving.
            Dim P As New Foxtable.Process()
            P.File = sfd.FileName
            P.Start()
        End If
    End Sub
    Public Sub AIMFLX72rHR0zx9lg(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim flg As New Foxtable.SaveExcelFlags()
            flg.RowNumber = True
            flg.CellStyle = True
            flg.VisibleOnly = True
            ' Same export as above, but for Table7 and with an empty sheet name.
            Tables(e.Form.Name & "_Table7").SaveExcel(sfd.FileName, "", flg)

            Dim P As New Foxtable.Process()
            P.File = sfd.FileName
            P.Start()
        End If
    End Sub
    Public Sub AGfDLPRFv3c8mG9v9(ByVal e As Foxtable.ControlEventArgs)
        ' The keyword goes through EscapeLikeFilterText before it sits between % wildcards, so
        ' rows match when MANE or MOBILE contains it anywhere.
        Dim kw As String = EscapeLikeFilterText(e.Form.Controls("TextBox1").text)
        Tables(e.Form.Name & "_Table1").Filter = " MANE  Like '%" & kw & "%'  or MOBILE  Like '%" & kw & "%'  "
    End Sub
    Public Sub AO2aERWcUp1gd2Flz(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("请选择行")
        Else
            ' Rules depend on 整体进度. At "起始" only coordinators (the ZMQX check) may delete, with no
            ' confirmation. At "填写沟通中" coordinators are refused, and direct managers or sales
            ' directors may delete after confirming, except rows with bemarked 1. Any other stage
            ' refuses.
            If e.Form.Controls("整体进度").text = "起始" Then
                If Functions.Execute("ZMQX", "销售协调_市场_销量计划数_协调") Then
                    Tables(e.Form.Name & "_Table1").Current.Delete()
                    ' A table-level Save writes the deletion.
                    Tables(e.Form.Name & "_Table1").Save()
                Else
                    MsgBox("只有协调人员能在当前状态下删除市场")
                    Exit Sub
                End If
            ElseIf e.Form.Controls("整体进度").text = "填写沟通中" Then
                If Functions.Execute("ZMQX", "销售协调_市场_销量计划数_协调") Then
                    MsgBox("协调人员仅能在确认市场信息前删除市场")
                Else
                    If Functions.Execute("ZMQX", "销售协调_市场_销量计划数_直管干部") Or Functions.Execute("ZMQX", "销售协调_市场_销量计划数_销售总监") Then
                    Else
                        MsgBox("只有直管干部能够修改市场")
                        Exit Sub
                    End If

                    ' bemarked 1 flags markets added by the coordination department; these stay
                    ' protected from managers.
                    If Tables(e.Form.Name & "_Table1").Current.Item("bemarked") = 1 Then
                        MsgBox("当前市场由协调部添加,直管干部无法删除")
                        Exit Sub
                    End If
                    ' Only OK continues; Cancel leaves the row in place.
                    Dim Result As DialogResult = MessageBox.Show("是否确认?", "确认", MessageBoxButtons.OKCancel)
                    If Result = Windows.Forms.DialogResult.OK Then
                    Else
                        Exit Sub
                    End If
                    Tables(e.Form.Name & "_Table1").Current.Delete()
                    Tables(e.Form.Name & "_Table1").Save()
                End If
            Else
                MsgBox("当前状态不支持删除市场")
                Exit Sub
            End If
        End If
    End Sub
    Public Sub Aa9AKQqksNsvJHQYE(ByVal e As Foxtable.ControlEventArgs)
        If Not Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            ' No Save follows here, unlike the deletions in the handler above.
            Tables(e.Form.Name & "_Table1").Current.Delete()
        End If
    End Sub
    Public Sub A4CXbzoVbI0vZJpWq(ByVal e As Foxtable.ControlEventArgs)
        ' Choosing "无" or "不知道" copies that same text into both the high-school province and city
        ' of the talent-pool table's current row. That table name is fixed, not built from the
        ' form name.
        If e.Sender.text = "无" Or e.Sender.text = "不知道" Then
            Tables("V招聘模块_招聘人才库_Table1").Current.Item("高中省份") = e.Sender.text
            Tables("V招聘模块_招聘人才库_Table1").Current.Item("高中城市") = e.Sender.text
        End If
    End Sub
    Public Sub AhfbuOpmy5pjmbEPt(ByVal e As Foxtable.ControlEventArgs)
        ' Closes the form that raised the event.
        e.Form.Close()
    End Sub
    Public Sub AALy20XLDyNVkWhn9(ByVal e As Foxtable.ControlEventArgs)
        'v3312  修改表单状态开控件编辑状态
        If e.Form.Controls("状态").text = "录入" Then
            ' Editing is opened only in "录入" status. Each listed name must match a control on the
            ' form, and Button2 is disabled while Buttons 1, 4 and 5 are enabled.
            Dim controlNameList() As String = {"畅迪1号", "畅迪2号", "畅迪3号", "畅迪4号", "预计用药时间", "畅迪5号", _
                    "订单编号", "金额", "医院", "科室", "客户名称", "领料原因", "日期", "省份", "收货地址", "收货人", _
                    "收货人电话", "总数量", "录入人", "录入人工号", "录入日期", "状态", "审核人", "审核人工号", "审核日期"}
            For Each controlName As String In controlNameList
                e.Form.Controls(controlName).Enabled = True
            Next
            e.Form.Controls("Button1").Enabled = True
            e.Form.Controls("Button4").Enabled = True
            e.Form.Controls("Button5").Enabled = True
            e.Form.Controls("Button2").Enabled = False
        Else
            MessageBox.Show("您好,您没有权限.")
            Exit Sub
        End If
    End Sub
    Public Sub AgD5I1imEbjZajnTm(ByVal e As Foxtable.ControlEventArgs)
        ' Leaves edit mode: the table becomes read-only, and the enter and exit buttons swap
        ' enabled states so they alternate.
        Tables(e.Form.Name & "_Table1").AllowEdit = False

        e.Form.Controls("导出数据").Enabled = True
        e.Form.Controls("进入编辑模式").Enabled = True
        e.Form.Controls("退出编辑模式").Enabled = False
        e.Form.Controls("刷新显示全部").Enabled = True
    End Sub
    Public Sub AKm5bpm7CvjCi6F7b(ByVal e As Foxtable.ControlEventArgs)
        Dim LastBMFZ As String = Nothing
        ' The chosen year and month are copied into the y and m controls before data is loaded.
        e.Form.Controls("y").value = e.Form.Controls("年").value
        e.Form.Controls("m").value = e.Form.Controls("月份").value
        Dim Year As Integer = e.Form.Controls("年").value
        Dim Month As Integer = e.Form.Controls("月份").value
        With Tables(e.Form.Name & "_Table2")
            ' Year and month are embedded as quoted text in the filter.
            .DataTable.LoadFilter = "a.belongedYear ='" & Year & "' and a.belongedMonth = '" & Month & "'"
            .DataTable.Load(True, Nothing)

            'P1009 区分大小月
            Dim longMonths() As Integer = {1, 3, 5, 7, 8, 10, 12}
            ' 再定义一个大的数组
            Dim bigMonth As New List(Of Integer)
            bigMonth.AddRange(longMonths)

            ' Days 29 and 30 are shown first so hiding from a previous month does not carry over;
            ' day 31 is set in every branch. For example, Feb 2024 shows 29 and hides 30–31, Feb
            ' 2023 hides 29–31, April hides 31, and July shows all.
            .Cols("day29A").Visible = True
            .Cols("day29B").Visible = True
            .Cols("day30A").Visible = True
            .Cols("day30B").Visible = True
            If Month = 2 Then
                If DateTime.IsLeapYear(Year) = True Then
                    .Cols("day30A").Visible = False
                    .Cols("day30B").Visible = False
                    .Cols("day31A").Visible = False
                    .Cols("day31B").Visible = False
                Else
                    .Cols("day29A").Visible = False
                    .Cols("day29B").Visible = False
                    .Cols("day30A").Visible = False
                    .Cols("day30B").Visible = False
                    .Cols("day31A").Visible = False
                    .Cols("day31B").Visible = False
                End If
            Else
                '若不是2月，则判断此月份是hi大月还是小月，如果是大月，则30号 31号都不隐藏
                If bigMonth.Contains(Month) Then
                    .Cols("day31A").Visible = True
                    .Cols("day31B").Visible = True
                Else
                    .Cols("day31A").Visible = False
                    .Cols("day31B").Visible = False

                End If
            End If
            ' Sorting by 部门分组 first makes equal groups adjacent, which the numbering loop below
            ' needs.
            .Sort = "部门分组 asc,staffId asc"
            If .Cols.Contains("部门编号") Then
            Else
                .DataTable.DataCols.Add("部门编号", GetType(Integer))
            End If
            ' BM starts at 1 and LastBMFZ at Nothing, so a non-empty first group is bumped at
            ' once. Groups X, X, Y get 2, 2, 3.
            Dim BM As Integer = 1
            For Each r As Row In .Rows
                If r.Item("部门分组") = LastBMFZ Then
                    r.Item("部门编号") = BM
                Else
                    BM = BM + 1
                    r.Item("部门编号") = BM
                    LastBMFZ = r.Item("部门分组")
                End If
            Next
            ' The helper numbering column stays in the data but is hidden from view.
            .Cols("部门编号").Visible = False
        End With
    End Sub
End Module
