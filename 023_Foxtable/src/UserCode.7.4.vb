' Saves the current Table1 row only when ZMQX grants the named save permission; otherwise it shows
' a no-permission message.
Imports Foxtable

Partial Public Module UserCode

    '请将宏挂接到保存(加权限)按钮的点击事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AV0v88wmbuM1vEeuD(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX","商务_流向管理_商业公司历史进出存_保存数据") Then 
            Tables(e.Form.Name & "_Table1").Current.DataRow.Save()
        Else 
            MessageBox.Show("你没有保存权限")
        End If 
    End Sub

End Module
