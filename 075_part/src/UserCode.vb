' Handles three Foxtable events for a staff grid: it styles cells by job title, opens one of two
' forms on double-click depending on the column, and on click reloads eight related tables on the
' same form. Each of those tables is filtered by the clicked row's employee number.
Option Compare Text
Imports Foxtable 

Public Module UserCode


   
'此过程仅适用于Foxtable(狐表)软件,请不要修改此过程的名称和参数! 
Public  Sub DrawCell(e As Foxtable.DrawCellEventArgs)  
     ' Order decides ties, so a title containing both 经理 and 组长 gets the 经理 style. A title
     ' matching none keeps its current style.
     If e.Row ( "职位").contains( "经理") Then   
           e.Style = "经理"  
      ElseIf e.Row ( "职位").contains( "组长") Then   
           e.Style = "组长"  
       ElseIf e.Row ( "职位").contains( "代表") Then   
          e.Style = "代表"  
    End If  
End Sub  

 
 
 
'此过程仅适用于Foxtable(狐表)软件,请不要修改此过程的名称和参数! 
Public  Sub DoubleClick(e As Foxtable.RowColEventArgs)  
' Every column except 人员备注 opens the department-change form.
Select Case e.Col.Name   
  	Case "人员备注"   
  		Forms("管理模块_全国市场人员管理_人员备注").Open()  
  	Case Else  
    	Forms("管理模块_全国市场人员管理_变更部门").Open()  
End Select  
End Sub  
 
'此过程仅适用于Foxtable(狐表)软件,请不要修改此过程的名称和参数! 
Public  Sub Click(e As Foxtable.RowColEventArgs)  
' Appending "" turns a null cell into an empty string. Doubling single quotes keeps the value
' inside the quoted filter literal.
Dim employeeId As String = Replace(e.Row("员工编号") & "", "'", "''")
' Each table is found by the form name plus a suffix. Its filter is set before Load, so the load
' uses it.
Tables(e.Form.Name &"_Table2").DataTable.LoadFilter=" 代表工号 ='" & employeeId & "'  "  
Tables(e.Form.Name &"_Table2").DataTable.Load() 
Tables(e.Form.Name &"_Table3").DataTable.LoadFilter=" 代表工号 ='" & employeeId & "'  "  
Tables(e.Form.Name &"_Table3").DataTable.Load() 

' The filter column varies by table, so each line names the column that holds the employee number
' there.
Tables(e.Form.Name &"_Table4").DataTable.LoadFilter=" 市场负责员工编号 ='" & employeeId & "'  "  
Tables(e.Form.Name &"_Table4").DataTable.Load() 
Tables(e.Form.Name &"_Table5").DataTable.LoadFilter=" 负责员工编号 ='" & employeeId & "'  "  
Tables(e.Form.Name &"_Table5").DataTable.Load() 
Tables(e.Form.Name &"_Table6").DataTable.LoadFilter=" 员工编号 ='" & employeeId & "'  "  
Tables(e.Form.Name &"_Table6").DataTable.Load() 
Tables(e.Form.Name &"_Table9").DataTable.LoadFilter=" 员工编号 ='" & employeeId & "'  "  
Tables(e.Form.Name &"_Table9").DataTable.Load() 
Tables(e.Form.Name &"_Table7").DataTable.LoadFilter=" 员工编号 ='" & employeeId & "'  "  
Tables(e.Form.Name &"_Table7").DataTable.Load() 
Tables(e.Form.Name &"_Table8").DataTable.LoadFilter=" 代表工号 ='" & employeeId & "'  "  
Tables(e.Form.Name &"_Table8").DataTable.Load() 
End Sub  

End Module
