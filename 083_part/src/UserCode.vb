' On a row click, shows the current employee's name and checks each permission item whose
' bracketed key occurs in that employee's 授权 text.
Option Compare Text
Imports Foxtable

Public Module UserCode
	Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
		e.Form.Controls("待授权人员").text = Tables(e.Form.Name & "_Table3").Current("员工姓名")


		'勾选权限
		Dim cbl As WinForm.CheckedListBox
		Dim str As String
		cbl = CType(e.Form.Controls("CheckedListBox1"), WinForm.CheckedListBox)
		For i As Integer = 0 To cbl.Items.Count - 1
			' Item i is paired with row i of _table1, so both must keep the same order.
			str = "【" & Tables(e.Form.Name & "_table1").Rows(i)("分组") & "_" & _
			Tables(e.Form.Name & "_table1").Rows(i)("模块") & "_" & _
			Tables(e.Form.Name & "_table1").Rows(i)("窗口") & "_" & _
			Tables(e.Form.Name & "_table1").Rows(i)("权限") & "】"


			If Tables(e.Form.Name & "_table3").Current("授权").contains(str) Then
				cbl.SetItemChecked(i, True)
			Else
				' Explicit unchecking clears marks left from a previously clicked employee.
				cbl.SetItemChecked(i, False)
			End If
		Next


	End Sub

End Module
