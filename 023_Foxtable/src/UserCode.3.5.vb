' Resets the form's own table, found by appending _Table1 to the form name, to show all rows
' sorted by remarksTime ascending.
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 控件事件发生时
    ''' 属于控件事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 医生返利表_重置筛选(ByVal e As Foxtable.ControlEventArgs)
        With OO_00oOO.Tables(e.Form.Name + "_Table1")
            ' The condition 1 =1 is always true, so no row is filtered out.
            .Filter = " 1 =1 "
            .Sort = "remarksTime asc"
        End With
    End Sub

End Module
