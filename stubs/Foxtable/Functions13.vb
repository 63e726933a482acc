' Stand-in for the host program's SQL command parameters (SQLCommand.Parameters), which 024's functions
' use to pass values to their SQL: each value is bound to its name on the SQLite command.
Imports Mono.Data.Sqlite

Namespace Foxtable

    Partial Public Class SQLCommand
        Public ReadOnly Property Parameters As New SQLParameterCollection
    End Class

    ''' <summary>A command's named values ("@name"), bound to each SQL statement it runs.</summary>
    Public Class SQLParameterCollection
        Private ReadOnly values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal name As String, ByVal value As Object)
            values(name) = If(value, DBNull.Value)
        End Sub

        Friend Sub BindTo(ByVal cmd As SqliteCommand)
            For Each v As KeyValuePair(Of String, Object) In values
                cmd.Parameters.Add(New SqliteParameter(v.Key, v.Value))
            Next
        End Sub
    End Class

    Partial Public Class DataTable
        ''' <summary>The values of the SELECT that a command's ExecuteReader made this table from.</summary>
        Friend Property Parameters As SQLParameterCollection
    End Class

End Namespace
