' Grid event handlers for one table: DrawCell gives one style to end dates on or before today and
' to two finished status values, PrepareEdit and ValidateEdit decide which cells may change, and
' AfterEdit saves each edited row. Confirming the discounted-or-transferred financeStatus sets
' beLocked, which PrepareEdit then uses to refuse further edits on that row.
Option Compare Text

Imports Foxtable
Imports Foxtable.Scripting
Imports System.Windows.Forms


Public Module UserCode

    Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If (e.Col.Name = "endDate") Then
            ' The style applies to rows ending today, although PrepareEdit blocks only strictly
            ' earlier dates.
            If e.Row("endDate") <= Now.Date Then
                e.Style = "已到期"
            End If

        ElseIf (e.Col.Name = "status") Then
            If e.Row(e.Col.Name) = "已贴现" Then
                e.Style = "已到期"
            End If
        ElseIf (e.Col.Name = "financeStatus") Then
            If e.Row(e.Col.Name) = "已贴现或已转让" Then
                e.Style = "已到期"
            End If
        End If
    End Sub


    Sub PrepareEdit(ByVal e As Foxtable.RowColEventArgs)
        Dim endDate As Date = e.Row("endDate")

        If (endDate < Now.Date) Then
            e.Cancel = True

        ElseIf e.Row("beLocked") Then
            e.Cancel = True
        Else
            ' String.Contains is case-sensitive despite Option Compare Text.
            If (e.Col.Name.Contains("tatus") Or e.Col.Name.Contains("BillName")) Then
            Else
                e.Cancel = True
            End If

        End If

    End Sub
    Sub ValidateEdit(ByVal e As Foxtable.ValidateEditEventArgs)
        If (e.Col.Name = "financeStatus") Then
            If e.Text = "已贴现或已转让" Then

                If Functions.Execute("按钮确定", "是否确认修改状态为【已贴现或已转让】") Then
                    ' From now on, PrepareEdit cancels every edit on this row.
                    e.Row("beLocked") = 1
                Else
                    e.Cancel = True
                    SendKeys.Send("{ESC}")

                End If

            End If
        End If
    End Sub

    Sub AfterEdit(ByVal e As Foxtable.RowColEventArgs)

        ' This save also stores the beLocked value set in ValidateEdit.
        e.Row.Save()


    End Sub


End Module
