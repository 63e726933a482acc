' Grid event handlers style cells, limit which cells can be edited, check typed numbers and show a
' row count on the form. Locked rows (beLocked = 1) get the locked style in DrawCell and are
' refused in PrepareEdit. A column must appear in PrepareEdit's list to be edited, and
' ValidateEdit then requires a decimal for the columns in its own list. Option Compare Text makes
' the = and <> string tests ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Ini
Imports Foxtable.Util
Imports belrilin.Public

Public Module UserCode

    Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Row("beLocked") = 1 Then
            e.Style = "已锁定"
        End If
        '员工状态有填写且匹配对应状态 字段
        Dim list$ = "新入职,离职,入离职,产假,离职结算"
        Dim workDayNum% = e.Form.Controls("应出勤天数").value
        Dim arr$() = {"overtimePayment", "overtime3HoursNum", "overtime2HoursNum", "overtimeHoursNum", "sickDaysNum", "sickDaysPayment", "evaluatePayment", "calNumPayment", "reward", "totalPunish", "paymentAdjust", "allowance", "otherAdd", "SS_total_person2", "accumulateFund", "otherDeduction", "personalTax", "otherAllowance", "otherWithholding"}
        If e.Col.Name = "staffStatus" Then
            If Not e.Row(e.Col.Name) Is Nothing And e.Row(e.Col.Name) <> "" AndAlso list.Contains(e.Row(e.Col.Name)) Then
                ' Each listed status has a style named after the status text itself.
                e.Style = e.Row(e.Col.Name)
            End If
        ElseIf e.Col.Name = "wageSuggestion" Then
            If e.Row(e.Col.Name) = "暂缓" Then
                e.Style = "暂缓"
            End If
        ElseIf e.Col.Name = "calWorkDaysNum" Then
            ' With 22 expected days, 20 gives 不满勤, 23 gives 超勤, and exactly 22 adds no style.
            If e.Row(e.Col.Name) < workDayNum Then
                e.Style = "不满勤"
            ElseIf e.Row(e.Col.Name) > workDayNum Then
                e.Style = "超勤"
            End If
        ElseIf e.Col.Name = "absentDeduction" Then
            e.Style = "可双击"
        ElseIf Array.IndexOf(arr, e.Col.Name) >= 0 Then
            ' Negative amounts are nonzero too, so they also get the 大于零 style.
            If e.Row(e.Col.Name) <> 0 Then
                e.Style = "大于零"
            Else
                e.Style = "白色字体"
            End If
        ElseIf e.Col.Name = "sickDaysNum" Then
            If e.Row(e.Col.Name) = 0 Then
                e.Style = "白色字体"
            End If
        ElseIf e.Col.Name = "bankName" Then
            If e.Row(e.Col.Name) = "未发放" Then
                e.Style = "红色底"
            End If
        End If
    End Sub

    Sub PrepareEdit(ByVal e As Foxtable.RowColEventArgs)
        '锁定行就取消编辑
        If e.Row("beLocked") = 1 Then
            e.Cancel = True
            Exit Sub
        End If
        '单元格控件要编辑就必须把字段加到list列表里
        Dim canWriteType$() = {"absentDeduction", "sickDaysPayment", "otherAdd", "allowance", "accumulateFund", "SS_total_person2", "personalTax", "remarks", "paymentAdjust", "otherAllowance", "otherDeduction", "bankName"}
        Dim arr As New List(Of String)()
        arr.AddRange(canWriteType)
        ' An empty branch means the edit goes ahead; every column not in the list is cancelled.
        If arr.Contains(e.Col.Name) Then

        Else
            e.Cancel = True
        End If
    End Sub

    Sub ValidateEdit(ByVal e As Foxtable.ValidateEditEventArgs)
        '允许输负数的列放到list列表里
        Dim canNegativeType$() = {"absentDeduction", "sickDaysPayment", "otherAdd", "allowance", "accumulateFund", "SS_total_person2", "personalTax", "paymentAdjust", "otherAllowance", "otherWithholding", "otherDeduction"}

        Dim arr As New List(Of String)()
        arr.AddRange(canNegativeType)
        If arr.Contains(e.Col.Name) Then
            Dim value As Decimal = Nothing
            ' "-12.5" passes and "abc" cancels the edit; remarks and bankName are not in this
            ' list, so they accept free text.
            If Decimal.TryParse(e.Text, value) Then

            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Sub AfterFilter(ByVal e As Foxtable.FilterEventArgs)
        ' Runs after each filter, so the count shows only the rows left visible.
        e.Form.Controls("label3").text = "当前表格共有" & e.Table.Rows.Count & "人"
    End Sub

End Module
