' Event handlers for Foxtable forms. Several handlers put lookup settings into the global Vars
' collection and then open a shared picker form. These settings are the calling form's name,
' source fields, target control names, column layout and filter. The remaining handlers filter
' tables named after the form, toggle controls based on a cell value, close the form or preview a
' print. Option Compare Text makes string tests such as = "旷工" case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Event

Partial Module UserCode
    Public Sub AQEuVYoTIgcY4oU5H(ByVal e As ControlEventArgs)
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份,省份,城市"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80|省份|100|城市|100"
        ' Target controls pair with the source fields by position, so 员工姓名 fills directChiefName
        ' and 员工编号 fills directChiefStaffId.
        Vars("通用模块_传递控件接收字段") = "directChiefName|directChiefStaffId"
        Forms("通用模块_人员信息_查询_自定义").Show()

    End Sub

    Public Sub AJlttbQb4rcLpXczn(ByVal e As ControlEventArgs)

        ' 窗口激活
        Dim dt As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' The "is null" test is needed because a null ensured value is not equal to 0, so those
        ' rows would otherwise drop out of the filter.
        dt.Filter = "(ensured = 0 or ensured is null) and beDel = 0 "
    End Sub

    Public Sub ANcGEiydlE3H6JE2q(ByVal e As ControlEventArgs)
        Vars("编辑器校验") = 1
    End Sub

    Public Sub ApO0GUI5aXVMxyjQl(ByVal e As ControlEventArgs)

        Vars("窗口传递参数数字") = e.Form.Controls("planYear").value
        ' The chosen year travels through Vars rather than as an argument.
        Functions("打开窗口通用方法").Execute("销量计划数_畅皓_选择计划数区域", 1)

    End Sub

    Public Sub AGEw3Nx2SvQihCV9T(ByVal e As ControlEventArgs)

        ' 单元格值改变时发生，Sender参数为所在单元格
        If e.Sender.Value = "计划数" Then
            e.Form.Controls("planMoney").Enabled = True  ' 启用控件
        End If
        ' These are separate Ifs, so any other value leaves both controls' Enabled state
        ' unchanged.
        If e.Sender.Value = "新老交接" Then
            e.Form.Controls("validDay").Enabled = False
        End If

    End Sub

    Public Sub AkL5IG6VgeLRmgKp8(ByVal e As ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub A9bDnhqk6VudbPc2G(ByVal e As ControlEventArgs)
        Vars("窗口传递人员字段") = "员工姓名,员工编号,部门分组,职员身份"
        Vars("窗口传递人员字段表头") = "员工姓名|100|员工编号|80|部门分组|100|职员身份|100"
        ' Lists staff whose moneyBeClear is 0, plus anyone whose staffId appears in
        ' ralrinor_hr_sales_special_resign.
        Vars("窗口传递人员字段条件") = "(moneyBeClear = 0 or 员工编号 in (select staffId from ralrinor_hr_sales_special_resign) )  "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号"
        Vars("通用模块_传递控件接收字段") = "staffId"
        Forms("通用模块_人员信息_全自定义查询").Show()
        '传递数据来源字段用"|"区隔
        '传递控件接收字段用"|"区隔，同样是需要根据传递数据来源字段的字段名建立窗口控件后写入，先后顺序保持一致

    End Sub

    Public Sub Ata0UMkyO0Byls0Lr(ByVal e As ControlEventArgs)

        Dim ptPrintDoc As Foxtable.PrintDoc = e.Form.GernatePrintDoc()
        ptPrintDoc.Preview()

    End Sub

    Public Sub As1R9LdTLn5ShaBKT(ByVal e As ControlEventArgs)
        Tables(e.Form.Name & "_Table4").Filter = " 分配状态 = '待分配'"
    End Sub

    Public Sub A15imoWEpDb7YJMeQ(ByVal e As FormEventArgs)
        '显示时事件Shown
        e.Form.Controls("button3").performClick
    End Sub

    Public Sub A4HroOUTPxecKOmQb(ByVal e As ControlEventArgs)
        ' 单元格值改变时发生，Sender参数为所在单元格
        Dim patCtl As Foxtable.WinForm.Control = e.Form.Controls("旷工天数")
        Dim patL1 As Foxtable.WinForm.Control = e.Form.Controls("Label7")
        If e.Sender.text = "旷工" Then
            patCtl.Visible = True
            patL1.Visible = True
        Else
            patCtl.Visible = False
            patL1.Visible = False
            ' Resetting to 0 while hidden keeps a stale absence count from being saved.
            e.Form.Controls("旷工天数").value = 0
        End If

    End Sub

    Public Sub Ae4JUQ4bEgiZiUgQM(ByVal e As ControlEventArgs)

        ' The form name is fixed here, unlike the other handlers, which pass e.Form.Name.
        Vars("G通用模块_窗口名称") = "G销售协调_W费用管理_编辑"
        Vars("G通用模块_来源字段") = "简称|终端医院名称"
        Vars("G通用模块_接收字段") = "简称|终端医院名称"
        Forms("G通用模块_医院选择").Open()
    End Sub

End Module
