' Copies the current row of this form's "_Table1" grid into the 基础工具快递新增 form when a row is
' double-clicked, then closes this picking form.
Option Compare Text

Imports Foxtable
Imports Foxtable.Form
Imports Foxtable.WinForm

Public Module UserCode
    '请将此模块中的代码拷贝到宿主表中
    Public Sub DoubleClick(e As RowColEventArgs)
        Forms("基础工具快递新增").Controls("收件人").text = Tables(e.Form.Name & "_Table1").current("员工姓名")
        ' Joins both phones with "/", so "123" and "456" give "123/456".
        Forms("基础工具快递新增").Controls("收件人联系电话").text = Tables(e.Form.Name & "_Table1").current("公司电话") & "/" & Tables(e.Form.Name & "_Table1").current("通讯电话")
        Forms("基础工具快递新增").Controls("区域").text = Tables(e.Form.Name & "_Table1").current("部门分组")
        Forms("基础工具快递新增").Controls("收件人工号").text = Tables(e.Form.Name & "_Table1").current("员工编号")
        Dim Combo As ComboBox = Forms("基础工具快递新增").Controls("收件地址")
        ' Offers both stored addresses as the combo's two choices.
        Combo.ComboList = Tables(e.Form.Name & "_Table1").current("通讯地址") & "|" & Tables(e.Form.Name & "_Table1").current("快递地址")


        ' Closes only after every field is copied.
        e.Form.Close


    End Sub

End Module
