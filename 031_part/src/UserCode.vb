' On double-click, writes the current hospital row's ID and name into a text box, then loads that
' hospital's departments through the "hrnew" connection and refills a combo box with "ID.name"
' entries.
Option Compare Text
Imports Foxtable

Public Module UserCode

'注意：不要修改函数名
Public Sub DoubleClick(e As Foxtable.RowColEventArgs)
'Foxtable.WinForm.TextBox对象控件
Dim txt As Foxtable.WinForm.TextBox = CType(Foxtable.Forms("AssignMarketing").Controls("txtHospital"), Foxtable.WinForm.TextBox)
txt.Value = Tables("AssignMarketing_tbH").Current("ID") & "." & Tables("AssignMarketing_tbH").Current("医院名称")
Dim tmp_ID As String
tmp_ID = CType(Tables("AssignMarketing_tbH").Current("ID"), String)
Dim sc As New SQLCommand
sc.ConnectionName = "hrnew"
' Val yields 0 for a non-numeric ID, so the query then matches hospital number 0.
sc.CommandText ="select _Identify,科室名称 from 基础档案_终端科室 where 终端医院编号 = " & CLng(Val(tmp_ID))
Dim tbK As Foxtable.DataTable = sc.ExecuteReader(False)
'Foxtable.WinForm.ComboBox对象控件
Dim cb As Foxtable.WinForm.ComboBox = CType(Foxtable.Forms("AssignMarketing").Controls("comboK"), Foxtable.WinForm.ComboBox)
' Clearing first keeps departments from the previously chosen hospital out of the list.
cb.Items.Clear()
For Each dr As Foxtable.DataRow In tbK.DataRows
	cb.Items.Add(dr("_Identify") & "." &  dr("科室名称") )
Next

End Sub

End Module
