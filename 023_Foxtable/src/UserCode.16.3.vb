' Asks for a .xls path and exports the form's _Table1 to Sheet1 with row numbers and cell styles,
' visible rows only. It then opens the saved file.
Imports Foxtable
Partial Public Module UserCode
    Sub AeHKNonFr0n9CzEZa(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = DialogResult.OK Then
            Dim sef As New SaveExcelFlags
            sef.RowNumber = True
            sef.CellStyle = True
            sef.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", sef)

            ' Starts the saved file by its path, so the workbook opens right after the export.
            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            p.Start()
        End If


    End Sub

End Module
