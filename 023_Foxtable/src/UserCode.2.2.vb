' On form load, shows shared value 窗口传递参数文本 in its text box.
Imports Foxtable

Partial Public Module UserCode
    '窗体 窗体载入 的载入事件
    Sub AJG37GPaBNCrYYjCP(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("窗口传递参数文本").text = Vars.Var("窗口传递参数文本")
    End Sub
End Module
