' Copies the double-clicked row's thirdSalor value into another form's control, then closes this
' form.
Option Compare Text
Imports Foxtable

Public Module UserCode

    '请将此代码加入标准代码的窗口中部分
    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        Dim _ctl As String = Vars("窗口传递参数文本")
        ' Expects "FormName|ControlName"; without a bar, index 1 is out of range.
        Forms(_ctl.Split("|")(0)).Controls(_ctl.Split("|")(1)).Text = e.Row("thirdSalor")
        e.Form.Close()

    End Sub

End Module
