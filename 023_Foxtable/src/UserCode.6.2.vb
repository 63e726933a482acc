' Clicking opens the form 用友_查询当前库存_查询管理人员 with Show.
Imports System.Data.OleDb
Imports Foxtable

Partial Public Module UserCode

    '控件 查询管理人员 的单击事件
    Sub ArwpXfKGogPbcCVhm(ByVal e As Foxtable.ControlEventArgs)
        Forms("用友_查询当前库存_查询管理人员").Show()

    End Sub
End Module
