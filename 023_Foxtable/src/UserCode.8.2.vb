' The export button saves the form's first table to a user-chosen .xls file with row numbers and
' cell styles, then opens it.
Imports Foxtable

Partial Public Module UserCode
    '控件 ParentID_导出/打印 的单击事件
    Sub AsAm8tQo6iEtWZmQJ(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog    '定义一个文件保存对话框
        sfd.Filter = "Excel文件|*.xls"   '设置文件类型
        ' Cancelling the dialog writes nothing.
        If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", sf)   '保存Excel文件
            ' The saved path is opened at once so the user sees the result.
            Dim p As New Foxtable.Process
            p.File = sfd.FileName   '设置所要打开的文件
            p.Start()    '打开文件
        End If
    End Sub
End Module
