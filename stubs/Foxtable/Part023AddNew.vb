' Stand-in for the host program's members that the jobs of 023's files in shared/jobs/f023_q03 call and the
' other host files lack.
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
