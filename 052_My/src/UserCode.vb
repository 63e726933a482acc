' Foxtable form event handlers: changing rows moves the employee table to the matching row, a
' double-click opens a form, and a click reloads Table3 filtered by the current employee number.
Option Compare Text

Imports Foxtable

Public Module UserCode

	Public Sub CurrentChanged(ByVal e As TableEventArgs)
		If Tables("销售模块_市场管理_Table1").Current Is Nothing Then Exit Sub
		Dim r As DataRow = e.Table.Current.DataRow
		Dim index As Integer = Tables("基础档案_员工").FindRow(r)
		If index >= 0 Then
			Tables("基础档案_员工").Position = index
		End If
	End Sub

	Public Sub DoubleClick(ByVal e As RowColEventArgs)
		Forms("销售模块_市场管理_代表信息").Open(Integer.MaxValue, Integer.MaxValue)
	End Sub


	Public Sub Click(ByVal e As RowColEventArgs)
		' Doubled single quotes keep an employee number containing an apostrophe from breaking the
		' filter string.
		Tables("销售模块_市场管理_Table3").DataTable.LoadFilter = " 市场负责员工编号 = '" & (Tables("销售模块_市场管理_Table1").Current("员工编号") & "").Replace("'", "''") & "' "
		Tables("销售模块_市场管理_Table3").DataTable.Load(True, Nothing)

	End Sub

End Module
