' When a cell is clicked, reloads Table2 with the rows whose hospital name matches Table1's
' current row, and reloads Table3 with the rows whose _Identify is null.
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 单击单元格时
    ''' </summary>
    Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
        ' Single quotes are doubled so that a name containing an apostrophe stays inside the
        ' quoted filter literal.
        Tables("销售模块_客户信息_Table2").DataTable.LoadFilter = " 终端医院名称 = '" & Convert.ToString(Tables("销售模块_客户信息_Table1").Current("终端医院名称")).Replace("'", "''") & "'   "
        Tables("销售模块_客户信息_Table2").DataTable.Load(True, Nothing)
        Tables("销售模块_客户信息_Table3").DataTable.LoadFilter = " _Identify is null"
        Tables("销售模块_客户信息_Table3").DataTable.Load(True, Nothing)
    End Sub

End Module
