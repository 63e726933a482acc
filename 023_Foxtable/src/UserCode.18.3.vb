' Handler that shows the 医易网_代表助理对照表_新增 form.
Imports Foxtable
Partial Public Module UserCode

    Sub AyHdF2Ogskihzdkzp(ByVal e As Foxtable.ControlEventArgs)
        Forms("医易网_代表助理对照表_新增").Show()
    End Sub
End Module
