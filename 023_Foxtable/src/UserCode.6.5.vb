' Sets three shared variables naming this window and two field lists, then opens 通用模块_人员信息_查询
' after they are in place.
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 按钮被点击时发生
    ''' 属于控件事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 变更部门_Control12_Click(ByVal e As Foxtable.ControlEventArgs)

        OO_00oOO.Vars("通用模块_传递窗口名称") = "管理模块_全国市场人员管理_变更部门"
        ' Both lists hold two pipe-separated names in matching order: 员工编号 with 上级编号, and 员工姓名
        ' with 上级姓名.
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "上级编号|上级姓名"
        OO_00oOO.Forms("通用模块_人员信息_查询").Open()
    End Sub

End Module
