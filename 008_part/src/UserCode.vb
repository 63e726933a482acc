' Event handlers for a Foxtable form's table: DrawCell picks a cell style from row flags and sales
' figures, while AfterLoad and DataRowDeleted write three column totals into form controls. Option
' Compare Text makes "=" string tests such as isNew = "是" case-insensitive.
Option Compare Text

Public Module UserCode

#Region "0609_移动"

    Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)

        ' Later style assignments overwrite earlier ones, so a row that is both unmarked and new
        ' ends up styled 新开发.
        If e.Row("beMarked") = 0 Then
            e.Style = "直接主管新增"
        End If

        If e.Row("remarks").contains("【新开发】") Or e.Row("isNew") = "是" Then
            e.Style = "新开发"

        End If
        '设置颜色背景
        If e.Col.Name = "salesTotal" AndAlso (e.Row("salesTotal") <> 0 And _
            e.Row("hospital_formerActualSales") <> 0) AndAlso e.Row("salesTotal") <= e.Row("hospital_formerActualSales") * 1.2 Then
            ' The style applies only to the salesTotal cell when both figures are nonzero. For
            ' example, with a former actual of 100, a total of 120 is within 100 × 1.2 and gets
            ' flagged, while 121 does not.
            e.Style = "销量不达标"
        End If


    End Sub


    Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)
        ' Null cells are filtered out before summing.
        e.Form.Controls("去年计划总数").value = e.DataTable.Compute("Sum(hospital_formerPlanSales)", "hospital_formerPlanSales is not null")
        e.Form.Controls("去年预估总数").value = e.DataTable.Compute("Sum(hospital_formerActualSales)", "hospital_formerActualSales is not null")
        e.Form.Controls("今年计划总数").value = e.DataTable.Compute("Sum(salesTotal)", "salesTotal is not null")

    End Sub

    Sub ValidateEdit(ByVal e As Foxtable.ValidateEditEventArgs)

    End Sub


    ''' <summary>
    ''' 更新各种统计数字
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Sub DataRowDeleted(ByVal e As Foxtable.DataRowEventArgs)
        ' These are the same three sums as AfterLoad, recomputed so the totals drop the deleted
        ' row.
        e.Form.Controls("今年计划总数").value = e.DataTable.Compute("Sum(salesTotal)", "salesTotal is not null")
        e.Form.Controls("去年预估总数").value = e.DataTable.Compute("Sum(hospital_formerActualSales)", "hospital_formerActualSales is not null")
        e.Form.Controls("去年计划总数").value = e.DataTable.Compute("Sum(hospital_formerPlanSales)", "hospital_formerPlanSales is not null")

    End Sub


    ''' <summary>
    ''' 获取当前点击的列，被窗口中的变量选择变量引用
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Sub Click(ByVal e As Foxtable.RowColEventArgs)
        e.Form.Controls("channelRow").Value = e.Col.Name
    End Sub

    ''' <summary>
    ''' 禁止单元格右键菜单
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Sub BeforeShowContextMenu(ByVal e As Foxtable.BeforeShowContextMenuEventArgs)
        e.Cancel = True
    End Sub

#End Region

End Module
