' Loads into _Table1 only the rows for the officeId held in the 窗口传递参数数字 control, then sorts them
' with the highest id first.
Imports Foxtable
Partial Public Module UserCode
    Sub AR2suI1l19n2s3DpB(ByVal e As Foxtable.ControlEventArgs)

        Dim t As Table = Tables(e.Form.Name & "_Table1")
        Dim officeId As Integer = e.Form.Controls("窗口传递参数数字").value
        t.DataTable.LoadFilter = "officeId = " & officeId
        t.DataTable.Load()
        t.Sort = "id desc"
    End Sub
End Module
