' Stand-in for the host program's data members that 023_Foxtable calls: paged and ordered loads on the
' SQLite data sources, finds and deletes by filter, user styles, the grid's state (columns, headers,
' print settings), subtotal rows computed from the loaded rows, group tables, and the moves, clones
' and rejects of single rows. Excel files (SaveExcel, Exporter, Merger) are in Part023DataExcel.vb.
Imports System.Collections.Specialized
Imports System.Drawing
Imports Mono.Data.Sqlite

Namespace Foxtable

    Public Enum DataRowState
        Detached = 1
        Unchanged = 2
        Added = 4
        Deleted = 8
        Modified = 16
    End Enum

    Public Enum DateGroupEnum
        [None]
        Year
        Day
        Month
        Years = Year
    End Enum

    Partial Public Class DataTable
        ''' <summary>The ORDER BY of a load.</summary>
        Public Property LoadOrder As String = ""
        ''' <summary>How many rows a load reads (0: all); with LoadPage, the size of a page.</summary>
        Public Property LoadTop As Integer
        ''' <summary>The page a load reads, from 0.</summary>
        Public Property LoadPage As Integer
        ''' <summary>The column that pages are counted over; LoadReverse counts from its highest value.</summary>
        Public Property LoadOver As String = ""
        Public Property LoadReverse As Boolean
        Public ReadOnly Property GlobalHandler As New GlobalHandlers
        Public ReadOnly Property Styles As New UserStyleCollection
        ''' <summary>The values bound to the SELECT's parameters (SQLCommand.ExecuteReader).</summary>
        Friend Property Parameters As SQLParameters

        Private Function FilteredSql(ByVal filter As String) As String
            If filter = "" Then Return selectSql
            Return selectSql & If(selectSql.IndexOf(" where ", StringComparison.OrdinalIgnoreCase) >= 0, " And (", " Where (") & filter & ")"
        End Function

        Private Function PagedSql(ByVal filter As String) As String
            Dim sql As String = FilteredSql(filter)
            Dim order As New List(Of String)
            If LoadOver > "" Then order.Add("[" & LoadOver & "]" & If(LoadReverse, " Desc", ""))
            If LoadOrder.Trim() > "" Then order.Add(LoadOrder)
            If order.Count > 0 Then sql &= " Order By " & String.Join(", ", order)
            If LoadTop > 0 Then sql &= PageClause
            Return sql
        End Function

        Private Const PageClause As String = " Limit @loadTop Offset @loadSkip"

        ''' <summary>Adds the rows of a SELECT on the table's data source to the loaded rows.</summary>
        Friend Sub Fill(ByVal sql As String)
            Using conn = Open(dataSource), da As New SqliteDataAdapter(SQLCommand.Translate(sql), conn)
                If Parameters IsNot Nothing Then Parameters.Bind(da.SelectCommand)
                If sql.EndsWith(PageClause) Then
                    da.SelectCommand.Parameters.Add(New SqliteParameter("@loadTop", LoadTop))
                    da.SelectCommand.Parameters.Add(New SqliteParameter("@loadSkip", LoadPage * LoadTop))
                End If
                da.Fill(BaseTable)
            End Using
        End Sub

        ''' <summary>Replaces the table's columns and rows with those of a SELECT on a data source.</summary>
        Friend Sub Fill(ByVal sql As String, ByVal source As String)
            dataSource = source
            selectSql = sql
            BaseTable.Clear()
            BaseTable.Columns.Clear()
            Fill(sql)
        End Sub

        ''' <summary>How many pages of LoadTop rows the data source holds under LoadFilter (1 when LoadTop is 0).</summary>
        Public ReadOnly Property TotalPages As Integer
            Get
                If LoadTop <= 0 Then Return 1
                Using conn = Open(dataSource), cmd As New SqliteCommand(SQLCommand.Translate("Select Count(*) From (" & FilteredSql(LoadFilter) & ")"), conn)
                    Return Math.Max(1, CInt(Math.Ceiling(CLng(cmd.ExecuteScalar()) / LoadTop)))
                End Using
            End Get
        End Property

        ''' <summary>Loads the rows of the filter from the data source besides those already loaded (by _Identify).</summary>
        Public Sub AppendLoad(ByVal filter As String, Optional ByVal async As Boolean = False, Optional ByVal adapter As Object = Nothing)
            Dim keyed As Boolean = BaseTable.Columns.Contains("_Identify")
            Dim loaded As New HashSet(Of String)(From r As System.Data.DataRow In BaseTable.Rows Where keyed AndAlso r.RowState <> System.Data.DataRowState.Deleted Select id = r("_Identify").ToString())
            For Each r As System.Data.DataRow In SqlRows(filter, "").BaseTable.Rows
                If Not keyed OrElse loaded.Add(r("_Identify").ToString()) Then BaseTable.ImportRow(r)
            Next
        End Sub

        ''' <summary>The rows of the data source that the filter keeps, in a table of their own (its Save writes back).</summary>
        Private Function SqlRows(ByVal filter As String, ByVal sort As String) As DataTable
            Dim found As New DataTable(Name, dataSource, selectSql) With {.LoadOrder = sort}
            found.Fill(found.PagedSql(filter))
            Return found
        End Function

        ''' <summary>Finds a row in the data source, loaded or not: the index-th that the filter keeps in the sort's order.</summary>
        Public Function SQLFind(ByVal filter As String, Optional ByVal sort As String = "", Optional ByVal index As Integer = 0) As DataRow
            Dim rows As System.Data.DataRowCollection = SqlRows(filter, sort).BaseTable.Rows
            Return If(index >= 0 AndAlso index < rows.Count, New DataRow(rows(index)), Nothing)
        End Function

        ''' <summary>The column's distinct values in the data source that the filter keeps, as a combo list "a|b|c".</summary>
        Public Function SQLGetComboListString(ByVal column As String, Optional ByVal filter As String = "", Optional ByVal sort As String = "") As String
            Return SqlRows(filter, sort).GetComboListString(column, "", sort)
        End Function

        ''' <summary>The loaded rows that the filter keeps, in the sort's order.</summary>
        Public Function [Select](Optional ByVal filter As String = "", Optional ByVal sort As String = "") As List(Of DataRow)
            Return (From r In BaseTable.Select(filter, sort) Select New DataRow(r)).ToList()
        End Function

        ''' <summary>Deletes the loaded rows that the filter keeps (all rows without one), each as DeleteFor(row) does; a
        ''' table of the application's (keyed by _Identify) loses them in its data source at once, with no Save (callers Load next).</summary>
        Public Sub DeleteFor(Optional ByVal filter As String = "")
            Dim rows As List(Of DataRow) = [Select](filter)
            For Each r As DataRow In rows
                DeleteFor(r)
            Next
            If Name = "" OrElse SourceTable = "" OrElse Not BaseTable.Columns.Contains("_Identify") Then Return
            Save((From r In rows Where r.BaseRow.RowState = System.Data.DataRowState.Deleted Select r.BaseRow).ToArray())
        End Sub

        ''' <summary>Adds (or replaces) a style that DrawCell can give a cell by its name.</summary>
        Public Function AddUserStyle(ByVal name As String, ByVal backColor As Color, Optional ByVal foreColor As Color = Nothing) As UserStyle
            Dim style As New UserStyle(name) With {.BackColor = backColor, .ForeColor = If(foreColor.IsEmpty, Color.Black, foreColor)}
            Styles.Add(style)
            Return style
        End Function
    End Class

    ''' <summary>Which of the table's events go to the project's global handlers.</summary>
    Public Class GlobalHandlers
        Public Property DrawCell As Boolean
    End Class

    Partial Public Class Style
        Public Property ForeColor As Color
    End Class

    Public Class UserStyle
        Inherits Style
        Public ReadOnly Property Name As String
        Public Property FontBold As Boolean

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class UserStyleCollection
        Private ReadOnly items As New Dictionary(Of String, UserStyle)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal name As String) As UserStyle
            Get
                If Not items.ContainsKey(name) Then items(name) = New UserStyle(name)
                Return items(name)
            End Get
        End Property

        Friend Sub Add(ByVal style As UserStyle)
            items(style.Name) = style
        End Sub
    End Class

    ''' <summary>A table's rows as a list; Clear() deletes them (Save then deletes them in the data source), Clear(True) only unloads them.</summary>
    Public Class DataRowCollection
        Inherits List(Of DataRow)
        Private ReadOnly owner As DataTable

        Friend Sub New(ByVal owner As DataTable, ByVal rows As IEnumerable(Of DataRow))
            MyBase.New(rows)
            Me.owner = owner
        End Sub

        Public Shadows Sub Clear(Optional ByVal unloadOnly As Boolean = False)
            If unloadOnly Then
                owner.BaseTable.Clear()
            Else
                For Each r As DataRow In Me
                    r.BaseRow.Delete()
                Next
            End If
            MyBase.Clear()
        End Sub
    End Class

    ''' <summary>A grid's data rows; after a subtotal, Count(True) and Item(i, True) count the group rows with them.</summary>
    Public Class RowCollection
        Inherits List(Of Row)
        Private ReadOnly withGroups As List(Of Row)
        Private ReadOnly owner As Table

        Friend Sub New(ByVal rows As IEnumerable(Of Row), ByVal withGroups As List(Of Row), ByVal owner As Table)
            MyBase.New(rows)
            Me.withGroups = If(withGroups, Me)
            Me.owner = owner
        End Sub

        ''' <summary>Adds rows to the grid's table, as Table.AddNew.</summary>
        Public Function AddNew(Optional ByVal count As Integer = 1) As Row
            Return owner.AddNew(count)
        End Function

        Public Overloads ReadOnly Property Count(ByVal withGroupRows As Boolean) As Integer
            Get
                Return If(withGroupRows, withGroups.Count, MyBase.Count)
            End Get
        End Property

        Default Public Overloads ReadOnly Property Item(ByVal index As Integer, ByVal withGroupRows As Boolean) As Row
            Get
                Return If(withGroupRows, withGroups(index), MyBase.Item(index))
            End Get
        End Property
    End Class

    ''' <summary>A subtotal level: its rows share the GroupOn value ("*": all rows), and its group row holds the
    ''' Aggregate of each TotalOn column and the Caption ("{0}" is the value) in the grid's first column.</summary>
    Public Class SubtotalGroup
        Public Property GroupOn As String = "*"
        Public Property TotalOn As String = ""
        Public Property Caption As String = "{0}"
        Public Property Aggregate As AggregateEnum = AggregateEnum.Sum
        Public Property DateGroup As DateGroupEnum

        Friend Function KeyOf(ByVal row As DataRow) As Object
            If GroupOn = "*" Then Return ""
            Dim v As Object = row.BaseRow(GroupOn)
            If TypeOf v Is Date AndAlso DateGroup = DateGroupEnum.Year Then Return CDate(v).Year
            If TypeOf v Is Date AndAlso DateGroup = DateGroupEnum.Day Then Return CDate(v).Date
            Return v
        End Function

        ''' <summary>The value that the caption shows: a day grouping shows the day of the month.</summary>
        Friend Function CaptionOf(ByVal key As Object) As String
            If TypeOf key Is Date AndAlso DateGroup = DateGroupEnum.Day Then key = CDate(key).Day
            Return String.Format(Caption, key)
        End Function
    End Class

    Public Class PrintInfo
        Public Property Title As String = ""
        Public Property SubTitle As String = ""
        Public Property LandScape As Boolean
        Public Property PaperKind As Printing.PaperKind = Printing.PaperKind.A4
        Public Property FitIntoPage As Boolean
    End Class

    Partial Public Class Table
        Implements IEnumerable(Of Row)

        ''' <summary>The grid's rows with the group rows of the last Subtotal; Nothing when there are none.</summary>
        Private gridRows As List(Of Row)
        Public ReadOnly Property SubtotalGroups As New List(Of SubtotalGroup)
        Public Property GroupAboveData As Boolean
        Public Property SpillNode As Boolean
        Public Property GrandTotal As Boolean
        Public Property AllowEdit As Boolean = True
        Public Property AllowAddNew As Boolean = True
        Public Property AllowResizeRow As Boolean = True
        Public Property ShowCheckBox As Boolean
        Public Property DefaultRowHeight As Integer = 20
        Public Property Font As Font = SystemFonts.DefaultFont
        Public ReadOnly Property PrintInfo As New PrintInfo
        Public ReadOnly Property HeaderRowHeights As New List(Of Integer)
        ''' <summary>The back colour of header cells, by "column|header row".</summary>
        Public ReadOnly Property HeaderCellBackColors As New Dictionary(Of String, Color)

        ''' <summary>The table the grid shows; setting it binds the grid to another table.</summary>
        Public Property DataSource As DataTable
            Get
                Return DataTable
            End Get
            Set(ByVal value As DataTable)
                _DataTable = value
                view = New System.Data.DataView(value.BaseTable)
                MoveFirst()
            End Set
        End Property

        ''' <summary>Fills the grid's table with the columns and rows of a SELECT on a data source; the grids over it
        ''' lose their sort, whose columns the fill replaces.</summary>
        Public Sub Fill(ByVal sql As String, Optional ByVal dataSource As String = "", Optional ByVal editable As Boolean = False)
            For Each t As Table In Tables
                If t.DataTable Is DataTable Then t.view.Sort = ""
            Next
            DataTable.Fill(sql, dataSource)
            For Each t As Table In Tables
                If t.DataTable Is DataTable Then t.MoveFirst()
            Next
            MoveFirst()
        End Sub

        Public Sub Save()
            DataTable.Save()
        End Sub

        Public Sub BuildHeader()
            Header = (From c As System.Data.DataColumn In DataTable.BaseTable.Columns Select c.Caption).ToArray()
        End Sub

        ''' <summary>The visible columns with their widths, as SetColVisibleWidth takes them: "name|width|name|width...".</summary>
        Public Function GetColVisibleWidth() As String
            If ColWidths.Count > 0 Then Return String.Join("|", From p In ColWidths Select p.Key & "|" & p.Value)
            Return String.Join("|", From c As Col In Cols Where c.Visible Select c.Name & "|" & c.Width)
        End Function

        ''' <summary>The index of the first row from startRow whose cell in the column holds the text (the whole
        ''' cell when fullMatch), going on from the top when wrap; -1 when none. The position stays.</summary>
        Public Function Find(ByVal value As Object, ByVal startRow As Integer, ByVal column As String, Optional ByVal caseSensitive As Boolean = False, Optional ByVal fullMatch As Boolean = False, Optional ByVal wrap As Boolean = False) As Integer
            Dim all As List(Of Row) = Rows
            Dim text As String = Convert.ToString(value)
            Dim compare As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For n As Integer = 0 To all.Count - 1
                Dim i As Integer = startRow + n
                If i >= all.Count AndAlso Not wrap Then Exit For
                i = i Mod all.Count
                Dim cell As String = Convert.ToString(all(i).BaseRow(column))
                If If(fullMatch, String.Equals(cell, text, compare), cell.IndexOf(text, compare) >= 0) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The index of the first row from start that matches the expression, going on from the top when wrap; -1 when none.</summary>
        Public Function FindRow(ByVal expression As String, ByVal start As Integer, Optional ByVal wrap As Boolean = False) As Integer
            Dim found() As System.Data.DataRow = DataTable.BaseTable.Select(expression)
            For n As Integer = 0 To view.Count - 1
                Dim i As Integer = start + n
                If i >= view.Count AndAlso Not wrap Then Exit For
                If Array.IndexOf(found, view(i Mod view.Count).Row) >= 0 Then Return i Mod view.Count
            Next
            Return -1
        End Function

        ''' <summary>Selects a row (the current row when none is given).</summary>
        Public Sub [Select](Optional ByVal row As Integer = -1)
            If row >= 0 Then Position = row
        End Sub

        Public Sub SetHeaderCellBackColor(ByVal column As String, ByVal color As Color, Optional ByVal headerRow As Integer = 0)
            HeaderCellBackColors(column & "|" & headerRow) = color
        End Sub

        Public Sub SetHeaderRowHeight(ByVal ParamArray heights() As Integer)
            HeaderRowHeights.Clear()
            HeaderRowHeights.AddRange(heights)
        End Sub

        ''' <summary>Shows only the rows whose value in the column is shared by another loaded row.</summary>
        Public Sub RepeatFilter(ByVal column As String)
            Dim repeated = From r As System.Data.DataRow In DataTable.BaseTable.Rows Where r.RowState <> System.Data.DataRowState.Deleted AndAlso Not r.IsNull(column)
                           Group By v = r(column).ToString() Into n = Count() Where n > 1 Select "'" & v.Replace("'", "''") & "'"
            Filter = If(repeated.Any(), "[" & column & "] In (" & String.Join(",", repeated) & ")", "False")
        End Sub

        Public Sub AutoSizeCols(ByVal mode As Integer)
            Layout.Add("AutoSizeCols(" & mode & ")")
        End Sub

        Public Sub RaiseCurrentChanged()
            Host.Raise(Part, "CurrentChanged", New TableEventArgs(Me))
        End Sub

        ''' <summary>Adds a row at the current row (at the end when there is none, or under a sort) and makes it current.</summary>
        Public Function InsertNew() As Row
            Dim at As Integer = Position
            Dim r As Row = AddNew()
            If at >= 0 Then MoveRow(r, at)
            Position = FindRow(r)
            Return r
        End Function

        ''' <summary>Prints the grid (printing is the host's own work; the stand-in keeps that it ran).</summary>
        Public Sub Print(ByVal preview As Boolean)
            Host.Keep(Name & ".Print", preview)
        End Sub

        ''' <summary>The grid's undo command (the editor's history is the host's).</summary>
        Public Sub Undo()
            Host.Keep(Name & ".Undo")
        End Sub

        ''' <summary>Shows only the group rows of the subtotal (or all rows again); the grid's view mode.</summary>
        Public Sub SetSubtotalMode(ByVal groupsOnly As Boolean)
            Host.Keep(Name & ".SetSubtotalMode", groupsOnly)
        End Sub

        Public Sub GroupSubtotal(ByVal value As Boolean)
            Host.Keep(Name & ".GroupSubtotal", value)
        End Sub

        ''' <summary>Inserts a group row for each run of rows that share a SubtotalGroups value: the last group added
        ''' is the outermost (level 0). Without keepSort the rows are first ordered by the groups, outermost first.</summary>
        Public Sub Subtotal(Optional ByVal keepSort As Boolean = False)
            Dim levels As List(Of SubtotalGroup) = SubtotalGroups.AsEnumerable().Reverse().ToList()
            Dim data As List(Of Row) = Rows
            If Not keepSort AndAlso levels.Count > 0 Then
                Dim ordered As IOrderedEnumerable(Of Row) = data.OrderBy(Function(r) levels(0).KeyOf(r), KeyComparer)
                For Each g As SubtotalGroup In levels.Skip(1)
                    ordered = ordered.ThenBy(Function(r) g.KeyOf(r), KeyComparer)
                Next
                data = ordered.ToList()
            End If
            Dim groups As New System.Data.DataTable
            For Each c As System.Data.DataColumn In DataTable.BaseTable.Columns
                groups.Columns.Add(c.ColumnName, GetType(Object))
            Next
            gridRows = New List(Of Row)
            AddGroups(data, levels, 0, groups)
        End Sub

        Private Shared ReadOnly KeyComparer As IComparer(Of Object) = Comparer(Of Object).Create(
            Function(a, b) If(IsDBNull(a), If(IsDBNull(b), 0, -1), If(IsDBNull(b), 1, Comparer.Default.Compare(a, b))))

        Private Sub AddGroups(ByVal rows As List(Of Row), ByVal levels As List(Of SubtotalGroup), ByVal level As Integer, ByVal groups As System.Data.DataTable)
            If level = levels.Count Then
                gridRows.AddRange(rows)
                Exit Sub
            End If
            Dim g As SubtotalGroup = levels(level)
            Dim i As Integer = 0
            Do While i < rows.Count
                Dim key As Object = g.KeyOf(rows(i))
                Dim run As New List(Of Row)
                Do While i < rows.Count AndAlso Equals(g.KeyOf(rows(i)), key)
                    run.Add(rows(i))
                    i += 1
                Loop
                Dim groupRow As System.Data.DataRow = groups.Rows.Add()
                For Each column As String In g.TotalOn.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s > "")
                    groupRow(column) = Total(g.Aggregate, From r In run Select r.BaseRow(column))
                Next
                If groups.Columns.Count > 0 Then groupRow(Cols(0).Name) = g.CaptionOf(key)
                If GroupAboveData Then gridRows.Add(New Row(groupRow, level))
                AddGroups(run, levels, level + 1, groups)
                If Not GroupAboveData Then gridRows.Add(New Row(groupRow, level))
            Loop
        End Sub

        ''' <summary>An aggregate of values: Count counts those that are not null, the others take the numbers among them.</summary>
        Friend Shared Function Total(ByVal type As AggregateEnum, ByVal values As IEnumerable(Of Object)) As Object
            Dim present As List(Of Object) = values.Where(Function(v) Not IsDBNull(v) AndAlso v IsNot Nothing).ToList()
            If type = AggregateEnum.Count Then Return present.Count
            Return Statistic(type, (From v In present Where Information.IsNumeric(v) Select CDbl(v)).ToList())
        End Function

        Private Function GetRowEnumerator() As IEnumerator(Of Row) Implements IEnumerable(Of Row).GetEnumerator
            Return Rows.GetEnumerator()
        End Function

        Private Function GetEnumerator2() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Rows.GetEnumerator()
        End Function

        ''' <summary>Moves a row of the grid to another index; the row stays current.</summary>
        Friend Sub MoveRow(ByVal row As Row, ByVal index As Integer)
            If index < 0 OrElse index >= view.Count OrElse view.Sort > "" Then Exit Sub
            Dim target As Integer = DataTable.BaseTable.Rows.IndexOf(view(index).Row)
            Dim r As System.Data.DataRow = row.BaseRow
            Dim state As System.Data.DataRowState = r.RowState
            Dim current() As Object = r.ItemArray
            Dim original() As Object = If(state = System.Data.DataRowState.Modified, (From c As System.Data.DataColumn In r.Table.Columns Select r(c, System.Data.DataRowVersion.Original)).ToArray(), current)
            r.Table.Rows.Remove(r)
            r.Table.Rows.InsertAt(r, target)
            If state <> System.Data.DataRowState.Added Then
                r.ItemArray = original
                r.AcceptChanges()
                If state = System.Data.DataRowState.Modified Then r.ItemArray = current
            End If
            view = New System.Data.DataView(DataTable.BaseTable, view.RowFilter, "", System.Data.DataViewRowState.CurrentRows)
            gridRows = Nothing
            _position = FindRow(row)
        End Sub
    End Class

    Partial Public Class TableCollection
        ''' <summary>The table of the name, or Nothing.</summary>
        Public Function Find(ByVal name As String) As Table
            Return If(Contains(name), Me(name), Nothing)
        End Function
    End Class

    Partial Public Class DataRow
        Public ReadOnly Property DataTable As DataTable
            Get
                Return CType(BaseRow.Table.ExtendedProperties("owner"), DataTable)
            End Get
        End Property

        Public ReadOnly Property RowState As DataRowState
            Get
                Return CType(CInt(BaseRow.RowState), DataRowState)
            End Get
        End Property

        ''' <summary>Deletes the row as DataTable.DeleteFor does; Save then deletes it in the data source.</summary>
        Public Sub Delete()
            If DataTable Is Nothing Then BaseRow.Delete() Else DataTable.DeleteFor(Me)
        End Sub

        ''' <summary>Drops the row's changes since it was loaded or saved (a new row leaves the table).</summary>
        Public Sub Reject()
            BaseRow.RejectChanges()
        End Sub

        Public Sub Load(Optional ByVal async As Boolean = False)
            Call New Row(BaseRow).Load(async)
        End Sub
    End Class

    Partial Public Class Row
        Private ReadOnly groupLevel As Integer = -1

        ''' <summary>A group row of a subtotal at its level (0: the outermost).</summary>
        Friend Sub New(ByVal r As System.Data.DataRow, ByVal level As Integer)
            MyBase.New(r)
            groupLevel = level
        End Sub

        Public ReadOnly Property IsGroup As Boolean
            Get
                Return groupLevel >= 0
            End Get
        End Property

        Public ReadOnly Property Level As Integer
            Get
                Return groupLevel
            End Get
        End Property

        ''' <summary>Moves the row to another index of the grid that shows it.</summary>
        Public Sub Move(ByVal index As Integer)
            For Each t As Table In Tables
                If t.DataTable.BaseTable Is BaseRow.Table Then
                    t.MoveRow(Me, index)
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>Takes the row out of the loaded rows; its data source keeps it.</summary>
        Public Sub Remove()
            If BaseRow.RowState = System.Data.DataRowState.Added Then BaseRow.Delete() Else BaseRow.Table.Rows.Remove(BaseRow)
        End Sub

        ''' <summary>Adds a copy of the row (its system columns "_..." aside) to its table.</summary>
        Public Function Clone() As Row
            Dim copy As System.Data.DataRow = BaseRow.Table.NewRow()
            For Each c As System.Data.DataColumn In BaseRow.Table.Columns
                If Not c.ColumnName.StartsWith("_") AndAlso Not c.AutoIncrement Then copy(c) = BaseRow(c)
            Next
            BaseRow.Table.Rows.Add(copy)
            Return New Row(copy)
        End Function
    End Class

    Partial Public Class DataColCollection
        Implements IEnumerable(Of DataCol)

        Public Sub Add(ByVal name As String)
            Add(name, GetType(String))
        End Sub

        Public Sub Add(ByVal name As String, ByVal type As Type, ByVal length As Integer)
            owner.BaseTable.Columns.Add(New System.Data.DataColumn(name, type) With {.MaxLength = If(type Is GetType(String) AndAlso length > 0, length, -1)})
        End Sub

        ''' <summary>Adds a column computed from the expression over the row's other columns.</summary>
        Public Sub Add(ByVal name As String, ByVal type As Type, ByVal expression As String)
            owner.BaseTable.Columns.Add(name, type, expression)
        End Sub

        ''' <summary>Removes the column from the loaded table.</summary>
        Public Sub Delete(ByVal name As String)
            owner.BaseTable.Columns.Remove(name)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of DataCol) Implements IEnumerable(Of DataCol).GetEnumerator
            Return (From c As System.Data.DataColumn In owner.BaseTable.Columns Select New DataCol(c)).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class ColCollection
        Implements IEnumerable(Of Col)

        ''' <summary>How many columns from the left stay in place when the grid scrolls.</summary>
        Public Property Frozen As Integer

        Public ReadOnly Property Count As Integer
            Get
                Return owner.DataTable.BaseTable.Columns.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Col) Implements IEnumerable(Of Col).GetEnumerator
            Return (From c As System.Data.DataColumn In owner.DataTable.BaseTable.Columns Select New Col(c)).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The column's settings live on the data column, so every DataCol and Col over it sees them.</summary>
    Partial Public Class DataCol
        Friend Function GetSetting(Of T)(ByVal key As String, ByVal [default] As T) As T
            Return If(Column.ExtendedProperties.ContainsKey(key), CType(Column.ExtendedProperties(key), T), [default])
        End Function

        Friend Sub SetSetting(ByVal key As String, ByVal value As Object)
            Column.ExtendedProperties(key) = value
        End Sub

        ''' <summary>The display format of the column's numbers or dates ("0.00", "yyyy-MM-dd" ...).</summary>
        Public ReadOnly Property Format As String
            Get
                Return GetSetting("Format", "")
            End Get
        End Property

        Public Sub SetFormat(ByVal format As String)
            SetSetting("Format", format)
        End Sub

        Public Sub SetDateTimeFormat(ByVal format As DateTimeFormatEnum)
            DateTimeFormat = format
        End Sub

        ''' <summary>The value a new row takes in the column, as text ("" when none).</summary>
        Public Property DefaultValue As String
            Get
                Return If(IsDBNull(Column.DefaultValue) OrElse Column.DefaultValue Is Nothing, "", Column.DefaultValue.ToString())
            End Get
            Set(ByVal value As String)
                Column.DefaultValue = If(value = "", DBNull.Value, DataRow.ToColumnType(value, Column))
            End Set
        End Property
    End Class

    Partial Public Class Col
        ''' <summary>The column's position in the table (0 is the first column), as Cols(index) and Row(index) take it.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return Column.Ordinal
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return GetSetting("Visible", True)
            End Get
            Set(ByVal value As Boolean)
                SetSetting("Visible", value)
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return GetSetting("Width", 80)
            End Get
            Set(ByVal value As Integer)
                SetSetting("Width", value)
            End Set
        End Property

        ''' <summary>The column's width on paper, in millimetres: its width on screen, at 96 pixels an inch.</summary>
        Public ReadOnly Property PrintWidth As Integer
            Get
                Return CInt(Width * 25.4 / 96)
            End Get
        End Property

        Public Property GrandTotal As Boolean
            Get
                Return GetSetting("GrandTotal", False)
            End Get
            Set(ByVal value As Boolean)
                SetSetting("GrandTotal", value)
            End Set
        End Property

        ''' <summary>Whether the user may type a value that the combo list does not hold.</summary>
        Public Property AllowDirectType As Boolean
            Get
                Return GetSetting("AllowDirectType", True)
            End Get
            Set(ByVal value As Boolean)
                SetSetting("AllowDirectType", value)
            End Set
        End Property

        Public Property ComboList As String
            Get
                Return GetSetting("ComboList", "")
            End Get
            Set(ByVal value As String)
                SetSetting("ComboList", value)
            End Set
        End Property

        ''' <summary>Stored value to shown text of the column's drop-down list.</summary>
        Public Property DataMap As IDictionary
            Get
                Return GetSetting(Of IDictionary)("DataMap", Nothing)
            End Get
            Set(ByVal value As IDictionary)
                SetSetting("DataMap", value)
            End Set
        End Property

        Public Property CodeDictionary As IDictionary
            Get
                Return GetSetting(Of IDictionary)("CodeDictionary", Nothing)
            End Get
            Set(ByVal value As IDictionary)
                SetSetting("CodeDictionary", value)
            End Set
        End Property

        ''' <summary>The form that opens as the column's drop-down.</summary>
        Public Property DropForm As String
            Get
                Return GetSetting("DropForm", "")
            End Get
            Set(ByVal value As String)
                SetSetting("DropForm", value)
            End Set
        End Property

        Public Property UsetBuildInEditor As Boolean
            Get
                Return GetSetting("UsetBuildInEditor", False)
            End Get
            Set(ByVal value As Boolean)
                SetSetting("UsetBuildInEditor", value)
            End Set
        End Property

        Public ReadOnly Property DataTable As DataTable
            Get
                Return CType(Column.Table.ExtendedProperties("owner"), DataTable)
            End Get
        End Property
    End Class

    ''' <summary>Builds a drop-down map (ValueCol to DisplayCol) from the rows of a table, in the Sort's order.</summary>
    Public Class TableDataMap
        Public Property DataTable As String
        Public Property ValueCol As String
        Public Property DisplayCol As String
        ''' <summary>The columns the drop-down list shows, "a,b".</summary>
        Public Property ListCols As String = ""
        Public Property Sort As String = ""

        Public Function CreateDataMap() As IDictionary
            Dim map As New OrderedDictionary
            For Each r As System.Data.DataRow In DataTables(DataTable).BaseTable.Select("", Sort)
                If Not map.Contains(r(ValueCol)) Then map.Add(r(ValueCol), r(DisplayCol))
            Next
            Return map
        End Function
    End Class

    ''' <summary>A row of a group table (023 declares one and calls none of its members).</summary>
    Public Class GroupTableRow
    End Class

    ''' <summary>Builds a table of the source's rows grouped by the Groups columns, with the Totals of each group.</summary>
    Public Class GroupTableBuilder
        Private ReadOnly name As String
        Private ReadOnly source As DataTable
        ''' <summary>Which of the source's rows are grouped.</summary>
        Public Property Filter As String = ""
        Public ReadOnly Property Groups As New GroupDefs
        Public ReadOnly Property Totals As New TotalDefs

        Public Sub New(ByVal name As String, ByVal source As DataTable)
            Me.name = name
            Me.source = source
        End Sub

        ''' <summary>Groups the rows of a SELECT on a data source.</summary>
        Public Sub New(ByVal name As String, ByVal sql As String, ByVal dataSource As String)
            Me.New(name, New DataTable(name, dataSource, sql))
            source.Fill(sql)
        End Sub

        ''' <summary>Builds the table and a grid over it under the builder's name.</summary>
        Public Sub Build(Optional ByVal show As Boolean = True)
            Dim dt As New DataTable(name, "", "")
            Dim rows() As System.Data.DataRow = source.BaseTable.Select(Filter)
            For Each g As GroupDefs.Def In Groups
                dt.BaseTable.Columns.Add(g.Name, If(g.DateGroup = DateGroupEnum.None, source.BaseTable.Columns(g.Column).DataType, GetType(Integer)))
            Next
            For Each t As TotalDefs.Def In Totals
                dt.BaseTable.Columns.Add(t.Column, If(t.Aggregate = AggregateEnum.Count, GetType(Integer), GetType(Double)))
            Next
            Dim grouped = rows.GroupBy(Function(r) String.Join(ChrW(0), From g In Groups Select Convert.ToString(g.KeyOf(r))))
            For Each run In grouped
                Dim r As System.Data.DataRow = dt.BaseTable.NewRow()
                For Each g As GroupDefs.Def In Groups
                    r(g.Name) = g.KeyOf(run.First())
                Next
                For Each t As TotalDefs.Def In Totals
                    r(t.Column) = Table.Total(t.Aggregate, From x In run Select x(t.Column))
                Next
                dt.BaseTable.Rows.Add(r)
            Next
            dt.BaseTable.DefaultView.Sort = String.Join(",", From g In Groups Select "[" & g.Name & "]")
            Dim sorted As System.Data.DataTable = dt.BaseTable.DefaultView.ToTable()
            dt.BaseTable.Clear()
            dt.BaseTable.Merge(sorted)
            dt.BaseTable.AcceptChanges()
            DataTables.Add(dt)
            Tables.Add(New Table(name, dt))
        End Sub

        Public Class GroupDefs
            Inherits List(Of Def)

            ''' <summary>Groups by the column's values; by a date column's month when the name is "月", as 023's callers use it.</summary>
            Public Overloads Sub AddDef(ByVal column As String, Optional ByVal name As String = Nothing)
                Add(New Def With {.Column = column, .Name = If(name, column), .DateGroup = If(name = "月", DateGroupEnum.Month, DateGroupEnum.None)})
            End Sub

            Public Overloads Sub AddDef(ByVal column As String, ByVal dateGroup As DateGroupEnum, ByVal name As String)
                Add(New Def With {.Column = column, .Name = name, .DateGroup = dateGroup})
            End Sub

            Public Class Def
                Public Property Column As String
                Public Property Name As String
                Public Property DateGroup As DateGroupEnum

                Friend Function KeyOf(ByVal r As System.Data.DataRow) As Object
                    Dim v As Object = r(Column)
                    If TypeOf v Is Date AndAlso DateGroup = DateGroupEnum.Year Then Return CDate(v).Year
                    If TypeOf v Is Date AndAlso DateGroup = DateGroupEnum.Day Then Return CDate(v).Day
                    If TypeOf v Is Date AndAlso DateGroup = DateGroupEnum.Month Then Return CDate(v).Month
                    Return v
                End Function
            End Class
        End Class

        Public Class TotalDefs
            Inherits List(Of Def)

            ''' <summary>Sums the column; the flag is kept as given.</summary>
            Public Overloads Sub AddDef(ByVal column As String, Optional ByVal flag As Boolean = False)
                AddDef(column, AggregateEnum.Sum, flag)
            End Sub

            Public Overloads Sub AddDef(ByVal column As String, ByVal aggregate As AggregateEnum, Optional ByVal flag As Boolean = False)
                Add(New Def With {.Column = column, .Aggregate = aggregate, .Flag = flag})
            End Sub

            Public Class Def
                Public Property Column As String
                Public Property Aggregate As AggregateEnum
                Public Property Flag As Boolean
            End Class
        End Class
    End Class

End Namespace
