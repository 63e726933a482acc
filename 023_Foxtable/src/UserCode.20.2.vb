' On load, this translates Table1's column captions and clicks 刷新 to fetch data. It then registers
' named row styles that other code can apply by name.
Imports Foxtable

Partial Public Module UserCode

    '请将宏挂接到加载后事件
    'arg.Form 为事件所在的窗体
    Public Sub AFDqlrRSmz40xUwwp(ByVal e As FormEventArgs)
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", tb.Name)
        e.Form.Controls("刷新").PerformClick

        ' Each style takes a background colour and then a text colour; 浅灰, for example, is light
        ' grey text on white.
        tb.DataTable.AddUserStyle("已确认", Color.FromArgb(255, 192, 255, 192), Color.Black)

        tb.DataTable.AddUserStyle("已生成", Color.Lime, Color.Black)
        tb.DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        tb.DataTable.AddUserStyle("橙色", Color.Orange, Color.Black)
        tb.DataTable.AddUserStyle("浅灰", Color.White, Color.LightGray)

        tb.DataTable.AddUserStyle("非劳动合同", Color.Orange, Color.Black)
    End Sub

End Module
