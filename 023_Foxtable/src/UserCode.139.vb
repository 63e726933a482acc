' Event handlers for Foxtable forms and controls. Most build a SQL-style LoadFilter from control
' text and reload the grid named after the form (the form name plus "_Table1" or "_Table2").
' Others open forms, copy current-row values into controls, or toggle control state. Forms pass
' data through shared OO_00oOO.Vars entries such as "窗口传递参数文本", "窗口传递参数数字" and "通用模块_传递窗口名称",
' which the caller must set before the receiving form's handler reads them. Option Compare Text
' makes string comparisons in this module ignore case.
Option Compare Text

Imports System.Windows.Forms
Imports Foxtable

Partial Public Module UserCode

    Public Sub 加载表2全部数据(ByVal e As Foxtable.ControlEventArgs)
        ' LoadFilter must be assigned before Load, because Load reads the filter that is current
        ' at that moment.
        OO_00oOO.Tables.Item(e.Form.Name & "_Table2").DataTable.LoadFilter = "a.id is not null"
        OO_00oOO.Tables.Item(e.Form.Name & "_Table2").DataTable.Load(True, Nothing)
    End Sub

    Public Sub 查询销售员房租情况(ByVal e As Foxtable.ControlEventArgs)
        Dim 年 As String = e.Form.Controls("rentYear").text
        Dim 月 As String
        月 = e.Form.Controls("rentMonth").text
        ' Val keeps only the leading number, so "2024年" gives 2024, while text such as "abc" gives
        ' 0 and the filter then matches rentYear = 0.
        Dim 条件 As String = "status1= '已确认' and rentYear = " & Val(年) & " and rentMonth =" & Val(月)
        ' When the named function returns True, rows flagged lzNotSee are excluded. A null or 0
        ' flag still counts as visible.
        If OO_00oOO.Functions.Execute("ZMQX", "销售协调_人员_办事处_劳资不可见") Then
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = 条件 & " and (lzNotSee is null or lzNotSee = 0) "
        Else
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = 条件
        End If
        OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)
        ' The label uses the raw control text rather than the Val result, so it shows exactly what
        ' the user typed.
        e.Form.Controls("Label1").text = "当前显示的是" & 年 & "年" & 月 & "月销售员房租情况"
    End Sub

    Public Sub 打开新增医院窗口(ByVal e As Foxtable.ControlEventArgs)
        ' The region table is loaded only when it is absent, so later opens reuse the table
        ' already in memory.
        If Not OO_00oOO.DataTables.Contains("基础档案_行政区域") Then
            OO_00oOO.DataTables.Load("基础档案_行政区域")
        End If
        OO_00oOO.Forms("内勤模块_终端客户管理_新增医院").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub 打开企业微信文件操作记录(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("企业微信_文件操作记录").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub 按省份设置经理列表(ByVal e As Foxtable.ControlEventArgs)
        ' Fills the sender's drop-down with the managers of rows whose 省份 equals the current
        ' province text. An empty province text yields the filter 省份 = ''.
        e.Sender.ComboList = OO_00oOO.Tables.Item("市场安排总览_Table1").DataTable.GetComboListString("经理", "省份 = '" & e.Form.Controls("省份").text & "'", "")
    End Sub

    Public Sub 打开查看其他代扣明细(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Functions.Execute("打开窗口通用方法", "薪资模块_查看其他代扣明细数据", 1)
    End Sub

    Public Sub 关闭本窗口(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub 追加加载新工作单(ByVal e As Foxtable.ControlEventArgs)
        ' Takes the highest identity among the rows already loaded. The append then fetches only
        ' newer rows: with a maximum of 120, rows from 121 upward are added and the loaded rows
        ' are kept.
        Dim 最大编号 As Integer = OO_00oOO.DataTables("基础档案_工作单").Compute("Max(_Identify)")
        Dim 条件 As String
        条件 = "[_Identify] > " & 最大编号
        OO_00oOO.DataTables("基础档案_工作单").AppendLoad(条件, False, Nothing)
    End Sub

    Public Sub 加载三个月内到期劳务合同(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("TabControl1").SelectedIndex = 1
        Dim 年 As String = Today.Year
        Dim 月 As String = Today.Month
        ' Starts from day 1 of the current month and adds three months. A day in month 5 therefore
        ' gives a cutoff of day 1 of month 8, and contracts ending before that cutoff are loaded.
        Dim 月初 As Date = New Date(CInt(年), CInt(月), 1)
        Dim 截止日期 As Date = 月初.AddMonths(3)
        OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.雇佣状态='在职' and a.职员身份 ='销售' and c.contractType= '劳务合同' and c.endDate < '" & 截止日期 & "'"
        OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)
        ' Names the four columns to keep visible, each paired with -1 in the pipe-separated list.
        OO_00oOO.Tables.Item(e.Form.Name & "_Table1").SetColVisibleWidth("员工编号|-1|员工姓名|-1|endDate|-1|人员类别|-1")
    End Sub

    Public Sub 切换增减员类型(ByVal e As Foxtable.ControlEventArgs)
        ' The checked state picks the addition types and tab 0, or the reduction types and tab 1.
        ' The text is cleared first so a value from the other list does not remain.
        If e.Sender.Checked Then
            e.Form.Controls("changeType").text = ""
            e.Form.Controls("changeType").comboList = "新增员|转移增员"
            e.Form.Controls("TabControl1").SelectedIndex = 0
        Else
            e.Form.Controls("changeType").text = ""
            e.Form.Controls("changeType").comboList = "离职减员|转移减员"
            e.Form.Controls("TabControl1").SelectedIndex = 1
        End If
    End Sub

    Public Sub 打开新增静态数据字典(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("系统_运维管理_静态数据字典配置_新增").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub 填充终端医院信息(ByVal e As Foxtable.FormEventArgs)
        If Not OO_00oOO.DataTables.Contains("基础档案_行政区域") Then
            OO_00oOO.DataTables.Load("基础档案_行政区域")
        End If
        ' Copies fields from the current row of the market management grid, so that grid needs a
        ' current row when this form loads.
        e.Form.Controls("国").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("国")
        e.Form.Controls("省").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("省")
        e.Form.Controls("市").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("市")
        e.Form.Controls("县").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("县")
        e.Form.Controls("医院编码").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("医院编码")
        e.Form.Controls("地区编码").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("地区编码")
        e.Form.Controls("终端医院名称").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("终端医院名称")
        e.Form.Controls("终端医院别名").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("终端医院别名")
        e.Form.Controls("简称").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("简称")
        e.Form.Controls("开发类型").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("开发类型")
        e.Form.Controls("医院地址").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("医院地址")
        e.Form.Controls("医院等级").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("医院等级")
        e.Form.Controls("经度").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("经度")
        e.Form.Controls("纬度").value = OO_00oOO.Tables.Item("销售协调市场管理_Table1").Current.Item("纬度")
    End Sub

    Public Sub 选择调岗申请人(ByVal e As Foxtable.ControlEventArgs)
        ' The three variables give the generic person query form its target form, the
        ' pipe-separated source fields, and the receiving controls, listed in matching order (员工编号
        ' to 申请人工号, and so on). They must be set before the form is opened.
        OO_00oOO.Vars.Var("通用模块_传递窗口名称") = "销售模块_调岗申请_新增"
        OO_00oOO.Vars.Var("通用模块_传递数据来源字段") = "员工编号|员工姓名|公司电话"
        OO_00oOO.Vars.Var("通用模块_传递控件接收字段") = "申请人工号|申请人|申请人电话"
        OO_00oOO.Forms("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub 打开静态数据字典配置(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("系统_运维管理_静态数据字典配置").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub 统计匹配成功纯销量(ByVal e As Foxtable.ControlEventArgs)
        ' Groups the form's Table1 rows by ten columns and totals the five 纯销 columns, counting
        ' only rows whose 匹配结果 is '匹配成功'.
        Dim 统计 As New GroupTableBuilder("销量统计表", OO_00oOO.DataTables(e.Form.Name & "_Table1"))
        统计.Groups.AddDef("终端医院")
        统计.Groups.AddDef("终端科室")
        统计.Groups.AddDef("库存点名称")
        统计.Groups.AddDef("年")
        统计.Groups.AddDef("月")
        统计.Groups.AddDef("报销人")
        统计.Groups.AddDef("报销人工号")
        统计.Groups.AddDef("hospitalId")
        统计.Groups.AddDef("officeId")
        统计.Groups.AddDef("storageId")
        统计.Totals.AddDef("纯销1号", False)
        统计.Totals.AddDef("纯销2号", False)
        统计.Totals.AddDef("纯销3号", False)
        统计.Totals.AddDef("纯销4号", False)
        统计.Totals.AddDef("纯销5号", False)
        统计.Filter = "匹配结果 = '匹配成功'"
        统计.Build()
        ' Build creates a DataTable named 销量统计表, which is then bound by that name as the data
        ' source of Table2.
        OO_00oOO.Tables.Item(e.Form.Name & "_Table2").DataSource = OO_00oOO.DataTables("销量统计表")
    End Sub

    Public Sub 单击筛选人员(ByVal e As Foxtable.ControlEventArgs)
        ' Simulates a click on the 筛选人员 button so its own click handler runs.
        e.Form.Controls("筛选人员").performClick()
    End Sub

    Public Sub 按关键字筛选人员(ByVal e As Foxtable.ControlEventArgs)
        ' The keyword passes through EscapeLikeFilterText before it is placed inside the like
        ' pattern. A row matches when either 员工编号 or 员工姓名 contains the keyword.
        Dim 关键字 As String = EscapeLikeFilterText(e.Sender.text)
        Dim 表 As Table = OO_00oOO.Tables.Item(e.Form.Name & "_Table2")
        表.Filter = "员工编号 like '%" & 关键字 & "%' or 员工姓名 like '%" & 关键字 & "%'"
    End Sub

    Public Sub 检查窗口传递参数(ByVal e As Foxtable.FormEventArgs)
        ' An empty text parameter or a zero numeric parameter shows an error and closes the form
        ' right after it loads.
        If OO_00oOO.Vars.Var("窗口传递参数文本") = "" Or OO_00oOO.Vars.Var("窗口传递参数数字") = 0 Then
            MessageBox.Show("参数错误！")
            e.Form.Close()
        End If
    End Sub

    Public Sub 切换辅助计量单位(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Checked = True Then
            e.Form.Controls("cInvUnit2").Enabled = True
            e.Form.Controls("cInvUnit2Num").Enabled = True
        Else
            ' Unchecking also clears both auxiliary-unit fields, so disabled controls keep no
            ' leftover values.
            e.Form.Controls("cInvUnit2").Enabled = False
            e.Form.Controls("cInvUnit2").text = ""
            e.Form.Controls("cInvUnit2Num").Enabled = False
            e.Form.Controls("cInvUnit2Num").value = Nothing
        End If
    End Sub

    Public Sub 加载待分配协调的销售人员(ByVal e As Foxtable.FormEventArgs)
        ' Loads only when both variables carry these exact values. Otherwise the grid keeps
        ' whatever it loaded by default.
        If OO_00oOO.Vars.Var("通用模块_传递窗口名称") = "代表管理" And OO_00oOO.Vars.Var("窗口传递参数") = "显示待分配协调的销售人员" Then
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = " 职员身份 ='销售' and (协调人员 is null or 协调人员='') and 雇佣状态='在职'  "
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)
        End If
    End Sub

    Public Sub 拆分四型测试结果(ByVal e As Foxtable.ControlEventArgs)
        ' Splits the stored result on colons and expects exactly four parts. "3:5:2:4" writes 3,
        ' 5, 2 and 4 into 我, 武, 生 and 物. "3:5:2" only shows the message and writes nothing.
        If OO_00oOO.Tables.Item("V招聘模块_招聘人才库").Current.Item("四型结果") <> "" And Not OO_00oOO.Tables.Item("V招聘模块_招聘人才库").Current.Item("四型结果") Is Nothing Then
            Dim 结果 As String = OO_00oOO.Tables.Item("V招聘模块_招聘人才库").Current.Item("四型结果")
            Dim 分段() As String
            分段 = 结果.Split(":"c)
            If 分段.Length = 4 Then
                OO_00oOO.Tables.Item("V招聘模块_招聘人才库").Current.Item("我") = 分段(0)
                OO_00oOO.Tables.Item("V招聘模块_招聘人才库").Current.Item("武") = 分段(1)
                OO_00oOO.Tables.Item("V招聘模块_招聘人才库").Current.Item("生") = 分段(2)
                OO_00oOO.Tables.Item("V招聘模块_招聘人才库").Current.Item("物") = 分段(3)
            Else
                MsgBox("四型测试结果格式不正确")
            End If
        End If
    End Sub

    Public Sub 筛选已提交记录(ByVal e As Foxtable.ControlEventArgs)
        ' Filter and Sort act on the rows already loaded and do not query the database again.
        OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Filter = "状态 = '提交'"
        OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Sort = "提交时间 desc"
    End Sub

    Public Sub 加载未启用的在职销售(ByVal e As Foxtable.ControlEventArgs)
        ' Compares 是否启用 with the text 'false' and drops employee codes that start with 1.
        ' LoadOrder lists the newest codes first.
        OO_00oOO.Tables.Item(e.Form.Name & "_table1").DataTable.LoadFilter = "雇佣状态 = '在职' and 职员身份='销售'  and 是否启用 = 'false' and 员工编号 not like '1%'   "
        OO_00oOO.Tables.Item(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 desc "
        OO_00oOO.Tables.Item(e.Form.Name & "_table1").DataTable.Load(True, Nothing)
    End Sub

    Public Sub 撤销维护费修改并关闭(ByVal e As Foxtable.ControlEventArgs)
        ' Reject discards the unsaved edits on the current row before the form closes.
        OO_00oOO.Tables.Item("内勤模块_费用计算_维护费管理_Table1").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub 初始化查看窗口(ByVal e As Foxtable.FormEventArgs)
        ' After the header helper runs on Table1, the id control receives the numeric window
        ' parameter and beRead is set to 1.
        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        e.Form.Controls("id").Value = OO_00oOO.Vars.Var("窗口传递参数数字")
        e.Form.Controls("beRead").Value = 1
    End Sub

    Public Sub 清空文本框1(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("TextBox1").text = ""
    End Sub

    Public Sub 检查按钮连续单击(ByVal e As Foxtable.ControlEventArgs)
        Dim 控件 As WinForm.Control = e.Sender
        If TypeOf 控件 Is WinForm.Button Then
            ' Static keeps the last click time across calls and shares it among every button using
            ' this handler. On the first call the interval is measured from Date's default value,
            ' so it is very large.
            Static 上次单击时间 As Date = Nothing
            Dim 间隔 As TimeSpan = Date.Now - 上次单击时间
            上次单击时间 = Date.Now
            If 间隔.TotalMilliseconds < 1000 Then
            End If
        End If
    End Sub

    Public Sub 打开销售报表总览(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("销售报表_总览").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub 打开编辑办事处(ByVal e As Foxtable.ControlEventArgs)
        ' Stores the identity of the current office row so the edit form can find that record once
        ' opened.
        OO_00oOO.Vars.Var("通用模块_传递主数据编号") = OO_00oOO.Tables.Item("内勤模块_办事处管理_table1").Current.Item("_identify")
        OO_00oOO.Forms("内勤模块_办事处管理_编辑办事处").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub 标记值已改变(ByVal e As Foxtable.ControlEventArgs)
        ' Sets the valuechange control to 1 as a marker that a value has changed.
        e.Form.Controls("valuechange").Value = 1
    End Sub

    Public Sub 打开承兑汇票选择客户(ByVal e As Foxtable.ControlEventArgs)
        ' The current form's name becomes the text parameter before the generic open helper shows
        ' the customer picker.
        OO_00oOO.Vars.Var("窗口传递参数文本") = e.Form.Name
        OO_00oOO.Functions.Execute("打开窗口通用方法", "财务模块_承兑汇票管理_选择客户", 1)
    End Sub

End Module
