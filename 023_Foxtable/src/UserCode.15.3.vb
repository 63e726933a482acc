' Switches sender entry by checkbox. Ticked disables the person picker, shows publicAccount and
' makes the sender name editable; unticked reverses all three.
Imports Foxtable

Partial Public Module UserCode
    '请将宏挂接到下拉框的值改变事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象
    Public Sub AOE9w9wSOwjI5m4We(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Checked Then
            e.Form.Controls("选择人员").Enabled = False
            e.Form.Controls("publicAccount").Visible = True
            e.Form.Controls("发件人姓名").Enabled = True
        Else
            e.Form.Controls("选择人员").Enabled = True
            e.Form.Controls("publicAccount").Visible = False
            e.Form.Controls("发件人姓名").Enabled = False
        End If
        ' Both branches end by clearing these three values, so nothing entered under the previous
        ' mode carries over.
        e.Form.Controls("publicAccount").Value = ""
        e.Form.Controls("发件人工号").Value = ""
        e.Form.Controls("发件人姓名").Value = ""
    End Sub


End Module
