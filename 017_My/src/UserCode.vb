' After a form loads, puts the sum of 订单金额 over rows with enable = 1 in totalAmount, then sorts
' the form's _table1 by 付款时间 ascending.
Option Compare Text

Imports belrilin.Public

Public Module UserCode

    Public Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)
        e.Form.Controls("totalAmount").text = e.DataTable.Compute("sum(订单金额)", "enable = 1")
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").Sort = "付款时间 asc"
    End Sub

End Module
