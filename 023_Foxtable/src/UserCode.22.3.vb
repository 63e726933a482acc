' Filters the form's _Table1 to visible rows whose status is 处理中.
Imports Foxtable
Partial Public Module UserCode
    Sub AZj1QpjZzWIg0Qpc8(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            .Filter = "is_visible = 1 and status = '处理中'"
        End With
    End Sub
End Module
