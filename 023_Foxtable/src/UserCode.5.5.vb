' Marks every row of the table named after the form plus _Table1 as checked when the button is
' clicked.
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 按钮被点击时发生
    ''' 属于控件事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 考勤软件_Control8_Click(ByVal e As Foxtable.ControlEventArgs)
        For Each r As Row In OO_00oOO.Tables(e.Form.Name + "_Table1").Rows
            r.Checked = True
        Next
    End Sub

End Module
