' Styles grid cells per column from row status, employment and date fields, and opens an edit form
' on double-click with the row id and an edit mode stored in shared Vars. Option Compare Text
' makes the string comparisons here case-insensitive.
Option Compare Text
Imports Foxtable

Public Module UserCode
    '可以在此添加自定义代码

    Public Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Col.Name = "status" Then
            If e.Row("status") <> "" Then
                ' The status text itself becomes the style name; an empty status keeps the default
                ' style.
                e.Style = e.Row("status")
            End If
        ElseIf e.Col.Name = "responsibleStaffName" Then
            If e.Row("雇佣状态") = "离职" Then
                e.Style = "离职"
            ElseIf e.Row("提出离职时间") IsNot Nothing Then
                ' Any resignation date within the last twenty years marks the staff member as
                ' leaving.
                If e.Row("提出离职时间") > Now.AddYears(-20) Then
                    e.Style = "离职中"
                End If
            End If
        ElseIf e.Col.Name = "lastConfirmDate" Then
            If e.Row("status") = "在用" Or e.Row("status") = "借阅" Then
                ' Items in use or on loan whose last confirmation is one month old or older are
                ' flagged overdue.
                If e.Row(e.Col.Name) <= Now.AddMonths(-1) Then
                    e.Style = "超期"
                End If
            End If
        Else
            e.Style = "其他"
        End If
    End Sub

    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        ' Both values are set before Show is called.
        Vars.Var("窗口传递参数数字") = e.Row("id")
        Vars.Var("窗口传递参数文本") = "编辑"
        Forms("实验记录本_新增").Show()
    End Sub
End Module
