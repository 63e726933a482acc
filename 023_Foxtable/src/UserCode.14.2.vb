' Exports the form's Table1 to an .xls file chosen in a save dialog, then opens the saved file;
' nothing happens if the dialog is cancelled.
Imports Foxtable
Partial Public Module UserCode

    Public Sub A9BapRlmvWxpoA0bh(ByVal e As Foxtable.ControlEventArgs) '导出excel

        Dim dialog As New SaveFileDialog()
        dialog.Filter = "Excel文件|*.xls"
        '构造默认的文件名
        dialog.FileName = "销量数据表-" & Format(Now, "yyyyMMddHHmmss")
        '显示对话框
        If dialog.ShowDialog() = DialogResult.OK Then '导出到Excel中
            Dim Flag As SaveExcelFlags = New SaveExcelFlags()
            Flag.RowNumber = True
            Flag.CellStyle = True
            ' VisibleOnly leaves rows hidden by the current filter out of the file.
            Flag.VisibleOnly = True
            '保存表格数据
            Tables(e.Form.Name & "_Table1").SaveExcel(dialog.FileName, "Sheet1", Flag)
            '打开文件
            Dim p As New Foxtable.Process()
            p.File = dialog.FileName
            p.Start()
        End If


    End Sub

End Module
