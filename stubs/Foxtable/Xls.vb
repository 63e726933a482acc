' Stand-in for the host program's Excel workbooks (XLS.Book): reads and writes real .xls/.xlsx files through
' the served package NPOI, with the members the application calls. Sizes (column widths, row heights) are in
' pixels, as the host's grid gives them. Build, the host's report engine that fills a template's tags, is not
' rebuilt: it only records that it ran.
Imports System.IO
Imports NPOI.SS.UserModel

Namespace Foxtable.XLS

    Public Class Book
        Friend ReadOnly workbook As IWorkbook
        Private dateStyle As ICellStyle

        ''' <summary>Opens the workbook file (.xls or .xlsx); without a file, a new workbook with one sheet.</summary>
        Public Sub New(Optional ByVal file As String = Nothing)
            If file Is Nothing Then
                workbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
                workbook.CreateSheet("Sheet1")
                Exit Sub
            End If
            workbook = ExcelFile.OpenBook(file)
        End Sub

        Public ReadOnly Property Sheets As New SheetCollection(Me)

        Public Function NewStyle() As Style
            Return New Style(Me, workbook.CreateCellStyle())
        End Function

        ''' <summary>The style a date takes when it is written to a cell that has no format of its own.</summary>
        Friend Function DateCellStyle() As ICellStyle
            If dateStyle Is Nothing Then
                dateStyle = workbook.CreateCellStyle()
                dateStyle.DataFormat = workbook.CreateDataFormat().GetFormat("yyyy-MM-dd")
            End If
            Return dateStyle
        End Function

        Public Sub Save(ByVal file As String)
            Using stream As New FileStream(file, FileMode.Create, FileAccess.Write)
                workbook.Write(stream)
            End Using
        End Sub

        ''' <summary>Plain stand-in of the host's report engine: records that it ran.</summary>
        Public Sub Build()
            Host.Keep("XLS.Book.Build")
        End Sub
    End Class

    Public Class SheetCollection
        Private ReadOnly book As Book

        Friend Sub New(ByVal book As Book)
            Me.book = book
        End Sub

        ''' <summary>A sheet by its index (from 0) or its name.</summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As Sheet
            Get
                Return New Sheet(book, If(TypeOf index Is String, book.workbook.GetSheet(CStr(index)), book.workbook.GetSheetAt(CInt(index))))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return book.workbook.NumberOfSheets
            End Get
        End Property

        ''' <summary>Adds a sheet at the end, named Sheet and its number.</summary>
        Public Sub Add()
            Dim n As Integer = Count + 1
            While book.workbook.GetSheet("Sheet" & n) IsNot Nothing
                n += 1
            End While
            book.workbook.CreateSheet("Sheet" & n)
        End Sub
    End Class

    Public Class Sheet
        Friend ReadOnly book As Book
        Friend ReadOnly sheet As ISheet

        Friend Sub New(ByVal book As Book, ByVal sheet As ISheet)
            Me.book = book
            Me.sheet = sheet
        End Sub

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As Cell
            Get
                Return New Cell(Me, row, col)
            End Get
        End Property

        Public Property Name As String
            Get
                Return sheet.SheetName
            End Get
            Set(ByVal value As String)
                book.workbook.SetSheetName(book.workbook.GetSheetIndex(sheet), value)
            End Set
        End Property

        ''' <summary>The sheet's rows, up to its last used row.</summary>
        Public ReadOnly Property Rows As New RowCollection(Me)

        ''' <summary>The sheet's columns, up to the last used one of any row.</summary>
        Public ReadOnly Property Cols As New ColCollection(Me)

        Public Class RowCollection
            Private ReadOnly owner As Sheet

            Friend Sub New(ByVal owner As Sheet)
                Me.owner = owner
            End Sub

            Public ReadOnly Property Count As Integer
                Get
                    Return If(owner.sheet.PhysicalNumberOfRows = 0, 0, owner.sheet.LastRowNum + 1)
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As SheetRow
                Get
                    Return New SheetRow(owner, If(owner.sheet.GetRow(index), owner.sheet.CreateRow(index)))
                End Get
            End Property
        End Class

        Public Class ColCollection
            Private ReadOnly owner As Sheet

            Friend Sub New(ByVal owner As Sheet)
                Me.owner = owner
            End Sub

            Public ReadOnly Property Count As Integer
                Get
                    Dim last As Integer = 0
                    For Each r As IRow In owner.sheet
                        last = Math.Max(last, r.LastCellNum)
                    Next
                    Return last
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As SheetColumn
                Get
                    Return New SheetColumn(owner, index)
                End Get
            End Property
        End Class
    End Class

    Public Class SheetRow
        Private ReadOnly owner As Sheet
        Private ReadOnly row As IRow

        Friend Sub New(ByVal owner As Sheet, ByVal row As IRow)
            Me.owner = owner
            Me.row = row
        End Sub

        ''' <summary>Height in pixels.</summary>
        Public Property Height As Integer
            Get
                Return CInt(row.HeightInPoints / 0.75)
            End Get
            Set(ByVal value As Integer)
                row.HeightInPoints = CSng(value * 0.75)
            End Set
        End Property

        ''' <summary>The style of the row's cells, those there now and those written later.</summary>
        Public WriteOnly Property Style As Style
            Set(ByVal value As Style)
                row.RowStyle = value.style
                For Each c As ICell In row.Cells
                    c.CellStyle = value.style
                Next
            End Set
        End Property
    End Class

    Public Class SheetColumn
        Private ReadOnly owner As Sheet
        Private ReadOnly index As Integer

        Friend Sub New(ByVal owner As Sheet, ByVal index As Integer)
            Me.owner = owner
            Me.index = index
        End Sub

        ''' <summary>Width in pixels (a character is 7 pixels wide).</summary>
        Public Property Width As Integer
            Get
                Return CInt(owner.sheet.GetColumnWidth(index) * 7 / 256)
            End Get
            Set(ByVal value As Integer)
                owner.sheet.SetColumnWidth(index, Math.Min(255 * 256, value * 256 / 7))
            End Set
        End Property

        ''' <summary>The style of the column's cells written from now on.</summary>
        Public WriteOnly Property Style As Style
            Set(ByVal value As Style)
                owner.sheet.SetDefaultColumnStyle(index, value.style)
            End Set
        End Property
    End Class

    ''' <summary>A cell style of the workbook (NewStyle): number format and word wrap.</summary>
    Public Class Style
        Private ReadOnly book As Book
        Friend ReadOnly style As ICellStyle

        Friend Sub New(ByVal book As Book, ByVal style As ICellStyle)
            Me.book = book
            Me.style = style
        End Sub

        Public Property Format As String
            Get
                Return style.GetDataFormatString()
            End Get
            Set(ByVal value As String)
                style.DataFormat = book.workbook.CreateDataFormat().GetFormat(value)
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                Return style.WrapText
            End Get
            Set(ByVal value As Boolean)
                style.WrapText = value
            End Set
        End Property
    End Class

    ''' <summary>A picture to put in a cell (Cell.Value): it fills the cell; place and size are the host's (pixels).</summary>
    Public Class Picture
        Public ReadOnly Property Image As Image
        Public ReadOnly Property Left As Integer
        Public ReadOnly Property Top As Integer
        Public ReadOnly Property Width As Integer
        Public ReadOnly Property Height As Integer

        Public Sub New(ByVal image As Image, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
            Me.Image = image
            Me.Left = left
            Me.Top = top
            Me.Width = width
            Me.Height = height
        End Sub
    End Class

    Public Class Cell
        Private ReadOnly owner As Sheet
        Private ReadOnly row As Integer
        Private ReadOnly col As Integer

        Friend Sub New(ByVal owner As Sheet, ByVal row As Integer, ByVal col As Integer)
            Me.owner = owner
            Me.row = row
            Me.col = col
        End Sub

        Private ReadOnly Property Existing As ICell
            Get
                Return owner.sheet.GetRow(row)?.GetCell(col)
            End Get
        End Property

        ''' <summary>The cell, made with its row's or column's style if it is not there yet.</summary>
        Private Function Made() As ICell
            Dim r As IRow = If(owner.sheet.GetRow(row), owner.sheet.CreateRow(row))
            Dim c As ICell = r.GetCell(col)
            If c Is Nothing Then
                c = r.CreateCell(col)
                Dim style As ICellStyle = If(r.IsFormatted, r.RowStyle, owner.sheet.GetColumnStyle(col))
                If style IsNot Nothing Then c.CellStyle = style
            End If
            Return c
        End Function

        ''' <summary>The cell's value: text, a number, a date, True/False, or Nothing for an empty cell. Setting
        ''' writes text, numbers, dates, True/False, or a Picture; Nothing empties the cell.</summary>
        Public Property Value As Object
            Get
                Return ValueOf(Existing)
            End Get
            Set(ByVal value As Object)
                Dim cell As ICell = Made()
                If value Is Nothing OrElse TypeOf value Is DBNull Then
                    cell.SetBlank()
                ElseIf TypeOf value Is Picture Then
                    Put(CType(value, Picture))
                ElseIf TypeOf value Is String OrElse TypeOf value Is Char Then
                    cell.SetCellValue(CStr(value))
                ElseIf TypeOf value Is Date Then
                    cell.SetCellValue(CDate(value))
                    If Not DateUtil.IsCellDateFormatted(cell) Then cell.CellStyle = owner.book.DateCellStyle()
                ElseIf TypeOf value Is Boolean Then
                    cell.SetCellValue(CBool(value))
                ElseIf IsNumeric(value) Then
                    cell.SetCellValue(CDbl(value))
                Else
                    cell.SetCellValue(value.ToString())
                End If
            End Set
        End Property

        ''' <summary>The value a cell holds: text, a number, a date, True/False, or Nothing.</summary>
        Friend Shared Function ValueOf(ByVal cell As ICell) As Object
            If cell Is Nothing Then Return Nothing
            Dim type As CellType = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            Select Case type
                Case CellType.String : Return cell.StringCellValue
                Case CellType.Numeric : Return If(DateUtil.IsCellDateFormatted(cell), CObj(cell.DateCellValue), cell.NumericCellValue)
                Case CellType.Boolean : Return cell.BooleanCellValue
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>The value as the sheet shows it, "" for an empty cell.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim cell As ICell = Existing
                If cell Is Nothing Then Return ""
                Return New DataFormatter().FormatCellValue(cell, owner.book.workbook.GetCreationHelper().CreateFormulaEvaluator())
            End Get
        End Property

        ''' <summary>Puts a picture over the cell, as PNG in the workbook.</summary>
        Private Sub Put(ByVal picture As Picture)
            Dim bytes() As Byte
            Using stream As New MemoryStream
                picture.Image.Save(stream, Imaging.ImageFormat.Png)
                bytes = stream.ToArray()
            End Using
            Dim index As Integer = owner.book.workbook.AddPicture(bytes, PictureType.PNG)
            Dim anchor As IClientAnchor = owner.book.workbook.GetCreationHelper().CreateClientAnchor()
            anchor.Col1 = col
            anchor.Row1 = row
            anchor.Col2 = col + 1
            anchor.Row2 = row + 1
            anchor.AnchorType = AnchorType.MoveAndResize
            Dim drawing As IDrawing = If(owner.sheet.DrawingPatriarch, owner.sheet.CreateDrawingPatriarch())
            drawing.CreatePicture(anchor, index)
        End Sub
    End Class

End Namespace
