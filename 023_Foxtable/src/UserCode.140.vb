' Holds form event handlers for a payroll export and two small form helpers. One loads a filtered,
' ordered employee list into a form's table when the form loads. Another writes that table's
' visible columns to an Excel workbook, with one sheet per company-type and staff-type pair: the
' rows first, then per-payment-department totals, then per-bank totals. It then saves the file and
' opens it. The last two copy names from another table's current row into a form, and clear three
' selection fields. Option Compare Text makes string comparisons here, such as the column-name
' test in the export, case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Entity

Partial Public Module UserCode

#Region "薪资导出"
    Sub Ahh7sAhoWNjbnsaVc(ByVal e As Foxtable.ControlEventArgs) '窗体_Validated窗体初始化加载时发生

        ' LoadFilter and LoadOrder take effect only when Load runs, so both must be set first;
        ' employee numbers starting with 1 are left out and the rest load newest number first.
        Tables(e.Form.Name & "_" & "table1").DataTable.LoadFilter = "雇佣状态 = '在职' and 职员身份='非销售'  and 是否启用 = 'false' and 员工编号 not like '1%'   "
        Tables(e.Form.Name & "_" & "table1").DataTable.LoadOrder = " 员工编号 desc "
        Tables(e.Form.Name & "_" & "table1").DataTable.Load()

    End Sub
    Sub AMjgWWw2XpvK2mImy(ByVal e As Foxtable.ControlEventArgs) '窗体_月薪资_导出数据单击时发生

        Dim staffTypes() As String = {"销售", "非销售"}
        '能运行普通模式
        Dim table1 As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        ' The returned string alternates column name and width, so even positions are names and
        ' odd positions are widths; "A|80|B|60" gives colDic {0:A, 1:B} and widths {0:80, 1:60}.
        Dim colVisibleWidth() As String = table1.GetColVisibleWidth().Split("|")
        Dim colDic As New Dictionary(Of Integer, String)
        Dim visibleWith As New Dictionary(Of Integer, Integer)

        Dim departs As New List(Of String)
        Dim bankNames As New List(Of String)
        For i As Integer = 0 To colVisibleWidth.Length - 1 Step 2
            ' i is always even here, so i / 2 converts to an exact integer key.
            colDic.Add(i / 2, colVisibleWidth(i))


            visibleWith.Add(i / 2, colVisibleWidth(i + 1))
        Next
        Dim colCount As Integer = table1.Cols.Count
        If table1.Rows.Count = 0 Then

            MsgBox("没有数据")
            Exit Sub
        End If
        ' Each company-type value becomes one outer group; with the two staff types this yields at
        ' most two sheets per company type.
        Dim belongedCompanyType As List(Of String) = table1.DataTable.GetValues("belongedCompanyType")
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        dlg.FileName = e.Form.Controls("y").text & "年" & e.Form.Controls("m").text & "月薪资汇总,导出时间" & Format(Now, "yyyyMMddHHmm")
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        '创建一个Book对象，代表一个Excel文件
        Dim b As New Foxtable.XLS.Book

        '下面演示逐个添加一个个的Cell
        Dim sheetRowCount As Integer = 0 '当前写入第几个工作表
        Dim currentRowCount As Integer = 0 '表示当前是第几行
        For Each departName In belongedCompanyType
            For Each item In staffTypes
                ' A pair with no matching row is skipped, so no empty sheet is made and the sheet
                ' index does not advance.
                If table1.FindRow("belongedCompanyType = '" & departName & "' and staffType = '" & item & "'") = -1 Then Continue For
                ' Any sheet already at this index is reused, and a new one is added only when the
                ' book has too few.
                If b.Sheets.Count < (sheetRowCount + 1) Then

                    b.Sheets.Add()

                End If
                Dim sheetName1 = departName & "-" & item
                ' Row 0 holds the column captions, so data starts at row 1.
                currentRowCount = 1
                Dim sheet1 As Foxtable.XLS.Sheet = b.Sheets(sheetRowCount)

                sheet1.Name = sheetName1
                For i As Integer = 0 To colDic.Count - 1
                    sheet1(0, i).Value = table1.Cols(colDic(i)).Caption
                    sheet1.Cols(i).Width = visibleWith(i)
                Next
                For Each row1 In table1.DataTable.Select("belongedCompanyType ='" & departName & "' and staffType = '" & item & "'")
                    '当前是空行填充循环填入字段信息
                    For cm As Integer = 0 To colDic.Count - 1
                        sheet1(currentRowCount, cm).Value = row1(colDic(cm))
                    Next
                    currentRowCount += 1
                Next

                currentRowCount += 2
                ' Columns 0 and 1 are labelled department and headcount; numeric columns and the
                ' payment-department column also get their captions at their own positions.
                For colIndex As Integer = 0 To colDic.Count - 1
                    sheet1(currentRowCount, 0).Value = "部门"
                    sheet1(currentRowCount, 1).Value = "人数"
                    If table1.Cols(colDic(colIndex)).IsNumeric Then
                        sheet1(currentRowCount, colIndex).Value = table1.Cols(colDic(colIndex)).Caption
                    ElseIf colDic(colIndex) = "paymentDepartment" Then
                        sheet1(currentRowCount, colIndex).Value = table1.Cols(colDic(colIndex)).Caption
                    End If
                Next
                currentRowCount += 1
                departs = table1.DataTable.GetValues("paymentDepartment", "belongedCompanyType ='" & departName & "' and staffType = '" & item & "'")
                For Each depart1 In departs

                    For colIndex As Integer = 0 To colDic.Count - 1
                        sheet1(currentRowCount, 0).Value = depart1
                        sheet1(currentRowCount, 1).Value = table1.DataTable.Select("belongedCompanyType ='" & departName & "' and staffType = '" & item & "' and paymentDepartment ='" & depart1 & "'").Count
                        If table1.Cols(colDic(colIndex)).IsNumeric Then
                            ' Each numeric column is summed over the rows of this department in
                            ' this group; two rows of 3000 and 2000 give 5000, with a headcount of
                            ' 2.
                            sheet1(currentRowCount, colIndex).Value = table1.Compute("sum(" & colDic(colIndex) & ")", "belongedCompanyType ='" & departName & "' and staffType = '" & item & "' and paymentDepartment ='" & depart1 & "'")
                        ElseIf colDic(colIndex) = "paymentDepartment" Then
                            sheet1(currentRowCount, colIndex).Value = depart1
                        End If
                    Next
                    currentRowCount += 1
                Next

                ' The bank summary always uses fixed columns 0 to 2 and sums only accutualPayment
                ' for each bank.
                currentRowCount += 2
                sheet1(currentRowCount, 0).Value = "发放银行"
                sheet1(currentRowCount, 1).Value = "人数"

                sheet1(currentRowCount, 2).Value = "实发金额"
                currentRowCount += 1
                bankNames = table1.DataTable.GetValues("bankName", "belongedCompanyType ='" & departName & "' and staffType = '" & item & "'")
                For Each bankName1 In bankNames
                    sheet1(currentRowCount, 0).Value = bankName1
                    sheet1(currentRowCount, 1).Value = table1.DataTable.Select("belongedCompanyType ='" & departName & "' and staffType = '" & item & "' and bankName ='" & bankName1 & "'").Count
                    sheet1(currentRowCount, 2).Value = table1.Compute("sum(accutualPayment)", "belongedCompanyType ='" & departName & "' and staffType = '" & item & "' and bankName ='" & bankName1 & "'")
                    currentRowCount += 1
                Next
                ' Advances to the next sheet only after a group was written.
                sheetRowCount += 1

            Next
        Next

        ' Saves first, so the process opens the finished file with the system's default program.
        b.Save(dlg.FileName)
        Dim p As New Foxtable.Process
        p.File = dlg.FileName
        p.Start()


    End Sub
#End Region

    Sub A2MBuIwWRc5bp7chh(ByVal e As Foxtable.FormEventArgs) '窗体_Validated窗体初始化加载时发生

        ' Reads the current row of another form's table, so that table must have a current row
        ' when this runs.
        e.Form.Controls("终端医院名称").text = Tables("销售模块_工作台_我的市场").Current("终端医院名称")
        e.Form.Controls("科室名称").text = Tables("销售模块_工作台_我的市场").Current("科室名称")

    End Sub

    Sub ANRAeoCgdo0aecZoo(ByVal e As Foxtable.ControlEventArgs)

        ' Resets the match name, match id and province fields so that no earlier selection
        ' remains.
        e.Form.Controls("matchName").text = ""
        e.Form.Controls("matchId").value = Nothing
        e.Form.Controls("province").text = ""
    End Sub
End Module
