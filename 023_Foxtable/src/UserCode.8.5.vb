' Renames four columns of the form's table to Chinese captions, then rebuilds the table header so
' the new captions are shown.
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 窗体打开后发生
    ''' 属于窗体事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 审计盘点文件_Form_Opened(ByVal e As Foxtable.FormEventArgs)

        ' cols and heads are matched by index, so both arrays must keep the same length and order.
        Dim cols() As String = {"patentName", "applyNum", "applyDate", "patentNum"} '字段名集合
        Dim heads() As String = {"专利名称", "申请号", "申请日期", "专利号"} '每列标题

        '修改列标题
        For i As Integer = 0 To cols.Length - 1
            OO_00oOO.Tables(e.Form.Name + "_Table1").Cols(cols(i)).Caption = heads(i)
        Next

        '生成表头
        OO_00oOO.Tables(e.Form.Name + "_Table1").DataTable.BuildHeader()

    End Sub

End Module
