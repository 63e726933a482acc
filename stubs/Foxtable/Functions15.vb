' Host members that the application's functions of group 3 (024_part) call: SQL values handed over
' as parameters of the host's SQL command.
Imports Mono.Data.Sqlite

Namespace Foxtable

    Partial Public Class SQLCommand
        ''' <summary>The command's parameters by name ("@name"), bound when the command runs.</summary>
        Public ReadOnly Property Parameters As New SQLParameterCollection

        ''' <summary>The SQLite command for the text, with the parameters bound.</summary>
        Private Function Command(ByVal conn As SqliteConnection) As SqliteCommand
            Dim cmd As New SqliteCommand(Translate(CommandText), conn)
            For Each p As KeyValuePair(Of String, Object) In Parameters
                cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>Fills the table with the rows of the SELECT run with its parameters.</summary>
        Private Sub Fill(ByVal dt As DataTable)
            Using conn = DataTable.Open(ConnectionName), da As New SqliteDataAdapter(Command(conn))
                da.Fill(dt.BaseTable)
            End Using
        End Sub
    End Class

    Public Class SQLParameterCollection
        Inherits Dictionary(Of String, Object)

        Public Shadows Sub Add(ByVal name As String, ByVal value As Object)
            Me(name) = value
        End Sub
    End Class

End Namespace
