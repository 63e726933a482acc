' Event handlers for a Foxtable project's forms, each taking the event arguments of the control or
' form that fired it and working mostly on that form's "<form name>_Table1" table, reached through
' OO_00oOO. Most handlers either set a filter or load condition on that table, call named project
' functions through OO_00oOO.Functions.Execute, or open another form. A few pass values to other
' forms through the shared OO_00oOO.Vars store or by clicking another button on the same form.
' Option Compare Text makes every string = and <> here ignore letter case.
Option Compare Text
Imports System.Web.HttpUtility
Imports System.Security.Cryptography
Imports System.IO
Imports System.Web
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Imports Foxtable
Imports Foxtable.Font
Imports Foxtable.Entities
Imports Newtonsoft.Json
Imports Newtonsoft.Json.JsonConvert
Imports System.Math

Imports System.Diagnostics

Partial Public Module UserCode

#Region "公用方法"

    '以下可以写你自己的方法和函数，可以是一般方法，也可以是Event事件，还可以是重写方法
#End Region

#Region "每个UserControl的公用方法"


#End Region


    Public Sub AOTOxqtHKxsROFz9O(ByVal e As Foxtable.ControlEventArgs)
        '保存变更日志/工资账套
        Dim JL As String
        ' Starts empty so an empty result at the end means no field differed; each detected change
        ' is added as a new CRLF-separated line showing the old and new value.
        JL = ""
        ' Compares the current row's stored value with the form control's text; because of Option
        ' Compare Text, "abc" and "ABC" count as equal and produce no log line.
        If OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("省份") <> e.Form.Controls("省份").text Then
            JL = JL & Chr(13) & Chr(10) & "省份由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("省份") & "】变更为:【" & e.Form.Controls("省份").text & "】"
        End If
        If OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("城市") <> e.Form.Controls("城市").text Then
            JL = JL & Chr(13) & Chr(10) & "城市由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("城市") & "】变更为:【" & e.Form.Controls("城市").text & "】"
        End If
        If OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("销售经理") <> e.Form.Controls("销售经理").text Then
            JL = JL & Chr(13) & Chr(10) & "销售经理由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("销售经理") & "】变更为:【" & e.Form.Controls("销售经理").text & "】"
        End If
        If OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("区域经理") <> e.Form.Controls("区域经理").text Then
            JL = JL & Chr(13) & Chr(10) & "区域经理由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("区域经理") & "】变更为:【" & e.Form.Controls("区域经理").text & "】"
        End If
        If OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("销售组长") <> e.Form.Controls("销售组长").text Then
            JL = JL & Chr(13) & Chr(10) & "销售组长由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("销售组长") & "】变更为:【" & e.Form.Controls("销售组长").text & "】"
        End If
        If OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("协调代表") <> e.Form.Controls("协调代表").text Then
            JL = JL & Chr(13) & Chr(10) & "协调代表由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("协调代表") & "】变更为:【" & e.Form.Controls("协调代表").text & "】"
        End If
        If OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("职位") <> e.Form.Controls("职位").text Then
            JL = JL & Chr(13) & Chr(10) & "职位由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("职位") & "】变更为:【" & e.Form.Controls("职位").text & "】"
        End If

        ' Date fields are read through the control's Value rather than Text, and both sides are
        ' joined to "" so they are compared as text, not as dates.
        If ("" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("人事通知离职时间")) <> ("" & e.Form.Controls("人事通知离职时间").value) Then
            JL = JL & Chr(13) & Chr(10) & "人事通知离职时间由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("人事通知离职时间") & "】变更为:【" & e.Form.Controls("人事通知离职时间").value & "】"
        End If
        If ("" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("离职递交财务时间")) <> ("" & e.Form.Controls("离职递交财务时间").value) Then
            JL = JL & Chr(13) & Chr(10) & "离职递交财务时间由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("离职递交财务时间") & "】变更为:【" & e.Form.Controls("离职递交财务时间").value & "】"
        End If
        If ("" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("工资结算日期")) <> ("" & e.Form.Controls("工资结算日期").value) Then
            JL = JL & Chr(13) & Chr(10) & "工资结算日期由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("工资结算日期") & "】变更为:【" & e.Form.Controls("工资结算日期").value & "】"
        End If

        If OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("公司电话") <> e.Form.Controls("公司电话").text Then
            JL = JL & Chr(13) & Chr(10) & "公司电话由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("公司电话") & "】变更为:【" & e.Form.Controls("公司电话").text & "】"
        End If
        If OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("通讯电话") <> e.Form.Controls("通讯电话").text Then
            JL = JL & Chr(13) & Chr(10) & "通讯电话由【" & OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.Item("通讯电话") & "】变更为:【" & e.Form.Controls("通讯电话").text & "】"
        End If

        ' With no differences only a notice is shown; otherwise the collected lines become the
        ' body of a Yes/No confirmation box.
        If JL = "" Then
            MessageBox.Show("没有发生内容变更!")
        Else
            ' The Yes or No answer only selects which of the two following messages is displayed.
            If MessageBox.Show(JL, "确认下面的内容变更吗?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                MessageBox.Show("变更完成.", "提示")
            Else
                MessageBox.Show("已取消.", "提示")
            End If
        End If
    End Sub

    Public Sub AbqDIG288WxhhioSJ(ByVal e As Foxtable.ControlEventArgs)
        '请假审批/协调专员
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 职位 like '%组长%' and 雇佣状态='在职' and 职员身份='销售' " '筛选请假人员的组长
        ' Load uses the LoadFilter set just above, so the two lines must stay in this order.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load
    End Sub

    Public Sub Ard0nDNvlDBBvIYoT(ByVal e As Foxtable.ControlEventArgs)
        '离职员工交接/离职员工交接/离职员工交接事项
        e.Sender.ComboList = OO_00oOO.Functions.Execute("查询公共列表数据值", e.Sender.name, "office")  '应用数据源常量-离职员工交接事项
    End Sub

    Public Sub AaquoBjNibjKXegR7(ByVal e As Foxtable.ControlEventArgs)
        '数据同步/P采购报表
        OO_00oOO.Functions.Execute("自动同步采购订单")
        ' The sync functions run one after another in this fixed order, each finishing before the
        ' next starts.
        OO_00oOO.Functions.Execute("自动同步请购单")
        OO_00oOO.Functions.Execute("自动同步用友存货档案")
        OO_00oOO.Functions.Execute("自动同步供应商")
        OO_00oOO.Functions.Execute("自动同步入库单新")
    End Sub

    Public Sub AFN8vycXJLlrf5b0A(ByVal e As Foxtable.ControlEventArgs)
        '关闭/数据同步
        e.Form.Close()
    End Sub

    Public Sub Arxx7Zlj4C7ZVMwvF(ByVal e As Foxtable.FormEventArgs)
        '窗体/销库情况查询
        Dim dt As Foxtable.Table
        ' Fills thisTime with today's date as yyyy-MM-dd text when the form loads.
        e.Form.Controls("thisTime").Value = Date.Now.ToString("yyyy-MM-dd")

        dt = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Registers a named row style on the table with red and white colours so rows can be
        ' marked with it later.
        dt.DataTable.AddUserStyle("无人员管理的市场", Color.Red, Color.White)

    End Sub

    Public Sub A2tGsn8UsuuOHjdCg(ByVal e As Foxtable.ControlEventArgs)
        '查看人事操作单/员工档案
        If OO_00oOO.Tables(e.Form.Name + "_Table1").Current Is Nothing Then
            MessageBox.Show("当前没有选择任何员工!")
            Return
        End If
        OO_00oOO.Forms("劳资模块_人员档案_人事操作单").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AhHU4YkMMfwjfgl7u(ByVal e As Foxtable.ControlEventArgs)
        '仓位选择/数据查询/出库查询
        Dim qsDate As Date '起始日期
        Dim dt As Foxtable.Table
        Dim wId As Integer
        ' The selected warehouse id comes from the sender's Value and is placed into the load
        ' condition as a number.
        wId = e.Sender.Value
        dt = OO_00oOO.Tables(e.Form.Name + "_Table1")

        ' Now minus three days, cut to midnight; for a run at 15:00, qsDate is 00:00 three days
        ' earlier, and the strict > in the condition leaves out rows stamped exactly at that
        ' midnight.
        qsDate = Now().AddDays(-3).Date  '切换到仓位时，数据预设加载当前日期前3天以来的数据
        ' The date is joined into the condition as text using the current culture's date format.
        dt.DataTable.LoadFilter = "a.fType = '出库单' and b.wId =" & wId & " and b.createTime > '" & qsDate & "'"
        dt.DataTable.Load
    End Sub

    Public Sub AD0C8akfNBhbf5qSb(ByVal e As Foxtable.ControlEventArgs)
        '过滤/员工档案/查询按钮
        Dim kw As String = Replace(e.Form.Controls("TextBox2").text, "'", "''")
        ' The same keyword is matched anywhere inside name, department group or company email; an
        ' empty box matches all rows.
        OO_00oOO.Tables(e.Form.Name + "_table1").Filter = "  员工姓名  like '%" & kw & "%' or 部门分组 like '%" & kw & "%' or 公司邮箱 like '%" & kw & "%'  "
    End Sub

    Public Sub AN3LMGRkLwZ5XWmPC(ByVal e As Foxtable.ControlEventArgs)
        '删除/工资薪酬方案
        If OO_00oOO.Tables(e.Form.Name + "_Table1").Current Is Nothing Then
            MessageBox.Show("未选中数据")
            Return
        End If
        ' Rows whose 状态 is 已归档 are protected; any other row is deleted and saved right away, so
        ' the deletion is written back without a separate save step.
        If OO_00oOO.Tables(e.Form.Name + "_Table1").Current.Item("状态") <> "已归档" Then
            OO_00oOO.Tables(e.Form.Name + "_Table1").Current.Delete()
            OO_00oOO.Tables(e.Form.Name + "_Table1").Save()
        Else
            MessageBox.Show("已归档数据无法删除,如需删除请先撤销归档")
        End If
    End Sub

    Public Sub ABgn7oPtE3qZpKLWD(ByVal e As Foxtable.ControlEventArgs)
        ' Runs whatever handler button2 has, exactly as if the user had clicked it.
        e.Form.Controls("button2").performClick()
    End Sub

    Public Sub A5La9VlacdHBhlHsT(ByVal e As Foxtable.ControlEventArgs)
        '流向数据查看/无标题/描述
        OO_00oOO.Forms("点刺_流向数据查看").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AnLwx8i3BdI9B9WaA(ByVal e As Foxtable.ControlEventArgs)
        '导出所选员工信息/易校薪专用/导出易校新专用
        'Windows通用对话框，相当于Excel里面的另存为，这个也可以从工具箱直接拖控件到窗体。详细可查看帮助文件。
        Dim dlg As New SaveFileDialog
        ' Limits the dialog to .xls files.
        dlg.Filter = "Excel文件|*.xls" '文件类型的筛选。
        If dlg.ShowDialog() = DialogResult.OK Then '判断是否保存
            '保存设置
            Dim flags As New Foxtable.SaveExcelFlags
            ' Exports row numbers and cell styles, and only the rows and columns currently
            ' visible, so an active filter decides what goes into the file.
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            OO_00oOO.Tables(e.Form.Name + "_Table1").SaveExcel(dlg.FileName, "Sheet1", flags) '保存表格为Excel
            '弹出Excel提示用户打开
            Dim p As New Foxtable.Process
            p.File = dlg.FileName
            ' Opens the saved file with the system's default program for .xls.
            p.Start()
        End If
    End Sub

    Public Sub AqmALoCVY94zcJpLV(ByVal e As Foxtable.ControlEventArgs)
        ' Hands the work to the 协调专员保存2 button's click handler.
        e.Form.Controls("协调专员保存2").performClick
    End Sub

    Public Sub AOWWJZyMABs6LYpE1(ByVal e As Foxtable.ControlEventArgs)
        ' 假设你的控件名称如下
        Dim controlNames As String() = New String() {"省份", "城市", "建议招聘月份", "办学层次", _
                                    "开学时间", "学校招聘特性", "学生实习时间是否一年", "各校区地址", _
                                    "以往招聘情况", "上次招聘给出的建议及原因", "主要院系及专业", "备注", _
                                    "合作类型"}
        ' Every listed control is set to editable; the list must use the controls' exact names on
        ' the form.
        For Each name As String In controlNames
            e.Form.Controls(name).readonly = Foxtable.BooleanEnum.[False] ' 设置为可编辑  
        Next

        '启用保存按钮   
        e.Form.Controls("button2").enabled = True '设置为可用
    End Sub

    Public Sub AJgZ3au2kWzuLewmu(ByVal e As Foxtable.ControlEventArgs)
        '选择人员
        OO_00oOO.Vars("窗口传递人员字段") = "员工编号,员工姓名"
        ' Header text alternates column name and width, matching the two fields listed on the line
        ' above.
        OO_00oOO.Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        OO_00oOO.Vars("窗口传递人员字段条件") = " 职员身份='销售' "
        OO_00oOO.Vars("通用模块_传递窗口名称") = e.Form.Name
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "staffId"
        OO_00oOO.Forms("通用模块_人员信息_全自定义查询").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AGJVYASfNvtgPwIWA(ByVal e As Foxtable.ControlEventArgs)
        '线下纸质请假单-新增
        If OO_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调专员") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        '打开"考勤管理_非销请假管理_新增线下纸质请假单"窗口
        OO_00oOO.Forms("考勤管理_非销请假管理_新增线下纸质请假单").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub AIwImjvq7gxEOHGMT(ByVal e As Foxtable.ControlEventArgs)
        '关闭
        e.Form.Close()
    End Sub

    Public Sub ASMpFLjJPAhfF1CSB(ByVal e As Foxtable.ControlEventArgs)
        '自定义过滤/自定义过滤/自定义过滤/自定义过滤
        Dim dt As Foxtable.Table
        dt = OO_00oOO.Tables(e.Form.Name + "_Table1")
        ' Keeps only rows whose storageRowType is one of the two listed values; rows are filtered
        ' in memory, not reloaded.
        dt.Filter = "storageRowType in ('月初值','当月数据不变')"
    End Sub

    Public Sub ApTD00Wh5rQHcAXHT(ByVal e As Foxtable.ControlEventArgs)
        '标记生效/雇佣信息/数据操作
        Dim dt As Foxtable.Table
        Dim belongedCompany As String '所属公司
        Dim personType As String
        dt = OO_00oOO.Tables(e.Form.Name + "_Table1")

        ' Requires a selected row; each later check reads from dt.Current.
        If dt.Current Is Nothing Then
            MsgBox("未选中数据")
            Exit Sub
        End If

        ' A row whose isConfirmed is 0 cannot be made effective, so confirmation must happen
        ' before this step.
        If dt.Current.Item("isConfirmed") = 0 Then
            MsgBox("当前数据尚未确认,请先确认数据后才能生效")
            Exit Sub
        End If

        personType = dt.Current.Item("personType")
        belongedCompany = dt.Current.Item("belongedCompany")

        ' Permission depends on the row's personType and belongedCompany, so it is checked
        ' separately for each contract.
        If OO_00oOO.Functions.Execute("判断是否有合同查看权限", personType, belongedCompany) Then

        Else
            MsgBox("您没有权限")
            Exit Sub
        End If

        Dim myResult As DialogResult
        myResult = MessageBox.Show("是否确认标记【" & dt.Current.Item("staffName") & "】的【" & dt.Current.Item("contractType") & "】为当前生效合同?", "确认", MessageBoxButtons.OKCancel)

        ' OK continues; Cancel or closing the box ends the handler with nothing changed.
        If myResult = Windows.Forms.DialogResult.OK Then

        Else
            Exit Sub
        End If

        Dim id As Integer  '当前合同信息表id
        id = dt.Current.Item("id")

        ' Only when 合同生效 reports success is the row marked 是 in isEnabled and the salary step
        ' tried.
        If OO_00oOO.Functions.Execute("合同生效", id) Then '再触发各种联动
            dt.Current.Item("isEnabled") = "是"

            '特殊公司流程/每人创建一张薪资变更/通过创建调整单触发关联公司创建收入
            If OO_00oOO.Functions.Execute("是否特殊公司人员", belongedCompany) Then
                Exit Sub
            Else
                ' The success message appears only when the salary change function returns true; a
                ' false result ends the handler without any message.
                If OO_00oOO.Functions.Execute("通过合同生成薪资变更", id) Then '薪资变更要在“收入”标记生效后才能触发成功

                    MsgBox("联动创建薪资变更单成功")

                End If
            End If

        End If

    End Sub

End Module
