' Copies the double-clicked form's current row from its table (form name plus "_Table1") into the
' fields of form 基础工具快递新增, then closes the picking form.
Option Compare Text
Imports Foxtable

Public Module UserCode
  Sub DoubleClick(e As RowColEventArgs)
Forms("基础工具快递新增").Controls("收件人").text=Tables(e.Form.Name & "_Table1").current("联系人")
' Both numbers are joined with a slash, e.g. "" and "139" give "/139".
Forms("基础工具快递新增").Controls("收件人联系电话").text=Tables(e.Form.Name & "_Table1").current("联系电话") & "/" & Tables(e.Form.Name & "_Table1").current("手机")
Forms("基础工具快递新增").Controls("收件地址").text=Tables(e.Form.Name & "_Table1").current("地址")
Forms("基础工具快递新增").Controls("收件单位").text=Tables(e.Form.Name & "_Table1").current("单位名称")
Forms("基础工具快递新增").Controls("区域").text=Tables(e.Form.Name & "_Table1").current("区域")
Forms("基础工具快递新增").Controls("寄件备注").text=Tables(e.Form.Name & "_Table1").current("备注")
' Closing comes last, after every field has been copied.
e.Form.Close()
End Sub
End Module
