' Clears the 部门负责人 and 负责人工号 text boxes.
Imports Foxtable
Partial Public Module UserCode
    Sub AH1q9eaOciU0TbAMM(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("部门负责人").text = ""
        e.Form.Controls("负责人工号").text = ""
    End Sub


End Module
