Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 按钮被点击时发生
    ''' 属于控件事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 审计盘点日志_Control1_Click(ByVal e As Foxtable.ControlEventArgs)
        ' The full module-prefixed window name and 1 go to the shared opener.
        OO_00oOO.Functions.Execute("打开窗口通用方法", "系统_账号密码管理_审计盘点日志", 1)
    End Sub

End Module
