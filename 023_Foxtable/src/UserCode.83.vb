' Event handlers for several Foxtable forms. Most of them work on the grid table named after the
' form plus "_Table1" or "_Table2", and on controls looked up by name on e.Form. They filter
' grids, export a grid to Excel, build subtotal groups, switch control visibility, and pass text
' back to a calling form. Shared state lives in Vars: "窗口传递参数文本" is read when a form loads, and
' "编辑器校验" is cleared on Openning and checked and cleared again on Switching. Option Compare Text
' makes the = and <> string tests in this module case-insensitive.
Option Compare Text
Imports Foxtable

Partial Module UserCode

    Sub Form1_FormLoaded(ByVal e As Foxtable.FormEventArgs)
        ' The passed text must contain at least one "|", because a(1) is read. For example "A|B|C"
        ' puts "A|B" in DropBox1, and the full text goes into the other control.
        Dim a As String() = Vars("窗口传递参数文本").split("|")
        e.Form.Controls("窗口传递参数文本").text = Vars("窗口传递参数文本")
        e.Form.Controls("DropBox1").text = a(0) & "|" & a(1)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Sub status_SelectedIndexChanged(ByVal e As Foxtable.ControlEventArgs)
        Dim v As Foxtable.WinForm.CheckedComboBox = e.Form.Controls("status")
        Dim str As String
        Dim tb As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' An empty selection clears the filter and returns before AutoSizeRows runs.
        If v.Value = "" Then
            tb.Filter = ""
            Exit Sub
        Else
            ' The comma-separated selection is quoted item by item, so "a,b" becomes "'a','b'" and
            ' the filter reads status  in ('a','b').
            str = ("'" & String.Join("','", v.Value.split(",")) & "'")
        End If

        tb.Filter = "status  in (" & str & ")"
        tb.AutoSizeRows(2)

    End Sub

    Sub ButtonX3_Click(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub 下载流向数据_Click(ByVal e As Foxtable.ControlEventArgs)

        ' Yes sets exportType to 1, which opens the saved file as is. No sets it to 0, which
        ' writes formulas through Excel interop. Cancel, or closing the box, returns before the
        ' save dialog appears.
        Dim result As DialogResult = MessageBox.Show("选择下载类型,是否下载无公式版(有公式版本耗时较久)?选择""是""下载无公式版,选择""否""下载有公式版,选择""取消""不下载", "选择下载", MessageBoxButtons.YesNoCancel)
        Dim exportType As Integer
        If (result = DialogResult.Yes) Then
            exportType = 1
        ElseIf (result = DialogResult.No) Then
            exportType = 0
        Else
            Exit Sub
        End If


        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = DialogResult.OK Then
            Dim f As New SaveExcelFlags
            f.RowNumber = True
            f.CellStyle = True
            f.VisibleOnly = True
            ' The grid is saved in both modes, and formula mode then reopens this same file.
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "流向数据", f)


            Dim r As Integer
            Dim excelApp As Microsoft.Office.Interop.Excel.Application
            Dim valueA As String
            Dim valueB As String
            Dim j As Integer
            Dim formula As String
            If exportType = 0 Then

                excelApp = New Microsoft.Office.Interop.Excel.Application
                Dim wb As Microsoft.Office.Interop.Excel.Workbook = excelApp.Workbooks.Open(sfd.FileName)
                Dim ws As Microsoft.Office.Interop.Excel.Worksheet = wb.Worksheets(1)
                ws.Select()

                Forms("进度条").Open(Int32.MaxValue, Int32.MaxValue)
                Dim bar As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
                ' The bar runs from 0 to the row count and advances by one for each table row.
                bar.Maximum = Tables(e.Form.Name & "_Table1").Rows.Count
                bar.Minimum = 0
                bar.Value = 0


                ' Table row r is taken to sit on sheet row r+3, and its formula is written into
                ' column P of that row.
                For r = 0 To Tables(e.Form.Name & "_Table1").Rows.Count - 1
                    bar.Value += 1

                    ws.Range("P" & r + 3).Activate()

                    formula = ""
                    For j = 0 To 4
                        If j = 0 Then
                            formula += "="
                        Else
                            formula += "+"
                        End If
                        ' Seen from P, offset 4+j covers columns T to X, offset 9+j covers Y to
                        ' AC, and RC[-5+j] covers K to O. A blank cell counts as "0".
                        If CStr(excelApp.ActiveCell.Offset(0, 4 + j).Value) = "" Then
                            valueA = "0"
                        Else
                            valueA = excelApp.ActiveCell.Offset(0, 4 + j).Value
                        End If

                        If CStr(excelApp.ActiveCell.Offset(0, 9 + j).Value) = "" Then
                            valueB = "0"
                        Else
                            valueB = excelApp.ActiveCell.Offset(0, 9 + j).Value
                        End If
                        ' The T–X and Y–AC values are copied into the formula as literals, so only
                        ' K–O stay live references. For example, if T=10 and Y=4, the first term
                        ' is "=RC[-5]*(10-4)", and the next four terms are joined with "+".
                        formula += "RC[" & -5 + j & "]*(" & valueA & "-" & valueB & ")"

                    Next

                    excelApp.ActiveCell.FormulaR1C1 = formula
                    ' DoEvents lets the progress form repaint during the long loop.
                    Application.DoEvents()
                Next

                Forms("进度条").Close()


                wb.Save()
                ' The workbook is saved and Excel is made visible, so the user gets the open file.
                excelApp.Visible = True

            ElseIf exportType = 1 Then

                ' The plain export just launches the saved file.
                Dim p As New Foxtable.Process
                p.File = sfd.FileName
                p.Start()

            End If

        End If

    End Sub

    Sub is吨b_Click(ByVal e As Foxtable.ControlEventArgs)
        ' An empty sender text sets button23 to "开通公司邮箱", and any other text sets "公司邮箱已开通".
        If e.sender.text = "" Then
            e.Form.Controls("button23").text = "开通公司邮箱"
        Else
            e.Form.Controls("button23").text = "公司邮箱已开通"
        End If
    End Sub

    Sub SelectedIndexChanged1_Click(ByVal e As Foxtable.ControlEventArgs)
        ' Every "省" in the sender's text is removed, not only a trailing one.
        e.Sender.text = e.Sender.text.replace("省", "")
    End Sub

    Sub button26_Click(ByVal e As Foxtable.ControlEventArgs)
        '销售_客户信息_查看客户详情
        Dim LoadFilter As String = " 终端医院名称 ='" & CStr(Tables("销售模块_客户信息_Table3").Current("终端医院名称") & "").Replace("'", "''") & "'    "
        DataTables("销售模块_客户信息_编辑客户_Table1").LoadFilter = LoadFilter
        ' LoadFilter must be set before Load so the table reloads only matching rows.
        DataTables("销售模块_客户信息_编辑客户_Table1").Load(True, Nothing)
    End Sub

    Sub button25_Click(ByVal e As Foxtable.ControlEventArgs)
        '选择初始化，点击模拟选择按钮

        e.Form.Controls("Button1").PerformClick()

    End Sub

    Sub Button22_Click(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Foxtable.Table
        Dim d As Foxtable.Row
        tb = Tables(e.Form.Name & "_Table1")
        For Each d In tb.Rows
            ' Every row in the grid's Rows is marked checked.
            d.Checked = True
        Next
    End Sub

    Sub Button24_Click(ByVal e As Foxtable.ControlEventArgs)
        ' Doubling single quotes keeps the typed text from ending the filter's string literals
        ' early.
        Dim condition1 As String = e.Form.Controls("条件一").text.Replace("'", "''")
        Dim condition2 As String = e.Form.Controls("条件二").text.Replace("'", "''")
        Dim condition3 As String = e.Form.Controls("条件三").text.Replace("'", "''")
        Dim condition4 As String = e.Form.Controls("条件四").text.Replace("'", "''")
        Dim condition5 As String = e.Form.Controls("条件五").text.Replace("'", "''")
        Dim condition6 As String = e.Form.Controls("条件六").text.Replace("'", "''")

        Dim fields As String() = {"员工编号", "员工姓名", "公司邮箱", "省份", "城市", "劳动合同类型", "人员类别", "职员身份", "性别"}
        Dim f As String
        Dim text1 As String = ""
        Dim text2 As String = ""
        Dim text3 As String = ""
        Dim dropbox1 As String = ""
        Dim dropbox2 As String = ""
        Dim dropbox3 As String = ""

        ' Each condition becomes an OR across all nine fields. Conditions 1–3 use a LIKE substring
        ' match, for example "员工编号 like '%张%'  or 员工姓名 Like '%张%' …", and conditions 4–6 use exact
        ' equality.
        For Each f In fields
            If text1 = "" Then
                text1 = text1 & f & " like '%" & condition1 & "%' "
            Else
                text1 = text1 & " or " & f & " Like '%" & condition1 & "%' "
            End If
            If text2 = "" Then
                text2 = text2 & f & " like '%" & condition2 & "%' "
            Else
                text2 = text2 & " or " & f & " Like '%" & condition2 & "%' "
            End If
            If text3 = "" Then
                text3 = text3 & f & " like '%" & condition3 & "%' "
            Else
                text3 = text3 & " or " & f & " Like '%" & condition3 & "%' "
            End If

            If dropbox1 = "" Then
                dropbox1 = dropbox1 & f & " = '" & condition4 & "' "
            Else
                dropbox1 = dropbox1 & " or " & f & " = '" & condition4 & "' "
            End If
            If dropbox2 = "" Then
                dropbox2 = dropbox2 & f & " = '" & condition5 & "' "
            Else
                dropbox2 = dropbox2 & " or " & f & " = '" & condition5 & "' "
            End If
            If dropbox3 = "" Then
                dropbox3 = dropbox3 & f & " = '" & condition6 & "' "
            Else
                dropbox3 = dropbox3 & " or " & f & " = '" & condition6 & "' "
            End If

        Next

        text1 = "(" & text1 & ")"
        text2 = "(" & text2 & ")"
        text3 = "(" & text3 & ")"
        dropbox1 = "(" & dropbox1 & ")"
        dropbox2 = "(" & dropbox2 & ")"
        dropbox3 = "(" & dropbox3 & ")"

        ' The three text conditions are always added, and an empty one becomes like '%%', which
        ' sets no text constraint. Rows whose 是否选中 is 1 are always excluded.
        Dim filter As String = "(是否选中 is null or 是否选中 <> 1 ) and " & text1 & " and " & text2 & " and " & text3
        ' Dropdown conditions are added only when non-empty, because = '' would otherwise keep
        ' only blank fields.
        If condition4 <> "" Then
            filter = filter & " and " & dropbox1
        End If
        If condition5 <> "" Then
            filter = filter & " and " & dropbox2
        End If
        If condition6 <> "" Then
            filter = filter & " and " & dropbox3
        End If

        Tables(e.Form.Name & "_Table2").Filter = filter

        ' The finished filter is shown to the user in 条件汇总.
        e.Form.Controls("条件汇总").text = filter

    End Sub

    Sub button27_Click(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub Button17_Click(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Foxtable.Table
        Dim ss As Foxtable.SubtotalGroup

        tb = Tables(e.Form.Name & "_Table1")

        ' Existing groups are cleared first so that repeated clicks do not stack duplicate
        ' subtotal levels.
        tb.SubtotalGroups.Clear()
        tb.GroupAboveData = True
        tb.TreeVisible = True
        tb.SpillNode = True

        ss = New Foxtable.SubtotalGroup
        ss.Aggregate = Foxtable.AggregateEnum.Sum
        ss.GroupOn = "no"
        ' Each distinct "no" value gets a row summing "amount", captioned for example "A01 小计".
        ss.TotalOn = "amount"
        ss.Caption = "{0} 小计"

        tb.SubtotalGroups.Add(ss)

        tb.Subtotal(False)

        With Tables(e.Form.Name & "_Table1")
            ' Adjacent equal cells in column "no" are merged.
            .MergeMode = Foxtable.MergeModeEnum.Columns
            .MergeCols.Clear()
            .MergeCols.Add("no")
            .AllowMerge = True
        End With

    End Sub

    Sub Form1_Openning(ByVal e As Foxtable.FormEventArgs)
        ' Clearing the flag on open means Switching does nothing until the flag is set to 1.
        Vars("编辑器校验") = 0
    End Sub

    Sub Form1_Switching(ByVal e As Foxtable.FormEventArgs)
        ' The block runs once for each time the flag is set to 1, and the flag is cleared again at
        ' the end.
        If Vars("编辑器校验") = 1 Then
            If e.Form.Controls("离职类别").text = "劝退" Then
                e.Form.Controls("label8").visible = True
                e.Form.Controls("发起部门").visible = True
            Else
                e.Form.Controls("label8").visible = False
                e.Form.Controls("发起部门").visible = False
            End If
            Dim Data1 As String = e.Form.Controls("离职原因类别判断").text
            ' String.Contains is an ordinal comparison and is not affected by Option Compare Text.
            ' Both branches copy Data1 into 离职原因, and only the visibility differs.
            If Data1.Contains("其他") Then
                e.Form.Controls("label12").visible = True
                e.Form.Controls("离职原因类别判断详细").visible = True
                e.Form.Controls("离职原因").text = Data1
            Else
                e.Form.Controls("label12").visible = False
                e.Form.Controls("离职原因类别判断详细").visible = False
                e.Form.Controls("离职原因").text = Data1
            End If

            If e.Form.Controls("节点1是否需要收回第三方社保凭证").text = "否" Then
                e.Form.Controls("节点9是否收回第三方社保凭证").visible = False
                e.Form.Controls("button92").visible = False
                e.Form.Controls("Label25").visible = False
            Else
                ' The control is refilled from the current row of a fixed table, not the one named
                ' after this form.
                e.Form.Controls("节点9是否收回第三方社保凭证").text = Tables("G劳资模块_销售离职流程表_Table2").Current("节点9是否收回第三方社保凭证")
                e.Form.Controls("节点9是否收回第三方社保凭证").visible = True
                e.Form.Controls("button92").visible = True
                e.Form.Controls("Label25").visible = True
            End If
            Vars("编辑器校验") = 0
        End If

    End Sub

    Sub label172_GotFocus(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Sub TabPage13_Changing(ByVal e As Foxtable.TabPageChangingEventArgs)
        ' NewIndex is zero-based, so 3 means the fourth tab page.
        If e.NewIndex = 3 Then '界面序号，从0计数
            Dim ZH As Object() '转换流程要素
            ' The current row's resourceId is wrapped in a one-element Object array and passed as
            ' the function's argument.
            ZH = {Tables("G劳资模块_特殊销售再离职流程表_Table2").Current("resourceId")}
            e.Form.Controls("操作记录").text = Functions.Execute("查询记录", ZH) '输出内容至文本框
        End If

    End Sub

    Sub Button92_Click(ByVal e As Foxtable.ControlEventArgs)
        Dim s As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        Dim texts As String = ""
        Dim list_all As List(Of Foxtable.Row)
        list_all = s.GetCheckedRows
        For Each r As Foxtable.Row In list_all
            ' Each checked row adds "," plus its 设备id. For example, ids 5 and 7 build ",5,7",
            ' which Trim turns into "5,7". With no checked rows the result is "".
            texts = texts & "," & r("设备id")
        Next
        texts = texts.Trim(",")
        ' The target form and control are named by this form's 来源窗口名 and 来源控件名 text, so those must
        ' be filled before the click. The form closes once the text is written.
        Forms(e.Form.Controls("来源窗口名").text).Controls(e.Form.Controls("来源控件名").text).text = texts
        e.Form.Close()
    End Sub

    Sub 开通邮箱_Click(ByVal e As Foxtable.ControlEventArgs)
        Forms("内勤模块_办事处管理_新增办事处").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub
End Module
