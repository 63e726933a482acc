' Stand-in for the host program's Excel workbooks (XLS.Book): reads real .xls/.xlsx files through the
' served package NPOI, with the members the application calls.
Imports System.IO
Imports NPOI.SS.UserModel

Namespace Foxtable.XLS

    Public Class Book
        Private ReadOnly workbook As IWorkbook

        ''' <summary>Opens the workbook file (.xls or .xlsx).</summary>
        Public Sub New(ByVal file As String)
            Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
                workbook = WorkbookFactory.Create(stream)
            End Using
        End Sub

        Public ReadOnly Property Sheets(ByVal index As Integer) As Sheet
            Get
                Return New Sheet(workbook.GetSheetAt(index))
            End Get
        End Property
    End Class

    Public Class Sheet
        Private ReadOnly sheet As ISheet

        Friend Sub New(ByVal sheet As ISheet)
            Me.sheet = sheet
        End Sub

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As Cell
            Get
                Dim r As IRow = sheet.GetRow(row)
                Return New Cell(If(r Is Nothing, Nothing, r.GetCell(col)))
            End Get
        End Property

        ''' <summary>The sheet's rows, up to its last used row.</summary>
        Public ReadOnly Property Rows As New RowCollection(Me)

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
        End Class
    End Class

    Public Class Cell
        Private ReadOnly cell As ICell

        Friend Sub New(ByVal cell As ICell)
            Me.cell = cell
        End Sub

        ''' <summary>The cell's value: text, a number, a date, True/False, or Nothing for an empty cell.</summary>
        Public ReadOnly Property Value As Object
            Get
                If cell Is Nothing Then Return Nothing
                Dim type As CellType = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
                Select Case type
                    Case CellType.String : Return cell.StringCellValue
                    Case CellType.Numeric : Return If(DateUtil.IsCellDateFormatted(cell), CObj(cell.DateCellValue), cell.NumericCellValue)
                    Case CellType.Boolean : Return cell.BooleanCellValue
                    Case Else : Return Nothing
                End Select
            End Get
        End Property
    End Class

End Namespace
