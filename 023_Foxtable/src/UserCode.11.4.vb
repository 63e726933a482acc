' Handler that shows the 销售报表_市场盘点表 form.
Imports Foxtable
Partial Public Module UserCode

    Sub ALt01nrRy66MO0O0c(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售报表_市场盘点表").Show()
    End Sub
End Module
