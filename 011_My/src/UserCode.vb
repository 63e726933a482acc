' Handles three events of a Foxtable form: styling cells as they are drawn, setting up the grid
' after load, and opening other forms on double-click. Option Compare Text makes the string =
' tests below ignore letter case. DoubleClick passes data to the forms it opens only through the
' shared Vars entry 窗口传递参数文本.
Option Compare Text

Imports Foxtable

Public Module UserCode

    ''' <summary>
    ''' The branches are exclusive, so moneyTotalFinal and cCusType cells never get the 红冲 style,
    ''' even when the row's status is 红冲.
    ''' </summary>
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        '在这里拦截单元格的绘制
        If e.Col.Name = "moneyTotalFinal" Then
            e.Style = "扣除返利合计"
        ElseIf e.Col.Name = "cCusType"
            If e.Row(e.Col.Name) = "直供" Then
                e.Style = "直供"
            End If
        Else
            If e.Row("status") = "红冲" Then
                e.Style = "红冲"
            End If
        End If
    End Sub

    Public Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)
        ' Parallel arrays indexed together: ColNames(i) receives ColCaptions(i). Adding a column
        ' means raising both ReDim bounds, where 31 is the last index and gives 32 entries.
        Dim ColNames(), ColCaptions() As String
        ReDim ColNames(31)
        ReDim ColCaptions(31)
        ColNames(0) = "belongedYear"
        ColCaptions(0) = "年"
        ColNames(1) = "belongedMonth"
        ColCaptions(1) = "月"
        ColNames(2) = "province"
        ColCaptions(2) = "省份"
        ColNames(3) = "firstSalor"
        ColCaptions(3) = "一级分销"
        ColNames(4) = "secondSalor"
        ColCaptions(4) = "二级分销"
        ColNames(5) = "thirdSalor"
        ColCaptions(5) = "三级分销"
        ColNames(6) = "cd1Num"
        ColCaptions(6) = "畅迪_1号"
        ColNames(7) = "cd2Num"
        ColCaptions(7) = "畅迪_2号"
        ColNames(8) = "cd3Num"
        ColCaptions(8) = "畅迪_3号"
        ColNames(9) = "cd4Num"
        ColCaptions(9) = "畅迪_4号"
        ColNames(10) = "cd5Num"
        ColCaptions(10) = "畅迪_5号"
        ColNames(11) = "cCusCode"
        ColCaptions(11) = "客户编号"
        ColNames(12) = "cCusType"
        ColCaptions(12) = "客户类型"
        ColNames(13) = "moneyTotal"
        ColCaptions(13) = "价税合计"
        ColNames(14) = "moneyTotalFinal"
        ColCaptions(14) = "扣除返利合计"
        ColNames(15) = "cd1Price"
        ColCaptions(15) = "价格_1号"
        ColNames(16) = "cd2Price"
        ColCaptions(16) = "价格_2号"
        ColNames(17) = "cd3Price"
        ColCaptions(17) = "价格_3号"
        ColNames(18) = "cd4Price"
        ColCaptions(18) = "价格_4号"
        ColNames(19) = "cd5Price"
        ColCaptions(19) = "价格_5号"
        ColNames(20) = "source"
        ColCaptions(20) = "匹配数据源"
        ColNames(21) = "status"
        ColCaptions(21) = "状态"
        ColNames(22) = "endName"
        ColCaptions(22) = "终端名称"
        ColNames(23) = "back1"
        ColCaptions(23) = "返利_1号"
        ColNames(24) = "back2"
        ColCaptions(24) = "返利_2号"
        ColNames(25) = "back3"
        ColCaptions(25) = "返利_3号"
        ColNames(26) = "back4"
        ColCaptions(26) = "返利_4号"
        ColNames(27) = "back5"
        ColCaptions(27) = "返利_5号"
        ColNames(28) = "backMoneyTotal"
        ColCaptions(28) = "返利金额汇总"
        ColNames(29) = "hospitalCode"
        ColCaptions(29) = "医院编码"
        ColNames(30) = "cRemark"
        ColCaptions(30) = "备注"
        ColNames(31) = "city"
        ColCaptions(31) = "城市"

        ' The grid is found by form name, for example form F uses table F_Table1.
        Dim dt As Table = Tables(e.Form.Name + "_Table1")
        '即可批量修改列标题
        Dim i As Integer
        For i = 0 To ColNames.Length - 1
            dt.Cols(ColNames(i)).Caption = ColCaptions(i)
        Next
        '重新创建表头
        dt.DataTable.BuildHeader()
        ' Alternating name|width pairs in display order, which differs from the caption arrays;
        ' cCusCode is the one captioned column not listed.
        dt.SetColVisibleWidth("belongedYear|41|belongedMonth|24|province|50|city|50|cCusType|63|firstSalor|168|secondSalor|168|thirdSalor|168|endName|168|hospitalCode|73|cd1Num|36|cd2Num|36|cd3Num|36|cd4Num|36|cd5Num|36|moneyTotalFinal|70|cRemark|150|moneyTotal|70|backMoneyTotal|70|cd1Price|55|cd2Price|55|cd3Price|55|cd4Price|55|cd5Price|55|back1|55|back2|55|back3|55|back4|55|back5|55|status|70|source|70")
        ' Rows are grouped by region first, then by the three distributor levels.
        dt.Sort = "province,city,firstSalor,secondSalor,thirdSalor"

        ' The first cell is selected only when at least one row exists.
        If dt.Rows.Count > 0 Then
            dt.Select(0, 0)
        End If
    End Sub

    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        ' Either customer column opens the customer form; every other column opens the flow-detail
        ' query.
        If e.Col.Name = "firstSalor" Or e.Col.Name = "cCusCode" Then

            Dim cusCode As String = e.Row("cCusCode")
            Vars("窗口传递参数文本") = cusCode
            Dim i As Int32
            ' Runs 进入前关闭表格 on 商务模块_客户数据_table1 through _table6 before the customer form is shown.
            For i = 1 To 6

                Functions.Execute("进入前关闭表格", "商务模块_客户数据_table" & i)
            Next
            Forms("商务模块_客户数据").Show(Int32.MaxValue, Int32.MaxValue)
        Else
            ' For example, the values Y, 5, A, B, C become Y|5|A|B|C; the receiving form must
            ' split on | in this order.
            Vars("窗口传递参数文本") = e.Row("belongedYear") & "|" & e.Row("belongedMonth") & "|" & e.Row("firstSalor") & "|" & e.Row("secondSalor") & "|" & e.Row("thirdSalor")

            Forms("商务模块_流向数据新_查询流向明细").Show(Int32.MaxValue, Int32.MaxValue)
        End If

    End Sub

End Module
