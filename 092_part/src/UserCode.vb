' Styles grid cells from row values and sorts a form's table after it loads; Option Compare Text
' makes these string comparisons ignore case.
Option Compare Text
Imports Foxtable

Public Module UserCode

    Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If e.Row("status") = "停用" Then
            e.Style = "红底白字"
        End If

        ' For active, non-permanent rows, highlights enabledDate when it is under thirty days from
        ' now, past dates included.
        If e.Col.Name = "enabledDate" Then
            If e.Row("status") = "正常" AndAlso e.Row("beForever") = 0 Then
                If e.Row("enabledDate") < Now.AddDays(30) Then
                    e.Style = "红底白字"
                End If
            End If
        End If
        ' This style replaces any row-wide style set earlier for this cell.
        If e.Col.Name = "员工姓名" Then
            If e.Row("staffName") <> "" Then
                e.Style = "灰底"
            End If
        End If
    End Sub

    Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)
        ' Puts the newest createTime first.
        Tables(e.Form.Name + "_Table1").Sort = "createTime desc"
    End Sub

End Module
