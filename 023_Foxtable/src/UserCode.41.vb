' Clears the check mark on every row of the form's first table.
Imports Foxtable

Partial Public Module UserCode
    '控件 窗口内-全不选  的单击事件
    Sub A09X1D1cRyKI2rwry(ByVal e As Foxtable.ControlEventArgs)
        Dim Table As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        For Each Row As Row In Table.Rows
            Row.Checked = False
        Next
    End Sub
End Module
