' Builds province subtotals and a grand total on Table1, then fills two year-on-year growth
' columns on each group row.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
    '请将宏挂接到“小计”按钮的点击事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub A0oN0rAxeVwWswQmU(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        ' Clearing first stops groups from earlier clicks piling up.
        tb.SubtotalGroups.Clear()
        tb.GroupAboveData = True
        tb.TreeVisible = True
        tb.SpillNode = True
        Dim tg As SubtotalGroup
        tg = New SubtotalGroup
        tg.Aggregate = AggregateEnum.Sum
        tg.GroupOn = "province"
        tg.TotalOn = "formerTotalPlanSales,formerTotalActualSales,planTotalSales"
        tg.Caption = "{0} 小计"
        tb.SubtotalGroups.Add(tg)
        tg = New SubtotalGroup
       tg.Aggregate = AggregateEnum.Sum
        ' GroupOn "*" puts all rows in one group, which produces the 总计 row.
        tg.GroupOn = "*"
        tg.TotalOn = "formerTotalPlanSales,formerTotalActualSales,planTotalSales"
        tg.Caption = "总计"
        tb.SubtotalGroups.Add(tg) 
        tb.Subtotal()
        Dim grpRow As Row 
        ' Count(True) and Rows(i, True) include the generated subtotal rows, and only those group
        ' rows are changed.
        For i As Integer = 0 To tb.Rows.Count(True) - 1
            grpRow = tb.Rows(i, True)
            If grpRow.IsGroup Then '如果是分组行
                ' A zero base gives "--" instead of a division by zero.
                if grpRow("FormerTotalPlanSales") = 0 then 
                    grpRow("同比计划增长") = "--"
                else 
                    ' Growth is the plan divided by last year's plan, minus one; the 1D keeps the
                    ' arithmetic Decimal. For example, 120 over 100 gives 0.2.
                    grpRow("同比计划增长") = (grpRow("planTotalSales") *1D/ grpRow("FormerTotalPlanSales") ) - 1
                end if 
                if grpRow("formerTotalActualSales") = 0 then 
                    grpRow("同比预估增长") = "--"
                else 
                    grpRow("同比预估增长") =(grpRow("planTotalSales") *1D/ grpRow("formerTotalActualSales"))-1
                end if 
            End If
        Next i
    End Sub

End Module
