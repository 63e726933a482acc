' Handles grid events for an inventory form. Cell drawing picks a style by column and batch flag.
' Loading adds and fills a readable quantity column and sets column widths. Double-clicks pass row
' keys through shared variables before opening another window. Option Compare Text makes the
' column-name and flag comparisons here case-insensitive.
Option Compare Text
Imports Foxtable

Public Module UserCode
    '编写请使用代码助手

    '绘制单元格时发生
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)

        If e.Col.Name = "cInvName" Then
            e.Style = "名称"
        ElseIf e.Col.Name = "cInvNum" Then
            e.Style = "数量"
        ElseIf e.Col.Name = "beBatch" Then
            If e.Row(e.Col.Name) = "是" Then
                e.Style = "批次相关"
            End If
        End If

    End Sub

    '表单加载后发生
    Public Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)
        Dim FatherTable As Table
        Dim cInvId, cInvUnit2Num As Integer
        Dim cInvUnit2 As String
        Dim iDiv As Integer
        Dim dMod As Double
        '子表
        FatherTable = Tables(e.Form.Name & "_Table1")
        ' The empty Then branch keeps an existing column as it is; the loop below only refills it.
        If FatherTable.DataTable.DataCols.Contains("数量解析") Then
        Else
            FatherTable.DataTable.DataCols.Add("数量解析", GetType(String))
        End If
        For Each dr As Foxtable.DataRow In e.DataTable.DataRows
            cInvId = dr("cInvId")
            cInvUnit2Num = dr("cInvUnit2Num")
            cInvUnit2 = dr("cInvUnit2")
            ' Splitting applies only with a positive conversion factor. Zero or negative falls
            ' back to the plain quantity, which also avoids dividing by zero.
            If cInvUnit2Num > 0 Then
                ' For example, cInvNum2 = 25 and cInvUnit2Num = 12 give iDiv = 2 and dMod = 1,
                ' shown as 2, cInvUnit, 1, cInvUnit2.
                iDiv = Math.Floor(dr("cInvNum2") / cInvUnit2Num)
                dMod = (dr("cInvNum2") - iDiv * cInvUnit2Num)
                dr("数量解析") = iDiv & dr("cInvUnit") & dMod & cInvUnit2
            Else
                dr("数量解析") = dr("cInvNum") & dr("cInvUnit")
            End If
        Next
        FatherTable.SetColVisibleWidth("cInvName|300|cInvStd|300|alias|100|cInvUnit|50|cInvNum|150|beBatch|50|wName|100|wKeeperName|-1|batchNum|-1|CAS|-1|enabledDate|-1|factoryName|-1|place|-1|belongedType|-1|数量解析|80|physicalType|-1|temperatureType|-1|specialType|-1")

    End Sub


    '内容双击时发生
    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        Dim wId As Integer
        Dim cInvId As Integer
        wId = e.Row("wId")
        cInvId = e.Row("cInvId")
        '双击的是数量列
        If e.Col.Name = "cInvNum" Then
            If e.Row("beBatch") = "是" Then
                '物料是批次相关的
                Vars.Var("窗口传递参数文本") = wId & "|" & cInvId & "|" & e.Row("batchNum")
            Else
                Vars.Var("窗口传递参数文本") = wId & "|" & cInvId
            End If
            Functions.Execute("进入前关闭表格", "物料管理_库存管理_库存变动记录_Table1")
            Forms("物料管理_库存管理_库存变动记录").Show()
            '双击的是名称列
        ElseIf e.Col.Name = "cInvName" Then
            ' The item id goes in the numeric variable, unlike the text variable used for the
            ' quantity column.
            Vars.Var("窗口传递参数数字") = cInvId
            Functions.Execute("打开窗口通用方法", "物料管理_物料卡片", 3)
        End If
    End Sub
End Module
