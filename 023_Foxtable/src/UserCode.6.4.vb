Imports Foxtable

Partial Public Module UserCode
    '开通按钮
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AWizVcY332DKzNrQx(ByVal e As Foxtable.ControlEventArgs)
        '协作系统开通
        Forms("协作系统开通").Show(2147483647,2147483647)
    End Sub


End Module
