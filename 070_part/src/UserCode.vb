' After a row is checked, shows the checked-row count and the checked rows' 员工编号 values,
' comma-joined, in two form controls.
Option Compare Text

Module UserCode

    Public Sub AfterCheckRow(ByVal e As Foxtable.RowColEventArgs)
        e.Form.Controls("人数").value = e.Table.GetCheckedRows.Count()
        '员工选择 返回id集合
        Dim list As Collections.Generic.List(Of Foxtable.Row) = e.Table.GetCheckedRows
        Dim staffIds As String = ""
        For Each row As Foxtable.Row In list
            staffIds = (staffIds & "," & row("员工编号"))
        Next
        ' Each pass prepends a comma, so rows 5 and 7 build ",5,7" and Trim gives "5,7"; no
        ' checked rows leaves an empty string.
        e.Form.Controls("staffsId").text = (staffIds.Trim(","))

    End Sub

End Module
