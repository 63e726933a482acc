' One handler stores in Vars the fields, headers, filter, calling form and target control for the
' shared 人员信息 query form, then opens it. The other opens the no-card staff form.
Imports Foxtable
Partial Public Module UserCode
    Sub AZbelGL9LhSb31oKr(ByVal e As Foxtable.ControlEventArgs)

        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递人员字段条件") = "雇佣状态='在职'"
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号" '数据来源
        Vars("通用模块_传递控件接收字段") = "staffId" '控件
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub
    Sub ACJWn5c4bJ3wlsJRW(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_授权卡管理_查看无授权卡人员").Show()
    End Sub
End Module
