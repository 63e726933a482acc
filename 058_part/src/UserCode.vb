' Styles grid cells by person data and blocks cell editing and the context menu; Option Compare
' Text makes the column-name tests case-insensitive.
Option Compare Text

Public Module UserCode
#Region " Foxtable 系统定义的代码"

    ' 单元格中绘制(单元格样式)
' 代码类型(DrawCell)
Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
' Each later If can overwrite an earlier style; for example, a number of six characters whose
' category contains "异常" ends with "异常", not "岗前人员".
if (e.Row("人员编号").length > 5 And e.col.name="人员")
  e.style="岗前人员"
end if
if (e.Row("人员类别").contains("异常") And e.col.name="人员")
  e.style="异常"
end if
' Only the first matching colour keyword applies, so a category containing both "粉色" and "黄色" gets
' "粉色".
if (e.Row("人员类别").contains("粉色") And e.col.name="人员")
     e.style="粉色"
     else if (e.Row("人员类别").contains("黄色") And e.col.name="人员")
          e.style="黄色"
          else if (e.Row("人员类别").contains("灰色") And e.col.name="人员")
               e.style="灰色"
               else if (e.Row("人员类别").contains("绿色") And e.col.name="人员")
                    e.style="绿色"
                    else if (e.Row("人员类别").contains("蓝色") And e.col.name="人员")
                         e.style="蓝色"
                         else if (e.Row("人员类别").contains("橙红") And e.col.name="人员")
                              e.style="橙红"
                              else if (e.Row("人员类别").contains("大红") And e.col.name="人员")
                                   e.style="大红"
end if  
' Whole-row styles skip the four listed columns, and "经理组长" wins over "协调代表".
if (e.row("岗位类别").contains("经理组长") and e.col.name<>"省份" and e.col.name<>"经理" and e.col.name<>"区域" and e.col.name<>"人员")
e.style="整行橙"
elseif (e.row("岗位类别").contains("协调代表") and e.col.name<>"省份" and e.col.name<>"经理" and e.col.name<>"区域" and e.col.name<>"人员")
e.style="整行深黄"
End if
End Sub

' 代码类型(PrepareEdit)
Public Sub PrepareEdit(ByVal e As Foxtable.RowColEventArgs)
' Cancelling here stops editing in every cell.
e.Cancel=True
End Sub

' 代码类型(BeforeShowContextMenu)
Public Sub BeforeShowContextMenu(ByVal e As Foxtable.BeforeShowContextMenuEventArgs)
e.Cancel=True
End Sub


#End Region
End Module
