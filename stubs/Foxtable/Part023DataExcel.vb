' Stand-in for the host program's Excel exchange of tables that 023_Foxtable calls: a grid saved as a sheet
' (SaveExcel with its flags), a table exported (Exporter) and a sheet merged into a table (Merger). The files
' are real .xls/.xlsx workbooks, written and read through the served package NPOI.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Namespace Foxtable

    ''' <summary>What SaveExcel writes: a row-number column, the cells' formats, only the rows and columns the grid
    ''' shows, and the grid's merged cells.</summary>
    Public Class SaveExcelFlags
        Public Property RowNumber As Boolean
        Public Property CellStyle As Boolean
        Public Property VisibleOnly As Boolean
        Public Property MergedRanges As Boolean
    End Class

    Partial Public Class Table
        ''' <summary>Saves the grid as a sheet of the workbook (.xlsx or .xls by the file's extension; a sheet of that name in
        ''' a workbook there is replaced, the others kept): a header row of captions, then the rows; with VisibleOnly the rows
        ''' the grid shows (group rows too) and its shown columns, else all loaded rows and columns. The system columns
        ''' ("_Identify" ...) are left out.</summary>
        Public Sub SaveExcel(ByVal file As String, Optional ByVal sheetName As String = "", Optional ByVal flags As SaveExcelFlags = Nothing)
            flags = If(flags, New SaveExcelFlags)
            Dim columns As List(Of String)
            Dim rows As List(Of Row)
            If flags.VisibleOnly Then
                columns = If(ColWidths.Count > 0, ColWidths.Keys.ToList(), (From c As Col In Cols Where c.Visible AndAlso Not c.Name.StartsWith("_") Select c.Name).ToList())
                rows = If(gridRows, Me.Rows)
            Else
                columns = (From c As Col In Cols Where Not c.Name.StartsWith("_") Select c.Name).ToList()
                rows = (From r In DataTable.DataRows Select New Row(r.BaseRow)).ToList()
            End If
            Dim merged As List(Of String) = If(flags.MergedRanges AndAlso AllowMerge, MergeCols, New List(Of String))
            ExcelFile.Write(file, sheetName, DataTable.BaseTable, columns, rows, flags, merged, IO.File.Exists(file))
        End Sub
    End Class

    Friend NotInheritable Class ExcelFile
        Friend Shared Function NewBook(ByVal file As String) As IWorkbook
            If Path.GetExtension(file).Equals(".xlsx", StringComparison.OrdinalIgnoreCase) Then Return New XSSFWorkbook()
            Return New HSSFWorkbook()
        End Function

        Friend Shared Function OpenBook(ByVal file As String) As IWorkbook
            Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
                Return WorkbookFactory.Create(stream)
            End Using
        End Function

        ''' <summary>Writes the rows' cells of the columns into a sheet of a new workbook, or of the workbook there (keep),
        ''' in place of its sheet of that name; the characters a sheet name can't hold are replaced. With CellStyle the
        ''' header is bold and numbers and dates take their column's format; without it dates are written as their text.</summary>
        Friend Shared Sub Write(ByVal file As String, ByVal sheetName As String, ByVal table As System.Data.DataTable, ByVal columns As List(Of String), ByVal rows As List(Of Row), ByVal flags As SaveExcelFlags, ByVal merged As List(Of String), Optional ByVal keep As Boolean = False)
            Dim book As IWorkbook = If(keep, OpenBook(file), NewBook(file))
            sheetName = WorkbookUtil.CreateSafeSheetName(If(sheetName > "", sheetName, "Sheet1"))
            Dim at As Integer = If(keep, book.GetSheetIndex(sheetName), -1)
            If at >= 0 Then book.RemoveSheetAt(at)
            Dim sheet As ISheet = book.CreateSheet(sheetName)
            If at >= 0 Then book.SetSheetOrder(sheetName, at)
            Dim first As Integer = If(flags.RowNumber, 1, 0)
            Dim header As IRow = sheet.CreateRow(0)
            Dim bold As ICellStyle = book.CreateCellStyle()
            Dim font As IFont = book.CreateFont()
            font.IsBold = True
            bold.SetFont(font)
            Dim styles As New List(Of ICellStyle)
            For c As Integer = 0 To columns.Count - 1
                Dim cell As ICell = header.CreateCell(first + c)
                cell.SetCellValue(table.Columns(columns(c)).Caption)
                If flags.CellStyle Then cell.CellStyle = bold
                Dim col As New DataCol(table.Columns(columns(c)))
                Dim format As String = If(col.Format > "", col.Format, If(col.Column.DataType Is GetType(Date), col.DateFormat, ""))
                Dim style As ICellStyle = Nothing
                If flags.CellStyle AndAlso format > "" Then
                    style = book.CreateCellStyle()
                    style.DataFormat = book.CreateDataFormat().GetFormat(format)
                End If
                styles.Add(style)
            Next
            Dim number As Integer = 0
            For i As Integer = 0 To rows.Count - 1
                Dim line As IRow = sheet.CreateRow(i + 1)
                If Not rows(i).IsGroup Then number += 1
                If flags.RowNumber AndAlso Not rows(i).IsGroup Then line.CreateCell(0).SetCellValue(number)
                For c As Integer = 0 To columns.Count - 1
                    Dim v As Object = rows(i).BaseRow(columns(c))
                    If IsDBNull(v) OrElse v Is Nothing Then Continue For
                    Dim cell As ICell = line.CreateCell(first + c)
                    If TypeOf v Is Date AndAlso flags.CellStyle Then
                        cell.SetCellValue(CDate(v))
                    ElseIf TypeOf v Is Date Then
                        cell.SetCellValue(CDate(v).ToString(New DataCol(table.Columns(columns(c))).DateFormat))
                    ElseIf TypeOf v Is Boolean Then
                        cell.SetCellValue(CBool(v))
                    ElseIf TypeOf v IsNot String AndAlso Information.IsNumeric(v) Then
                        cell.SetCellValue(CDbl(v))
                    Else
                        cell.SetCellValue(v.ToString())
                    End If
                    If styles(c) IsNot Nothing Then cell.CellStyle = styles(c)
                Next
            Next
            ' A merged column joins each run of equal values in the rows below one another.
            For Each name As String In merged.Where(Function(m) columns.Contains(m))
                Dim c As Integer = first + columns.IndexOf(name)
                Dim start As Integer = 0
                For i As Integer = 1 To rows.Count
                    If i < rows.Count AndAlso Equals(rows(i).BaseRow(name), rows(start).BaseRow(name)) Then Continue For
                    If i - 1 > start AndAlso Not IsDBNull(rows(start).BaseRow(name)) Then sheet.AddMergedRegion(New CellRangeAddress(start + 1, i, c, c))
                    start = i
                Next
            Next
            Using stream As New FileStream(file, FileMode.Create, FileAccess.Write)
                book.Write(stream)
            End Using
        End Sub
    End Class

    ''' <summary>Exports the rows of a table that the filter keeps, with the fields named (all when none), to a workbook.</summary>
    Public Class Exporter
        Public Property SourceTableName As String
        ''' <summary>"Excel": the workbook's kind follows FilePath's extension.</summary>
        Public Property Format As String = "Excel"
        Public Property Fields As String = ""
        Public Property Filter As String = ""
        Public Property FilePath As String

        Public Sub Export()
            Dim source As DataTable = DataTables(SourceTableName)
            Dim columns As List(Of String) = If(Fields > "", Fields.Split(","c).Select(Function(f) f.Trim()).ToList(), (From c As System.Data.DataColumn In source.BaseTable.Columns Select c.ColumnName).ToList())
            Dim rows As List(Of Row) = (From r In source.BaseTable.Select(Filter) Select New Row(r)).ToList()
            ExcelFile.Write(FilePath, SourceTableName, source.BaseTable, columns, rows, New SaveExcelFlags With {.CellStyle = True}, New List(Of String))
        End Sub
    End Class

    ''' <summary>Adds the rows of a workbook's sheet (first row: the column names) to a table: each column goes to the
    ''' table's column of its name, or of the name FieldMaps gives it; columns the table lacks are left out.
    ''' The table's Save then writes them to its data source.</summary>
    Public Class Merger
        Public Property SourcePath As String
        ''' <summary>"Excel" or "Excel2007": the workbook is read whichever it is.</summary>
        Public Property Format As String = "Excel"
        ''' <summary>The sheet's name, as "Sheet1$".</summary>
        Public Property SourceTableName As String
        Public Property DataTableName As String
        Public ReadOnly Property FieldMaps As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub Merge()
            Dim target As DataTable = DataTables(DataTableName)
            Dim sheet As ISheet = ExcelFile.OpenBook(SourcePath).GetSheet(SourceTableName.TrimEnd("$"c))
            Dim header As IRow = sheet.GetRow(sheet.FirstRowNum)
            Dim names As New Dictionary(Of Integer, String)
            For Each cell As ICell In header.Cells
                Dim name As String = cell.ToString().Trim()
                If FieldMaps.ContainsKey(name) Then name = FieldMaps(name)
                If target.DataCols.Contains(name) Then names(cell.ColumnIndex) = name
            Next
            For i As Integer = sheet.FirstRowNum + 1 To sheet.LastRowNum
                Dim line As IRow = sheet.GetRow(i)
                If line Is Nothing Then Continue For
                Dim r As DataRow = target.AddNew()
                For Each p In names
                    Dim v As Object = XLS.Cell.ValueOf(line.GetCell(p.Key))
                    If v IsNot Nothing Then r(p.Value) = If(TypeOf v Is Double AndAlso r.BaseRow.Table.Columns(p.Value).DataType Is GetType(String), CDbl(v).ToString(), v)
                Next
            Next
        End Sub
    End Class

End Namespace
