Option Compare Text
Imports System.Math
Imports Foxtable

Public Module UserCode

Public Sub Click(ByVal e As RowColEventArgs)
    ' Detail table is named after the form, e.g. Form1 filters Form1_Table1.
    ' Doubled quotes keep a name with an apostrophe inside the filter's literal.
    Tables(e.Form.Name & "_Table1").Filter = "managerStaffName='" & Replace(e.Table.Current("managerStaffName") & "", "'", "''") & "' and status='" & Replace(e.Table.Current("status") & "", "'", "''") & "' "
End Sub
End Module
