' Stand-in for the host program's grid state, columns, table builder, files and connection test
' that 025_part (the ribbon and menu) calls: the grid's selection, view modes and undo state are
' the host's part (a test or a run sets them); the rest does the host's work over System.Data.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Foxtable

    Public Enum DateTimeFormatEnum
        [Date]
        DateTime
        DateAndShortTime
        DateYmdHms
        FullDate
        General
        LongDateTime
        LongTime
        Time
        YearMonth
        DateOnly = [Date]
        ShortDateTime = DateAndShortTime
        TimeWithSeconds = LongTime
        WithDate = DateTime
        YearMonthDayHourMinuteSecond = DateYmdHms
        yyyyMMddHHmmss = DateYmdHms
        年月日时分 = DateAndShortTime
    End Enum

    Public Enum AggregateEnum
        Count
        Sum
        Average
        Max
        Min
        Std
        StdPop
        Var
        VarPop
        Average1 = Average
        CountValue = Count
    End Enum

    Partial Public Class Table
        Public Property StateFilter As StateFilterEnum
        Public Property IsRelation As Boolean
        Public Property IsChild As Boolean
        Public Property IsParent As Boolean
        Public Property TreeVisible As Boolean
        Public Property ListMode As Boolean
        Public Property NeedSaveSetting As Boolean
        Public Property ApplyFilter As Boolean = True
        Public Property ApplySort As Boolean = True
        Public Property CanUndo As Boolean
        Public Property CanRedo As Boolean
        Private _rowSel As Integer = -1, _col As Integer = -1, _colSel As Integer = -1

        ''' <summary>The user selects the cells from (row, col) to (rowSel, colSel); row becomes the current row.</summary>
        Public Sub [Select](ByVal row As Integer, ByVal col As Integer, ByVal rowSel As Integer, ByVal colSel As Integer)
            Position = row
            _col = col
            _rowSel = rowSel
            _colSel = colSel
        End Sub

        Public ReadOnly Property ColSel As Integer
            Get
                Return _colSel
            End Get
        End Property

        Public ReadOnly Property TopRow As Integer
            Get
                Return Math.Min(Position, _rowSel)
            End Get
        End Property

        Public ReadOnly Property BottomRow As Integer
            Get
                Return Math.Max(Position, _rowSel)
            End Get
        End Property

        Public ReadOnly Property LeftCol As Integer
            Get
                Return Math.Min(_col, _colSel)
            End Get
        End Property

        Public ReadOnly Property RightCol As Integer
            Get
                Return Math.Max(_col, _colSel)
            End Get
        End Property

        ''' <summary>The text the current cell (current row, ColSel) shows.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim v As Object = Current.BaseRow(_colSel)
                If TypeOf v Is Date Then Return CDate(v).ToString(Cols(_colSel).DataCol.DateFormat)
                Return v.ToString()
            End Get
        End Property

        ''' <summary>A statistic of the numbers in the cells from row r1, column c1 to row r2, column c2 (nulls and other types left out).</summary>
        Public Function Aggregate(ByVal type As AggregateEnum, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer) As Double
            Dim values As New List(Of Double)
            Dim all As List(Of Row) = Rows
            For r As Integer = r1 To r2
                For c As Integer = c1 To c2
                    If Cols(c).IsNumeric() AndAlso Not IsDBNull(all(r).BaseRow(c)) Then values.Add(CDbl(all(r).BaseRow(c)))
                Next
            Next
            If type = AggregateEnum.Count Then Return values.Count
            Return Statistic(type, values)
        End Function

        ''' <summary>A statistic of numbers (Count aside): 0 when there are none.</summary>
        Friend Shared Function Statistic(ByVal type As AggregateEnum, ByVal values As List(Of Double)) As Double
            If values.Count = 0 Then Return 0
            Dim mean As Double = values.Average()
            Dim squares As Double = values.Sum(Function(v) (v - mean) ^ 2)
            Select Case type
                Case AggregateEnum.Sum : Return values.Sum()
                Case AggregateEnum.Average : Return mean
                Case AggregateEnum.Max : Return values.Max()
                Case AggregateEnum.Min : Return values.Min()
                Case AggregateEnum.Var : Return If(values.Count > 1, squares / (values.Count - 1), 0)
                Case AggregateEnum.Std : Return If(values.Count > 1, Math.Sqrt(squares / (values.Count - 1)), 0)
                Case AggregateEnum.VarPop : Return squares / values.Count
                Case Else : Return Math.Sqrt(squares / values.Count)
            End Select
        End Function

        ''' <summary>Adds a row to the table's data and returns it as the grid shows it; the (last) new row is current.</summary>
        Public Function AddNew(Optional ByVal count As Integer = 1) As Row
            Dim r As Row = Nothing
            For i As Integer = 1 To count
                r = New Row(DataTable.AddNew().BaseRow)
            Next
            If r IsNot Nothing Then _position = Rows.FindIndex(Function(x) x.BaseRow Is r.BaseRow)
            Return r
        End Function

    End Class

    Partial Public Class ColCollection
        ''' <summary>The grid column at an index (0 is the first column).</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Col
            Get
                Return New Col(owner.DataTable.BaseTable.Columns(index))
            End Get
        End Property
    End Class

    Partial Public Class Col
        Public ReadOnly Property DataCol As DataCol
            Get
                Return New DataCol(Column)
            End Get
        End Property

        Public Function IsDate() As Boolean
            Return Column.DataType Is GetType(Date)
        End Function

        Public Function IsBoolean() As Boolean
            Return Column.DataType Is GetType(Boolean)
        End Function

        Public Function IsString() As Boolean
            Return Column.DataType Is GetType(String)
        End Function

        Public Function IsNumeric() As Boolean
            Return Type.GetTypeCode(Column.DataType) >= TypeCode.SByte AndAlso Type.GetTypeCode(Column.DataType) <= TypeCode.Decimal
        End Function
    End Class

    ''' <summary>The column's settings live on the data column, so every DataCol over it sees them.</summary>
    Partial Public Class DataCol
        Public Property AllowEdit As Boolean
            Get
                Return Not Column.ExtendedProperties.ContainsKey("AllowEdit") OrElse CBool(Column.ExtendedProperties("AllowEdit"))
            End Get
            Set(ByVal value As Boolean)
                Column.ExtendedProperties("AllowEdit") = value
            End Set
        End Property

        Public Property DateTimeFormat As DateTimeFormatEnum
            Get
                Return If(Column.ExtendedProperties.ContainsKey("DateTimeFormat"), CType(Column.ExtendedProperties("DateTimeFormat"), DateTimeFormatEnum), DateTimeFormatEnum.Date)
            End Get
            Set(ByVal value As DateTimeFormatEnum)
                Column.ExtendedProperties("DateTimeFormat") = value
            End Set
        End Property

        ''' <summary>The .NET format that the column's DateTimeFormat shows a date in.</summary>
        Friend ReadOnly Property DateFormat As String
            Get
                Select Case DateTimeFormat
                    Case DateTimeFormatEnum.Date : Return "yyyy-MM-dd"
                    Case DateTimeFormatEnum.DateYmdHms, DateTimeFormatEnum.LongDateTime : Return "yyyy-MM-dd HH:mm:ss"
                    Case DateTimeFormatEnum.FullDate : Return "yyyy年M月d日"
                    Case DateTimeFormatEnum.General : Return "G"
                    Case DateTimeFormatEnum.LongTime : Return "HH:mm:ss"
                    Case DateTimeFormatEnum.Time : Return "HH:mm"
                    Case DateTimeFormatEnum.YearMonth : Return "yyyy-MM"
                    Case Else : Return "yyyy-MM-dd HH:mm"
                End Select
            End Get
        End Property

        ''' <summary>Raises the host's DataColChanged for the column; the stand-in keeps that it was raised.</summary>
        Public Sub RaiseDataColChanged()
            Host.Keep("RaiseDataColChanged", Column.Table.TableName & "." & Name)
        End Sub
    End Class

    Partial Public Class DataTable
        Public Property AllowEdit As Boolean = True
        Public Property InBackEndFilterMode As Boolean
    End Class

    Partial Public Class DataRow
        Public Function IsNull(ByVal column As Object) As Boolean
            Return BaseRow.IsNull(CStr(If(TypeOf column Is String, column, BaseRow.Table.Columns(CInt(column)).ColumnName)))
        End Function

        ''' <summary>A value as the column's type takes it: text that is empty or not of the type is a null.</summary>
        Friend Shared Function ToColumnType(ByVal value As Object, ByVal column As System.Data.DataColumn) As Object
            If Not TypeOf value Is String OrElse column.DataType Is GetType(String) Then Return If(value, DBNull.Value)
            Try
                Return Convert.ChangeType(value, column.DataType)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Return DBNull.Value
            End Try
        End Function
    End Class

    ''' <summary>Builds a temporary table (no data source) with the columns defined, and a grid over it.</summary>
    Public Class DataTableBuilder
        Private ReadOnly name As String
        Private ReadOnly defs As New List(Of System.Data.DataColumn)

        Public Sub New(ByVal name As String)
            Me.name = name
        End Sub

        Public Sub AddDef(ByVal colName As String, ByVal type As Type, Optional ByVal length As Integer = 0)
            defs.Add(New System.Data.DataColumn(colName, type) With {.MaxLength = If(length > 0, length, -1)})
        End Sub

        Public Sub Build(Optional ByVal show As Boolean = True)
            Dim dt As DataTable = BuildDataSource()
            DataTables.Add(dt)
            Tables.Add(New Table(name, dt))
        End Sub

        ''' <summary>The temporary table alone, for a grid's DataSource.</summary>
        Public Function BuildDataSource() As DataTable
            Dim dt As New DataTable(name, "", "")
            dt.BaseTable.Columns.AddRange((From c In defs Select New System.Data.DataColumn(c.ColumnName, c.DataType) With {.MaxLength = c.MaxLength}).ToArray())
            Return dt
        End Function
    End Class

    Partial Public Class FileSystem
        Public Function GetParentPath(ByVal file As String) As String
            Return Path.GetDirectoryName(file)
        End Function

        Public Function GetName(ByVal file As String) As String
            Return Path.GetFileName(file)
        End Function

        Public Sub WriteAllText(ByVal file As String, ByVal text As String, ByVal append As Boolean, ByVal encoding As Text.Encoding)
            If append Then IO.File.AppendAllText(file, text, encoding) Else IO.File.WriteAllText(file, text, encoding)
        End Sub
    End Class

    Partial Public Class ConnectionCollection
        ''' <summary>Where a server that a connection string names is stood in for by a SQLite file on this
        ''' machine: server address to file (the host's part, a setting). No server is reached over the network.</summary>
        Public Shared ReadOnly Servers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Function Contains(ByVal name As String) As Boolean
            Return items.ContainsKey(name)
        End Function

        ''' <summary>The server a connection string names ("" for a plain file name).</summary>
        Private Shared Function ServerOf(ByVal connectionString As String) As String
            If Not connectionString.Contains("=") Then Return ""
            Dim builder As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Return If(builder.ContainsKey("Data Source"), CStr(builder("Data Source")), "")
        End Function

        ''' <summary>The SQLite file of a data source given by its file, or by a connection string whose server Servers names.</summary>
        Friend Shared Function FileOf(ByVal fileOrConnectionString As String) As String
            Dim file As String = Nothing
            Return If(Servers.TryGetValue(ServerOf(fileOrConnectionString), file), file, fileOrConnectionString)
        End Function

        ''' <summary>Tries to open a connection string's data source: True when it opens, else False and the error.</summary>
        Public Function TryConnect(ByVal connectionString As String, ByRef errorMessage As String) As Boolean
            Dim file As String = Nothing
            Try
                If Not Servers.TryGetValue(ServerOf(connectionString), file) Then Throw New IOException("无法连接到服务器: " & ServerOf(connectionString))
                Using conn As New SqliteConnection("Data Source=" & file & ";FailIfMissing=True")
                    conn.Open()
                End Using
                Return True
            Catch ex As Exception
                errorMessage = ex.Message
                Return False
            End Try
        End Function
    End Class

End Namespace
