' Reloads the form's salesperson table for the province and coordinator currently selected in two
' other tables, shows only active staff, and blanks two dependent tables.
Option Compare Text

Imports Foxtable

Public Module UserCode

    Public Sub Click(ByVal e As Foxtable.RowColEventArgs)

        e.Form.Controls("屏蔽离职销售员").Checked = True
        ' Appending "" turns a null selection into an empty string, and doubling single quotes
        ' keeps names with apostrophes from breaking the filter.
        Tables(e.Form.Name & "_Table33").DataTable.LoadFilter = " 省份 = '" & (Tables(e.Form.Name & "_Table22").Current("省份") & "").Replace("'", "''") & "' And 职员身份='销售'  and 协调人员 = '" & (Tables(e.Form.Name & "_Table11").Current("员工姓名") & "").Replace("'", "''") & "' "
        Tables(e.Form.Name & "_Table33").DataTable.Load(True, Nothing)
        Tables(e.Form.Name & "_Table33").Filter = "雇佣状态= '在职' "
        ' Filtering on a null id shows only rows without an id, hiding any stale detail rows.
        Tables(e.Form.Name & "_Table44").Filter = "id is null"
        Tables(e.Form.Name & "_Table66").Filter = "id is null"

    End Sub

End Module
