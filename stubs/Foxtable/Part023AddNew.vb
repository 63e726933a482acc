' Stand-in for the host program's DataTable.AddNew(count), which 023 calls to add several rows at once.
Namespace Foxtable

    Partial Public Class DataTable
        ''' <summary>Adds count new rows to the table's data and returns the last one.</summary>
        Public Function AddNew(ByVal count As Integer) As DataRow
            Dim r As DataRow = Nothing
            For i As Integer = 1 To count
                r = AddNew()
            Next
            Return r
        End Function
    End Class

End Namespace
