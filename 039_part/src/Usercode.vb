' Handles grid events: highlights device_id cells whose value already exists in the form's second
' table, and opens a detail window for a double-clicked device.
Option Compare Text

Imports Foxtable

Public Module UserCode
    Public Sub DrawCell(e As DrawCellEventArgs)
        Dim dt As Table
        dt = Tables(e.Form.Name & "_Table2")

        If e.Col.Name = "device_id" Then

            ' Doubling single quotes keeps a value like ab'c from breaking the filter string; -1
            ' means no matching row.
            If dt.FindRow("device_id ='" & Replace("" & e.Row.Item(e.Col.Name), "'", "''") & "'") <> -1 Then
                e.Style = "已添加"
            End If
        End If
    End Sub

    Public Sub DoubleClick(e As RowColEventArgs)
        ' The id is stored in a shared variable, which is how it reaches the opened window.
        Vars.Var("窗口传递参数文本") = e.Row.Item("device_id")
        Functions.Execute("打开窗口通用方法", "生产_PLC监控_明细", 1)
    End Sub

End Module
