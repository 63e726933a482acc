Imports Foxtable

Partial Public Module UserCode
    '取消按钮

    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub Agm2pRskYCUF6tx9F(ByVal e As Foxtable.ControlEventArgs)
        '取消按钮
        e.Form.Close()
    End Sub

End Module
