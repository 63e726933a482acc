Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 按钮被点击时发生
    ''' 属于控件事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 设备选型_Control1_Click(ByVal e As Foxtable.ControlEventArgs)
        ' Shows the add form; no values are passed to it here.
        OO_00oOO.Forms("行政模块_设备选型_新增").Show()
    End Sub

End Module
