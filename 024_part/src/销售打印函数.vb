Option Compare Text
Imports Foxtable
Imports C1.C1Preview

''' <summary>The application's sales-order print functions, called through Functions.Execute: the render
''' tables of an order's page, from the loaded order table (one row an item, orderId and receiveName).</summary>
Public Module 销售打印函数

    ''' <summary>The items of the order, each as its columns' texts, from the loaded table that holds the
    ''' orders' items; a column the table lacks reads "".</summary>
    Private Function OrderRows(ByVal orderId As Object) As List(Of Func(Of String, String))
        For Each dt As Foxtable.DataTable In DataTables
            If dt.DataCols.Contains("orderId") AndAlso dt.DataCols.Contains("receiveName") Then
                Dim rows = dt.DataRows.Where(Function(r) CStr(r("orderId")) = CStr(orderId)).Select(Function(r) New Func(Of String, String)(Function(col) If(dt.DataCols.Contains(col), CStr(r(col) & ""), ""))).ToList()
                If rows.Count > 0 Then Return rows
            End If
        Next
        Return New List(Of Func(Of String, String))
    End Function

    ''' <summary>A table with grid lines on every side of its cells.</summary>
    Private Function NewTable() As RenderTable
        Dim tb As New RenderTable
        tb.Style.GridLines.All = New LineDef
        tb.Width = "Auto"
        Return tb
    End Function

    ''' <summary>The header block of the order Args(0): order number and type, receiver, phone, address,
    ''' order time, payment and remarks.</summary>
    Public Function 打印销售订单表头(ByVal ParamArray Args() As Object) As Object
        Dim r As Func(Of String, String) = If(OrderRows(Args(0)).FirstOrDefault(), Function(col) "")
        Dim tb As RenderTable = NewTable()
        Dim lines(,) As String = {{"订单号", CStr(Args(0)), "订单类型", r("orderType")},
                                  {"收件人", r("receiveName"), "电话", r("receivePhone")},
                                  {"下单时间", r("orderCreateTime"), "实付金额", r("acctualPayment")},
                                  {"地址", r("address"), "", ""},
                                  {"备注", r("cRemarks"), "", ""}}
        For i As Integer = 0 To lines.GetLength(0) - 1
            For j As Integer = 0 To 3
                tb.Cells(i, j).Text = lines(i, j)
            Next
            If lines(i, 2) = "" Then tb.Cells(i, 1).SpanCols = 3
        Next
        Return tb
    End Function

    ''' <summary>The item table of the order Args(0): a caption row, then one row an item (number, goods,
    ''' whether it is a gift).</summary>
    Public Function 打印销售明细表(ByVal ParamArray Args() As Object) As Object
        Dim tb As RenderTable = NewTable()
        Dim caption() As String = {"序号", "商品", "赠品"}
        For j As Integer = 0 To caption.Length - 1
            tb.Cells(0, j).Text = caption(j)
            tb.Cells(0, j).Style.TextAlignHorz = AlignHorzEnum.Center
        Next
        Dim i As Integer = 0
        For Each r As Func(Of String, String) In OrderRows(Args(0))
            i += 1
            tb.Cells(i, 0).Text = i
            tb.Cells(i, 1).Text = r("goodsTitle")
            tb.Cells(i, 2).Text = If(r("beFree") = "True" OrElse r("beFree") = "1", "是", "")
        Next
        Return tb
    End Function
End Module
