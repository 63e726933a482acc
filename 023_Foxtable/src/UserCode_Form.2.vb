' Event handlers for several forms, each finding its grid through the form's name plus "_Table1"
' (one also uses "_Table2"). Text-box handlers narrow the rows already shown by setting
' Table.Filter, while query buttons and Load events reset DataTable.LoadFilter and call Load to
' fetch new rows. Export buttons write the visible grid to an .xls file and either open it or
' rewrite one column with Excel formulas. Values reach other forms through the shared Vars
' collection, which must be set before the target form is opened. Option Compare Text makes the =
' and <> string comparisons here case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

#Region "窗体_事件"

    Public Sub ATFM6IgglU59jcWGt(ByVal e As Foxtable.ControlEventArgs)
    '控件(工号流向汇总)发生Click事件          
    '            ©    此控件是一个按钮
    '            ©    此按钮用于导出至excel
    '            说明：有按钮click事件，请不要双击此文字打开

    '在这里添加代码
        Dim d As New SaveFileDialog()
        d.Filter = "Excel文件|*.xls"
        If d.ShowDialog() = DialogResult.OK Then
            Dim s As New SaveExcelFlags()
            s.RowNumber = True          '是否导出行号
            s.CellStyle = True          '是否导出单元格样式
            s.VisibleOnly = True        '仅导出可见行列
            ' VisibleOnly means rows hidden by the current Filter and hidden columns are left out
            ' of the file, so the export matches what the grid shows.
            Tables(e.Form.Name & "_Table1").SaveExcel(d.FileName, "Sheet1", s)

            ''保存完毕，自动打开它
            Dim p As New Foxtable.Process()
            ' Starting a process on the saved file path opens it in whatever program is registered
            ' for .xls.
            p.File = d.FileName
            p.Start()
        End If


    End Sub

    Public Sub AGhxuNyteg0TeRlqG(ByVal e As Foxtable.ControlEventArgs)
    '控件(查询)发生TextChanged事件          
    '            ©    此控件是一个文本框
    '            ©    此文本框用于回车时执行查询
    '            ©    此文本框是模糊查询文本框
    '            说明：有TextChanged事件，请不要双击此文字打开

    '在这里添加代码
        Tables(e.Form.Name & "_Table1").Filter = " " & "  代表姓名  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  代表工号  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%' or 负责人姓名  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or 负责人工号  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%' " & "   "

    End Sub

    Public Sub ACFmN54h0kF4sK7q1(ByVal e As Foxtable.ControlEventArgs)
    '控件(取消)发生Click事件          
    '            ©    此控件是一个按钮
    '            ©    此按钮用于关闭当前窗体
    
    '在这里添加代码
        e.Form.Close()

    End Sub

    Public Sub AN2Hx706s7euflFco(ByVal e As Foxtable.ControlEventArgs)
    '控件(移入)发生Click事件          
    '            ©    此控件是一个按钮
    '            说明：有按钮click事件，请不要双击此文字打开   

    '在这里添加代码
        Dim tab As Table = Tables(e.Form.Name & "_Table1")
        Dim tab1 As Table = Tables(e.Form.Name & "_Table2")
        ' Without a selected row in the source grid there is nothing to copy.
        If tab.Current Is Nothing Then
            MsgBox("未选中要移入的人员")
        Else
            Dim staffID As String = tab.Current("员工编号")
            '判断是否已经存在当前点击人员
            If tab1.FindRow("员工编号 ='" & staffID & "'") >= 0 Then
                MsgBox("已存在当前员工,无法添加")
            Else
                ' AddNew makes the new row current, so the two following assignments fill that new
                ' row and not the previously selected one.
                tab1.AddNew()
                tab1.Current("员工编号") = staffID
                tab1.Current("员工姓名") = tab.Current("员工姓名")
            End If
        End If
        

    End Sub

    Public Sub AwGMFgUGQvj36ZCYW(ByVal e As Foxtable.ControlEventArgs)
    '控件(流向汇总)发生Click事件          
    '            ©    此控件是一个按钮
    '            ©    此按钮用于导出excel
    '            说明：有按钮click事件，请不要双击此文字打开

    '在这里添加代码

        Dim result As DialogResult
        Dim iResult As Integer

        ' Yes sets 1 (plain export, then open the file), No sets 0 (export, then add formulas),
        ' and Cancel or closing the box leaves the handler before any file dialog appears.
        result = MessageBox.Show("选择下载类型,是否下载无公式版(有公式版本耗时较久)?选择""是""下载无公式版,选择""否""下载有公式版,选择""取消""不下载", "选择下载", MessageBoxButtons.YesNoCancel)
        If result = DialogResult.Yes Then
            iResult = 1
        ElseIf result = DialogResult.No Then
            iResult = 0
        Else
            Exit Sub
        End If
        Dim d As New SaveFileDialog()

        d.Filter = "Excel文件|*.xls"
        If d.ShowDialog() = DialogResult.OK Then
            Dim s As New SaveExcelFlags()
            s.RowNumber = True          '是否导出行号
            s.CellStyle = True          '是否导出单元格样式
            s.VisibleOnly = True        '仅导出可见行列
            ' The workbook is written first; the formula pass below reopens this same file by name
            ' through Excel automation.
            Tables(e.Form.Name & "_Table1").SaveExcel(d.FileName, "流向数据", s)

            Dim i As Integer
            Dim excel As Microsoft.Office.Interop.Excel.application
            Dim ws As Microsoft.Office.Interop.Excel.Worksheet
            Dim wb As Microsoft.Office.Interop.Excel.Workbook

            Dim valueB, valueA, formula As String '声明了一个字符串变量

            Dim k As Integer
            
            Dim tCurrentTask As String
            Dim tImporter As String

            Dim iRow As Integer

            Dim bar As Foxtable.WinForm.ProgressBar

            If iResult = 0 Then
                excel = New Microsoft.Office.Interop.Excel.application
                wb = excel.Workbooks.Open(d.FileName)
                ws = wb.Worksheets(1)
                ws.Select()

                Forms("进度条").Open()
                bar = Forms("进度条").Controls("ProgressBar1")
                ' The bar is advanced once per grid row, so after the last row its value equals
                ' Maximum.
                bar.Maximum = Tables(e.Form.Name & "_Table1").Rows.Count
                bar.Minimum = 0
                bar.Value = 0

                For iRow = 0 To Tables(e.Form.Name & "_Table1").Rows.Count - 1
                    bar.Value = bar.Value + 1
                    ' Grid row iRow is taken to be sheet row iRow+3, so grid row 0 maps to P3.
                    ' Each step works from the active cell in column P.
                    excel.Range("P" & CStr(iRow + 3)).Activate()

                    formula = ""
                    For j As Integer = 0 To 4
                        If j = 0 Then
                            formula = formula + "="
                        Else
                            formula = formula + "+"
                        End If

                        ' Empty cells become "0" so the text built below never contains an empty
                        ' operand such as "(-5)".
                        If CStr(excel.ActiveCell.Offset(0, 4 + j).Value) = "" Then
                            valueA = "0"
                        Else
                            valueA = excel.ActiveCell.Offset(0, 4 + j).Value
                        End If

                        If CStr(excel.ActiveCell.Offset(0, 9 + j).Value) = "" Then
                            valueB = "0"
                        Else
                            valueB = excel.ActiveCell.Offset(0, 9 + j).Value
                        End If

                        ' For j from 0 to 4 this adds RC[j-5]*(A-B), where A is the value 4+j
                        ' columns to the right of P and B is the value 9+j to the right. The
                        ' result has the form "=RC[-5]*(a0-b0)+RC[-4]*(a1-b1)+...+RC[-1]*(a4-b4)".
                        ' Only the RC references point at cells (columns K to O); the differences
                        ' are fixed numbers copied in from columns T to AC.
                        formula = formula + "RC[" + CStr(j - 5) + "]*(" + valueA + "-" + valueB + ")"
                    Next j

                    excel.ActiveCell.FormulaR1C1 = formula
                    ' Letting pending window messages run keeps the progress form repainting
                    ' during the long automation loop.
                    Application.DoEvents()
                Next iRow
                Forms("进度条").Close()
                ' The workbook is saved with its formulas and the Excel instance is then shown, so
                ' the user continues in Excel with the file still open.
                wb.Save()
                excel.Visible = True
            ElseIf iResult = 1 Then
                Dim p As New Foxtable.Process()
                p.File = d.FileName
                p.Start()
            End If
            
        End If

    End Sub

    Public Sub ABbymY8BfslK7M0OL(ByVal e As Foxtable.ControlEventArgs)
    '控件(查询)发生Click事件          
    '            ©    此控件是一个按钮
    '            说明：有按钮click事件，请不要双击此文字打开   

    '在这里添加代码
        Dim table As Table = Tables(e.Form.Name & "_Table1")
        Dim year As Integer = e.Form.Controls("belongedYear").value
        Dim month As Integer = e.Form.Controls("belongedMonth").value

        ' The returned list holds the user's permission conditions for the data set; they are
        ' joined with Or inside the load filter below.
        Dim lstFilterStr As List(Of String) = Functions.Execute("获取动态数据权限", "薪资-社保公积金基础数据")
        ' Adding "1=1" makes the Or group true for every row, while "1=0" changes nothing but
        ' keeps the list non-empty, so the parentheses are never left empty.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            lstFilterStr.Add("1=1")
        Else
            lstFilterStr.Add("1=0")
        End If

        ' Rows are loaded only for the chosen year and month, only when beDel is 0, and only when
        ' at least one permission condition holds.
        table.DataTable.LoadFilter = "a.belongedYear = " & year & " and a.belongedMonth = " & month & " and a.beDel = 0  And (" & String.Join(" Or ", lstFilterStr.ToArray()) & ")"
        table.DataTable.Load()

        ' Each drop-down is rebuilt from the distinct values in the rows just loaded, with "全部"
        ' placed first as an extra choice.
        e.Form.Controls("belongedCompany").combolist = "全部|" & table.DataTable.GetComboListString("belongedCompany", "", "")
        e.Form.Controls("changeType").combolist = "全部|" & table.DataTable.GetComboListString("changeType", "", "")
        e.Form.Controls("statusSS").combolist = "全部|" & table.DataTable.GetComboListString("statusSS", "", "")
        e.Form.Controls("statusAF").combolist = "全部|" & table.DataTable.GetComboListString("statusAF", "", "")
    End Sub

    Public Sub A6E00QuuM4FMXXXt1(ByVal e As Foxtable.ControlEventArgs)
    '控件(流程编号)发生TextChanged事件          
    '            ©    此控件是一个文本框
    '            ©    此文本框用于回车时执行查询
    '            说明：有TextChanged事件，请不要双击此文字打开
    '在这里添加代码
        If e.Sender.Text <> "" Then
            ' An empty box takes the else branch; otherwise the escaped text is matched as a
            ' substring against five submitter, creator and department columns.
            Tables(e.Form.Name & "_Table1").Filter = "submitStaffId like '%" & Replace(e.Sender.Text, "'", "''") & "%' or submitStaffName like '%" & Replace(e.Sender.Text, "'", "''") & "%' or createStaffId like '%" & Replace(e.Sender.Text, "'", "''") & "%' or createStaffName like '%" & Replace(e.Sender.Text, "'", "''") & "%' or submitDept like '%" & Replace(e.Sender.Text, "'", "''") & "%' "
        Else
            ' "1=1" is true for every row, which clears the filter.
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If

    End Sub

    Public Sub AxzW8TLdu8WrWdfar(ByVal e As Foxtable.ControlEventArgs)
    '控件(Button1)发生Click事件          
    '            ©    此控件是一个按钮
    '            说明：有按钮click事件，请不要双击此文字打开    

    '在这里添加代码
        Dim sFileName As String

        ' The import table is cleared and reloaded before merging, so it holds only the rows from
        ' the files picked in this run.
        DataTables("个税导入内部表").DeleteFor("  ")
        DataTables("个税导入内部表").Load()

        Dim dlg As New OpenFileDialog
        dlg.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        dlg.Multiselect = True
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Each selected file gets its own Merger, and its Sheet1 rows are added to the same
            ' data table, so picking several files stacks their rows together.
            For Each sFileName In dlg.FileNames
                ' 一个 Merger 只能操作一个文件，我们可以根据需要多次使
                Dim m As New Merger()
                ' 合并文件
                m.SourcePath = sFileName
                ' String.Contains ignores Option Compare Text and is case-sensitive, so the name is
                ' lowered first and any case of ".xlsx" selects Excel2007.
                If sFileName.ToLower().Contains(".xlsx") Then
                    m.Format = "Excel2007"
                Else
                    m.Format = "Excel"
                End If
                m.SourceTableName = "Sheet1$"
                m.DataTableName = "个税导入内部表"
                m.Merge()
            Next
        End If
        ' Save runs even when the dialog is cancelled, which then writes only the clearing done
        ' above.
        DataTables("个税导入内部表").Save()
    End Sub

    Public Sub AaJq3BSNLneebIGZs(ByVal e As Foxtable.ControlEventArgs)
    '控件(Button1)发生Click事件          
    '            ©    此控件是一个按钮
    '            说明：有按钮click事件，请不要双击此文字打开
    '在这里添加代码
        MsgBox("请先保存专利数据")

    End Sub

    Public Sub AyoDkSgAqS4MYCQVn(ByVal e As Foxtable.ControlEventArgs)
    '            说明：有TextChanged事件，请不要双击此文字打开
        Dim count As Integer
        Dim stt As String
        Dim s As String
        ' The loop adds " or <column> like '%text%'" for each of the three columns, so the string
        ' starts with " or ".
        For Each s In New String() {"cInvName", "cInvCode", "cCode"}
            count = count + 1
            stt = stt & " or " & s & " like '%" & Replace(e.Sender.text, "'", "''") & "%'"
        Next
        ' Worked example: " or cInvName like '%x%' or ..." becomes "or cInvName..." after Trim(),
        ' then "r cInvName..." after Trim('o'), then " cInvName..." after Trim('r'). The string
        ' always ends in "%'", so its end is never cut.
        stt = stt.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = stt
    End Sub

    Public Sub ACQFhD4zdR6YPAQkS(ByVal e As FormEventArgs)
    '窗体(直供红牛物流运费台账)发生Load事件          
    '            说明：有Load事件，请不要双击此文字打开
        Functions.Execute("连接用友数据库")

        Dim month As Integer
        ' Now.AddMonths(-1) moves the year as well, so in January the form opens on December of
        ' the year before.
        month = Now.AddMonths(-1).Month
        Dim year As Integer
        year = Now.AddMonths(-1).Year
        e.Form.Controls("y").value = year
        e.Form.Controls("m").value = month
        Dim table As Table = Tables(e.Form.Name & "_Table1")
        ' year() and month() are evaluated in the load filter on the back end, so only the
        ' previous month's shipments are fetched.
        table.DataTable.LoadFilter = "year(sendDate) = " & year & " And month(sendDate) = " & month
        table.DataTable.Load()

        Dim arrFields() As String = New String() {"cCusCode", "cCusName", "cCusType", "sendDate", "cSOCode", "cSTName", "payType", "province", "totalMoney", "changdi1", "changdi2", "changdi3", "changdi4", "changdi5", "discountSum", "cDLCode"}
        Dim arrCaption() As String = New String() {"客户编号", "客户名称", "客户类型", "发货日期", "销售订单编号", "销售类型", "付款类型", "省份", "价税合计", "发货数量_1号", "发货数量_2号", "发货数量_3号", "发货数量_4号", "发货数量_5号", "返利合计", "发货单号"}
        ' The two arrays are matched by index; both hold 16 entries, and each caption goes to the
        ' field at the same position.
        For i As Integer = 0 To arrFields.Length - 1
            table.Cols(arrFields(i)).Caption = arrCaption(i)
        Next
        ' The argument alternates column name and width, separated by "|".
        table.SetColVisibleWidth("cCusCode|61|cCusName|148|cCusType|61|sendDate|70|cSOCode|84|cSTName|63|payType|57|province|49|totalMoney|70|changdi1|38|changdi2|38|changdi3|38|changdi4|38|changdi5|38|discountSum|73|cDLCode|85")
        table.DataTable.BuildHeader()
        table.Sort = "sendDate desc"
        ' The user styles are named row styles with background and text colours, defined on the
        ' data table after it is loaded.
        table.DataTable.AddUserStyle("直供", Color.Lime, Color.Black)
        table.DataTable.AddUserStyle("畅皓", Color.Orange, Color.Black)
        table.DataTable.AddUserStyle("畅点", Color.Orange, Color.Black)

    End Sub

    Public Sub AZXafxcLUya7ub7jw(ByVal e As Foxtable.ControlEventArgs)
    '控件(架构查询)发生TextChanged事件          
    '            ©    此控件是一个文本框
    '            ©    此文本框用于回车时执行查询
    '            ©    此文本框是模糊查询文本框
    '            说明：有TextChanged事件，请不要双击此文字打开

    '在这里添加代码
        If e.Sender.text <> "" Then
            Tables(e.Form.Name & "_Table1").Filter = " " & " 架构  Like '%" & Replace(e.Sender.text, "'", "''") & "%'  " & "   "
        Else
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If
    End Sub

    Public Sub AZvEPVjOOI9NtGUql(ByVal e As Foxtable.ControlEventArgs)
    '控件(查询)发生Click事件          
    '            ©    此控件是一个按钮
    '            说明：有按钮click事件，请不要双击此文字打开   

    '在这里添加代码
        Tables("未入职人员档案_编辑_table1").DataTable.LoadFilter = "证件号码='" & Replace(e.Form.Controls("证件号码").text, "'", "''") & "' "
        Tables("未入职人员档案_编辑_table1").DataTable.Load()

    End Sub

    Public Sub AFVlIWAaAMFQ3YGOq(ByVal e As Foxtable.ControlEventArgs)
        '控件(查询)发生Click事件          
        '            ©    此控件是一个按钮
        '            说明：有按钮click事件，请不要双击此文字打开   
        '在这里添加代码

        If e.Form.Controls("belongedYear").Value = "" Then
            e.Form.Controls("belongedYear").Value = Date.Now.Year
        End If

        If e.Form.Controls("belongedMonth").Value = "" Then
            e.Form.Controls("belongedMonth").Value = Date.Now.Month
        End If

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "belongedYear=" & CInt(e.Form.Controls("belongedYear").Value) & " and belongedMonth=" & CInt(e.Form.Controls("belongedMonth").Value)
        Tables(e.Form.Name & "_Table1").DataTable.Load()

        ' Loading replaces the rows, and clicking the "设置表头" button then runs that button's own
        ' Click handler to lay out the grid header again.
        e.Form.Controls("设置表头").PerformClick()

    End Sub

    Public Sub AtaAczVuHRa7waDN1(ByVal e As FormEventArgs)
    '窗体(邮件查看发票)发生Load事件          
    '            说明：有Load事件，请不要双击此文字打开
    '在这里添加代码

        Dim browser As WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        ' The browser is pointed at an HTML page under the project folder; ProjectPath is joined
        ' directly to the relative path.
        browser.Address = ProjectPath & "Attachments/editor/examples/readonly.html"

        Dim table As Table = Tables(e.Form.Name & "_Table1")
        table.Cols("staffId").Caption = "员工编号"
        table.Cols("position").Caption = "任命职位"
        table.Cols("sendTime").Caption = "发送日期"
        table.Cols("company").Caption = "所属公司"
        table.Cols("mailContentBrief").Caption = "任命通知内容"
        table.Cols("personType").Caption = "人员类别"
        table.BuildHeader()
        table.Sort = "sendTime desc"
        table = Nothing

        Dim tab As Table = Tables(e.Form.Name & "_Table1")
        ' The value placed in Vars by the opening code chooses the scope: "劳资" loads every enabled
        ' row, and any other value loads only enabled rows whose personType is "销售".
        If Vars("窗口传递参数文本") = "劳资" Then
            tab.DataTable.LoadFilter = "enabled = 1"
        Else
            tab.DataTable.LoadFilter = "personType = '销售' and enabled = 1"
        End If
        tab.DataTable.Load()
        ' Sorting is applied again after Load so the newest sendTime is first in the freshly
        ' loaded rows.
        tab.Sort = "sendTime desc"
    End Sub

    Public Sub A3bgls0bxYlRJcxZL(ByVal e As Foxtable.ControlEventArgs)
        '控件(归零)发生Click事件          
        '            ©    此控件是一个按钮
        '            ©    此按钮用于将评分栏归零
        e.Form.Controls("归零").performClick()

    End Sub

    Public Sub AnTlWZirT2dL1Pho0(ByVal e As Foxtable.ControlEventArgs)
        '控件(Button1)发生Click事件          
        '            ©    此控件是一个按钮
        '            说明：有按钮click事件，请不要双击此文字打开

        '在这里添加代码
        Dim tab As Table = Tables(e.Form.Name & "_Table1")
        Dim id As Integer
        If tab.Current Is Nothing Then
            MsgBox("未选中行")
        Else
            ' The selected row's id is put into Vars before Show, so it is already set when the
            ' reply form opens.
            id = tab.Current("id")
            Vars("窗口传递参数数字") = id
            Forms("总经理邮箱_回复反馈者").Show()
        End If
    End Sub

#End Region

End Module
