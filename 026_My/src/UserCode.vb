' Sets Foxtable grid and table event handlers for an employee leave table. Double-clicking a row
' opens a leave view form, cell drawing styles columns and fills the one-year date, and loading
' computes remaining annual leave. Option Compare Text makes string comparisons case-insensitive.
Option Compare Text
Imports Foxtable

Public Module UserCode
    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        ' The shared variable is set before Show and gets text such as "E01|annualYear = 2023".
        Var("窗口传递参数文本") = e.Row("员工编号") & "|annualYear = " & e.Row("年度")
        Forms("假期管理_假期查看").Show()
    End Sub
    Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Col.Name = "年假剩余天数" Then
            e.Style = "年假剩余列"
        End If
        If e.Col.Name = "雇佣状态" Then
            If e.Row(e.Col.Name) = "离职" Then
                e.Style = "红色"
            End If
        End If
        If e.Col.Name = "工作满一年日" Then
            Dim 基准时间 As Date = New Date(1900, 1, 1, 0, 0, 0)
            ' Start dates before 1900-01-01 are skipped, so the stored one-year date stays as it
            ' is.
            If e.Row("开始工作日期") < 基准时间 Then
            Else
                Dim 工作满一年日 As Date = e.Row("开始工作日期")

                ' 将年份加 1
                e.Row(e.Col.Name) = 工作满一年日.AddYears(1)
            End If

            ' 如果日期晚于现在或年假天数为 -1，染色
            If e.Row(e.Col.Name) > Now() Or e.Row("年假天数") = -1 Then
                e.Style = "红色"
            End If
        End If
    End Sub
    Sub AfterLoad(e As LoadEventArgs)
        For Each row As Foxtable.DataRow In e.DataTable.DataRows
            ' Rows with -1 are skipped. Otherwise, for example, 10 minus 3 leaves 7.
            If row("年假天数") = -1 Then
            Else
                row("年假剩余天数") = row("年假天数") - row("年假合计天数")
            End If
        Next

    End Sub
    Sub BeforeShowContextMenu(e As BeforeShowContextMenuEventArgs)
    End Sub
End Module
