' Reloads the form's _Table1 from the database, keeping only rows whose id is not null.
Imports Foxtable
Partial Public Module UserCode
    Sub AAxWh46h0GjZFNBPb(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            .DataTable.LoadFilter = "id is not null"
            .DataTable.Load()
        End With
    End Sub
End Module
