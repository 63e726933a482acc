' On load, the form's first table gets its headers localized by a shared function, then cells
' merged by type1 and type2, and finally button4 is clicked. The export handler saves that table
' as .xls and opens it, and 点击展示 just forwards to button2.
Imports Foxtable

Partial Public Module UserCode

    '窗体 窗体载入 的载入事件
    Sub AyaMTUgNBWFOePifJ(ByVal e As Foxtable.FormEventArgs)
        ' Table name comes from the form name, e.g. form X uses table X_Table1.
        Dim dt As Table = Tables(e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", dt.Name)
        '移到最后，不然上面就先执行了。这样会重复设置
        With dt
            .MergeMode = MergeModeEnum.All
            ' Clearing first keeps repeated loads from stacking duplicate merge columns.
            .MergeCols.Clear()
            .MergeCols.Add("type1")
            .MergeCols.Add("type2")
            .MergeSort = "type1,type2"
            .AllowMerge = True
        End With

        e.Form.Controls("button4").performClick()

    End Sub

    '控件 导出/打印 的单击事件
    Sub Ajw0ndSqp3t2O7Buv(ByVal e As Foxtable.ControlEventArgs)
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
    '控件 点击展示 的单击事件
    Sub AeGZTRukNPNWLZIaY(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button2").PerformClick()
    End Sub
End Module
