' Event handlers for Foxtable forms. Open handlers fill a form from a passed parameter or from the
' current row of a table. Button handlers open other forms or reload a table over a date range.
' Control handlers filter a table by typed text or toggle controls. Forms pass data through the
' global Vars("窗口传递参数文本"): 建议反馈新增_Click sets it before showing a form, and 提交表单_Open reads it.
' Several handlers find their table as the form name plus "_Table1". Option Compare Text makes
' string comparisons here ignore case.
Option Compare Text
Imports System
Imports System.Data
Imports System.Data.Oledb
Imports Foxtable
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Net.Mail

Partial Public Module UserCode

#Region "窗体事件"
    Public Sub 提交表单_Open(ByVal e As Foxtable.FormEventArgs)
        '''=================================
        '''在窗体打开时绑定数据，如果没有可用数据将关闭窗体
        '''=================================
        If Vars("窗口传递参数文本") = "" Then
            ' An empty parameter means there is nothing to bind, so the form is closed. Exit Sub
            ' stops the ids control from being assigned.
            MessageBox.Show("参数不足！")
            e.Form.Close()
            Exit Sub
        End If
        e.Form.Controls("ids").Value = Vars("窗口传递参数文本")
    End Sub

    Public Sub 用人申请_输入表单_Open(ByVal e As Foxtable.FormEventArgs)
        ' Each control gets the same-named column of the current row of 个人模块_用人申请_table1, so the
        ' form shows whichever row was selected when it opened.
        e.Form.Controls("岗位职责").text = Tables("个人模块_用人申请_table1").Current("岗位职责")
        e.Form.Controls("人事部经理意见").text = Tables("个人模块_用人申请_table1").Current("人事部经理意见")
        e.Form.Controls("期望到岗日期").text = Tables("个人模块_用人申请_table1").Current("期望到岗日期")
        e.Form.Controls("任职要求_工作地点").text = Tables("个人模块_用人申请_table1").Current("任职要求_工作地点")
        e.Form.Controls("任职要求_工作经验及年限").text = Tables("个人模块_用人申请_table1").Current("任职要求_工作经验及年限")
        e.Form.Controls("任职要求_户籍要求").text = Tables("个人模块_用人申请_table1").Current("任职要求_户籍要求")
        e.Form.Controls("任职要求_年龄范围").text = Tables("个人模块_用人申请_table1").Current("任职要求_年龄范围")
        e.Form.Controls("任职要求_其他").text = Tables("个人模块_用人申请_table1").Current("任职要求_其他")
        e.Form.Controls("任职要求_全职or兼职").text = Tables("个人模块_用人申请_table1").Current("任职要求_全职or兼职")
        e.Form.Controls("任职要求_性别").text = Tables("个人模块_用人申请_table1").Current("任职要求_性别")
        e.Form.Controls("任职要求_学历").text = Tables("个人模块_用人申请_table1").Current("任职要求_学历")
        e.Form.Controls("任职要求_专业").text = Tables("个人模块_用人申请_table1").Current("任职要求_专业")
        e.Form.Controls("任职要求_专业资格").text = Tables("个人模块_用人申请_table1").Current("任职要求_专业资格")
        e.Form.Controls("申请人").text = Tables("个人模块_用人申请_table1").Current("申请人")
        e.Form.Controls("申请时间").text = Tables("个人模块_用人申请_table1").Current("申请时间")
        e.Form.Controls("用人部门").text = Tables("个人模块_用人申请_table1").Current("用人部门")
        e.Form.Controls("用人部门总监or副总意见").text = Tables("个人模块_用人申请_table1").Current("用人部门总监or副总意见")
        e.Form.Controls("招聘人数").text = Tables("个人模块_用人申请_table1").Current("招聘人数")
        e.Form.Controls("招聘岗位").text = Tables("个人模块_用人申请_table1").Current("招聘岗位")
        e.Form.Controls("招聘原因").text = Tables("个人模块_用人申请_table1").Current("招聘原因")
        e.Form.Controls("总经理意见").text = Tables("个人模块_用人申请_table1").Current("总经理意见")

        '设置控件不可编辑
        For Each frmcontrolname As String In New String() {"岗位职责", "期望到岗日期", "人事部经理意见", "任职要求_工作地点", "任职要求_工作经验及年限", "任职要求_户籍要求", "任职要求_年龄范围", "任职要求_其他", "任职要求_全职or兼职", "任职要求_性别", "任职要求_学历", "任职要求_专业", "任职要求_专业资格", "申请人", "申请时间", "用人部门", "用人部门总监or副总意见", "招聘岗位", "招聘原因", "招聘人数", "总经理意见"}
            ' Every filled control is disabled, which makes this form a read-only view of the
            ' application.
            e.Form.Controls(frmcontrolname).enabled = False
        Next
    End Sub
#End Region

#Region "按钮事件"
    Public Sub 关闭按钮_Click(ByVal e As Foxtable.ControlEventArgs)   '''关闭窗体
        e.Form.Close()
    End Sub

    Public Sub 打印快递单_Click(ByVal e As Foxtable.ControlEventArgs) '''打印快递单
        ' The Nothing check comes first, so the courier column is only read when a row is
        ' selected. Because of Option Compare Text, "ShenTong" also matches "shentong".
        If Tables("直销系统_快递管理").Current Is Nothing Then
            MessageBox.Show("当前没有选择任何快递单!")
        ElseIf Tables("直销系统_快递管理").Current("快递公司") = "shentong" Then
            Forms("申通快递单").Open()
        ElseIf Tables("直销系统_快递管理").Current("快递公司") = "shunfeng" Then
            Forms("顺风快递单").Open()
        Else
            MessageBox.Show("开发中,尚未支持该家快递单模板!")
        End If
    End Sub

    Public Sub 建议反馈新增_Click(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "新增"
        Forms("建议反馈_数据录入").Show
    End Sub

    Public Sub 设置常用仓库_Click(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "仓库管理_设置我的常用仓库", 1)
    End Sub

    Public Sub 人事操作单_Click(ByVal e As Foxtable.ControlEventArgs)
        ' The table name comes from the form, so a form named "A" checks table "A_Table1".
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MessageBox.Show("当前没有选择任何员工!")
        Else
            Forms("劳资模块_人员档案_人事操作单").Open()
        End If
    End Sub

    Public Sub 计划日期查询_Click(ByVal e As Foxtable.ControlEventArgs)
        Dim 加载条件 As String
        Dim 结束日期 As Date
        Dim 开始日期 As Date = e.Form.Controls("PlanInvOnStart").value
        结束日期 = e.Form.Controls("PlanInvOnEnd").value
        ' The load filter is half-open: the start date is inclusive and the day after the end date
        ' is exclusive. For start 1 Jan and end 3 Jan, it loads rows before 4 Jan, including any
        ' time on 3 Jan. Both dates are turned into text by plain string concatenation.
        Dim 目标表 As Table
        加载条件 = "s.PlanInvOn >='" & 开始日期 & "' and s.PlanInvOn < '" & 结束日期.AddDays(1) & "'"
        目标表 = Tables(e.Form.Name & "_Table1")
        目标表.DataTable.LoadFilter = 加载条件
        目标表.DataTable.Load(True, Nothing)
    End Sub
#End Region

#Region "控件事件"
    Public Sub 年份下拉_Init(ByVal e As Foxtable.ControlEventArgs)
        ' The combo list is set once when the control initialises, from what 获取下拉有效年 returns for
        ' 2024.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)
    End Sub

    Public Sub 员工筛选框_TextChanged(ByVal e As Foxtable.ControlEventArgs)
        ' Doubling single quotes keeps the typed text inside the quoted like literal. Empty text
        ' gives like '%%', which matches every non-null value.
        Dim 输入的内容 As String = Replace(e.Sender.Text, "'", "''")
        '筛选
        Dim FilterStr As String
        For Each columnName As String In New String() {"staffId", "staffName", "部门分组", "evaluatedStaffId", "evaluatedStaffName"}
            ' Each column adds " or col like '%text%'", so the string always starts with " or ".
            FilterStr = FilterStr & " or " & columnName & " like '%" & 输入的内容 & "%'"
        Next
        ' The trims remove the leading space, "o" and "r". For example, " or staffId like '%a%' or
        ' ..." becomes "staffId like '%a%' or ...". The end is untouched because it finishes with
        ' a quote.
        FilterStr = FilterStr.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = FilterStr
    End Sub

    Public Sub 存货筛选框_TextChanged(ByVal e As Foxtable.ControlEventArgs)
        Dim 输入的内容 As String = Replace(e.Sender.Text, "'", "''")
        '筛选
        Dim FilterStr As String
        For Each columnName As String In New String() {"cInvName", "cInvStd"}
            ' The string is built and trimmed in the same way as in 员工筛选框_TextChanged, but over
            ' only two columns.
            FilterStr = FilterStr & " or " & columnName & " like '%" & 输入的内容 & "%'"
        Next
        FilterStr = FilterStr.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = FilterStr
    End Sub

    Public Sub 状态切换_Changed(ByVal e As Foxtable.ControlEventArgs)
        Dim 选中值 As Integer = e.Sender.value
        ' Any non-zero value enables button01 and shows label16 instead of label07. Zero reverses
        ' all three.
        If 选中值 <> 0 Then
            e.Form.Controls("button01").enabled = True
            e.Form.Controls("label16").Visible = True
            e.Form.Controls("label07").Visible = False
        Else
            e.Form.Controls("button01").enabled = False
            e.Form.Controls("label16").Visible = False
            e.Form.Controls("label07").Visible = True
        End If
    End Sub
#End Region

End Module
