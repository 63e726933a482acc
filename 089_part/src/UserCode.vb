' Copies the double-clicked row's cCusCode and cCusName into the open form named in 来源窗口, then
' closes this form.
Option Compare Text
Imports Foxtable

Public Module UserCode
Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
Dim FormName As String = e.Form.Controls("来源窗口").text
If Forms(FormName).Opened Then
Forms(FormName).Controls("cCusCode").text=e.Row("cCusCode")
Forms(FormName).Controls("cCusName").text=e.Row("cCusName")
Else
msgbox("系统错误")
' Skips the close, so this form stays open on failure.
Exit Sub 
End If
e.Form.Close 
End Sub
End Module
