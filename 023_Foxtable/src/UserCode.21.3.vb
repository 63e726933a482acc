' After a Yes/No confirmation, deletes the current row of the 维护费管理 table and saves immediately,
' so the deletion reaches the database at once.
Imports Foxtable
Partial Module UserCode
    Sub Ar982TaZey2oYwP4R(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult = MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Tables("内勤模块_费用计算_维护费管理_Table1").Current.Delete()
            Tables("内勤模块_费用计算_维护费管理_Table1").Save()
            MessageBox.Show("已删除")
        End If
    End Sub
End Module
