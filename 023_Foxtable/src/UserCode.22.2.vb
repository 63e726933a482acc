' One handler loads the first page of 基础档案_快递管理 and writes a page indicator into TextBox1. The
' other filters Table1 and Table2 by TextBox1's text. Option Compare Text makes this file's VB
' string comparisons case-insensitive.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub A9rZpYBJzr4WObVPV(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.DataTable = DataTables("基础档案_快递管理")
        ' LoadPage 0 is the first page, which the indicator shows as 1; with five pages it reads
        ' 【1/5】.
        dt.LoadPage = 0
        dt.Load()
        e.Form.Controls("TextBox1").Value = "【" & 1 & "/" & dt.TotalPages & "】"
        dt = nothing 
    End Sub


    '请将宏挂接到文本框(textbox)的值改变事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象
    Public Sub Asf4a3goCfPXHwtQ3(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("TextBox1").text <> "" Then
            ' A row matches when 员工编号, 员工姓名 or 卡号 contains the text. Quotes are doubled so each
            ' pattern stays one literal.
            Tables(e.Form.Name & "_Table1").Filter = " 员工编号 like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 员工姓名 like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 卡号 like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  "
            Tables(e.Form.Name & "_Table2").Filter = " 员工编号 like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 员工姓名 like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 卡号 like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  "
        Else
            ' Empty text clears both filters, so every loaded row shows.
            Tables(e.Form.Name & "_Table1").Filter = ""
            Tables(e.Form.Name & "_Table2").Filter = ""
        End If
    End Sub

End Module
