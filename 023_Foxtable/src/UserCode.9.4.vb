' Stores the target table name 内部_商务流向_原始流向 in a shared variable, then opens the general data
' import form.
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 按钮被点击时发生
    ''' 属于控件事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 数据导入_Control74_Click(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Vars("通用模块_数据导入_表名") = "内部_商务流向_原始流向"
        OO_00oOO.Forms("通用模块_数据导入").Open()

    End Sub

End Module
