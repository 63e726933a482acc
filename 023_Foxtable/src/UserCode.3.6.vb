' Loads into _table1 the employees whose 雇佣状态 is 离职, ordered by 到职日期 ascending.
Imports Foxtable
Partial Public Module UserCode
    Sub AHbOYTyV3y1e8R2QL(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 雇佣状态  = '离职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 到职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub
End Module
