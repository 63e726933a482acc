' When the current row changes, moves the 基础档案_终端医院 table to the row matching it.
Imports Foxtable

Partial Public Module UserCode

    Public Sub CurrentChanged(ByVal e As TableEventArgs)
        If Tables("销售模块_客户信息_Table1").Current Is Nothing Then Exit Sub
        Dim dr As Foxtable.DataRow = e.Table.Current.DataRow
        Dim r As Integer = Tables("基础档案_终端医院").FindRow(dr)
        ' A negative result means no matching row was found, so the position is left unchanged.
        If r >= 0 Then
            Tables("基础档案_终端医院").Position = r
        End If
    End Sub

End Module
