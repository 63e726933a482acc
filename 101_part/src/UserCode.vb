' Colours grid cells of a lease table and opens an edit window when a row is double-clicked.
' DrawCell applies its styles in sequence, so a later matching rule replaces an earlier one.
Option Compare Text
Imports Foxtable

Public Module UserCode
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        Dim current_month_end As DateTime = New DateTime(Now.Year, Now.Month, DateTime.DaysInMonth(Now.Year, Now.Month))
        ' Green marks active leases whose next payment is due by the end of this month, for
        ' example any date up to the 30th in a 30-day month.
        If e.Row("租赁状态") = "正常" And e.Row("下次支付日期") IsNot Nothing And e.Row("下次支付日期") > "2010-01-01" AndAlso (e.Row("租赁状态") = "正常" And e.Row("下次支付日期") <= current_month_end) Then
            e.Style = "绿"
        End If
        If e.Row("租赁状态") = "正常" And e.Row("合同结束时间") IsNot Nothing And e.Row("合同处理状态") <> "已处理合同未到" Then
            ' This runs after the green check, so a contract ending within one month turns red
            ' even when a payment is due.
            If e.Row("租赁状态") = "正常" And e.Row("合同结束时间") <= Date.Today.AddMonths(1) Then
                e.Style = "红"
            End If
        End If
        ' Only the office-name column gets lock or visibility styles, and these replace any row
        ' colour in that column.
        If e.Col.Name = "办事处名称" Then
            If e.Row("isLocked") = 0 Then
                e.Style = "未锁定"
            ElseIf e.Row("lzCanSee") = "否" Then
                e.Style = "劳资不可见"
            End If
        End If
    End Sub
    Public Sub PrepareEdit(ByVal e As Foxtable.RowColEventArgs)

    End Sub
    Public Sub AfterEdit(ByVal e As Foxtable.RowColEventArgs)

    End Sub
    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        ' Last is Static, so it keeps its value across calls.
        Static Last As Date
        Dim ts As TimeSpan = Date.Now - Last
        Last = Date.Now
        ' Repeated triggers within 500 ms of the previous one are ignored.
        If ts.TotalMilliseconds < 500 Then
            Return
        End If
        ' The row id is stored in a shared variable before the common window function runs.
        Vars("窗口传递参数数字") = e.Row("_Identify")
        Functions.Execute("打开窗口通用方法", "办事处_信息编辑", 2)
    End Sub

End Module
