Imports Foxtable
Partial Public Module UserCode

    Public Sub Aa2mEmdz0z5orNKm0(ByVal e As Foxtable.FormEventArgs) '窗体加载后

        ' The id control receives the number the opening form passed in the shared variable.
        Dim idV As Integer = Vars("窗口传递参数数字")
        e.Form.Controls("id").value = idV


    End Sub

End Module
