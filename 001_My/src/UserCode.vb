' Handles grid mouse events. A double-click chooses an action by column name and opens an edit or
' view form; for 职位 it first fills the showSaler HTML template with the current employee's name. A
' single click reloads the form's _Table3, filtered by the clicked row's employee number.
Option Compare Text

Imports System.IO
Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Events
Imports Foxtable.Printing

Namespace My
	Partial Friend Class MyApplication
	End Class
End Namespace

Public Module UserCode
    Sub DoubleClick(e as Foxtable.RowColEventArgs)

        Select e.Col.Name

              Case "部门代码" 
				Vars("V编号传递1")=e.Row("_Identify")
				Forms("销售协调销售架构管理编辑人员架构").Open(Integer.MaxValue,Integer.MaxValue)
              Case "职位" 
		Dim path As String = ProjectPath + "Attachments/showSaler"

				Dim str As String = FileSys.ReadAllText(path)
				Dim content as String
				
				content ="员工姓名:" & Tables("销售协调销售架构管理_Table1").Current("员工姓名")&"</br>"
				For i As Integer = 1 To 100
					content = content & "测试" & i & "</br>"
				Next
				
				' Writing to path & ".htm" leaves the template's placeholder intact for the next
				' double-click.
				str = str.Replace("/*正文内容*/", content)
				
				FileSys.WriteAllText(path & ".htm", str, False)
				
				

				Forms("销售协调销售架构管理查看人员记录").Open(Integer.MaxValue,Integer.MaxValue)
              Case "员工姓名" 
				Vars("V编号传递1")=e.Row("_Identify")
				Forms("销售协调销售架构管理编辑人员信息").Open(Integer.MaxValue,Integer.MaxValue)
        End Select
    End Sub
    Sub Click(e as Foxtable.RowColEventArgs)
		' Doubling single quotes keeps the employee number inside the quoted filter literal.
		Tables(e.Form.Name+"_Table3").DataTable.LoadFilter="c.员工编号 ='"&Convert.ToString(e.Row("员工编号")).Replace("'", "''")&"'  "
		Tables(e.Form.Name+"_Table3").DataTable.Load(True, Nothing)
   End Sub
End Module
