' Picks a cell style for six date columns, whose names match case-insensitively under Option
' Compare Text.
Option Compare Text

Namespace My
    Partial Friend Class MyApplication
    End Class
End Namespace

Public Module UserCode

Public Sub DrawCell(e As Foxtable.DrawCellEventArgs)
If e.Col.Name = "第一周" Or e.Col.Name = "第二周" Or e.Col.Name = "第四周" Or e.Col.Name = "第八周" Or e.Col.Name = "三个月" Or e.Col.Name = "六个月" Then
	If e.Row(e.Col.Name) > Now() Then
		e.Style = "状态"
	ELse
		' For a past or current date, the style becomes 状态 plus the value of the row's
		' "<column>状态" field.
		e.Style = "状态" & e.Row(e.Col.Name & "状态")
	End If
End If
End Sub

End Module
