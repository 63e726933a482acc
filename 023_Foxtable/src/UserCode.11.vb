' Event handlers for Foxtable forms, each reading or setting controls through e.Form.Controls or
' acting on a table named after the form plus a suffix such as "_Table1". Several handlers put
' values into the global Vars dictionary and only then open or show another form, so those keys
' must be set before the Open or Show call. Option Compare Text makes the VB string comparisons
' below, such as the "脱落" check, compare as text.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    Public Sub AEgktqUmeJwsSnppx(ByVal e As Foxtable.ControlEventArgs)
        '基础模板变更时执行此事件
        Dim operationType As String = e.Form.Controls("操作类型").text
        e.Form.Controls("操作类型").text = ""
        e.Form.Controls("操作类型").text = operationType
        ' The replaced text is written back into 基础模板 itself, so once a placeholder is filled it
        ' is gone, and a later change to 上级编号 or 上级姓名 is not picked up again.
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级编号]", e.Form.Controls("上级编号").value)
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级姓名]", e.Form.Controls("上级姓名").value)
        ' The date is written as four-digit year, 年, two-digit month, 月, two-digit day, 日, with
        ' month and day zero-padded.
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[生效日期]", Format(e.Form.Controls("生效日期").value, "yyyy年MM月dd日"))
        e.Form.Controls("TextBox1").text = e.Form.Controls("基础模板").text
        Vars("编辑器校验") = 0
    End Sub


    Public Sub AKbqm1xY1A6Kqr6rv(ByVal e As Foxtable.ControlEventArgs)
        Dim lcaseJE As Double = e.Sender.value
        ' Formatting with "0.00" gives two decimals, e.g. 3.1 becomes "3.10" and 7 becomes "7.00".
        e.Sender.value = Format(lcaseJE, "0.00")
    End Sub


    Public Sub AOdlKk1ZaHpUZQo2T(ByVal e As Foxtable.ControlEventArgs)
        ' Only with a selected hospital row does the flow move on: both selectors are locked and
        ' 计算提成 becomes available.
        If Tables!内勤模块_费用管理_Table1.Current IsNot Nothing Then
            MessageBox.Show("您已选择医院:" & Tables!内勤模块_费用管理_Table1.Current!终端医院名称 & ".该医院未按科室拆分计算提成,未按渠道拆分计算库存!点击确定直接进行下一步合并运算.")
            e.Form.Controls("选择医院").Enabled = False
            e.Form.Controls("选择科室").Enabled = False
            e.Form.Controls("计算提成").Enabled = True
        Else
            MessageBox.Show("您当前没有选择任何一家医院!无法进行下一步操作")
        End If
    End Sub


    Public Sub ArvB4cNLqWIdhXuo1(ByVal e As Foxtable.ControlEventArgs)
        ' Doubling single quotes keeps the keyword inside the filter's string literal, e.g. a'b
        ' becomes a''b.
        Dim keyword As String = Replace(CStr(e.Form.Controls("TextBox2").text), "'", "''")
        ' The keyword may appear anywhere in any of the four columns; an empty box gives '%%',
        ' which matches every non-null value.
        Tables(e.Form.Name & "_Table2").Filter = "  员工编号  Like '%" & keyword & "%'  or 员工姓名  Like '%" & keyword & "%'  or 公司邮箱  Like '%" & keyword & "%' or 部门分组  Like '%" & keyword & "%'   "

    End Sub


    Public Sub AsfkMbGuDQj7qRAZ0(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub


    Public Sub A9JOsmFvs4TUx1Hsm(ByVal e As Foxtable.ControlEventArgs)

        Dim strBackdate1 As String
        ' The list runs from 2019 to the year two months ahead, so in November or December next
        ' year is already offered.
        For i = 2019 To Now.AddMonths(2).Year
            strBackdate1 = strBackdate1 & "|" & i
        Next i
        e.Sender.ComboList = strBackdate1

    End Sub


    Public Sub AyDcckJC6KKX67nM2(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub


    Public Sub ALU4NUssnJ9eTlFzk(ByVal e As Foxtable.ControlEventArgs)
        ' The lookup form reads these keys: the columns to show, header text with column widths, a
        ' row condition limited to sales staff, and which fields of the picked row fill which
        ' controls on this form, listed in matching order.
        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递人员字段条件") = " 职员身份='销售' "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "xszzStaffId|xszz"
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub


    Public Sub A4FzZPQ7nJoten7rD(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.value = "脱落" Then
            e.Form.Controls("Label24").Visible = True
            e.Form.Controls("comboBox4").visible = True
        Else
            e.Form.Controls("Label24").Visible = False
            e.Form.Controls("comboBox4").visible = False
            ' Hiding the reason box also clears it so no stale value stays behind.
            e.Form.Controls("comboBox4").text = ""
        End If
    End Sub


    Public Sub AwAS3nOBNQC0zpqak(ByVal e As Foxtable.ControlEventArgs)
        Dim strText As String
        strText = e.Form.Controls("aggregate").text
        If strText = "" Then
            MsgBox("请先选择要统计的列")
            Exit Sub
        End If
        ' Group columns are added in the fixed order of the checks below, not in the order they
        ' appear in the selection text.
        Dim myGroup As New GroupTableBuilder("销量统计表2", Tables(e.Form.Name & "_Table1").DataTable)
        If strText.Contains("省份") Then
            myGroup.Groups.AddDef("province")
        End If
        If strText.Contains("城市") Then
            myGroup.Groups.AddDef("city")
        End If
        If strText.Contains("医院") Then
            myGroup.Groups.AddDef("hName")
        End If
        If strText.Contains("科室") Then
            myGroup.Groups.AddDef("officeName")
        End If
        If strText.Contains("员工") Then
            myGroup.Groups.AddDef("staffId")
            myGroup.Groups.AddDef("staffName")
        End If
        If strText.Contains("销售经理") Then
            myGroup.Groups.AddDef("xsjl")
            myGroup.Groups.AddDef("xsjlStaffId")
        End If
        If strText.Contains("区域经理") Then
            myGroup.Groups.AddDef("qyjl")
            myGroup.Groups.AddDef("qyjlStaffId")
        End If

        If strText.Contains("销售组长") Then
            myGroup.Groups.AddDef("xszz")
            myGroup.Groups.AddDef("xszzStaffId")
        End If
        If strText.Contains("协调代表") Then
            myGroup.Groups.AddDef("xtdb")
            myGroup.Groups.AddDef("xtdbStaffId")
        End If
        ' The same six total columns are summed whatever grouping was chosen.
        myGroup.Totals.AddDef("cd1Num", False)
        myGroup.Totals.AddDef("cd2Num", False)
        myGroup.Totals.AddDef("cd3Num", False)
        myGroup.Totals.AddDef("cd4Num", False)
        myGroup.Totals.AddDef("cd5Num", False)
        myGroup.Totals.AddDef("moneyTotal", False)
        myGroup.Build()

        Forms("销量模块_销量统计_统计表").Open()
    End Sub


    Public Sub AvZa1LEnZuIZKG43C(ByVal e As Foxtable.ControlEventArgs)
        ' OrElse skips the field reads when no row is selected; a blank hospital or a blank
        ' department alone also blocks adding a customer.
        If Tables("销售模块_工作台_我的市场").Current Is Nothing OrElse (Tables("销售模块_工作台_我的市场").Current!终端医院名称 = "" Or Tables("销售模块_工作台_我的市场").Current!科室名称 = "") Then
            MessageBox.Show("添加客户信息必须先选择对应的科室!")
        Else
            Forms("销售模块_工作台_新增客户信息").Open()
        End If
    End Sub


    Public Sub AqduPMAZQuPPqKEhX(ByVal e As Foxtable.FormEventArgs)
        ' The opener is expected to have stored the id in Vars("窗口传递参数数字") before this form loads.
        e.Form.Controls("id").value = Vars("窗口传递参数数字")
    End Sub


    Public Sub A96RSDzc27SMBm0UW(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub


    Public Sub AKfxJbmFiSH1sv81D(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Save()
    End Sub


    Public Sub AqsZ6iDe9dSfQKBRP(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button12").performClick()
    End Sub


    Public Sub AUmebwXX5jlYB8vbF(ByVal e As Foxtable.ControlEventArgs)
        '编辑模板时执行此事件
        If Functions.Execute("ZMQX", "【销售协调_人员_代表管理_编辑入职邮件】") Then
        Else
            MsgBox("你没有权限,请找协调主管开通权限")
            Exit Sub
        End If
        ' Unloading and then loading again refetches the templates, so edits made elsewhere are
        ' seen.
        DataTables.Unload("ZM_基础档案_邮件模版")
        DataTables.Load("ZM_基础档案_邮件模版")
        With Tables("ZM_基础档案_邮件模版")
            ' Find returns -1 when no row matches; the position then stays unchanged but -1 is
            ' still stored in Vars("r").
            Dim r As Integer = .Find("销售开通协作系统", 0, "分类")
            If r > -1 Then .Position = r
            Vars("r") = r
        End With
        Vars("编辑权限") = "是"

        Forms("通用邮件模板").Open()
    End Sub

    Public Sub AiMRJvebUoFLD5kzC(ByVal e As Foxtable.ControlEventArgs)
        ' Returns at once when ZM禁止连击 reports a repeated click.
        If Functions.Execute("ZM禁止连击") Then Exit Sub
        ' Either permission suffices; Or evaluates both calls.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤专员") Or Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤架构管理") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        Vars("窗口传递参数文本") = "全部"
        Forms("假期管理_年假管理").Show()
    End Sub

    Public Sub AqCy2jSvjxkOieF3F(ByVal e As Foxtable.ControlEventArgs)


        If Tables(e.Form.Name & "_table4").Current Is Nothing Then
            MessageBox.Show("必须选中一条记录!")
            Exit Sub
        End If
        Dim result As DialogResult
        '弹出提示对话框
        result = MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = DialogResult.Yes Then

            ' The row is not removed but marked 已删除, then saved and reloaded so the table shows
            ' the stored state.
            Tables(e.Form.Name & "_table4").Current("状态") = "已删除"
            Tables(e.Form.Name & "_table4").Save()
            Tables(e.Form.Name & "_table4").DataTable.Load()

        End If
    End Sub


    Public Sub A1q6p1o6fXXhF22zm(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("获取数据").PerformClick()
    End Sub
    Public Sub AmjidnfQlRY47F6oz(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("获取数据").PerformClick()
    End Sub


    Public Sub AVZ0wG40qX1jpTHJq(ByVal e As Foxtable.ControlEventArgs)
        ' The target form name is fixed here rather than taken from e.Form.Name.
        Vars("通用模块_传递窗口名称") = "销售协调销售架构管理编辑人员架构"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "上级编号|上级姓名"
        Forms("通用模块_人员信息_查询").Open()
    End Sub


    Public Sub AxBRsQPOSLtcHtAsK(ByVal e As Foxtable.ControlEventArgs)
        Forms("固定资产管理_设备维修记录").Show()
    End Sub


    Public Sub A2plkKli0UomU7J9O(ByVal e As Foxtable.ControlEventArgs)
        Dim c As WinForm.Control
        ' Only TextBox controls in GroupBox2 are locked; other control types there keep their
        ' state.
        For Each c In e.Form.Controls("GroupBox2").children
            If TypeOf c Is WinForm.TextBox Then
                c.ReadOnly = BooleanEnum.True
            End If
        Next
        e.Form.Controls("CheckBox1").ReadOnly = BooleanEnum.True
        e.Sender.enabled = False
        e.Form.Controls("button6").enabled = True
        ' After this, the sender is disabled and button6 is enabled, and the state box reads 编辑.
        e.Form.Controls("state").text = "编辑"
    End Sub


    Public Sub AaD80RuEdkE0FBo2I(ByVal e As Foxtable.ControlEventArgs)
        ' 2019 is passed to 获取下拉有效年 as the starting year of the list.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2019)
    End Sub


    Public Sub AW85VyUfjZpSe5sZl(ByVal e As Foxtable.ControlEventArgs)
        ' Paired with the HideToolTip handler below.
        e.Sender.ShowToolTip("此处填写本月计划新增数,单位个!")
    End Sub


    Public Sub A3GOcTXUsKPC0MXI3(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub


    Public Sub AXw2pTiYZQ7gmW0FS(ByVal e As Foxtable.ControlEventArgs)
        Dim m, y As Integer, q As String

        Dim mytoday = Date.Today
        ' The year comes from one month ago but the season from the current month: in January y is
        ' last year and q is 秋招; in August y is this year and q is 秋招; from February to July q is
        ' 春招 with this year.
        Dim monthAgo = mytoday.AddMonths(-1)
        y = monthAgo.Year
        m = mytoday.Month
        If m >= 2 And m <= 7 Then
            q = "春招"
        Else
            q = "秋招"
        End If
        Tables(e.Form.Name & "_Table1").Filter = "年度 = " & y & " and 类别 = '" & q & "'"
    End Sub


    Public Sub Aawn1KPvEApvTVxRZ(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            Dim r As Row
            For Each r In .Rows
                ' Clears the check mark on each row of the table.
                r.Checked = False
            Next
        End With
    End Sub


    Public Sub ALnYc85eGVWqlWC3A(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            ' Loads every row that has an id, then shows the newest form numbers first.
            .DataTable.LoadFilter = "id is not null"
            .DataTable.Load()
            .Sort = "formNum desc"
        End With
    End Sub


    Public Sub A7QdJbqN0ommkofdy(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("Panel1").visible = False
    End Sub

End Module
