' Builds an Excel selection report from the current form: it checks the required inputs, exports
' the form's Table1 with Foxtable's SaveExcel, then reopens that file through Excel interop and
' reshapes it in place. Option Compare Text makes each = string test below a text comparison,
' including the type branches. The steps depend on their order: columns are inserted and merged
' first, then four rows go above the table, then an approval block is written below the data at
' offsets computed from the row count, and last a margin column and sizes are applied. The
' workbook is saved over the chosen file, and Excel is left open and visible.
Option Compare Text
Imports System.Windows.Forms
Imports Foxtable

Partial Public Module UserCode
	''' <summary>
	''' Handler for a form control event. It returns early, with a message box, before any file
	''' dialog opens when a required field is blank.
	''' </summary>
	Public Sub ExportSelectionReport(e As Foxtable.ControlEventArgs)
		Dim textBoxs As String() = {"deviceName", "basicRequirement", "type"}
		Dim str As String
		'判断标题是否为空
		For Each str In textBoxs
			' Text is trimmed, so a box holding only spaces also fails. The message shows the
			' control's name as the field label.
			If e.Form.Controls(str).text.trim = "" Then
				MsgBox(str & "不能为空")
				Exit Sub
			End If
		Next
		'判断表格供货厂商名称是否为空
		For Each r As Foxtable.Row In Tables(e.Form.Name & "_Table1").Rows
			' Every row of the form's Table1 must have a supplier name before anything is
			' exported.
			If r("supplierName") = "" Then
				MsgBox("供货厂商名称不能为空")
				Exit Sub
			End If
		Next
		' Cancelling the dialog skips the whole export. The chosen path is written by SaveExcel
		' and then reopened by Excel.
		Dim fileDialog As New SaveFileDialog
		fileDialog.Filter = "Excel文件|*.xls"
		If fileDialog.ShowDialog() = DialogResult.OK Then
			Dim saveExcelFlags As New Foxtable.SaveExcelFlags
			saveExcelFlags.RowNumber = True  '是否导出行标题
			saveExcelFlags.CellStyle = True  '是否导出单元格样式
			saveExcelFlags.MergedRanges = True  '是否导出合并的单元格
			saveExcelFlags.VisibleOnly = True  '是否只导出可见行或列
			Dim sheetName As String = "选型报告" '保存到excel的工作表名
			' The row count is taken before export. Every later row offset assumes the sheet holds
			' one header row followed by this many data rows.
			Dim dataCount As Integer = Tables(e.Form.Name & "_Table1").Rows.Count
			Tables(e.Form.Name & "_Table1").SaveExcel(fileDialog.FileName, sheetName, saveExcelFlags)
			Dim i As Integer = 1
			' A new Excel instance opens the file that was just written, so the sheet layout at
			' this point is exactly the SaveExcel output.
			Dim excel As New Microsoft.Office.Interop.Excel.Application
			Dim workBook As Microsoft.Office.Interop.Excel.Workbook = excel.Workbooks.Open(fileDialog.FileName)
			Dim workSheet As Microsoft.Office.Interop.Excel.Worksheet = CType(workBook.Worksheets(sheetName), Microsoft.Office.Interop.Excel.Worksheet)
			Dim headers As String() = {"A1", "B1", "C1", "D1", "E1", "F1", "G1", "H1", "I1", "J1", "K1", "L1"}
			' These are provisional widths for the exported columns A to L. The final widths are
			' set again at the end, after every column shift.
			Dim columnWidths As Integer() = {4, 50, 20, 50, 20, 20, 20, 20, 20, 20, 20, 20}
			Dim j As Integer
			Dim xlRg As Microsoft.Office.Interop.Excel.Range
			For j = 0 To headers.Length - 1
				'设置宽度
				xlRg = workSheet.Range(headers(j))
				xlRg.ColumnWidth = columnWidths(j)
			Next
			'设置整个工作表的样式
			xlRg = workSheet.Cells
			With xlRg.Font '字体样式
				.Name = "宋体"
				.Size = 14
				.Bold = False
			End With
			xlRg.WrapText = True  '设置自动换行
			xlRg.EntireRow.AutoFit() '按内容自动调整行高
			' Merging cells that already hold values makes Excel show a warning. Turning alerts
			' off lets the merges below run without prompts.
			excel.DisplayAlerts = False '不显示弹出窗口

			' Two blank columns are inserted ahead of the original column C, so the original
			' columns from C onward move three places right once the insert at G is added.
			xlRg = workSheet.Range("C" & 1)
			xlRg.EntireColumn.Insert(Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftToRight)
			xlRg.EntireColumn.Insert(Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftToRight)

			' One more blank column is inserted at G, after what was originally column D, which
			' now sits in F.
			xlRg = workSheet.Range("G" & 1)
			xlRg.EntireColumn.Insert(Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftToRight)

			' Covers the header row plus dataCount data rows. The original second column is spread
			' over B:D and the original fourth column over F:G, so each keeps one visible value
			' across the inserted blanks.
			For i = 1 To dataCount + 1
				xlRg = workSheet.Range("B" & i & ":D" & i)
				xlRg.Merge()
				xlRg = workSheet.Range("F" & i & ":G" & i)
				xlRg.Merge()
			Next

			' After the three inserts the report uses columns A to N, so column O is removed.
			xlRg = workSheet.Range("O1")
			xlRg.EntireColumn.Delete(Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

			Dim currentRowIndex As Integer = 1
			xlRg = workSheet.Range("A" & currentRowIndex)
			' Each inserted row pushes the table down by one. After four inserts (rows 1 to 4) the
			' table header sits in row 5 and the data in rows 6 to dataCount+5.
			xlRg.EntireRow.Insert(Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftDown)
			xlRg = workSheet.Range("A1:N1")
			xlRg.Merge()
			xlRg = workSheet.Cells(1, 1)
			xlRg.Value = "设   备   选   型   报   告"

			currentRowIndex = currentRowIndex + 1
			xlRg = workSheet.Range("A" & currentRowIndex)
			xlRg.EntireRow.Insert(Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftDown)
			xlRg = workSheet.Range("A" & currentRowIndex & ":N" & currentRowIndex)
			xlRg.Merge()
			xlRg = workSheet.Cells(currentRowIndex, 1)
			' The order number row is merged across A:N and right aligned.
			xlRg.Value = "单号:" & e.Form.Controls("FormNum").text
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight

			currentRowIndex = currentRowIndex + 1
			xlRg = workSheet.Range("A" & currentRowIndex)
			xlRg.EntireRow.Insert(Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftDown)
			xlRg = workSheet.Range("A" & currentRowIndex & ":B" & currentRowIndex)
			xlRg.Merge()
			xlRg = workSheet.Cells(currentRowIndex, 1)
			xlRg.Value = "设备名称:"
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

			' Device name is placed in C:D, beside its label in A:B.
			xlRg = workSheet.Range("C" & currentRowIndex & ":D" & currentRowIndex)
			xlRg.Merge()
			xlRg = workSheet.Cells(currentRowIndex, 3)
			xlRg.Value = e.Form.Controls("deviceName").value
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter


			xlRg = workSheet.Range("E" & currentRowIndex)
			xlRg.Merge()
			xlRg = workSheet.Cells(currentRowIndex, 5)
			xlRg.Value = "基本要求规格:"
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

			' The requirement text is placed in F:J. Its length later sets the height of this row
			' (row 3).
			xlRg = workSheet.Range("F" & currentRowIndex & ":J" & currentRowIndex)
			xlRg.Merge()
			xlRg = workSheet.Cells(currentRowIndex, 6)
			xlRg.Value = e.Form.Controls("basicRequirement").value
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter

			xlRg = workSheet.Cells(currentRowIndex, 11)
			xlRg.Value = "技术参数:"
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

			' The value is set on the merged range as a whole, which writes it into its top-left
			' cell L.
			xlRg = workSheet.Range("L" & currentRowIndex & ":N" & currentRowIndex)
			xlRg.Merge()
			xlRg.Value = e.Form.Controls("parameters").value
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter

			currentRowIndex = currentRowIndex + 1
			xlRg = workSheet.Range("A" & currentRowIndex)
			xlRg.EntireRow.Insert(Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftDown)
			' Row 4 holds the verifier: label in A:C and name in D:N.
			xlRg = workSheet.Range("A" & currentRowIndex & ":C" & currentRowIndex)
			xlRg.Merge()
			xlRg = workSheet.Cells(currentRowIndex, 1)
			xlRg.Value = "技术质量标准确认人:"
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

			xlRg = workSheet.Range("D" & currentRowIndex & ":N" & currentRowIndex)
			xlRg.Merge()
			xlRg = workSheet.Cells(currentRowIndex, 4)
			xlRg.Value = e.Form.Controls("verifiedPerson").value
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter

			' This is the first row below the data. For example, with dataCount 3 the data ends at
			' row 8, so the approval block starts at row 9.
			currentRowIndex = 5 + dataCount + 1  '当前行向下偏移表格数据行数+1个(行标题)
			' Signature and date line. It is placed two rows below each opinion label, which
			' leaves one empty row between them for handwriting.
			Dim str9 As String = "签名:" & "                       " & "年     月      日"
			Dim text1, text2, text3, text4, text5 As String
			' The type text picks the labels for the approval boxes. The first branch fills only
			' four labels, while the other three also set text5 for an extra full-width box.
			If e.Form.Controls("type").text = "生产质量物流设备" Then
				text1 = "设备部主管意见:"
				text2 = "采购主管对供应商选择的倾向意见和依据:"
				text3 = "设备选型管理小组意见(包括组长,经理及总监):"
				text4 = "总经理决定:"
			ElseIf e.Form.Controls("type").text = "上海研发" Then
				text1 = "设备使用小组意见:"
				text2 = "采购主管对供应商选择的倾向意见和依据:"
				text3 = "研发质量总监意见:"
				text4 = "研发副总经理意见:"
				text5 = "总经理决定"
			ElseIf e.Form.Controls("type").text = "德清研发" Then
				text1 = "设备部主管意见:"
				text2 = "采购主管对供应商选择的倾向意见和依据:"
				text3 = "研发质量总监意见:"
				text4 = "研发副总经理意见:"
				text5 = "总经理决定"
			ElseIf e.Form.Controls("type").text = "干细胞研发" Then
				text1 = "设备使用小组意见:"
				text2 = "采购主管对供应商选择的倾向意见和依据:"
				text3 = "研发质量总监意见:"
				text4 = "研发总监意见:"
				text5 = "总经理决定"
			End If


			xlRg = workSheet.Range("A" & currentRowIndex & ":I" & currentRowIndex)
			xlRg.Merge()
			xlRg.Value = text1
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

			xlRg = workSheet.Range("J" & currentRowIndex & ":N" & currentRowIndex)
			xlRg.Merge()
			xlRg.Value = text2
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

			' With dataCount 3 the first pair of labels is in row 9, its signatures in row 11, the
			' second pair in row 12 and its signatures in row 14.
			currentRowIndex = currentRowIndex + 2
			xlRg = workSheet.Range("A" & currentRowIndex & ":I" & currentRowIndex)
			xlRg.Merge()
			xlRg.Value = str9
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight


			xlRg = workSheet.Range("J" & currentRowIndex & ":N" & currentRowIndex)
			xlRg.Merge()
			xlRg.Value = str9
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight


			currentRowIndex = currentRowIndex + 1
			xlRg = workSheet.Range("A" & currentRowIndex & ":I" & currentRowIndex)
			xlRg.Merge()
			xlRg.Value = text3
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft


			xlRg = workSheet.Range("J" & currentRowIndex & ":N" & currentRowIndex)
			xlRg.Merge()
			xlRg.Value = text4
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

			currentRowIndex = currentRowIndex + 2
			xlRg = workSheet.Range("A" & currentRowIndex & ":I" & currentRowIndex)
			xlRg.Merge()
			xlRg.Value = str9
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight


			xlRg = workSheet.Range("J" & currentRowIndex & ":N" & currentRowIndex)
			xlRg.Merge()
			xlRg.Value = str9
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight

			'开始整体添加边框和调整字号
			xlRg = workSheet.Range("A3:N4")
			With xlRg.Font '字体样式
				.Name = "宋体"
				.Size = 14
				.Bold = False
			End With
			xlRg.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
			xlRg.Borders.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
			xlRg.Borders.ColorIndex = 1
			xlRg.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick, 1)

			' Borders the table header and data rows, 5 to dataCount+5, with thin inner lines and
			' a double outer edge.
			xlRg = workSheet.Range("A5:N" & (dataCount + 5))
			xlRg.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
			xlRg.Borders.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
			xlRg.Borders.ColorIndex = 1
			xlRg.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick, 1)
			With xlRg.Font '字体样式
				.Name = "宋体"
				.Size = 14
				.Bold = False
			End With

			' Only types other than the first get the extra box: its label one row below the last
			' signature row, then its own signature line two rows later.
			If e.Form.Controls("type").text = "生产质量物流设备" Then

			Else
				currentRowIndex = currentRowIndex + 1
				xlRg = workSheet.Range("A" & currentRowIndex & ":N" & currentRowIndex)
				xlRg.Merge()
				xlRg.Value = text5
				xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

				currentRowIndex = currentRowIndex + 2
				xlRg = workSheet.Range("A" & currentRowIndex & ":N" & currentRowIndex)
				xlRg.Merge()
				xlRg.Value = str9
				xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
			End If


			'添加竖线

			xlRg = workSheet.Range("A" & 6 + dataCount & ":I" & 6 + dataCount + 2)
			With xlRg.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight) '单元格的右边框
				.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
				.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
				.ColorIndex = 1
			End With
			With xlRg.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom) '单元格的下边框
				.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
				.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
				.ColorIndex = 1
			End With

			xlRg = workSheet.Range("J" & 6 + dataCount & ":N" & 6 + dataCount + 2)
			With xlRg.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom) '单元格的下边框
				.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
				.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
				.ColorIndex = 1
			End With

			' Rows dataCount+9 to +11 form the second pair of opinion boxes.
			xlRg = workSheet.Range("A" & 6 + dataCount + 3 & ":I" & 6 + dataCount + 5)
			With xlRg.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight) '单元格的右边框
				.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
				.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
				.ColorIndex = 1
			End With
			With xlRg.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom) '单元格的下边框
				.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
				.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
				.ColorIndex = 1
			End With

			xlRg = workSheet.Range("J" & 6 + dataCount + 3 & ":N" & 6 + dataCount + 5)
			With xlRg.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom) '单元格的下边框
				.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
				.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
				.ColorIndex = 1
			End With

			If e.Form.Controls("type").text = "生产质量物流设备" Then

			Else
				xlRg = workSheet.Range("J" & 6 + dataCount + 6 & ":N" & 6 + dataCount + 8)
				With xlRg.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight) '单元格的右边框
					.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
					.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
					.ColorIndex = 1
				End With

			End If

			' The double outer frame ends at row dataCount+11 for the four-box layout, or at
			' dataCount+14 when the extra box was added.
			If e.Form.Controls("type").text = "生产质量物流设备" Then
				xlRg = workSheet.Range("A" & 6 + dataCount & ":N" & 6 + dataCount + 5)
			Else
				xlRg = workSheet.Range("A" & 6 + dataCount & ":N" & 6 + dataCount + 8)
			End If



			xlRg.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick, 1)

			' The footnote goes in the row right after the frame. With dataCount 3 that is row 15
			' for the first type, or row 18 otherwise.
			If e.Form.Controls("type").text = "生产质量物流设备" Then
				xlRg = workSheet.Range("A" & 6 + dataCount + 6 & ":N" & 6 + dataCount + 6)
			Else
				xlRg = workSheet.Range("A" & 6 + dataCount + 9 & ":N" & 6 + dataCount + 9)
			End If

			xlRg.Merge()
			xlRg.Value = "*说明：现场考察内容应包括工厂规模专业资质、技术能力、服务态度等。"
			xlRg.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

			xlRg = workSheet.Range("A1")
			' Inserting a column at A shifts the whole report one column right, so it now spans B
			' to O with A as a narrow margin. Row numbers do not change.
			xlRg.EntireColumn.Insert(Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftToRight)

			'设置公共的字体样式
			xlRg = workSheet.Rows("1:100")
			With xlRg.Font '字体样式
				.Name = "宋体"
				.Size = 14
				.Bold = False
			End With

			'设置主标题
			xlRg = workSheet.Rows("1")
			With xlRg.Font
				.Name = "宋体"
				.Size = 26
				.Bold = True
			End With
			xlRg.RowHeight = 40

			xlRg = workSheet.Cells
			xlRg.WrapText = True
			' Heights for rows 2 to 5. Row 3 grows in 20-point steps, one step per 35 characters
			' of requirement text: for example, 80 characters gives Ceiling(80/35) = 3, so 60. The
			' earlier non-blank check keeps it at 20 or more.
			Dim rowHeights As Integer() = {20, Math.Ceiling(e.Form.Controls("basicRequirement").text.length / 35) * 20, 20, 20}

			For currentRowIndex = 2 To 5
				xlRg = workSheet.Rows(CStr(currentRowIndex))
				xlRg.RowHeight = rowHeights(currentRowIndex - 2)
			Next

			' Rows dataCount+6 to +14 cover the approval block at its largest size. They are set
			' to 30 whichever type was chosen.
			For currentRowIndex = 6 + dataCount To 6 + dataCount + 8
				xlRg = workSheet.Rows(CStr(currentRowIndex))
				xlRg.RowHeight = 30
			Next

			' Final widths for A to O, matching the layout after the margin column insert. A is
			' the margin and B the row number column.
			Dim headers2 As String() = {"A1", "B1", "C1", "D1", "E1", "F1", "G1", "H1", "I1", "J1", "K1", "L1", "M1", "N1", "O1"}
			Dim columnWidths3 As Integer() = {4, 10, 20, 20, 20, 25, 25, 25, 20, 20, 20, 20, 20, 20, 20}
			Dim j2 As Integer
			Dim xlRg2 As Microsoft.Office.Interop.Excel.Range
			For j2 = 0 To headers2.Length - 1
				'设置宽度
				xlRg2 = workSheet.Range(headers2(j2))
				xlRg2.ColumnWidth = columnWidths3(j2)
			Next
			'设置自动显示Excel
			excel.Visible = True
			' Saves over the file that SaveExcel wrote. Excel stays open with the workbook shown
			' to the user.
			workBook.Save()
		End If
	End Sub
End Module
