' Form event handlers for a Foxtable application. Some switch editing controls on or off, some
' build filter expressions for the form's tables, some load data with a load filter, and some open
' other forms after passing parameters through the global Vars collection. Most handlers find
' their table by the form's name plus a suffix such as "_Table1" or "_Table2". Option Compare Text
' makes the module's string comparisons case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Discards unsaved edits on the current row of 招聘人才库 and returns the form to view mode. Only
    ''' Button8 and Button9 are left enabled; every other listed control is disabled.
    ''' </summary>
    Public Sub CancelTalentEdit(ByVal e As Foxtable.ControlEventArgs)
        Tables("招聘人才库").Current.Reject()
        e.Form.Controls("Button8").Enabled = True
        e.Form.Controls("Button1").Enabled = False
        e.Form.Controls("Button3").Enabled = False
        e.Form.Controls("Button9").Enabled = True
        e.Form.Controls("ComboBox3").Enabled = False
        e.Form.Controls("textbox3").Enabled = False
        e.Form.Controls("textbox5").Enabled = False
        e.Form.Controls("DropBox1").Enabled = False

        e.Form.Controls("textbox4").Enabled = False
        e.Form.Controls("textbox2").Enabled = False
        e.Form.Controls("ComboBox1").Enabled = False

        e.Form.Controls("textbox12").Enabled = False
        e.Form.Controls("textbox02").Enabled = False
        e.Form.Controls("combobox2").Enabled = False

        e.Form.Controls("textbox05").Enabled = False
        e.Form.Controls("ComboBox4").Enabled = False
        e.Form.Controls("textbox15").Enabled = False
        e.Form.Controls("textbox11").Enabled = False
        e.Form.Controls("DateTimePicker2").Enabled = False
        e.Form.Controls("ComboBox8").Enabled = False
        e.Form.Controls("Button2").Enabled = False
        e.Form.Controls("DateTimePicker1").Enabled = False
        e.Form.Controls("Button4").Enabled = False

        e.Form.Controls("textbox01").Enabled = False
        e.Form.Controls("textbox13").Enabled = False

        e.Form.Controls("ComboBox9").Enabled = False
        e.Form.Controls("textbox6").Enabled = False
        e.Form.Controls("DateTimePicker3").Enabled = False
        e.Form.Controls("DateTimePicker4").Enabled = False
        e.Form.Controls("textbox7").Enabled = False
        e.Form.Controls("textbox8").Enabled = False
        e.Form.Controls("textbox14").Enabled = False
        e.Form.Controls("textbox06").Enabled = False
        e.Form.Controls("textbox07").Enabled = False
        e.Form.Controls("textbox08").Enabled = False

        ' These two text boxes are made read-only rather than disabled, so they stay enabled but
        ' cannot be edited.
        e.Form.Controls("textbox9").ReadOnly = True
        e.Form.Controls("textbox1").ReadOnly = True
        e.Form.Controls("ComboBox10").Enabled = False
        e.Form.Controls("ComboBox01").Enabled = False
    End Sub

    ''' <summary>
    ''' Builds one filter from six condition boxes, and each condition is tested against all eight
    ''' columns in zd. Single quotes are doubled so that typed text cannot end the string literal
    ''' early.
    ''' </summary>
    Public Sub FilterByConditions(ByVal e As Foxtable.ControlEventArgs)
        Dim a1 As String = CStr(e.Form.Controls("条件一").text).Replace("'", "''")
        Dim a2 As String = CStr(e.Form.Controls("条件二").text).Replace("'", "''")
        Dim a3 As String = CStr(e.Form.Controls("条件三").text).Replace("'", "''")
        Dim a4 As String = CStr(e.Form.Controls("条件四").text).Replace("'", "''")
        Dim a5 As String = CStr(e.Form.Controls("条件五").text).Replace("'", "''")

        Dim a6 As String = CStr(e.Form.Controls("条件六").text).Replace("'", "''")

        Dim zd() As String = {"员工编号", "员工姓名", "公司邮箱", "省份", "城市", "劳动合同类型", "人员类别", "职员身份"}

        ' The strings start as Nothing, and in VB Nothing = "" is True, so on the first column
        ' each builder takes the branch without " or ".
        Dim w1, w2, w3, w4, w5, w6, wr As String
        For Each col As String In zd
            ' 判断是否是第一个条件
            If w1 = "" Then
                w1 &= col & " like '%" & a1 & "%' " ' 第一个条件，不需要拼接 ' or
            Else
                w1 &= " or " & col & " Like '%" & a1 & "%' " ' 不是第一个条件，使用 ' or 进行拼接
            End If

            If w2 = "" Then
                w2 &= col & " like '%" & a2 & "%' " ' 第一个条件，不需要拼接 ' or
            Else
                w2 &= " or " & col & " Like '%" & a2 & "%' " ' 不是第一个条件，使用 ' or 进行拼接
            End If
            If w3 = "" Then
                w3 &= col & " like '%" & a3 & "%' " ' 第一个条件，不需要拼接 ' or
            Else
                w3 &= " or " & col & " Like '%" & a3 & "%' " ' 不是第一个条件，使用 ' or 进行拼接
            End If
            ' Conditions four to six use exact equality, while one to three use a contains-match
            ' with Like.
            If w4 = "" Then
                w4 &= col & " = '" & a4 & "' " ' 第一个条件，不需要拼接 ' or
            Else
                w4 &= " or " & col & " = '" & a4 & "' " ' 不是第一个条件，使用 ' or 进行拼接
            End If
            If w5 = "" Then
                w5 &= col & " = '" & a5 & "' " ' 第一个条件，不需要拼接 ' or
            Else
                w5 &= " or " & col & " = '" & a5 & "' " ' 不是第一个条件，使用 ' or 进行拼接
            End If
            If w6 = "" Then
                w6 &= col & " = '" & a6 & "' " ' 第一个条件，不需要拼接 ' or
            Else
                w6 &= " or " & col & " = '" & a6 & "' " ' 不是第一个条件，使用 ' or 进行拼接
            End If
        Next


        ' Each group is parenthesised so its ORs stay inside it when the groups are joined with
        ' AND. For example, a1 = "张" gives (员工编号 like '%张%' or 员工姓名 Like '%张%' ... ).
        w1 = "(" & w1 & ")"
        w2 = "(" & w2 & ")"
        w3 = "(" & w3 & ")"
        w4 = "(" & w4 & ")"
        w5 = "(" & w5 & ")"
        w6 = "(" & w6 & ")"
        ' Rows with 是否选中 = 1 are always excluded. Conditions one to three are always added; an
        ' empty one becomes Like '%%', which matches any non-null value.
        wr = "(是否选中 is null or 是否选中 <> 1 ) and " & w1 & " and " & w2 & " and " & w3

        ' Exact-match conditions are added only when they are non-empty, because an empty one
        ' would require a column to equal ''.
        If a4 <> "" Then
            wr &= " and " & w4
        End If
        If a5 <> "" Then
            wr &= " and " & w5
        End If
        If a6 <> "" Then
            wr &= " and " & w6
        End If

        Tables(e.Form.Name & "_Table2").Filter = wr
        ' Shows the final expression in 条件汇总 so the user can see the filter that was applied.
        e.Form.Controls("条件汇总").text = wr

    End Sub

    Public Sub EmptyControlHandler(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub EmptyFormHandler(ByVal e As Foxtable.FormEventArgs)
    End Sub

    Public Sub LoadResignedStaff(ByVal e As Foxtable.ControlEventArgs)
        ' LoadFilter and LoadOrder are set before Load() so that the load brings in only resigned
        ' staff, oldest hire date first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 劳资雇佣状态  = '离职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub StatusChanged(ByVal e As Foxtable.ControlEventArgs)
        ' "已处理" disables Button1 and Button2, and "新增" hides button1. Any other value leaves the
        ' controls as they are.
        If e.Sender.value = "已处理" Then
            e.Form.Controls("Button1").enabled = False
            e.Form.Controls("Button2").enabled = False
        ElseIf e.Sender.value = "新增" Then
            e.Form.Controls("button1").visible = False
        End If
    End Sub

    ''' <summary>
    ''' Fills Vars for the shared person-lookup form before it is shown. The two pipe-separated
    ''' source fields and the two receiving controls are listed in the same order: 员工姓名 with
    ''' highestChiefName, and 员工编号 with highestChiefStaffId.
    ''' </summary>
    Public Sub SelectHighestChief(ByVal e As Foxtable.ControlEventArgs)
        '通知窗口名称
        Vars("通用模块_传递窗口名称") = e.Form.Name
        '传递数据来源字段
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        '窗口传递字段
        Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份,省份,城市"
        '窗口传递字段表头（用于新页面是本地数据时专用）
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80|省份|100|城市|100"
        '传递控件接收字段
        Vars("通用模块_传递控件接收字段") = "highestChiefName|highestChiefStaffId"
        Forms("通用模块_人员信息_查询_自定义").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub ShowChangeLog(ByVal e As Foxtable.ControlEventArgs)
        ' The parameter is set before Show so it is already in place when the query form opens.
        Vars("窗口传递参数数字") = 34901
        Forms("修改记录查询").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AddSpecialExpense(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "新增"
        Forms("销售模块_畅皓特殊费用编辑").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub ClearTable1Filter(ByVal e As Foxtable.ControlEventArgs)
        ' Hides every row that has an employee number, which empties the view of normal rows
        ' without reloading.
        Tables(e.Form.Name & "_Table1").Filter = "员工编号 is null"
    End Sub

    ''' <summary>
    ''' Reloads Table1 for the chosen period. If belongedMonth is "全部", the month condition is left
    ''' out; if it is 5, the filter becomes "a.belongedYear =&lt;year&gt; AND a.belongedMonth =5".
    ''' </summary>
    Public Sub LoadWithholdingByPeriod(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table = Tables(e.Form.Name & "_Table1")
        Dim year As Integer = e.Form.Controls("belongedYear").value

        Dim filters As New List(Of String)
        filters.Add("a.belongedYear =" & CStr(year))
        If e.Form.Controls("belongedMonth").text = "全部" Then
        Else
            Dim month As Integer = e.Form.Controls("belongedMonth").value
            filters.Add("a.belongedMonth =" & CStr(month))
        End If

        dt.DataTable.LoadFilter = String.Join(" AND ", filters.ToArray())
        dt.DataTable.Load()
        ' The grand total is switched on after the load, so it sums the newly loaded
        ' withholdingMoney values.
        dt.Cols("withholdingMoney").GrandTotal = True
        dt.GrandTotal = True
    End Sub

    Public Sub ValidatePhone(ByVal e As Foxtable.ControlEventArgs)
        ' Only the length is checked: any 11 characters pass. On failure, focus goes back to the
        ' field for correction.
        If e.Form.Controls("通讯电话").text.length <> 11 Then
            System.Windows.Forms.MessageBox.Show("格式错误")
            e.Form.Controls("通讯电话").Select()

        End If

    End Sub

    ''' <summary>
    ''' Clears the check mark on every row of the form's Table1.
    ''' </summary>
    Public Sub UncheckAllRows(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table = Tables(e.Form.Name & "_Table1")
        For Each dr As Row In dt.Rows
            dr.Checked = False
        Next
    End Sub

    Public Sub FilterByHospital(ByVal e As Foxtable.ControlEventArgs)
        ' Contains-match on 医院, with quotes doubled as in FilterByConditions.
        Tables(e.Form.Name & "_Table1").Filter = "  医院  Like '%" & CStr(e.Form.Controls("医院").text).Replace("'", "''") & "%'  "

    End Sub

    Public Sub ShowAnnualLeave(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "销售"
        Forms("假期管理_年假管理").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub CancelHospitalEdit(ByVal e As Foxtable.ControlEventArgs)
        ' Discards the current row's unsaved changes before closing, so nothing half-edited
        ' remains.
        Tables("基础档案_终端医院").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub FilterWeeklyPlanByYear(ByVal e As Foxtable.ControlEventArgs)
        Dim y As Integer
        ' Text that is not an integer leaves the existing filter unchanged. This table is named
        ' directly rather than taken from the form's name.
        If Integer.TryParse(CStr(e.Sender.text), y) Then
            Tables("销售模块_周计划管理_Table1").Filter = " 年度 = " & CStr(y) & " "
        End If
    End Sub

    Public Sub ShowExpenseImport(ByVal e As Foxtable.ControlEventArgs)
        Forms("个体户管理_费用管理_导入").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub


    Public Sub TrimSenderText(ByVal e As Foxtable.ControlEventArgs)
        ' Writes the trimmed text back through value, removing leading and trailing whitespace.
        Dim v As String = e.Sender.text
        e.Sender.value = v.Trim
    End Sub

End Module
