' Applies the style named 补算 to dataType cells holding that value; text comparison ignores case.
Option Compare Text

Partial Public Module UserCode
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If e.Col.Name = "dataType" And e.Row("dataType") = "补算" Then
            e.Style = "补算"
        End If
    End Sub

End Module
