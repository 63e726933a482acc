' On load, sorts _table1 by 选型日期 descending, auto-sizes row heights and registers the 已确认 style in
' lime and black.
Imports Foxtable
Partial Public Module UserCode
    Sub AL4hrVvvKXg9dtsCr(ByVal e As Foxtable.FormEventArgs)
        Tables(e.Form.Name & "_table1").Sort = "选型日期 desc"
        Tables(e.Form.Name & "_table1").AutoSizeRows(2) '自动调整行高
        Tables(e.Form.Name & "_table1").DataTable.AddUserStyle("已确认", Color.Lime, Color.Black) '设置自定义样式
    End Sub
End Module
