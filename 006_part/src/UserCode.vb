' Reloads the form's second table with rows tied to the first table's current employee.
Option Compare Text
Imports Foxtable
Imports System.Data.OleDb

Public Module UserCode
	Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        ' Doubled quotes stop an apostrophe from ending the filter literal.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = " 市场负责员工编号 = '" & Replace(Tables(e.Form.Name & "_Table1").Current("员工编号") & "", "'", "''") & "' "
        Tables(e.Form.Name & "_Table2").DataTable.Load()
	End Sub

End Module
