' Event handlers for an order grid on the form's "_Table1" table. AfterSort tags consecutive
' orderId groups with an alternating rowView value, and DrawCell shades rows by that value and
' colours cells by column. AfterCheckRow spreads a row's checked state to its whole order. Option
' Compare Text makes these string comparisons case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Entity
Imports Foxtable.Command
Imports Foxtable.Web

'注意：在用户代码中引用部件中定义对象时，请去掉“Me.”(VB)/“this.”(C#).
Public Module UserCode

    Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        ' rowView is written by AfterSort, so every other order group gets the cyan style.
        If e.Row("rowView") = 0 Then
            e.Style = "cyan"
        End If
        If e.Col.Name = "orderType" Then
            '出单变色
            If e.Row(e.Col.Name) = "有赞" Then
                e.Style = "有赞"
            End If
            'goods change
        ElseIf e.Col.Name.Contains("goods") Then
            If e.Row("beCoworkerGift") Then
                e.Style = "员工赠品"
            ElseIf e.Row("beFree") = 1 Then
                e.Style = "赠品"
            End If
        ElseIf e.Col.Name = "status" Then
            If e.Row(e.Col.Name) = "买家已付款,等待卖家发货" Then
                e.Style = "待发货"
            End If
        ElseIf e.Col.Name = "acctualPayment" Then
            ' The row's acctualPayment is compared with the sum of acctualPaymentPrice over all
            ' rows of the same orderId. Quotes are doubled so the filter string stays valid.
            If e.Row("acctualPayment") <> e.Table.Compute("sum(acctualPaymentPrice)", "orderId = '" & CStr(e.Row("orderId")).Replace("'", "''") & "'") Then
                e.Style = "橙色"
            End If
        End If

    End Sub
    Sub AfterCheckRow(ByVal e As Foxtable.RowColEventArgs)
        Dim t As Foxtable.Table = Tables(e.Form.Name + "_Table1")
        Dim r As Foxtable.Row
        Dim v As String
        v = e.Row("orderId")

        ' Every row sharing the orderId, including the row just clicked, takes the same checked
        ' state.
        For Each r In t.Rows
            If r("orderId") = v Then
                r.Checked = e.Row.Checked
            End If
        Next


    End Sub
    Sub AfterSort(ByVal e As Foxtable.SortEventArgs)
        Dim v As String
        Dim i As Integer
        Dim r As Foxtable.Row
        For Each r In Tables(e.Form.Name + "_Table1").Rows
            ' Only adjacent rows are compared, so groups follow the current sort order.
            If v <> r("orderId") Then
                v = r("orderId")
                ' i flips on each new orderId: starting from 0, -0+1 gives 1, then -1+1 gives 0,
                ' then 1 again.
                i = -i + 1
            End If
            r("rowView") = i
        Next

    End Sub


End Module
