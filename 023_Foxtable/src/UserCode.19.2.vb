' Reloads Table1 for the chosen year and month and adds a per-staff 数量 count. It then checks for
' duplicate salary changes, rebuilds two company lists and clicks button13.
Imports Foxtable

Partial Public Module UserCode

    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub APHL0PkHOimR3IXMB(ByVal e As Foxtable.ControlEventArgs)
        Dim intYear As Integer = e.Form.Controls("year").value
        Dim intMonth As Integer = e.Form.Controls("month").value
        ' Loads only rows with beDel = 0 for that year and month; the integer values need no
        ' quoting.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.beDel = 0 and a.belongedYear = " & intYear & " and a.belongedMonth = " & intMonth
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
        ' The 数量 column is added only on the first load, and later reloads reuse it.
        If Tables(e.Form.Name & "_Table1").Cols.Contains("数量") Then

        Else
            Tables(e.Form.Name & "_Table1").DataTable.DataCols.Add("数量", GetType(Int32))
        End If
        For Each r As Row In Tables(e.Form.Name & "_Table1").Rows
            ' Counts the loaded rows that share this staffId, excluding 已作废. For example, three
            ' non-voided rows for one staffId each get 3.
            r("数量") = Tables(e.Form.Name & "_Table1").Compute("count(staffId)", "staffId ='" & r("staffId") & "' and status<> '已作废'")
        Next
        Functions.Execute("验证是否有重复薪资变更", intYear, intMonth)

        ' 全部 is placed ahead of the column's distinct values as the first choice.
        e.Form.Controls("formerCompany").comboList = "全部|" & Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("formerCompany", "", "")
        e.Form.Controls("company").comboList = "全部|" & Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("company", "", "")

        e.Form.Controls("button13").performClick()
    End Sub

End Module
