' Colors grid cells by patent status: rows that are withdrawn or rejected turn gray, and granted
' status cells turn red.
Option Compare Text

Imports Foxtable

Public Module UserCode
    '重要：请不要修改过程名称

    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        ' This check comes first, so gray overrides red and applies to every column of the row.
        If e.Row("patentStatus").contains("撤回") Or e.Row("patentStatus").contains("驳回") Then
            e.Style = "灰底黑字" ' 灰色背景色和黑色前景色
        ElseIf e.Col.Name = "patentStatus" AndAlso e.Row(e.Col.Name) = "授权" Then
            e.Style = "红底白字" ' 红色背景色和白色前景色
        End If
    End Sub

End Module
