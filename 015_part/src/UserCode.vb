' Keeps the main table's cursor on the same record as the current row of the table raising the
' event, matched by _Identify, and loads two plan tables before opening a review form on
' double-click.
Imports Foxtable

Public Module UserCode
    Public Sub CurrentChanged(ByVal e As TableEventArgs)
        If e.Table.Current Is Nothing Then
            Return
        End If
        Dim dr As DataRow = e.Table.DataTable.Find(" [_Identify] = '" & e.Table.Current("_Identify") & "'  ", "", 0)
        If dr Is Nothing Then
            Return
        End If
        ' A negative index means the row isn't shown in the main table (for example, filtered
        ' out), so the position is left unchanged.
        Dim index As Integer = Tables(e.Table.DataTable.Name).FindRow(dr)
        If index < 0 Then
            Return
        End If
        Tables(e.Table.DataTable.Name).Position = index

    End Sub

    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        ' Each table loads only if absent, so repeated double-clicks don't reload it.
        If Not DataTables.Contains("销售模块_周计划表") Then
            DataTables.Load("销售模块_周计划表")
        End If
        If Not DataTables.Contains("销售模块_周计划明细表") Then
            DataTables.Load("销售模块_周计划明细表")
        End If
        Forms("销售模块_销售工作台_审核个人计划").Open(System.Int32.MaxValue, System.Int32.MaxValue)
    End Sub

End Module
