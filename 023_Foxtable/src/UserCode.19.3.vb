' On form load, sets the 数据源 control's text to 示例集团.
Imports Newtonsoft.Json
Imports C1.C1Zip
Imports Foxtable
Partial Public Module UserCode

    Sub ApPsPIaIYi6ezr1nd(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("数据源").text = "示例集团"
    End Sub

End Module
