' On load, copies the numeric window parameter from Vars into dormId, or shows an error and closes
' the form when it is 0. One handler just closes the form. Another filters _Table1 by search text
' on realname or hospital and by settleType.
Option Compare Text
Imports Foxtable
Partial Public Module UserCode
    Sub AeWkAOYI30G6itWsn(ByVal e As Foxtable.FormEventArgs)
        '给窗口变量赋值
        If Vars("窗口传递参数数字") = 0 Then
            MessageBox.Show("参数错误！")
            e.Form.Close()
        Else
            e.Form.Controls("dormId").Value = Vars("窗口传递参数数字")
        End If
    End Sub
    Sub AVisOIvtjhqqu3Z4m(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
    Sub AFCIjWqfslEI5KNvi(ByVal e As Foxtable.ControlEventArgs)
        ' Starting with 1=1 lets each optional condition be appended with a leading and.
        Dim 筛选条件 As String = "1=1 "
        If e.Form.Controls("textBox1").Text <> "" Then
            筛选条件 += "and (realname like '%" & e.Form.Controls("textBox1").Text.Replace("'", "''") & "%' or hospital like '%" & e.Form.Controls("textBox1").Text.Replace("'", "''") & "%' ) "
        End If
        If e.Form.Controls("comboBox1").Value <> "" Then
            筛选条件 += "and settleType='" & e.Form.Controls("comboBox1").Value & "' "
        End If
        '筛选数据表的值
        Tables(e.Form.Name & "_Table1").Filter = 筛选条件
    End Sub
End Module
