' Fills a dropdown's list as it opens, passing the control's own name to 查询公共列表数据值.
Imports Foxtable

Partial Public Module UserCode

    '请将宏挂接到下拉框(dropdown)的DropDown事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象
    Public Sub A8wLBkdg1J09eX2iE(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.combolist = Functions.Execute("查询公共列表数据值",e.Sender.name )
    End Sub

End Module
