Option Compare Text
Imports System.Math
Imports Foxtable

Public Module UserCode

Public Sub Click(ByVal e As RowColEventArgs)
    ' Detail table is named after the form, e.g. Form1 filters Form1_Table1.
    Tables(e.Form.Name & "_Table1").Filter = "managerStaffName='" & e.Table.Current("managerStaffName") & "' and status='" & e.Table.Current("status") & "' "
End Sub
End Module
