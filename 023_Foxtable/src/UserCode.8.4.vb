' Filters Table1 by the statuses picked in sStatus and sorts newest first by createTime.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
    '请将宏挂接到下拉框的值改变事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象
    Public Sub A1jMKkac9oNtDamrj(ByVal e As Foxtable.ControlEventArgs)
        Dim fieldStatus As String = e.Form.Controls("sStatus").text
        Dim tb As Table = Tables(e.Form.Name & "_Table1")

        If fieldStatus = "" Then
            tb.Filter = "1=1"
            tb.Sort = "createTime desc"
        Else
            ' A comma list becomes an IN list, so "A,B" gives status in ('A','B'); empty text
            ' shows all rows.
            tb.Filter = "status in ('" & fieldStatus.Replace(",", "','") & "')"
            tb.Sort = "createTime desc"
        End If
    End Sub
End Module
