' Filters the form's Table1 by a substring of fullName typed into the sender control, and exports
' Table1 to an .xls file picked in a save dialog, opening it afterwards.
Option Compare Text
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports System.IO
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub A43PyR7oSzYuuX1fA(ByVal e As Foxtable.ControlEventArgs) '按名称筛选

        If e.Sender.Text = "" Then
            ' An empty box restores all rows, since 1=1 matches every row.
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else
            ' The typed text goes through EscapeLikeFilterText before it is placed between the %
            ' wildcards.
            Tables(e.Form.Name & "_Table1").Filter = "fullName like '%" & EscapeLikeFilterText(e.Sender.Text) & "%'"
        End If

    End Sub

    Public Sub AnqUivLie2abx6zce(ByVal e As Foxtable.ControlEventArgs) '导出excel

        Dim dialog As New SaveFileDialog()
        dialog.Filter = "Excel文件|*.xls"
        '构造默认的文件名
        dialog.FileName = "销量数据表-" & Format(Now, "yyyyMMddHHmmss")
        '显示对话框
        If dialog.ShowDialog() = DialogResult.OK Then '导出到Excel中
            Dim Flag As SaveExcelFlags = New SaveExcelFlags()
            Flag.RowNumber = True
            Flag.CellStyle = True
            ' Only visible rows are exported, so the fullName filter above also limits what the
            ' file contains.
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
