' On load, this fetches Table1 rows with a non-null id and sorts them newest first. It also
' registers the 已处理 style and gives seven columns Chinese captions.
Imports Foxtable

Partial Public Module UserCode


    '请将宏挂接到加载后事件
    'arg.Form 为事件所在的窗体
    Public Sub AhXqDt9KeznV4Lvue(ByVal e As FormEventArgs)
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        tb.DataTable.LoadFilter = "id is not null"
        tb.DataTable.Load()

        tb.Sort = "createTime desc"

        tb.DataTable.AddUserStyle("已处理", Color.Lime, Color.Black)


        Dim strsourceCol() As String = {"userType", "userName", "problem", "remarks", "result", "settleStaffName", "createStaffName"}
        Dim strDestinCol() As String = {"用户类型", "用户名称", "问题", "其他备注", "沟通过程", "处理人", "创建人"}

        ' The two arrays pair by index, so both must keep the same length and order.
        For i As Integer = 0 To strsourceCol.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(strsourceCol(i)).Caption = strDestinCol(i)
        Next

        ' Rebuilds the header after the captions change, so the header shows the new captions.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
    End Sub

End Module
