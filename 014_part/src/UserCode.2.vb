' Opens the 销售模块_客户信息_医院信息 form when a cell is double-clicked.
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 双击单元格时
    ''' </summary>
    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)

        Forms("销售模块_客户信息_医院信息").Open(Integer.MaxValue, Integer.MaxValue)

    End Sub

End Module
