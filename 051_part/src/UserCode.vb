' Copies the double-clicked row's id, match name, province and city into another open form's
' controls, then closes the current form.
Option Compare Text
Imports Foxtable

Public Module UserCode '模块的名称可以修改,但不要更改Public属性
Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs) '这里实现事件功能
    dim id As Integer=e.Row("id")
    dim matchName As String=e.Row("匹配名称")
    dim province As String=e.Row("省份")
    dim city As String=e.Row("城市")
    
    ' The parameter text must contain a "|"; the part after the first "|" names the target form,
    ' so "a|FormB" gives "FormB".
    dim tmpFormName As String = e.Form.Controls("窗口传递参数文本").text.split("|")(1)
    
    Forms(tmpFormName).Controls("matchId").value=id
    Forms(tmpFormName).Controls("matchName").text=matchName
    Forms(tmpFormName).Controls("province").text=province
    Forms(tmpFormName).Controls("city").text=city
    
    
    e.Form.Close()
End Sub

End Module '模块的结尾,请不要删除
