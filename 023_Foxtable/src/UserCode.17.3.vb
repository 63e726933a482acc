' Loads into the form's _table1 the 在职 employees whose labour contract ends in the year and month
' chosen in the 年 and 月 controls, sorted by 员工编号.
Imports Foxtable
Partial Public Module UserCode
    Sub AaGICuJibCgADJtye(ByVal e As Foxtable.ControlEventArgs)
        Dim 年 As Integer = e.Form.Controls("年").value
        Dim 月 As Integer = e.Form.Controls("月").value

        ' Both values are Integers, so they can be joined straight into the filter without
        ' quoting.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(劳动合同到期日期)  = " & 年 & " and  month(劳动合同到期日期)  = " & 月 & " and 雇佣状态 = '在职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()

    End Sub
End Module
