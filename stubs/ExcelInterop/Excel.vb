' Small replacement of the Excel automation members (Microsoft.Office.Interop.Excel) that the application
' calls: there is no COM and no Excel here. Workbooks.Open reads the real .xls/.xlsx file and Save writes it
' back, through the served package NPOI; ranges merge, insert, delete, take values, R1C1 formulas, fonts,
' borders, widths and heights on that file. Showing Excel to the user (Visible) is a plain stand-in that only
' keeps the flag.
Imports System.IO
Imports System.Text.RegularExpressions
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlCenter = -4108
        xlLeft = -4131
        xlRight = -4152
    End Enum

    Public Enum XlInsertShiftDirection
        xlShiftDown = -4121
        xlShiftToRight = -4161
    End Enum

    Public Enum XlDirection
        xlToLeft = -4159
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDouble = -4119
    End Enum

    Public Enum XlBorderWeight
        xlThin = 2
        xlThick = 4
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
    End Enum

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        ''' <summary>Whether Excel shows itself to the user: kept only, there is no Excel window here.</summary>
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public Property ActiveCell As Range
        Friend Property ActiveSheet As Worksheet

        ''' <summary>A range of the active sheet, e.g. "P3" or "A1:N1".</summary>
        Public ReadOnly Property Range(ByVal address As String) As Range
            Get
                Return ActiveSheet.Range(address)
            End Get
        End Property
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Private ReadOnly app As Application

        Friend Sub New(ByVal app As Application)
            Me.app = app
        End Sub

        Public Function Open(ByVal file As String) As Workbook
            Dim book As New Workbook(app, file)
            app.ActiveSheet = book.Worksheets(book.Book.ActiveSheetIndex + 1)
            app.ActiveCell = app.ActiveSheet.Range("A1")
            Return book
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly App As Application
        Friend ReadOnly Book As IWorkbook
        Private ReadOnly file As String
        Private ReadOnly styles As New Dictionary(Of String, ICellStyle)

        Friend Sub New(ByVal app As Application, ByVal file As String)
            Me.App = app
            Me.file = file
            Using stream As New MemoryStream(System.IO.File.ReadAllBytes(file))
                Book = WorkbookFactory.Create(stream)
            End Using
        End Sub

        ''' <summary>A sheet by its number (from 1) or its name.</summary>
        Public ReadOnly Property Worksheets(ByVal index As Object) As Worksheet
            Get
                Dim sheet As ISheet = If(TypeOf index Is String, Book.GetSheet(CStr(index)), Book.GetSheetAt(CInt(index) - 1))
                If sheet Is Nothing Then Throw New ArgumentException("工作表不存在: " & CStr(index))
                Return New Worksheet(Me, sheet)
            End Get
        End Property

        Public Sub Save()
            Using stream As New FileStream(file, FileMode.Create, FileAccess.Write)
                Book.Write(stream)
            End Using
        End Sub

        ''' <summary>Gives a cell a style like its own with one change; equal changes of equal styles share one style.</summary>
        Friend Sub Restyle(ByVal cell As ICell, ByVal key As String, ByVal change As Action(Of ICellStyle))
            Dim id As String = cell.CellStyle.Index & "|" & key
            Dim style As ICellStyle = Nothing
            If Not styles.TryGetValue(id, style) Then
                style = Book.CreateCellStyle()
                style.CloneStyleFrom(cell.CellStyle)
                change(style)
                styles(id) = style
            End If
            cell.CellStyle = style
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly Owner As Workbook
        Friend ReadOnly Sheet As ISheet

        Friend Sub New(ByVal owner As Workbook, ByVal sheet As ISheet)
            Me.Owner = owner
            Me.Sheet = sheet
        End Sub

        Friend ReadOnly Property MaxRow As Integer
            Get
                Return Owner.Book.SpreadsheetVersion.LastRowIndex
            End Get
        End Property

        Friend ReadOnly Property MaxCol As Integer
            Get
                Return Owner.Book.SpreadsheetVersion.LastColumnIndex
            End Get
        End Property

        ''' <summary>Makes the sheet the active (and selected) one.</summary>
        Public Sub [Select]()
            Dim index As Integer = Owner.Book.GetSheetIndex(Sheet)
            Owner.Book.SetActiveSheet(index)
            Owner.Book.SetSelectedTab(index)
            Owner.App.ActiveSheet = Me
        End Sub

        ''' <summary>A range by its A1 address: "P3", "A1:N1".</summary>
        Public ReadOnly Property Range(ByVal address As String) As Range
            Get
                Dim a As CellRangeAddress = CellRangeAddress.ValueOf(address)
                Return New Range(Me, a.FirstRow, a.FirstColumn, a.LastRow, a.LastColumn)
            End Get
        End Property

        ''' <summary>All the sheet's cells, or the one at a row and a column (from 1).</summary>
        Public ReadOnly Property Cells(Optional ByVal row As Object = Nothing, Optional ByVal column As Object = Nothing) As Range
            Get
                If row Is Nothing Then Return New Range(Me, 0, 0, MaxRow, MaxCol)
                Return New Range(Me, CInt(row) - 1, CInt(column) - 1, CInt(row) - 1, CInt(column) - 1)
            End Get
        End Property

        ''' <summary>Whole rows by their numbers: "3" or "1:100".</summary>
        Public ReadOnly Property Rows(ByVal numbers As String) As Range
            Get
                Dim parts() As String = numbers.Split(":"c)
                Return New Range(Me, CInt(parts(0)) - 1, 0, CInt(parts(parts.Length - 1)) - 1, MaxCol)
            End Get
        End Property

        ''' <summary>Moves the cells, widths and merged areas from a column on by count columns (less than 0: leftwards).</summary>
        Friend Sub ShiftColumns(ByVal from As Integer, ByVal count As Integer)
            Dim last As Integer = from
            For Each row As IRow In Sheet
                For Each cell As ICell In row.Cells.Where(Function(c) c.ColumnIndex >= from AndAlso c.ColumnIndex < from - count).ToList()
                    row.RemoveCell(cell)
                Next
                Dim moving As IEnumerable(Of ICell) = row.Cells.Where(Function(c) c.ColumnIndex >= from).OrderBy(Function(c) c.ColumnIndex).ToList()
                If count > 0 Then moving = moving.Reverse()
                For Each cell As ICell In moving
                    last = Math.Max(last, cell.ColumnIndex)
                    ' A copy, not MoveCell: .xls's MoveCell leaves the cell's record in its old slot, where the next cell lands.
                    row.CopyCell(cell.ColumnIndex, cell.ColumnIndex + count)
                    row.RemoveCell(cell)
                Next
            Next
            Dim widths As Dictionary(Of Integer, Double) = Enumerable.Range(from, last - from + 1).ToDictionary(Function(c) c, Function(c) Sheet.GetColumnWidth(c))
            For c As Integer = from To last + Math.Max(count, 0)
                Dim source As Integer = c - count
                Sheet.SetColumnWidth(c, If(source >= from AndAlso widths.ContainsKey(source), widths(source), Sheet.DefaultColumnWidth * 256))
            Next
            Dim regions As List(Of CellRangeAddress) = Sheet.MergedRegions.ToList()
            Sheet.RemoveMergedRegions(Enumerable.Range(0, regions.Count).ToList())
            For Each r As CellRangeAddress In regions
                Dim first As Integer = If(r.FirstColumn >= from, Math.Max(from, r.FirstColumn + count), r.FirstColumn)
                Dim lastCol As Integer = If(r.LastColumn >= from, Math.Max(from - 1, r.LastColumn + count), r.LastColumn)
                If lastCol >= first AndAlso (r.LastRow > r.FirstRow OrElse lastCol > first) Then Sheet.AddMergedRegion(New CellRangeAddress(r.FirstRow, r.LastRow, first, lastCol))
            Next
        End Sub
    End Class

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Top, Left, Bottom, Right As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer)
            Me.Sheet = sheet
            Me.Top = top
            Me.Left = left
            Me.Bottom = bottom
            Me.Right = right
        End Sub

        Public ReadOnly Property Font As New Font(Me)
        Public ReadOnly Property Borders As New Borders(Me)

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, Top, 0, Bottom, Sheet.MaxCol)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 0, Left, Sheet.MaxRow, Right)
            End Get
        End Property

        Public ReadOnly Property Offset(ByVal rows As Integer, ByVal columns As Integer) As Range
            Get
                Return New Range(Sheet, Top + rows, Left + columns, Bottom + rows, Right + columns)
            End Get
        End Property

        ''' <summary>The rows the range reaches: on a whole column only those the sheet has.</summary>
        Private Iterator Function RowsIn() As IEnumerable(Of IRow)
            For r As Integer = Top To If(Bottom = Sheet.MaxRow, Sheet.Sheet.LastRowNum, Bottom)
                Dim row As IRow = Sheet.Sheet.GetRow(r)
                If row Is Nothing AndAlso Bottom < Sheet.MaxRow Then row = Sheet.Sheet.CreateRow(r)
                If row IsNot Nothing Then Yield row
            Next
        End Function

        ''' <summary>The cells the range covers: on whole rows or columns only those the sheet has.</summary>
        Friend Iterator Function CellsIn() As IEnumerable(Of ICell)
            For Each row As IRow In RowsIn()
                For c As Integer = Left To If(Right = Sheet.MaxCol, row.LastCellNum - 1, Right)
                    Dim cell As ICell = row.GetCell(c)
                    If cell Is Nothing AndAlso Right < Sheet.MaxCol Then cell = row.CreateCell(c)
                    If cell IsNot Nothing Then Yield cell
                Next
            Next
        End Function

        Friend Sub Restyle(ByVal key As String, ByVal change As Action(Of ICellStyle), Optional ByVal cells As IEnumerable(Of ICell) = Nothing)
            For Each cell As ICell In If(cells, CellsIn()).ToList()
                Sheet.Owner.Restyle(cell, key, change)
            Next
        End Sub

        ''' <summary>Makes the range's first cell the application's active cell.</summary>
        Public Sub Activate()
            Sheet.Owner.App.ActiveSheet = Sheet
            Sheet.Owner.App.ActiveCell = New Range(Sheet, Top, Left, Top, Left)
        End Sub

        ''' <summary>The first cell's value (text, number, date, True/False; Nothing when empty); setting fills every cell.</summary>
        Public Property Value As Object
            Get
                Dim cell As ICell = Sheet.Sheet.GetRow(Top)?.GetCell(Left)
                If cell Is Nothing Then Return Nothing
                Select Case If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
                    Case CellType.String : Return cell.StringCellValue
                    Case CellType.Numeric : Return If(DateUtil.IsCellDateFormatted(cell), CObj(cell.DateCellValue), cell.NumericCellValue)
                    Case CellType.Boolean : Return cell.BooleanCellValue
                    Case Else : Return Nothing
                End Select
            End Get
            Set(ByVal value As Object)
                For Each cell As ICell In CellsIn()
                    If value Is Nothing OrElse TypeOf value Is DBNull Then
                        cell.SetBlank()
                    ElseIf TypeOf value Is Boolean Then
                        cell.SetCellValue(CBool(value))
                    ElseIf TypeOf value Is Date Then
                        cell.SetCellValue(CDate(value))
                    ElseIf TypeOf value Is String OrElse Not IsNumeric(value) Then
                        cell.SetCellValue(CStr(value))
                    Else
                        cell.SetCellValue(CDbl(value))
                    End If
                Next
            End Set
        End Property

        ''' <summary>A formula in R1C1 form ("=RC[-5]*(2-1)"), written to every cell in its A1 form; text without "=" is a value.</summary>
        Public WriteOnly Property FormulaR1C1 As String
            Set(ByVal value As String)
                If Not value.StartsWith("=") Then
                    Me.Value = value
                    Exit Property
                End If
                For Each cell As ICell In CellsIn()
                    Dim here As ICell = cell
                    cell.SetCellFormula(Regex.Replace(value.Substring(1), "(?<![A-Za-z])R(\[-?\d+\]|\d+)?C(\[-?\d+\]|\d+)?(?![A-Za-z(])",
                        Function(m) A1Part(m.Groups(2).Value, here.ColumnIndex, True) & A1Part(m.Groups(1).Value, here.RowIndex, False)))
                Next
            End Set
        End Property

        ''' <summary>One half of an A1 reference from its R1C1 half: "" (this one), "[n]" (n away) or "n" (absolute).</summary>
        Private Shared Function A1Part(ByVal r1c1 As String, ByVal here As Integer, ByVal column As Boolean) As String
            Dim index As Integer = If(r1c1 = "", here, If(r1c1.StartsWith("["), here + CInt(r1c1.Trim("["c, "]"c)), CInt(r1c1) - 1))
            Dim text As String = If(column, CellReference.ConvertNumToColString(index), CStr(index + 1))
            Return If(r1c1 <> "" AndAlso Not r1c1.StartsWith("["), "$" & text, text)
        End Function

        Public WriteOnly Property HorizontalAlignment As Object
            Set(ByVal value As Object)
                Dim align As NPOI.SS.UserModel.HorizontalAlignment
                Select Case CType(CInt(value), Constants)
                    Case Constants.xlLeft : align = NPOI.SS.UserModel.HorizontalAlignment.Left
                    Case Constants.xlRight : align = NPOI.SS.UserModel.HorizontalAlignment.Right
                    Case Else : align = NPOI.SS.UserModel.HorizontalAlignment.Center
                End Select
                Restyle("align" & align, Sub(s) s.Alignment = align)
            End Set
        End Property

        Public WriteOnly Property WrapText As Boolean
            Set(ByVal value As Boolean)
                Restyle("wrap" & value, Sub(s) s.WrapText = value)
            End Set
        End Property

        ''' <summary>Width of the range's columns, in characters.</summary>
        Public WriteOnly Property ColumnWidth As Double
            Set(ByVal value As Double)
                For c As Integer = Left To Right
                    Sheet.Sheet.SetColumnWidth(c, value * 256)
                Next
            End Set
        End Property

        ''' <summary>Height of the range's rows, in points.</summary>
        Public WriteOnly Property RowHeight As Double
            Set(ByVal value As Double)
                For Each row As IRow In RowsIn()
                    row.HeightInPoints = CSng(value)
                Next
            End Set
        End Property

        ''' <summary>Lets the rows take the height their contents need when the file is opened.</summary>
        Public Sub AutoFit()
            For Each row As IRow In RowsIn()
                row.Height = -1
            Next
        End Sub

        ''' <summary>Merges the range into one cell; merged areas it touches become part of it.</summary>
        Public Sub Merge()
            Dim area As New CellRangeAddress(Top, Bottom, Left, Right)
            Dim touched As New List(Of Integer)
            For i As Integer = 0 To Sheet.Sheet.NumMergedRegions - 1
                Dim r As CellRangeAddress = Sheet.Sheet.GetMergedRegion(i)
                If r.Intersects(area) Then
                    touched.Add(i)
                    area = New CellRangeAddress(Math.Min(area.FirstRow, r.FirstRow), Math.Max(area.LastRow, r.LastRow), Math.Min(area.FirstColumn, r.FirstColumn), Math.Max(area.LastColumn, r.LastColumn))
                End If
            Next
            Sheet.Sheet.RemoveMergedRegions(touched)
            If area.NumberOfCells > 1 Then Sheet.Sheet.AddMergedRegion(area)
        End Sub

        ''' <summary>Inserts as many blank rows (whole rows) or columns (whole columns) as the range has, before it.</summary>
        Public Sub Insert(Optional ByVal shift As Object = Nothing)
            If Left = 0 AndAlso Right = Sheet.MaxCol Then
                If Top <= Sheet.Sheet.LastRowNum Then Sheet.Sheet.ShiftRows(Top, Sheet.Sheet.LastRowNum, Bottom - Top + 1, True, False)
            Else
                Sheet.ShiftColumns(Left, Right - Left + 1)
            End If
        End Sub

        ''' <summary>Deletes the range's whole rows or whole columns; those after them move up or left.</summary>
        Public Sub Delete(Optional ByVal shift As Object = Nothing)
            If Left = 0 AndAlso Right = Sheet.MaxCol Then
                For Each row As IRow In RowsIn().ToList()
                    Sheet.Sheet.RemoveRow(row)
                Next
                If Bottom < Sheet.Sheet.LastRowNum Then Sheet.Sheet.ShiftRows(Bottom + 1, Sheet.Sheet.LastRowNum, Top - Bottom - 1, True, False)
            Else
                Sheet.ShiftColumns(Left, Left - Right - 1)
            End If
        End Sub

        ''' <summary>Draws a line of a style, weight and colour round the range's outside.</summary>
        Public Sub BorderAround(ByVal lineStyle As Object, ByVal weight As Object, ByVal colorIndex As Object)
            For Each edge As XlBordersIndex In [Enum].GetValues(GetType(XlBordersIndex))
                Dim b As Border = Borders(edge)
                b.LineStyle = lineStyle
                b.Weight = weight
                b.ColorIndex = colorIndex
            Next
        End Sub
    End Class

    ''' <summary>The font of a range's cells: each setting changes it in every cell.</summary>
    Public Class Font
        Private ReadOnly range As Range

        Friend Sub New(ByVal range As Range)
            Me.range = range
        End Sub

        Public WriteOnly Property Name As String
            Set(ByVal value As String)
                Change("name" & value, Sub(f) f.FontName = value)
            End Set
        End Property

        Public WriteOnly Property Size As Double
            Set(ByVal value As Double)
                Change("size" & value, Sub(f) f.FontHeightInPoints = value)
            End Set
        End Property

        Public WriteOnly Property Bold As Boolean
            Set(ByVal value As Boolean)
                Change("bold" & value, Sub(f) f.IsBold = value)
            End Set
        End Property

        ''' <summary>Gives each cell a font like its own with one change, found among the workbook's fonts or made.</summary>
        Private Sub Change(ByVal key As String, ByVal change As Action(Of IFont))
            Dim book As IWorkbook = range.Sheet.Owner.Book
            range.Restyle("font" & key, Sub(s)
                                            Dim old As IFont = s.GetFont(book)
                                            Dim f As IFont = book.CreateFont()
                                            f.FontName = old.FontName
                                            f.FontHeightInPoints = old.FontHeightInPoints
                                            f.IsBold = old.IsBold
                                            f.IsItalic = old.IsItalic
                                            f.IsStrikeout = old.IsStrikeout
                                            f.Color = old.Color
                                            f.Underline = old.Underline
                                            f.TypeOffset = old.TypeOffset
                                            change(f)
                                            s.SetFont(f)
                                        End Sub)
        End Sub
    End Class

    ''' <summary>One border line of a range's cells (an edge of the range, or every side of every cell).</summary>
    Public Class Border
        Protected ReadOnly range As Range
        Private ReadOnly edge As XlBordersIndex?
        Private style As XlLineStyle = XlLineStyle.xlContinuous
        Private thickness As XlBorderWeight = XlBorderWeight.xlThin

        Friend Sub New(ByVal range As Range, ByVal edge As XlBordersIndex?)
            Me.range = range
            Me.edge = edge
        End Sub

        Public WriteOnly Property LineStyle As Object
            Set(ByVal value As Object)
                style = CType(CInt(value), XlLineStyle)
                Draw()
            End Set
        End Property

        Public WriteOnly Property Weight As Object
            Set(ByVal value As Object)
                thickness = CType(CInt(value), XlBorderWeight)
                Draw()
            End Set
        End Property

        ''' <summary>Colour from Excel's palette (1 black, 2 white, 3 red ...).</summary>
        Public WriteOnly Property ColorIndex As Object
            Set(ByVal value As Object)
                Dim color As Short = CShort(CInt(value) + 7)
                Sides("color" & color, Sub(s, side)
                                           Select Case side
                                               Case XlBordersIndex.xlEdgeLeft : s.LeftBorderColor = color
                                               Case XlBordersIndex.xlEdgeTop : s.TopBorderColor = color
                                               Case XlBordersIndex.xlEdgeBottom : s.BottomBorderColor = color
                                               Case Else : s.RightBorderColor = color
                                           End Select
                                       End Sub)
            End Set
        End Property

        Private Sub Draw()
            Dim line As BorderStyle = If(style = XlLineStyle.xlDouble, BorderStyle.Double, If(thickness = XlBorderWeight.xlThick, BorderStyle.Thick, BorderStyle.Thin))
            Sides("line" & line, Sub(s, side)
                                     Select Case side
                                         Case XlBordersIndex.xlEdgeLeft : s.BorderLeft = line
                                         Case XlBordersIndex.xlEdgeTop : s.BorderTop = line
                                         Case XlBordersIndex.xlEdgeBottom : s.BorderBottom = line
                                         Case Else : s.BorderRight = line
                                     End Select
                                 End Sub)
        End Sub

        ''' <summary>Changes the side of each cell this border is: the range's edge, or all four sides of every cell.</summary>
        Private Sub Sides(ByVal key As String, ByVal change As Action(Of ICellStyle, XlBordersIndex))
            For Each side As XlBordersIndex In If(edge.HasValue, {edge.Value}, [Enum].GetValues(GetType(XlBordersIndex)))
                Dim s As XlBordersIndex = side
                Dim cells As IEnumerable(Of ICell) = range.CellsIn().Where(Function(c) (s <> XlBordersIndex.xlEdgeLeft OrElse c.ColumnIndex = range.Left) AndAlso
                    (s <> XlBordersIndex.xlEdgeRight OrElse c.ColumnIndex = range.Right) AndAlso (s <> XlBordersIndex.xlEdgeTop OrElse c.RowIndex = range.Top) AndAlso
                    (s <> XlBordersIndex.xlEdgeBottom OrElse c.RowIndex = range.Bottom))
                If Not edge.HasValue Then cells = range.CellsIn()
                range.Restyle(key & s, Sub(st) change(st, s), cells)
            Next
        End Sub
    End Class

    ''' <summary>A range's borders: setting them draws every side of every cell; Borders(edge) is one edge.</summary>
    Public Class Borders
        Inherits Border

        Friend Sub New(ByVal range As Range)
            MyBase.New(range, Nothing)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As XlBordersIndex) As Border
            Get
                Return New Border(range, index)
            End Get
        End Property
    End Class

End Namespace
