' Button handlers that open other forms; the staff-picker handler first stores the picker's
' columns, headers, filter, calling form and target field in shared Vars, then shows the picker.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub ATg2dIK1JpddhDgzN(ByVal e As Foxtable.ControlEventArgs) '销售代表选择上报人员

        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递人员字段条件") = " 职员身份='非销售' "

        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号"
        Vars("通用模块_传递控件接收字段") = "responsibleStaffId"
        Forms("通用模块_人员信息_全自定义查询").Show()

    End Sub

    Public Sub AVm21AFc4QXdy9ZCl(ByVal e As Foxtable.ControlEventArgs) '赠礼

        Forms("代表管理_赠礼记录列表").Show()

    End Sub

End Module
