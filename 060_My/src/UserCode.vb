' Foxtable event handlers for one grid. DrawCell picks a named cell style from the column and the
' row's value. AfterLoad filters and sorts a companion table, then writes a readable quantity text
' into each loaded row. MouseLeaveCell hides the table tooltip. Option Compare Text makes the
' string comparisons case-insensitive.
Option Compare Text
Imports Foxtable

Public Module UserCode

    '事件说明：DrawCell：单元格自定义绘制
    '注意！请不要尝试用此方法计算表格的合计、平均等统计信息，需要统计请在中间表用自定义汇总
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If e.Col.name = "cInvName" Then '物料精度限定绘制
            e.Style = "名称"

        ElseIf e.Col.name = "cInvNum" Then  '物料数量精度限定绘制
            e.Style = "数量"
        ElseIf e.Col.name = "alarmValue" Then  '警戒值精度限定
            e.Style = "警戒值"
        ElseIf e.Col.name = "enabledDate" Then  '有效日制单元格绘制
            ' Dates on or before 2000-01-01 count as unset, so only later dates before today are
            ' styled 过期.
            If (e.Row(e.Col.Name) > New Date(2000, 1, 1)) And (e.Row(e.Col.Name) < Now.Date) Then
                e.Style = "过期"
            End If
        ElseIf e.Col.name = "beBatch" Then
            If e.Row(e.Col.Name) = "是" Then
                e.Style = "批次相关"
            End If
        ElseIf e.Col.name = "inspectionStatus" Then
            If e.Row(e.Col.name) = "待验" Then
                e.Style = "待验未放行"
            End If
            If e.Row(e.Col.name) = "合格" Then
                e.Style = "合格已放行"
            End If
            If e.Row(e.Col.name) = "不合格" Then
                e.Style = "不合格不放行"
            End If
        End If

        ' This check runs after the column checks, so an idle row's cInvName cell gets 闲置 instead
        ' of 名称.
        If e.Table.DataTable.Datacols.Contains("闲置校验") Then
            If e.Row("闲置校验") = "闲置" Then
                If e.Col.Name = "cInvName" Then
                    e.Style = "闲置"
                End If
            End If

        End If

    End Sub

    Public Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)

        Dim dtCheck As Foxtable.Table
        ' A table named after the form plus "_Table2" must exist.
        dtCheck = Tables(e.Form.Name & "_Table2")
        dtCheck.Filter = "cInvNum > 0"
        dtCheck.Sort = "cInvName"

        Dim invId As Integer
        Dim invUnit2 As String
        Dim invUnit2Num As Integer

        For Each dr As Foxtable.DataRow In e.Datatable.DataRows
            invId = CInt(dr("cInvId"))
            invUnit2Num = CInt(dr("cInvUnit2Num"))
            invUnit2 = CStr(dr("cInvUnit2"))
            If invUnit2Num > 0 Then
                ' For example, cInvNum2 = 25 and cInvUnit2Num = 12 give a floor of 2 and a
                ' remainder of 1.
                Dim invFloor As Integer = Math.Floor(dr("cInvNum2") / invUnit2Num)
                Dim invNum2Re As Double = dr("cInvNum2") - invFloor * invUnit2Num
                dr("数量解析") = CStr(invFloor) & dr("cInvUnit") & CStr(invNum2Re) & invUnit2
            Else
                ' With a zero or negative ratio there is no split, so cInvNum is shown with
                ' cInvUnit.
                dr("数量解析") = dr("cInvNum") & dr("cInvUnit")
            End If
        Next

    End Sub

    Public Sub MouseLeaveCell(ByVal e As Foxtable.RowColEventArgs)
        e.Table.HideToolTip()
    End Sub

End Module
