Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 按钮被点击时发生
    ''' 属于控件事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 医生返利表_Control9_Click(ByVal e As Foxtable.ControlEventArgs)
        ' The full module-prefixed window name and 1 go to the shared opener.
        OO_00oOO.Functions.Execute("打开窗口通用方法", "商务模块_医生返利表", 1)
    End Sub

End Module
