Imports Foxtable

Partial Public Module UserCode
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AZ1z1JwlS7zfcCckS(ByVal e As Foxtable.ControlEventArgs)
        '归零
        e.Form.Controls("归零").performClick
    End Sub


End Module
