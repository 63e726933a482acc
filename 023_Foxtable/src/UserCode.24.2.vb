' Adds a row to 基础工具快递选择商务收件人_Table1 and copies the seven recipient fields from controls of the
' same names. It then saves only that row and closes the form.
Imports Foxtable
Partial Public Module UserCode
    Sub A8Gz89zc3GYhVGr28(ByVal e As Foxtable.ControlEventArgs)
        ' AddNew makes the new row current, which every following Current assignment relies on.
        Tables("基础工具快递选择商务收件人_Table1").AddNew()
        Tables("基础工具快递选择商务收件人_Table1").Current("区域") = e.Form.Controls("区域").text
        Tables("基础工具快递选择商务收件人_Table1").Current("单位名称") = e.Form.Controls("单位名称").text
        Tables("基础工具快递选择商务收件人_Table1").Current("联系人") = e.Form.Controls("联系人").text
        Tables("基础工具快递选择商务收件人_Table1").Current("联系电话") = e.Form.Controls("联系电话").text
        Tables("基础工具快递选择商务收件人_Table1").Current("手机") = e.Form.Controls("手机").text
        Tables("基础工具快递选择商务收件人_Table1").Current("地址") = e.Form.Controls("地址").text
        Tables("基础工具快递选择商务收件人_Table1").Current("备注") = e.Form.Controls("备注").text
        Tables("基础工具快递选择商务收件人_Table1").Current.Save()
        e.Form.Close()
    End Sub
End Module
