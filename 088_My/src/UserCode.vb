' Copies the double-clicked row's id into a control on another form, both named in a
' pipe-delimited text, then closes the calling form.
Option Compare Text
Imports Foxtable

Public Module UserCode

    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        '主窗口双击事件判断是哪个窗口，然后传递过去

        Dim strMBXX As String = e.Form.Controls("窗口传递参数文本").text '窗口模板
        Dim intParameters As Integer = e.Row("id") '参数：此处传递该行的id
        ' Zero-based fields 2 and 3 name the target form and control, so text with fewer than four
        ' fields throws.
        Forms(strMBXX.Split("|")(2)).Controls(strMBXX.Split("|")(3)).value = intParameters '传值
        e.Form.Close() '关闭主窗口

    End Sub

End Module
