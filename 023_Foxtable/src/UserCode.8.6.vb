' Enables the 保存 control, the 邮件标题 control and WebBrowser1.
Imports Foxtable
Partial Public Module UserCode

    Sub AyhiSbLM1PMukHQeD(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("保存").enabled = True
        e.Form.Controls("邮件标题").enabled = True
        e.Form.Controls("WebBrowser1").enabled = True
    End Sub

End Module
