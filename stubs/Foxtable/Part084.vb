' Stand-in for the host program's column-value lists that part 084 reads from a table.
Namespace Foxtable

    Partial Public Class DataTable
        ''' <summary>The column's distinct values that are not empty, in the sort's order (the column's by default).</summary>
        Public Function GetValues(ByVal column As String, Optional ByVal filter As String = "", Optional ByVal sort As String = "") As List(Of String)
            Dim values As New List(Of String)
            For Each r As System.Data.DataRow In BaseTable.Select(filter, If(sort > "", sort, "[" & column & "]"))
                Dim v As String = Convert.ToString(r(column))
                If v > "" AndAlso Not values.Contains(v) Then values.Add(v)
            Next
            Return values
        End Function

        ''' <summary>The values of GetValues as a combo list: "a|b|c".</summary>
        Public Function GetComboListString(ByVal column As String, Optional ByVal filter As String = "", Optional ByVal sort As String = "") As String
            Return String.Join("|", GetValues(column, filter, sort))
        End Function
    End Class

End Namespace
