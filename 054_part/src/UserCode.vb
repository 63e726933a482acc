' Handles grid events: styles default rows, limits editing to the name column, timestamps and
' saves edits, and opens helper windows on double-click with parameters passed through shared
' Vars.
Option Compare Text
Imports Foxtable
Imports Foxtable.Font

Public Module UserCode
    Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If e.Row.Item("is_default") = 1 Then
            e.Style = "默认"
        End If


    End Sub
    Sub PrepareEdit(ByVal e As Foxtable.RowColEventArgs)
        If e.Col.Name = "name" Then
        Else
            ' Cancelling every other column means AfterEdit only runs for name edits.
            e.Cancel = True
        End If
    End Sub
    Sub AfterEdit(ByVal e As Foxtable.RowColEventArgs)
        e.Row.Item("last_update_time") = Now
        e.Row.Save()
    End Sub
    Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        If e.Col.Name = "name" Then

        ElseIf e.Col.Name = "yyw_department_name" Then
            ' Joins doctor_id and the row id with a pipe, e.g. doctor 7 and row 42 give 7|42.
            Vars.Var("窗口传递参数文本") = e.Form.Controls("doctor_id").value & "|" & e.Row.Item("id") '传递给选择科室窗口的参数
            Forms("lantavex_医生分组管理_选择医易网科室").Show(Integer.MaxValue, Integer.MaxValue)
        Else
            Vars.Var("窗口传递参数数字") = e.Row.Item("id")
            Functions.Execute("打开窗口通用方法", "lantavex_医生分组管理_设置负责员工", 1)
        End If

    End Sub

End Module
