' Double-clicking a balance or staff cell stores the row's values in shared variables before
' opening the matching form.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode
    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        If e.Col.Name = "balance" Then
            Vars.Var("窗口传递参数数字") = e.Row("id")
            Forms("销售模块_管理奖调整").Show(Integer.MaxValue, Integer.MaxValue)

        End If
        If e.Col.Name = "staffId" Or e.Col.Name = "staffName" Then
            ' Joins the values with pipes, e.g. year 2023, quarter 2, staff S01 gives 2023|2|S01.
            Vars.Var("窗口传递参数文本") = e.Row("belongedYear") & "|" & e.Row("quarter") & "|" & e.Row("staffId")
            Forms("销售模块_管理奖_季度市场变化").Show(Integer.MaxValue, Integer.MaxValue)

        End If
    End Sub

End Module
