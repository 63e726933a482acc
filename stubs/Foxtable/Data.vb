' Stand-in for the host program's tables over System.Data; each data source is a SQLite file
' (Mono.Data.Sqlite) that Host.AddDataSource names.
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Foxtable

    Public Class DataTable
        Public ReadOnly Property Name As String
        Public ReadOnly Property BaseTable As New System.Data.DataTable
        Public Property LoadFilter As String = ""
        Friend Property Part As Assembly
        Private dataSource As String
        Private selectSql As String

        Friend Sub New(ByVal name As String, ByVal dataSource As String, ByVal selectSql As String)
            Me.Name = name
            Me.dataSource = dataSource
            Me.selectSql = selectSql
            BaseTable.TableName = name
            BaseTable.ExtendedProperties("owner") = Me
        End Sub

        Friend Shared Function Open(ByVal dataSource As String) As SqliteConnection
            Dim conn As New SqliteConnection("Data Source=" & Connections(dataSource).File)
            conn.Open()
            Return conn
        End Function

        ''' <summary>The table that Save writes to: the first one the SELECT reads from.</summary>
        Private ReadOnly Property SourceTable As String
            Get
                Return Regex.Match(selectSql, "\bfrom\s+[\[{]?([^\s\]}]+)", RegexOptions.IgnoreCase).Groups(1).Value
            End Get
        End Property

        ''' <summary>Runs the table's SELECT with LoadFilter as its condition, in LoadOrder, one page of LoadTop rows when
        ''' LoadTop is set; the table then holds exactly those rows.</summary>
        Public Sub Load(Optional ByVal async As Boolean = False, Optional ByVal adapter As Object = Nothing)
            BaseTable.Clear()
            Fill(PagedSql(LoadFilter))
            For Each t As Table In Tables
                If t.DataTable Is Me Then t.MoveFirst()
            Next
            Host.Raise(Part, "AfterLoad", New LoadEventArgs(Me))
        End Sub

        Public ReadOnly Property DataCols As New DataColCollection(Me)

        Public ReadOnly Property DataRows As DataRowCollection
            Get
                Return New DataRowCollection(Me, From r As System.Data.DataRow In BaseTable.Rows Where r.RowState <> System.Data.DataRowState.Deleted Select New DataRow(r))
            End Get
        End Property

        Public Function Find(ByVal filter As String, Optional ByVal sort As String = "", Optional ByVal index As Integer = 0) As DataRow
            Dim found() As System.Data.DataRow = BaseTable.Select(filter, sort)
            Return If(index >= 0 AndAlso index < found.Length, New DataRow(found(index)), Nothing)
        End Function

        ''' <summary>An aggregate over the rows the filter keeps; over no rows Nothing, as a null cell reads.</summary>
        Public Function Compute(ByVal expression As String, Optional ByVal filter As String = "") As Object
            Dim v As Object = BaseTable.Compute(expression, filter)
            Return If(IsDBNull(v), Nothing, v)
        End Function

        ''' <summary>Rebuilds the grid headers from the column captions.</summary>
        Public Sub BuildHeader()
            For Each t As Table In Tables
                If t.DataTable Is Me Then t.Header = (From c As System.Data.DataColumn In BaseTable.Columns Select c.Caption).ToArray()
            Next
        End Sub

        ''' <summary>Writes the rows changed since the load back to the table the SELECT reads from.</summary>
        Public Sub Save()
            Save(BaseTable.Select("", "", System.Data.DataViewRowState.Added Or System.Data.DataViewRowState.ModifiedCurrent Or System.Data.DataViewRowState.Deleted))
        End Sub

        ''' <summary>A new row written takes the _Identify its data source gives it.</summary>
        Friend Sub Save(ByVal rows() As System.Data.DataRow)
            Using conn = Open(dataSource), da As New SqliteDataAdapter("Select * From [" & SourceTable & "]", conn), cb As New SqliteCommandBuilder(da) With {.ConflictOption = System.Data.ConflictOption.OverwriteChanges},
                  identify As New SqliteCommand("Select [_Identify] From [" & SourceTable & "] Where rowid = last_insert_rowid()", conn)
                AddHandler da.RowUpdated, Sub(s, e) If e.StatementType = System.Data.StatementType.Insert AndAlso e.Row.Table.Columns.Contains("_Identify") AndAlso e.Row.IsNull("_Identify") Then e.Row("_Identify") = identify.ExecuteScalar()
                da.Update(rows)
            End Using
        End Sub

        Public Function AddNew() As DataRow
            Dim r As System.Data.DataRow = BaseTable.NewRow()
            BaseTable.Rows.Add(r)
            Return New DataRow(r)
        End Function

        ''' <summary>Deletes a row as the host does, then raises DataRowDeleted.</summary>
        Public Sub DeleteFor(ByVal row As DataRow)
            row.BaseRow.Delete()
            Host.Raise(Part, "DataRowDeleted", New DataRowEventArgs(Me, row))
        End Sub
    End Class

    ''' <summary>The host's collections of tables, by name (case aside); adding a name again replaces it.</summary>
    Public MustInherit Class NamedCollection(Of T)
        Implements IEnumerable(Of T)
        Protected Friend ReadOnly items As New List(Of T)
        Private ReadOnly nameOfItem As Func(Of T, String)

        Protected Sub New(ByVal nameOfItem As Func(Of T, String))
            Me.nameOfItem = nameOfItem
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As T
            Get
                If Not Contains(name) Then Throw New ArgumentException("表不存在: " & name)
                Return items.Find(Function(x) String.Equals(nameOfItem(x), name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return items.Exists(Function(x) String.Equals(nameOfItem(x), name, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Sub Add(ByVal t As T)
            items.RemoveAll(Function(x) nameOfItem(x) = nameOfItem(t))
            items.Add(t)
        End Sub

        Friend Sub Clear()
            items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class DataTableCollection
        Inherits NamedCollection(Of DataTable)

        Friend Sub New()
            MyBase.New(Function(t) t.Name)
        End Sub
    End Class

    ''' <summary>A grid over a DataTable: its own filter, sort and current position.</summary>
    Public Class Table
        Public ReadOnly Property Name As String
        Public ReadOnly Property DataTable As DataTable
        Public Property Form As WinForm.Form
        Public Property Header As String()
        Friend Property Part As Assembly
        Private view As System.Data.DataView
        Private _position As Integer = -1

        Friend Sub New(ByVal name As String, ByVal dt As DataTable)
            Me.Name = name
            DataTable = dt
            view = New System.Data.DataView(dt.BaseTable)
        End Sub

        Public ReadOnly Property Cols As New ColCollection(Me)

        ''' <summary>The rows the grid shows; after Subtotal, Rows(i, True) and Count(True) also reach its group rows.</summary>
        Public ReadOnly Property Rows As RowCollection
            Get
                Return New RowCollection((From v As System.Data.DataRowView In view Select New Row(v.Row)), gridRows, Me)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return view.Count
            End Get
        End Property

        ''' <summary>The current row index; setting it moves the current row and raises CurrentChanged.</summary>
        Public Property Position As Integer
            Get
                Return If(_position < view.Count, _position, view.Count - 1)
            End Get
            Set(ByVal value As Integer)
                _position = value
                Host.Raise(Part, "CurrentChanged", New TableEventArgs(Me))
            End Set
        End Property

        ''' <summary>After a load the first row is current.</summary>
        Friend Sub MoveFirst()
            gridRows = Nothing
            _position = If(view.Count > 0, 0, -1)
        End Sub

        Public ReadOnly Property Current As Row
            Get
                Dim p As Integer = Position
                Return If(p >= 0, New Row(view(p).Row), Nothing)
            End Get
        End Property

        ''' <summary>The client-side filter over the loaded rows.</summary>
        Public Property Filter As String
            Get
                Return view.RowFilter
            End Get
            Set(ByVal value As String)
                view.RowFilter = value
                gridRows = Nothing
                Host.Raise(Part, "AfterFilter", New FilterEventArgs(Me))
            End Set
        End Property

        Public Property Sort As String
            Get
                Return view.Sort
            End Get
            Set(ByVal value As String)
                view.Sort = value
                gridRows = Nothing
                Host.Raise(Part, "AfterSort", New SortEventArgs(Me))
            End Set
        End Property

        ''' <summary>The index of a row in this grid's view, or -1 when the view does not show it.</summary>
        Public Function FindRow(ByVal row As DataRow) As Integer
            For i As Integer = 0 To view.Count - 1
                If view(i).Row Is row.BaseRow Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The index of the first row of the view that matches the expression, or -1.</summary>
        Public Function FindRow(ByVal expression As String) As Integer
            Dim found() As System.Data.DataRow = DataTable.BaseTable.Select(expression)
            For i As Integer = 0 To view.Count - 1
                If Array.IndexOf(found, view(i).Row) >= 0 Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Class TableCollection
        Inherits NamedCollection(Of Table)

        Friend Sub New()
            MyBase.New(Function(t) t.Name)
        End Sub
    End Class

    ''' <summary>A data row. A null reads as its column type's empty value: "" for text, 0 for numbers.</summary>
    Public Class DataRow
        Public ReadOnly Property BaseRow As System.Data.DataRow

        Friend Sub New(ByVal r As System.Data.DataRow)
            BaseRow = r
        End Sub

        Default Public Property Item(ByVal column As String) As Object
            Get
                Dim v As Object = BaseRow(column)
                If Not IsDBNull(v) Then Return v
                Dim t As Type = BaseRow.Table.Columns(column).DataType
                If t Is GetType(String) Then Return ""
                If t Is GetType(Boolean) Then Return False
                If t.IsPrimitive OrElse t Is GetType(Decimal) Then Return Convert.ChangeType(0, t)
                Return Nothing
            End Get
            Set(ByVal value As Object)
                BaseRow(column) = ToColumnType(value, BaseRow.Table.Columns(column))
            End Set
        End Property

        ''' <summary>The cell of the column at the index (0 is the first column).</summary>
        Default Public Property Item(ByVal index As Integer) As Object
            Get
                Return Item(BaseRow.Table.Columns(index).ColumnName)
            End Get
            Set(ByVal value As Object)
                Item(BaseRow.Table.Columns(index).ColumnName) = value
            End Set
        End Property

        ''' <summary>Writes this row back to its table's data source.</summary>
        Public Sub Save()
            CType(BaseRow.Table.ExtendedProperties("owner"), DataTable).Save(New System.Data.DataRow() {BaseRow})
        End Sub
    End Class

    ''' <summary>A row as a grid shows it.</summary>
    Public Class Row
        Inherits DataRow

        Friend Sub New(ByVal r As System.Data.DataRow)
            MyBase.New(r)
        End Sub

        Public ReadOnly Property DataRow As DataRow
            Get
                Return New DataRow(BaseRow)
            End Get
        End Property
    End Class

    Public Class DataCol
        Friend ReadOnly Column As System.Data.DataColumn

        Friend Sub New(ByVal c As System.Data.DataColumn)
            Column = c
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Column.ColumnName
            End Get
        End Property

        Public Property Caption As String
            Get
                Return Column.Caption
            End Get
            Set(ByVal value As String)
                Column.Caption = value
            End Set
        End Property
    End Class

    ''' <summary>A grid column; its caption is its data column's.</summary>
    Public Class Col
        Inherits DataCol

        Friend Sub New(ByVal c As System.Data.DataColumn)
            MyBase.New(c)
        End Sub
    End Class

    Partial Public Class DataColCollection
        Private ReadOnly owner As DataTable

        Friend Sub New(ByVal owner As DataTable)
            Me.owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As DataCol
            Get
                Return New DataCol(owner.BaseTable.Columns(name))
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return owner.BaseTable.Columns.Contains(name)
        End Function
    End Class

    Partial Public Class ColCollection
        Private ReadOnly owner As Table

        Friend Sub New(ByVal owner As Table)
            Me.owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Col
            Get
                Return New Col(owner.DataTable.BaseTable.Columns(name))
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return owner.DataTable.BaseTable.Columns.Contains(name)
        End Function
    End Class

End Namespace
