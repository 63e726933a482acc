' Event handlers for a stock table: DrawCell picks a cell style from the column and its value,
' DoubleClick opens related forms, and AfterLoad fills a computed quantity-breakdown column and
' sets column widths. DoubleClick passes parameters to the opened forms through shared Vars
' entries, which it sets before showing each form. Option Compare Text makes every string
' comparison below case-insensitive, for column names and cell values alike.
Option Compare Text
Imports Foxtable

Public Module UserCode

    Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs) '渲染单元格后

        ' Each branch returns once its column matches. For beBatch and inspectionStatus, a value
        ' that matches none of the listed ones keeps its default style.
        If e.Col.Name = "cInvName" Then '物料名称
            e.Style = "名称" '套用风格
            Return
        End If
        If e.Col.Name = "cInvNum" Then '物料数量
            e.Style = "数量" '套用风格
            Return
        End If
        If e.Col.Name = "beBatch" Then '是否批次相关
            If e.Row(e.Col.Name) = "是" Then
                e.Style = "批次相关" '套用风格
            End If
            Return
        End If
        If e.Col.Name = "inspectionStatus" Then '检验状态
            If e.Row(e.Col.Name) = "待验" Then
                e.Style = "待验未放行" '套用风格
            End If
            If e.Row(e.Col.Name) = "合格" Then
                e.Style = "合格已放行" '套用风格
            End If
            If e.Row(e.Col.Name) = "不合格" Then
                e.Style = "不合格不放行" '套用风格
            End If
            Return
        End If
    End Sub

    Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs) '双击单元格后

        ' Both ids are read before the column check, so every double-click needs wId and cInvId in
        ' the row.
        Dim wId As Integer = e.Row("wId") '仓库Id
        Dim cInvId As Integer = e.Row("cInvId") '物料Id

        Dim fileId As Integer
        If e.Col.Name = "cInvNum" Then '物料数量
            If e.Row("beBatch") = "是" Then
                ' The text parameter is pipe-separated: wId|cInvId, with |batchNum added for
                ' batch-tracked items, e.g. 3|17|B01.
                Vars("窗口传递参数文本") = wId & "|" & cInvId & "|" & e.Row("batchNum") '设置中间变量的值
            Else
                Vars("窗口传递参数文本") = wId & "|" & cInvId '设置中间变量的值
            End If

            Functions.Execute("进入前关闭表格", "物料管理_库存管理_库存变动记录_Table1") '调用其他事件中定义的方法
            Forms("物料管理_库存管理_库存变动记录").Show(Integer.MaxValue, Integer.MaxValue) '打开库存变动记录窗口
            Return
        End If
        If e.Col.Name = "cInvName" Then '物料名称
            Vars("窗口传递参数数字") = cInvId
            Functions.Execute("打开窗口通用方法", "物料管理_物料卡片", 3)

            Return
        End If
        If e.Col.Name = "物料图片" Then '通用模块_图片查看
            fileId = e.Row("fileId")
            ' A fileId of 0 is treated as having no picture, so only a message is shown.
            If fileId = 0 Then
                MessageBox.Show("暂无图片！")
            Else
                '打开图片
                Vars("通用模块_传递数据来源字段") = "fileId"
                Vars("窗口传递参数数字") = fileId
                Forms("通用窗口_图片查看").Show(Integer.MaxValue, Integer.MaxValue)
            End If
            Return
        End If
    End Sub

    Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs) '表格加载数据后的行为

        Dim Table As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        ' The column is added only when it is absent, so a repeated load reuses it instead of
        ' adding it twice.
        If Table.DataTable.DataCols.Contains("数量解析") Then 'Table.DataTable.DataCols.Contains是查这个dt中有没含有这个列
        Else
            Table.DataTable.DataCols.Add("数量解析", GetType(String))
        End If
        Dim cInvId As Integer '物料ID
        Dim cInvUnit2 As String '辅助数量单位
        Dim cInvUnit2Num As Integer
        Dim InvNum As Integer
        For Each row As Foxtable.DataRow In e.DataTable.DataRows
            cInvId = row("cInvId")
            cInvUnit2Num = row("cInvUnit2Num")
            cInvUnit2 = row("cInvUnit2")

            ' Splits cInvNum2 into whole main units and a remainder. For example, cInvNum2 25 with
            ' cInvUnit2Num 10 gives InvNum 2 and leftNum 5. A factor of 0 or less falls back to
            ' cInvNum with its unit.
            If cInvUnit2Num > 0 Then
                InvNum = Math.Floor(row("cInvNum2") / cInvUnit2Num)
                Dim leftNum As Double = row("cInvNum2") - InvNum * cInvUnit2Num
                row("数量解析") = CStr(InvNum) & row("cInvUnit") & CStr(leftNum) & cInvUnit2
            Else
                row("数量解析") = row("cInvNum") & row("cInvUnit")
            End If

        Next

        ' The string alternates column names and widths.
        Table.SetColVisibleWidth("cInvName|300|cInvStd|300|alias|100|cInvUnit|50|cInvNum|150|inspectionStatus|100|beBatch|50|wName|100|wKeeperName|-1|batchNum|-1|CAS|-1|enabledDate|-1|factoryName|-1|place|-1|belongedType|-1|数量解析|80|physicalType|-1|temperatureType|-1|specialType|-1|物料图片|-1")


    End Sub

End Module
