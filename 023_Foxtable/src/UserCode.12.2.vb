' Filters the form's Table1 to rows whose 导入品名 or 官方品名 equals TextBox1's text, and clears the
' filter when the box is empty.
Option Compare Text
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub AFXjsj3orQiFfgGAP(ByVal e As Foxtable.ControlEventArgs) '按钮4

        If e.Form.Controls("TextBox1").text = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "  "
        Else '加载选择编码的记录
            ' Single quotes are doubled so they stay inside the quoted value.
            Tables(e.Form.Name & "_Table1").Filter = " 导入品名  = '" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "' or 官方品名  = '" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "'   "
        End If

    End Sub

End Module
