' Colours and annotates grid cells of device readings using limit rows from a companion table
' named after the form plus "_Table2". DrawCell and MouseEnterCell both look up the first enabled
' limit row matching the row's device_id and the cell's column. DrawCell styles the cell against
' that row's range, and MouseEnterCell shows the range as a tooltip. DoubleClick hands the
' device_id to a detail window through a shared variable.
Option Compare Text

Imports Foxtable

Public Module UserCode

	' 编写事件处理程序
	Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
		' Columns that have limits; MouseEnterCell keeps an identical list, so the two must change
		' together.
		Dim list(15) As String
		list(0) = "ua"
		list(1) = "ub"
		list(2) = "uc"
		list(3) = "ia"
		list(4) = "ib"
		list(5) = "ic"
		list(6) = "pa"
		list(7) = "pb"
		list(8) = "pc"
		list(9) = "tp"
		list(10) = "e"
		list(11) = "te"
		list(12) = "ra"
		list(13) = "rb"
		list(14) = "rc"
		list(15) = "tr"
		Dim rangeList As New List(Of String)
		rangeList.AddRange(list)

		If rangeList.Contains(e.Col.Name) Then
			Dim colName As String = e.Col.Name

			Dim dt As Foxtable.Table
			dt = Tables(e.Form.Name & "_Table2")
			' Single quotes in device_id are doubled to keep the filter valid; colName needs no
			' escaping because it matched the fixed list.
			Dim expression As String = "enable = 1 and device_id ='" & Replace(e.Row("device_id") & "", "'", "''") & "' and data_col ='" & colName & "'"
			Dim index As Integer = dt.FindRow(expression)
			' No enabled limit row means the cell keeps its default style.
			If index = -1 Then
				Exit Sub
			End If
			Dim rangeRow As Foxtable.Row = Tables(e.Form.Name & "_Table2").Rows(index)

			' Both bounds are inclusive: with min 10 and max 20, a value of 20 is 正常 and 20.1 is
			' 异常.
			If e.Row(e.Col.Name) >= rangeRow("data_min") And e.Row(e.Col.Name) <= rangeRow("data_max") Then
				e.Style = "正常"
			Else
				e.Style = "异常"
			End If
		ElseIf e.Col.Name = "time" Then
			' Readings older than 20 minutes are flagged; newer ones keep their style.
			If e.Row(e.Col.Name) < Now.AddMinutes(-20) Then
				e.Style = "异常"
			End If
		End If
	End Sub

	Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
		Dim device_id As String = CStr(e.Row.Item("device_id"))
		' The id is passed through this shared variable rather than as an argument, so it is set
		' before the window opens.
		Vars.Var("窗口传递参数文本") = device_id
		Functions.Execute("打开窗口通用方法", "生产_电力监控_明细", 1)
	End Sub

	Public Sub MouseEnterCell(ByVal e As Foxtable.RowColEventArgs)
		Dim list(15) As String
		list(0) = "ua"
		list(1) = "ub"
		list(2) = "uc"
		list(3) = "ia"
		list(4) = "ib"
		list(5) = "ic"
		list(6) = "pa"
		list(7) = "pb"
		list(8) = "pc"
		list(9) = "tp"
		list(10) = "e"
		list(11) = "te"
		list(12) = "ra"
		list(13) = "rb"
		list(14) = "rc"
		list(15) = "tr"
		Dim rangeList As New List(Of String)
		rangeList.AddRange(list)
		If rangeList.Contains(e.Col.Name) Then
			Dim colName As String = e.Col.Name

			Dim dt As Foxtable.Table
			dt = Tables(e.Form.Name & "_Table2")
			Dim expression As String = "enable = 1 and device_id ='" & Replace(e.Row("device_id") & "", "'", "''") & "' and data_col ='" & colName & "'"
			Dim index As Integer = dt.FindRow(expression)
			If index = -1 Then
				Exit Sub
			End If
			Dim rangeRow As Foxtable.Row = Tables(e.Form.Name & "_Table2").Rows(index)
			' Shows the limits as, for example, "10--20".
			e.Table.ShowToolTip(rangeRow("data_min") & "--" & rangeRow("data_max"), e.Row, e.Col, 1500)
		End If
	End Sub
End Module
