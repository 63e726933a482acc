' Two click handlers: one hands the employee number to the bank-card entry form and opens it; the
' other exports the form's first table to Excel and opens the file.
Imports Foxtable

Partial Public Module UserCode
    '控件 新增工行卡 的单击事件
    Sub A1fzx22FMsyfTf9ju(ByVal e As Foxtable.ControlEventArgs)
        ' Packs employee number, mode and card type into one '|'-joined string, e.g. 1001|录入|工行卡.
        Vars.Var("窗口传递参数") = e.Form.Controls("员工编号").text & "|录入|工行卡"
        Forms("个人工具_银行卡录入").Open()

    End Sub
    '控件 导出/打印 的单击事件
    Sub ALaHhR5wUvlbu5Muy(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog    '定义一个文件保存对话框
        sfd.Filter = "Excel文件|*.xls"   '设置文件类型
        If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", sf)   '保存Excel文件
            Dim p As New Foxtable.Process
            p.File = sfd.FileName   '设置所要打开的文件
            p.Start()    '打开文件
        End If
    End Sub
End Module
