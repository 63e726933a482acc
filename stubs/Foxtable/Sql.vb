' Stand-in for the host program's data sources and SQL commands: each data source is a SQLite
' file, and the T-SQL forms the application uses that SQLite lacks are given their meaning here.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Foxtable

    Public Enum ConnectionTypeEnum
        Foxtable
        SQLServer
        Access
    End Enum

    Public Class Connection
        Public ReadOnly Property Name As String
        Public ReadOnly Property File As String
        Public ReadOnly Property SourceType As ConnectionTypeEnum

        Friend Sub New(ByVal name As String, ByVal file As String, ByVal type As ConnectionTypeEnum)
            Me.Name = name
            Me.File = file
            SourceType = type
        End Sub
    End Class

    Public Class ConnectionCollection
        Private ReadOnly items As New Dictionary(Of String, Connection)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal name As String) As Connection
            Get
                Dim c As Connection = Nothing
                If Not items.TryGetValue(If(name, ""), c) Then Throw New ArgumentException("未知的数据源: " & name)
                Return c
            End Get
        End Property

        ''' <summary>Points a data source name at the SQLite file that stands in for it (the host's part).</summary>
        Public Sub Add(ByVal name As String, ByVal file As String, Optional ByVal type As ConnectionTypeEnum = ConnectionTypeEnum.SQLServer)
            items(name) = New Connection(name, FileOf(file), type)
        End Sub
    End Class

    Public Class SQLCommand
        Public Property ConnectionName As String = ""
        Public Property CommandText As String
        Public Property CommandTimeOut As Integer
        Public ReadOnly Property Parameters As New SQLParameters

        ''' <summary>Runs the SELECT and returns its rows as a temporary table (which AddNew and Save can change).</summary>
        Public Function ExecuteReader(Optional ByVal editable As Boolean = False) As DataTable
            Dim dt As New DataTable("", ConnectionName, CommandText) With {.Parameters = Parameters}
            dt.Load()
            Return dt
        End Function

        Public Function ExecuteScalar() As Object
            Using conn = DataTable.Open(ConnectionName), cmd As New SqliteCommand(Translate(CommandText), conn)
                Parameters.Bind(cmd)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using conn = DataTable.Open(ConnectionName), cmd As New SqliteCommand(Translate(CommandText), conn)
                Parameters.Bind(cmd)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Gives the T-SQL forms {table}, TOP n, GetDate(), NewId(), Year(), Month(), DatePart(year|month|quarter, ...),
        ''' DateAdd("d", n, x), IsNull, @@IDENTITY, names qualified by database and dbo, the date literals of the
        ''' culture's dates ('3/1/2025 0:00:00', as SQL Server reads them), a comparison written with a blank ("> ="),
        ''' and + beside a quoted text (which joins text) their SQLite meaning.</summary>
        Friend Shared Function Translate(ByVal sql As String) As String
            sql = Regex.Replace(sql, "'(\d{1,4}/\d{1,2}/\d{1,4})( \d{1,2}:\d{2}(:\d{2})?( ?[AP]M)?)?'", Function(m) If(IsDate(m.Value.Trim("'"c)), "'" & CDate(m.Value.Trim("'"c)).ToString("yyyy-MM-dd HH:mm:ss") & "'", m.Value))
            sql = Regex.Replace(sql, "\{([^{}]+)\}", "[$1]")
            sql = Regex.Replace(sql, "(\+\s*)?('(?:[^']|'')*')(\s*\+)?", Function(m) If(m.Groups(1).Success, "||", "") & m.Groups(2).Value & If(m.Groups(3).Success, "||", ""))
            sql = Regex.Replace(sql, "([<>!])\s+=", "$1=")
            sql = Regex.Replace(sql, "\bdateadd\s*\(\s*""d""\s*,\s*([-+]?\d+)\s*,\s*([^()]+?)\s*\)", "date($2, '$1 day')", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bgetdate\s*\(\s*\)", "datetime('now','localtime')", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bnewid\s*\(\s*\)", "random()", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bdatepart\s*\(\s*(year|month)\s*,", "$1(", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\b(year|month)\s*\(([^()]*)\)", Function(m) "cast(strftime('%" & If(m.Groups(1).Value.ToLower() = "year", "Y", "m") & "', " & m.Groups(2).Value & ") as integer)", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bisnull\s*\(", "ifnull(", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\blen\s*\(", "length(", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "@@identity", "last_insert_rowid()", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\b(\w+\.)?dbo\.", "", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bdatepart\s*\(\s*quarter\s*,\s*([^()]*)\)", "((cast(strftime('%m', $1) as integer) + 2) / 3)", RegexOptions.IgnoreCase)
            Dim top As Match = Regex.Match(sql, "\bselect\s+top\s+(\d+)\s+", RegexOptions.IgnoreCase)
            Do While top.Success
                ' LIMIT goes where the statement that TOP begins ends: its closing parenthesis or the text's end.
                Dim depth As Integer = 0, i As Integer = top.Index + top.Length
                Do While i < sql.Length AndAlso Not (sql(i) = ")"c AndAlso depth = 0) AndAlso Not (sql(i) = ";"c AndAlso depth = 0)
                    If sql(i) = "("c Then depth += 1
                    If sql(i) = ")"c Then depth -= 1
                    i += 1
                Loop
                sql = sql.Substring(0, top.Index) & "select " & sql.Substring(top.Index + top.Length, i - top.Index - top.Length) & " limit " & top.Groups(1).Value & sql.Substring(i)
                top = Regex.Match(sql, "\bselect\s+top\s+(\d+)\s+", RegexOptions.IgnoreCase)
            Loop
            Return sql
        End Function
    End Class

    ''' <summary>The values of a command's parameters: by name ("@ID"), or in order where the SQL marks them with "?".</summary>
    Public Class SQLParameters
        Private ReadOnly items As New List(Of KeyValuePair(Of String, Object))

        Public Sub Add(ByVal name As String, ByVal value As Object)
            items.Add(New KeyValuePair(Of String, Object)(name, value))
        End Sub

        Friend Sub Bind(ByVal cmd As SqliteCommand)
            Dim positional As Boolean = cmd.CommandText.Contains("?")
            For Each p In items
                cmd.Parameters.Add(New SqliteParameter(If(positional, Nothing, p.Key), If(p.Value, DBNull.Value)))
            Next
        End Sub
    End Class

End Namespace
