' Shows the current row's permission tag, such as 【A_B_C_D】 from group A, module B, window C and
' permission D, then reloads the second table with in-service employees holding it.
Option Compare Text

Imports Foxtable

Public Module UserCode
Public Sub CurrentChanged(ByVal e As Foxtable.TableEventArgs)
	' With no current row, the label and second table keep their previous contents.
	If Tables(e.Form.Name & "_table1").Current Is Nothing Then Return
	Dim realGroup as String = "【" & Tables(e.Form.Name & "_table1").Current("分组") & "_" & Tables(e.Form.Name & "_table1").Current("模块") & "_" & Tables(e.Form.Name & "_table1").Current("窗口") & "_" & Tables(e.Form.Name & "_table1").Current("权限") & "】"
	e.Form.Controls("当前权限").text = realGroup
	' Doubling single quotes keeps the tag inside the SQL literal; the surrounding % wildcards
	' match it anywhere within 授权.
	Tables(e.Form.Name & "_table2").DataTable.LoadFilter = " 授权 like '%" & realGroup.Replace("'", "''") & "%' and 雇佣状态 = '在职'"
	Tables(e.Form.Name & "_table2").DataTable.Load(True, Nothing)
End Sub
End Module
