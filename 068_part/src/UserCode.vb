' Handles grid events for the table. DrawCell picks a named style for a cell from that cell's
' value or from the row's changeType and belongedCompanyArea text. DoubleClick on a status cell
' marked "待处理" stores the row id in Vars and opens the matching processing form. PrepareEdit and
' AfterEdit do nothing. Option Compare Text makes the = comparisons here text-based, but the
' Contains checks are unaffected.
Option Compare Text

Imports Foxtable
Imports Foxtable.Events
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Module UserCode
	Public Sub DrawCell(ByVal e As DrawCellEventArgs)
		' Other status values keep the grid's default style.
		If e.Col.Name = "statusSS" Or e.Col.Name = "statusAF" Then
			If e.Row(e.Col.Name) = "无需操作" Then
				e.Style = "不明显"
			ElseIf e.Row(e.Col.Name) = "已操作" Then
				e.Style = "已操作"
			End If
		ElseIf e.Col.Name = "入职日期" Then
			If e.Row("changeType").contains("新") Then
				e.Style = "明显"
			End If
		ElseIf e.Col.Name = "离职日期" Then
			If e.Row("changeType").contains("离职") Then
				e.Style = "明显"
			End If
		ElseIf e.Col.Name = "changeType" Then
			If e.Row(e.Col.Name).contains("增员") Then
				e.Style = "增员"
			ElseIf e.Row(e.Col.Name).contains("减员") Then
				e.Style = "减员"
			End If
		ElseIf e.Col.Name = "SS_basic" Then
			If e.Row("changeType").contains("减员") Then
				e.Style = "不明显"
			End If
		ElseIf e.Col.Name = "SS_basic_medical" Then
			' Rows from "上海" are dimmed whatever their changeType is.
			If e.Row("belongedCompanyArea").contains("上海") Then
				e.Style = "不明显"
			Else
				If e.Row("changeType").contains("减员") Then
					e.Style = "不明显"
				End If
			End If
		ElseIf e.Col.Name = "AF_basic" Then
			If e.Row("changeType").contains("减员") Then
				e.Style = "不明显"
			End If
		End If
	End Sub

	Public Sub PrepareEdit(ByVal e As RowColEventArgs)

	End Sub

	Public Sub AfterEdit(ByVal e As RowColEventArgs)

	End Sub
	Public Sub DoubleClick(ByVal e As RowColEventArgs)
		If e.Col.Name = "statusSS" Then
			If e.Row(e.Col.Name) = "待处理" Then
				' The id is stored before Show, so the form can read it from Vars when it opens.
				Vars("窗口传递参数数字") = e.Row("id")
				Forms("薪资模块_社保处理").Show(System.Int32.MaxValue, System.Int32.MaxValue)
			End If
		ElseIf e.Col.Name = "statusAF" Then
			If e.Row(e.Col.Name) = "待处理" Then
				Vars("窗口传递参数数字") = e.Row("id")
				Forms("薪资模块_公积金处理").Show(System.Int32.MaxValue, System.Int32.MaxValue)
			End If
		End If

	End Sub

End Module
