' Labels fifteen columns of the table named after the loading form with display captions, then
' rebuilds its header; while cells are drawn, applies the "已导入" style to rows whose "是否已导入" value
' equals "是".
Option Compare Text
Imports Foxtable

Public Module UserCode

    Public Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs) '加载，打开窗体时发生
        Dim colNames() As String = New String(14) {"sAssetName", "sAssetNum", "sCardNum", "sDeptNames", "sDeptNum", "sStyle", "sSite", "sKeeper", "dblValueAndTax", "dStartdate", "man1063s", "man1064s", "man1065s", "man1066s", "man1067s"}
        ' Must stay index-aligned with colNames: both hold 15 entries, and entry k captions column
        ' colNames(k).
        Dim captions() As String = New String(14) {"固定资产名称", "固定资产编号", "卡片编号", "用友归属部门", "部门编号", "型号", "存放位置", "保管人", "原值", "开始日期", "单位", "数量", "制造商", "供应商", "备注"}
        For k As Integer = 0 To colNames.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(colNames(k)).Caption = captions(k)
        Next
        ' Runs once, after every caption is set, so the rebuilt header shows them all.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
    End Sub


    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs) '重绘单元格时发生
        ' Under Option Compare Text, this comparison ignores case.
        If e.Row("是否已导入") = "是" Then
            e.Style = "已导入"
        End If

    End Sub


End Module
