' Handles table events for forms: it highlights the current row of the form's "_Table1" table,
' opens the waybill form matching a row's courier on double-click, and shows the row's sender note
' as a tooltip on click.
Option Compare Text
Imports Foxtable

Public Module UserCode

   Public Sub CurrentChanged(ByVal e As TableEventArgs)
      '将当前行设为天蓝色，这需要打开列表模式
      Tables(e.Form.Name & "_Table1").DataTable.SysStyles("CurrentRow").BackColor = Color.SkyBlue
      Tables(e.Form.Name & "_Table1").ListMode = True
   End Sub

   Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
      ' 双击时 按快递公司打开对应的快递单窗体
      Dim str As Object = e.Row("快递公司")
      ' Because Option Compare Text is set, these courier-name matches ignore letter case.
      If str = "顺丰快递" Then
         Forms("基础工具顺丰快递单").Open(Integer.MaxValue, Integer.MaxValue)
      ElseIf str = "平邮" Then
         Forms("基础工具平邮快递单").Open(Integer.MaxValue, Integer.MaxValue)
      ElseIf str = "申通快递" Then
         Forms("基础工具申通快递单").Open(Integer.MaxValue, Integer.MaxValue)
      Else
         MessageBox.Show("不可识别的快递公司类型!")
      End If
   End Sub

   Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
      ' 单击时 显示“寄件备注”
      e.Table.ShowToolTip(CType(e.Row("寄件备注"), String), e.Row, e.Col, 20000)
   End Sub
End Module
