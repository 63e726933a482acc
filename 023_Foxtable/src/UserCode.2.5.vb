' Runs the project function 按月更新销量申报汇总医易网df值, passing the Value of the saleYear and saleMonth
' controls as its two arguments.
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 按钮被点击时发生
    ''' 属于控件事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 按月更新销量申报汇总表df值_Control1_Click(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Functions.Execute("按月更新销量申报汇总医易网df值", e.Form.Controls("saleYear").Value, e.Form.Controls("saleMonth").Value)
    End Sub

End Module
