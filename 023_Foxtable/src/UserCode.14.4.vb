' Hides button4 when the sender's text is 畅迪; nothing here makes it visible again.
Option Compare Text
Imports Foxtable
Partial Public Module UserCode
    Sub AyzyP76hiXkWH0Ogo(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.text = "畅迪" Then e.Form.Controls("button4").Visible = False
    End Sub
End Module
