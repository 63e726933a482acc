' Keeps the department and hospital tables, and a second task table, in step with the user's
' current row. CurrentChanged moves the department table to the matching row, then reloads the
' hospital table filtered to the current hospital before locating it. Click reloads the second
' table by the first table's hospital and department.
Option Compare Text

Imports Foxtable

Public Module UserCode

	''' <summary>
	''' Doubles single quotes so a value fits inside a quoted filter literal; concatenating with ""
	''' turns Nothing into an empty string.
	''' </summary>
	Private Function QuoteText(ByVal value As Object) As String
		Return Replace("" & value, "'", "''")
	End Function

	Sub CurrentChanged(ByVal e As Foxtable.TableEventArgs)
		If e.Table.Current Is Nothing Then Return

		Dim R0 As Foxtable.DataRow
		Dim R1 As Foxtable.DataRow

		'科室
		R0 = DataTables("基础档案_终端科室").Find(" [终端医院名称] = '" & QuoteText(e.Table.Current("终端医院名称")) & "' and [科室名称] = '" & QuoteText(e.Table.Current("科室名称")) & "'   ", "", 0)
		If R0 IsNot Nothing Then
			' A negative index means the row is not shown in the table, so the position is left
			' unchanged.
			Dim index As Integer = Tables("基础档案_终端科室").FindRow(R0)
			If index >= 0 Then
				Tables("基础档案_终端科室").Position = index
			End If
		End If
		'医院
		DataTables("基础档案_终端医院").LoadFilter = ("[终端医院名称] = '" & QuoteText(e.Table.Current("终端医院名称")) & "'  ")
		' Load runs after LoadFilter is set, so the Find below searches only the freshly loaded
		' rows.
		DataTables("基础档案_终端医院").Load(True, Nothing)

		R1 = DataTables("基础档案_终端医院").Find("[终端医院名称] = '" & QuoteText(e.Table.Current("终端医院名称")) & "'  ", "", 0)
		If R1 IsNot Nothing Then
			Dim index As Integer = Tables("基础档案_终端医院").FindRow(R1)
			If index >= 0 Then
				Tables("基础档案_终端医院").Position = index
			End If
		End If

	End Sub

	Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
		Select Case e.Col.Name
			Case "科室名称"
				'终端科室信息子表
				Forms("销售模块_销售工作台_科室信息").Open(Integer.MaxValue, Integer.MaxValue)
			Case "终端医院名称"
				'终端医院信息子表
				Forms("销售模块_销售工作台_医院信息").Open(Integer.MaxValue, Integer.MaxValue)
		End Select
	End Sub

	Sub Click(ByVal e As Foxtable.RowColEventArgs)
		'切换主表查询关联表任务
		Tables("销售模块_销售工作台_Table2").DataTable.LoadFilter = " 终端医院名称 = '" & QuoteText(Tables("销售模块_销售工作台_Table1").Current("终端医院名称")) & "' and  科室名称 = '" & QuoteText(Tables("销售模块_销售工作台_Table1").Current("科室名称")) & "'   "
		Tables("销售模块_销售工作台_Table2").DataTable.Load(True, Nothing)
	End Sub
End Module
