' Sets commissionRatio2 to the sender's number divided by standardDay, rounded to two places; for
' example, 100 over 30 gives 3.33.
Option Compare Text
Imports Foxtable
Partial Public Module UserCode
    Sub AqViVaaM6681L7I5s(ByVal e As Foxtable.ControlEventArgs)
        Dim x As Integer = e.Form.Controls("standardDay").Value
        ' A standardDay of zero or less, or empty text, skips the division.
        If x > 0 AndAlso e.Sender.Text <> "" AndAlso e.Sender.Text >= 0 Then
            e.Form.Controls("commissionRatio2").Value = Math.Round(e.Sender.Text / x, 2)
        End If
    End Sub
End Module
