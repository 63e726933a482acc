' Fills form controls from the clicked row's title and column fields, then picks a radio button
' from its default flag.
Option Compare Text
Imports Foxtable

Public Module UserCode
    Public Sub Click(ByVal e As RowColEventArgs)
        e.Form.Controls("标题").text = e.Row("标题")
        e.Form.Controls("显示列名").text = e.Row("数据列")
        ' Any flag value other than 1 selects RadioButton2.
        If e.Row("是否默认") = 1 Then
            e.Form.Controls("RadioButton1").checked = True
        Else
            e.Form.Controls("RadioButton2").checked = True
        End If

    End Sub

End Module
