' Fills two text controls from the current row of the form's second table, and suppresses context
' menus.
Option Compare Text

Imports Foxtable

Public Module [UserCode]

    Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        ' The table is found by the form's name plus "_Table2".
        e.Form.Controls("员工姓名").text = Tables(e.Form.Name & "_Table2").Current("姓名")
        e.Form.Controls("员工编号").text = "jlk" & Tables(e.Form.Name & "_Table2").Current("_Identify")
    End Sub

    Sub BeforeShowContextMenu(ByVal e As Foxtable.BeforeShowContextMenuEventArgs)
        ' Cancelling stops the menu from opening.
        e.Cancel = True
    End Sub

End Module
