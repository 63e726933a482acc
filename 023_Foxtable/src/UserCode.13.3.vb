' Exports the form's Table1 grid to an Excel file that the user picks, then opens that file.
Imports Foxtable

Partial Public Module UserCode


    '请将宏挂接到“导出”按钮的点击事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AjhzyMOl8ZkAafQFM(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog()
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog() = DialogResult.OK Then
            ' RowNumber and CellStyle carry row numbers and cell formatting into the sheet, and
            ' VisibleOnly limits the export to visible content.
            Dim ebook As New SaveExcelFlags()
            ebook.RowNumber = True
            ebook.CellStyle = True
            ebook.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", ebook)
            ' Runs the saved file, so it opens in the program associated with .xls.
            Dim p As New Foxtable.Process()
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub

End Module
