' Clicking a row reloads the form's second table with only the rows whose mainId equals the
' clicked id.
Imports Foxtable

Partial Public Module UserCode
    Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
        Tables.Item(e.Form.Name & "_Table2").DataTable.LoadFilter = "mainId=" & e.Row("id")
        Tables.Item(e.Form.Name & "_Table2").DataTable.Load(True, Nothing)

    End Sub

End Module
