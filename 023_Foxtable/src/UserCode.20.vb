' These are event handlers for many Foxtable forms, grouped into regions by form. They read and
' set form controls, load, filter or fill tables whose names are built from the form name plus a
' suffix such as "_Table1", and open other forms. Forms pass data to each other through the shared
' Vars dictionary: a handler writes keys such as 窗口传递参数文本 before it shows a form, and a Load
' handler can read a key and then clear it. Because of Option Compare Text, the = comparisons on
' strings here ignore case. Several handlers splice control text into filter or SQL strings after
' doubling any single quotes in it.
Option Compare Text

Imports Foxtable
Imports System.Math
Imports Foxtable.Print
Imports Foxtable.Utility
Imports System.Data.OleDb
Imports Foxtable.Data
Imports System.Web
Imports System.Drawing
Imports Newtonsoft.Json
Imports Foxtable.Lib
Imports System.Net.Mail
Imports System.Object

Partial Public Module UserCode
    '此处及以下 UserCode 模块创建的变量可以在所有表中使用
    '注意:所有全局变量都应该在此添加,即此处以上部分不能增加自己的内容,由升级程序自动更新

    '请把自己添加的全局变量及过程/函数放在此处及以下部分，以免更新时被覆盖


#Region "直销系统_快递管理"
    Sub 直销系统_快递管理_刷新_Click(e As ControlEventArgs)
        '点击筛选按钮刷新
        e.Form.Controls("筛选").PerformClick()
    End Sub

    ''' <summary>
    ''' The six salary and label controls are shown only when 职员身份 equals 销售. Any other value,
    ''' including an empty one, hides them all.
    ''' </summary>
    Sub 职员身份_ValueChanged(e As ControlEventArgs)
        '变更布局 22年1月13日1
        Dim ctrlNames As String() = New String() {"试用期津贴", "试用期满后津贴", "岗位津贴", "Label002", "Label103", "Label104"}
        If e.Form.Controls("职员身份").value = "销售" Then
            For Each i As String In ctrlNames
                e.Form.Controls(i).visible = True
            Next
        Else
            For Each i As String In ctrlNames
                e.Form.Controls(i).visible = False
            Next
        End If
    End Sub

    Sub 联系方式_ValueChanged(e As ControlEventArgs)
    End Sub

    ''' <summary>
    ''' Reject throws away the uncommitted changes on the current row of 直销系统_快递管理. It does this for
    ''' a new row and an edited row alike, before the form closes.
    ''' </summary>
    Sub 直销系统_快递管理_撤销_Click(e As ControlEventArgs)
        '22年5月12日1

        '无论是新增还是编辑的时候 都直接关闭 撤销编辑 回到datateble 状态

        Tables("直销系统_快递管理").Current.Reject()

        e.Form.Close()
    End Sub
#End Region

#Region "考勤管理_员工签到记录"
    Sub 员工签到记录_明细_Click(e As ControlEventArgs)
        '记录当前选中的归属年 归属月为变量 再打开"考勤管理_离职对比"
        '22年8月17日1
        Vars("归属年") = e.Form.Controls("Y").value
        ' Both values must be in Vars before Show, so that 考勤管理_离职对比 can read them when it opens.
        Vars("归属月") = e.Form.Controls("m").value

        Forms("考勤管理_离职对比").Show()
    End Sub

#End Region

#Region "公司活动_公司活动拟合表"
    Sub 公司活动_新增活动_Click(e As ControlEventArgs)
        '22年8月28日1
        Vars("窗口传递参数文本") = "新增"
        ' This sets the mode text that the add-activity form receives through Vars.
        Forms("公司活动_新增活动").Show()
    End Sub

#End Region

#Region "考勤管理_T1员工签到记录"
    Sub 考勤管理_T1员工签到记录_Load(e As FormEventArgs)
        '22年8月25日1
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "status='正常' "
        ' The LoadFilter on the line above must be set before Load, so that only rows with status
        ' 正常 are fetched. The header function then takes the same table name.
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

    End Sub

#End Region

#Region "财务管理_年度收入统计"
    Sub 员工收入管理_Click(e As ControlEventArgs)
        Forms("个体户管理_费用管理").Show()
    End Sub
#End Region

#Region "人事模块_人员信息录入"
    Sub 人员信息录入_点击新增_Click(e As ControlEventArgs)
        '**************24年4月29日2
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "  雇佣状态= '在职'  and 员工编号  like '1%' "
        ' Together with the filter above, this loads only employees who are 在职 and whose 员工编号
        ' starts with 1, in ascending ID order. The 提示 label then tells the user what the list now
        ' holds.
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
        e.Form.Controls("提示").text = "*当前检索列表为待入职人员"
    End Sub

#End Region

#Region "考勤管理_员工申请入职"
    Sub 申请入职_填写推荐人_Click_2(e As ControlEventArgs)
        '**********************************************************************************
        '*申请入职 点击 弹出-窗口选择人员信息:选择人事中心在职人员作为主面试官
        '*人员信息 => 申请人
        '**********************************************************************************
        Vars("通用模块_传递窗口名称") = e.Form.Name
        ' These keys set up the generic person picker. The source fields 员工姓名|员工编号 and the
        ' receiving controls chiefInterviewer|chiefInterviewerStaffId are written as matching
        ' pipe-separated lists. The candidates are limited to in-service staff of 人事中心.
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80"
        Vars("窗口传递人员字段条件") = "部门分组= '人事中心' and  雇佣状态  = '在职'"
        Vars("通用模块_传递控件接收字段") = "chiefInterviewer|chiefInterviewerStaffId"
        Functions.Execute("打开窗口通用方法", "通用模块_人员信息_全自定义查询", 1) '回调主面试官=>chiefInterviewer
    End Sub
#End Region

#Region "纯市场部_客户信息变更记录表"
    Sub 客户信息变更记录_保存并确认_Click(e As ControlEventArgs)
        '*********************************************************************
        '*完成填写
        '*********************************************************************
        Tables("销售模块_客户信息_Table2").Current.Save()
        ' Save runs before the form closes, so the current row of 销售模块_客户信息_Table2 is written to
        ' storage and not left pending.
        e.Form.Close()
    End Sub
#End Region

#Region "销售模块_客户信息"
    Sub City1_ButtonClick(e As ControlEventArgs)
        '*********************************************************************
        '*添加表单赋值 省城区分层 22年4月21日
        '*********************************************************************
        '清空市、区
        If DataTables.Contains("基础档案_行政区域") = False Then
            ' The region table is loaded only when it is not already loaded, so later clicks reuse
            ' the copy in memory.
            DataTables.Load("基础档案_行政区域")
        End If
        e.Form.Controls("City1").value = ""
        e.Form.Controls("District1").value = ""
        Dim municipalities As String = "北京市天津市上海市重庆市"
        ' Direct-administered cities have no district level, so District1 is hidden for them. An
        ' empty province also matches, because Contains("") is true.
        If municipalities.Contains(e.Form.Controls("Province1").text) Then
            e.Form.Controls("District1").visible = False
        Else
            e.Form.Controls("District1").visible = True
        End If

    End Sub

    Sub Province1_ButtonClick(e As ControlEventArgs)
        '*********************************************************************
        '*添加表单赋值 省城区联动 22年4月21日
        '*********************************************************************
        If DataTables.Contains("基础档案_行政区域") = False Then
            DataTables.Load("基础档案_行政区域")
        End If
        Dim province As String = e.Form.Controls("Province1").Value

        ' The dropdown is rebuilt from the 省 column of the region table, with no filter.
        e.Sender.ComboList = DataTables("基础档案_行政区域").GetComboListString("省", "", "")

    End Sub

    Sub 市场编辑_Click(e As ControlEventArgs)
        '有市场编辑权限时 开放各字段和保存按钮
        Dim id As Integer = e.Form.Controls("窗口传递参数数字").value
        ' The Then branch is empty, so only a false result acts. It shows the message and exits,
        ' and the fields stay disabled.
        If Functions.Execute("判断是否有市场编辑权限", id) Then
        Else
            MsgBox("没有权限")
            Exit Sub
        End If
        Dim readOnlyFields As String() = New String() {"fullname", "operationRecord"}
        Dim editFields As String() = New String() {"hasSkin", "pharmacyCondition", "testMethod", "joinModel", "attitude", "dailyNum", "doctorNum", "orderDoctorNum", "maxDoctor", "checkRate", "positiveRate", "transferRate", "firstPri", "secondPri", "hasDrug", "manageMethod", "hasPatientFile", "canVisit", "difficulty", "bePrimary"}
        For Each i As String In editFields
            e.Form.Controls(i).enabled = True
        Next
        e.Form.Controls("保存").enabled = True
        e.Form.Controls("保存并确认").enabled = True
        ' The button that opened the fields for editing disables itself, so the enabling happens
        ' once per form session.
        e.Sender.enabled = False
    End Sub
#End Region

#Region "内勤模块_费用管理_人员考勤"
    Sub 内勤模块_费用管理_人员考勤_Load(e As FormEventArgs)
        '*********************************************************************
        '*日期
        '*********************************************************************
        e.Form.Controls("日期").value = Now.Date
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' Each attendance status word is registered as a named user style, with a background
        ' colour and a black text colour.
        t.DataTable.AddUserStyle("迟到", Color.Red, Color.Black)
        t.DataTable.AddUserStyle("未签", Color.Yellow, Color.Black)
        t.DataTable.AddUserStyle("正常", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("早退", Color.Red, Color.Black)
        t.DataTable.AddUserStyle("距离过远", Color.Red, Color.Black)
        t.DataTable.AddUserStyle("离职", Color.Red, Color.Black)
    End Sub

    Sub 费用计算_Click(e As ControlEventArgs)
        Forms("内勤模块_费用管理_T费计算").Open()
    End Sub

    Sub 屏蔽离职销售员_CheckedChanged(e As ControlEventArgs)
        ' When the box is checked, only 在职 rows show. When it is unchecked, the blank filter shows
        ' all rows.
        If e.Form.Controls("屏蔽离职销售员").checked = True Then
            Tables(e.Form.Name & "_Table33").Filter = " 雇佣状态= '在职'"
        Else
            Tables(e.Form.Name & "_Table33").Filter = " "
        End If
    End Sub

    Sub 考勤统计_查询_Click(e As ControlEventArgs)
        '按归属年月加载 月份为0时加载全年
        Dim yearValue As Integer = e.Form.Controls("belongedYear").value
        Dim monthValue As Integer = e.Form.Controls("belongedMonth").value
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' A month of 0 means the whole year. The filter then drops the month condition and the
        ' expected attendance is fixed at 21. A month from 1 to 12 is needed for the other branch,
        ' because New Date would reject anything else.
        If monthValue = 0 Then
            t.DataTable.LoadFilter = "a.beDel = 0 and a.belongedYear = '" & yearValue & "'"
            e.Form.Controls("应出勤天数").value = 21
        Else
            t.DataTable.LoadFilter = "a.beDel = 0 and a.belongedYear = '" & yearValue & "' and a.belongedMonth = '" & monthValue & "'"
            ' The expected working days are counted from day 1 to the last day of the chosen
            ' month. For February that last day is DaysInMonth, 28 or 29, depending on the year.
            e.Form.Controls("应出勤天数").value = Functions.Execute("工作日天数计算", New Date(yearValue, monthValue, 1), New Date(yearValue, monthValue, Date.DaysInMonth(yearValue, monthValue)))
        End If
        ' Load runs after LoadFilter is set, so the filter applies to this fetch.
        t.DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "staffId asc"
        Tables(e.Form.Name & "_Table1").GrandTotal = True
        ' Each combo list starts with 全部, followed by the distinct values of the freshly loaded
        ' rows. The lists therefore match the current year and month.
        e.Form.Controls("staffType").comboList = "全部|" & Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("staffType", "", "")
        e.Form.Controls("belongedCompany").comboList = "全部|" & Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("belongedCompany", "", "")
        ' After reloading, this fires button3's handler on the same form.
        e.Form.Controls("button3").performClick()
    End Sub

    Sub 计算设定_Click(e As ControlEventArgs)
        ' The settings table is loaded once, before the settings form opens.
        If DataTables.Contains("内勤模块_计算设定") = False Then
            DataTables.Load("内勤模块_计算设定")
        End If
        Forms("内勤模块_费用管理_计算设定").Show()
    End Sub

    Sub 其他代扣明细_Load(e As FormEventArgs)
        '参数格式: 员工编号|年|月
        Dim param As String = Vars("窗口传递参数文本")
        ' The key is cleared as soon as it is read. The caller must set it to three pipe-separated
        ' parts, staff ID, year and month, for example "A01|Y|M". Fewer than three parts makes the
        ' indexing below fail.
        Vars("窗口传递参数文本") = ""
        Dim staffId As String = param.Split("|"c)(0)
        Dim yearText As String = param.Split("|"c)(1)
        Dim monthText As String = param.Split("|"c)(2)
        Dim sql As String = "Select staffId As 员工编号,staffName As 员工姓名,withholdingType As 其他代扣类型,withholdingMoney As 其他代扣金额,belongedYear as 年,belongedMonth as 月 from ralrinor_hr_paymentStaff_record_otherWithholding  where staffId = '" & staffId.Replace("'", "''") & "' and belongedYear = '" & yearText.Replace("'", "''") & "' and belongedMonth = '" & monthText.Replace("'", "''") & "'"
        ' Fill replaces the table's contents with the result of the SQL, which runs on the named
        ' data source. The three values in it have their quotes doubled.
        Tables(e.Form.Name & "_Table1").Fill(sql, "精武门最高数据源", True)
    End Sub

#End Region

#Region "公共实例_重点访问客户库"

    Sub 重点访问客户库_打印_Click_1(e As ControlEventArgs)
        Dim pd As New Foxtable.PrintDoc  '创建打印工具
        Dim rt As New C1.C1Preview.RenderTable
        Dim dt As Table = Tables("基础档案_员工")

        Dim fields() As String = {"员工编号", "员工姓名", "部门代码", "性别", "雇佣状态", "人员类别"}

        rt.Width = "Auto"  '宽度自适应
        rt.SplitHorzBehavior = 1  '允许跨页拆分,即当表格一页放不下的时候允许拆分到下一页
        rt.Style.Font = dt.Font
        ' Row 0 holds the column titles, so data row y of the employee table goes into print row y
        ' + 1. Numeric and date columns are right-aligned.
        For x As Integer = 0 To fields.Length - 1
            rt.Cells(0, x).Text = fields(x)  '第0行显示列表头
            rt.Cells(0, x).Style.TextAlignHorz = Global.C1.C1Preview.AlignHorzEnum.Center
            rt.Cols(x).Width = dt.Cols(fields(x)).PrintWidth '列宽取打印宽度
            If dt.Cols(fields(x)).IsNumeric OrElse dt.Cols(fields(x)).IsDate Then
                rt.Cols(x).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right      '数字向右对齐
            End If
            For y As Integer = 0 To dt.Rows.Count - 1
                ' Each row in the table's Rows is printed, one cell per field.
                rt.Cells(y + 1, x).Text = dt.Rows(y)(fields(x))
            Next
        Next
        rt.Style.GridLines.All = New C1.C1Preview.LineDef(Color.Gray)  '表格线颜色
        rt.CellStyle.Spacing.All = 0.5  '单元格内边距
        rt.Rows(0).Style.TextAlignHorz = 1 '设置表头居中对齐
        ' Row 0 is marked as the header row group of the render table.
        rt.RowGroups(0, 1).Header = 3    '设置表头

        pd.Body.Children.Add(rt)
        pd.Preview()     '显示打印预览窗口
    End Sub

#End Region

#Region "内勤模块_周计划表"
    Sub 直销系统_周计划表_撤销_Click(e As ControlEventArgs)
        '2023/03/14
        Tables("销售模块_周计划表").Current.Reject()
        ' After the current plan row is rejected, the detail table is loaded again before the form
        ' closes.
        Tables("销售模块_周计划明细表").DataTable.Load(False)
        e.Form.Close()
    End Sub
#End Region

#Region "公共实例_客户信息_T3销售拜访计划明细"
    Sub btn_全部不勾_Click(e As ControlEventArgs)
        '取消勾选所有行
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' This unchecks each row in the table's Rows.
        For Each r As Row In t.Rows
            r.Checked = False
        Next
    End Sub

#End Region

#Region "人事模块_薪资管理_员工薪资项目盘点统计"
    Sub 生成按钮_Click(e As ControlEventArgs) '22年10月28日1
        '**********************************************************************************
        '*年、季度、药品类型,任何一个下拉框发生信息变更:
        '*变更“生成按钮”的标题名
        '**********************************************************************************
        e.Form.Controls("Button1").Text = "生成" & e.Form.Controls("y").Value & "年" & e.Form.Controls("quarter").Value & e.Form.Controls("drugType").Value & "人员盘点数据"

    End Sub

#End Region

#Region "公共实例_客户检索结果"
    Sub 查询执行_Click(e As ControlEventArgs)
        '*********************************************************************
        '*检索框搜索
        '*********************************************************************
        Dim txt As String = e.Form.Controls("a").text
        Dim str As String
        Dim key As String() = {"no", "remarks"}
        Dim list As List(Of String) = New List(Of String)
        ' Empty text clears the filter, so all rows show. Text "ab" gives "no Like '%ab%' OR
        ' remarks Like '%ab%'".
        If txt = "" Then
            str = ""
        Else
            For Each word As String In key
                list.Add(word & " Like '%" & txt.Replace("'", "''") & "%'")
            Next
            str = String.Join(" OR ", list.ToArray())
        End If
        Tables(e.Form.Name & "_Table1").Filter = str
    End Sub

    Sub 搜索_TextChanged(e As ControlEventArgs)
        '按仓库、医院、员工姓名、员工编号模糊检索
        Dim txt As String = e.Sender.text
        Dim str As String = ""
        Dim fields As String() = {"storageName", "hName", "staffName", "staffId"}
        For Each field As String In fields
            ' Each field adds " or field like '%txt%'", so the string starts with a leading " or
            ' ".
            str = str & " or " & field & " like '%" & Replace(txt, "'", "''") & "%'"
        Next
        ' Trim removes the leading space. Trim("o"c) and Trim("r"c) then strip the "o" and "r" of
        ' the first "or". The string ends with a quote, so its end is not affected. With empty
        ' text, every field gets like '%%', which matches every non-null value.
        str = str.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = str
    End Sub

    Sub 触发查询_Click(e As ControlEventArgs)
        ' The query button only forwards to button2's handler.
        e.Form.Controls("button2").performClick()
    End Sub

    Sub 关闭_Click(e As ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub 加载全部_Click(e As ControlEventArgs)
        ' The filter 1=1 loads every row, which are then sorted newest first by createTime.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "1=1 "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "createTime desc "
    End Sub

    Sub 总计数_MouseEnter(e As ControlEventArgs)
        ' The tooltip stays for 1500 milliseconds.
        e.Sender.ShowToolTip("该数据自动汇总下表的总计数", 1500)
    End Sub

    Sub 取消_Click(e As ControlEventArgs)
        e.Form.Close()
    End Sub
#End Region

#Region "公共模块_人员信息"
    Sub 人员信息_DropDown(e As ControlEventArgs)
    End Sub

    Sub 选择部门负责人_Click(e As ControlEventArgs)
        ' The window name is a fixed string here, not e.Form.Name. 员工编号|员工姓名 match the receiving
        ' controls 负责人工号|部门负责人 in that order.
        Vars("通用模块_传递窗口名称") = "部门管理添加根节点"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "负责人工号|部门负责人"
        Forms("通用模块_人员信息_查询").Open()
    End Sub
#End Region

End Module
