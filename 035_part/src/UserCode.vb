' Event handlers for a Foxtable form: they colour cells by a row's 分配状态 text, set the current-row
' highlight and list mode on the form's "_table4" table, and open a fixed form on double-click.
Imports System.Drawing
Imports Foxtable

Public Module UserCode

    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        ' Checks run in order, so text containing several keywords takes the first match's style;
        ' text with none leaves e.Style unchanged.
        If e.Row("分配状态").contains("已分配") Then
            e.Style = "已分配"
        ElseIf e.Row("分配状态").contains("待分配") Then
            e.Style = "待分配"
        ElseIf e.Row("分配状态").contains("临时代管") Then
            e.Style = "临时代管"
        End If

    End Sub

    Public Sub CurrentChanged(ByVal e As Foxtable.TableEventArgs)
        ' The table is found by the form's name plus "_table4".
        Tables(e.Form.Name & "_table4").DataTable.SysStyles("CurrentRow").BackColor = Color.SkyBlue
        Tables(e.Form.Name & "_table4").ListMode = True
    End Sub


    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        ' Opens the same form whichever cell was double-clicked.
        Forms("管理模块_全国市场人员管理_市场备注").Open
    End Sub
End Module
