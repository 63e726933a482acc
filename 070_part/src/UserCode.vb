Option Compare Text

Module UserCode

    Public Sub AfterCheckRow(ByVal e As Foxtable.RowColEventArgs)
        e.Form.Controls("人数").value = e.Table.GetCheckedRows.Count()
        '员工选择 返回id集合
        Dim list As Collections.Generic.List(Of Foxtable.Row) = e.Table.GetCheckedRows
        Dim ary As String = ""
        For Each y As Foxtable.Row In list
            ary = (ary & "," & y("员工编号"))
        Next
        ' Trim drops the comma the loop puts first; with no rows checked the field is empty.
        e.Form.Controls("staffsId").text = (ary.Trim(","))

    End Sub

End Module
