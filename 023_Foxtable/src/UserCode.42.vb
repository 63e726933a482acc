' Handlers for form events in a Foxtable application that build a grouped monthly exam report,
' open forms, check permissions and reload filtered tables. Most handlers find a form's grid by
' joining the form name with "_Table1" or "_Table2". Where a shared selection form is opened, the
' handler first writes its settings into MainFrame.vars and only then shows that form.
' Permission-gated actions first run the ZMQX function and carry on only when it returns true.
Option Compare Text
Imports Foxtable
Imports Foxtable.Entities
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Foxtable.Net
Imports Foxtable.Lib
Imports C1.C1Excel
Imports System.Net.Mail
Imports Foxtable.DocHelper
Imports Microsoft.Office.Interop
Imports Microsoft
Imports C1.C1Report

Partial Public Module UserCode

    ''' <summary>
    ''' Builds the exam statistics table for the chosen year and month and binds it to the display
    ''' form's grid. It then merges repeated cells and adds a per-month count subtotal. Both text
    ''' boxes must be filled in and parse as integers before any query runs.
    ''' </summary>
    Public Sub 表单A_归属年_ControlClicked(ByVal e As Foxtable.ControlEventArgs)
        Dim gs As SubtotalGroup
        Dim dt As Foxtable.DataTable
        Dim sql As String
        Dim table As Table
        Dim Year As String = e.Form.Controls("年份").text
        Dim Month As String = e.Form.Controls("月份").text
        ' The empty check comes first so it gets its own message. For example, "2024" and "ab"
        ' pass this check but fail the TryParse below.
        If [e].Form.Controls("年份").text = "" Or [e].Form.Controls("月份").text = "" Then
            System.Windows.Forms.MessageBox.Show("尚未设置年月,请设置统计年月")
            Return
        End If
        Dim yearNum, monthNum As Integer
        If Not Integer.TryParse(Year, yearNum) OrElse Not Integer.TryParse(Month, monthNum) Then
            System.Windows.Forms.MessageBox.Show("统计年月格式不正确,请重新设置")
            Return
        End If
        ' Only the parsed Integers are joined into the WHERE clause, giving for example
        ' "year(...)=2024 and month(...)=3". The aliases here are the column names that the
        ' grouping, sort and merge steps use.
        sql = " select {jc_TestLog}.UserIdCard as 工号,libraryno as 试卷, TotalScore as 总分,TestTime as 考试时间,subjectNO as 试卷编号,trueName as 姓名" & _
            " from jc_testLog  " & _
         " inner join jc_user on jc_testLog.UserIDCard =jc_User.UserIDCard" & _
         " where year({jc_TestLog}.testtime)=" & yearNum & " and month({jc_TestLog}.testtime)=" & monthNum & "  "
        '创建分组表
        Dim gb As New GroupTableBuilder("考试统计表", sql, "考试系统数据源")

        ' The Year and Month date groups on 考试时间 create the 年 and 月 columns that the later sort,
        ' merge and subtotal refer to by name.
        gb.Groups.AddDef("考试时间", DateGroupEnum.Year, "年")
        gb.Groups.AddDef("考试时间", DateGroupEnum.Month, "月")
        gb.Groups.AddDef("试卷编号") '添加分组依据列 
        gb.Groups.AddDef("试卷")
        gb.Groups.AddDef("工号")
        ' Each combination of the group columns becomes one row, with 总分 holding the highest score
        ' among that combination's test records.
        gb.Totals.AddDef("总分", AggregateEnum.Max, False) '添加统计列
        gb.Groups.AddDef("姓名")
        '生成数据表
        gb.Build()
        ' Turns on the DrawCell global handler for the generated table so cell-drawing code runs
        ' for it.
        MainFrame.DataTables("考试统计表").GlobalHandler.DrawCell = True
        MainFrame.MainTable = MainFrame.Tables("表A")
        '显示窗体
        MainFrame.Forms("销售协调销售考试显示").Show()
        '设置窗体单表的数据来源
        MainFrame.Tables("销售协调销售考试显示_Table1").DataSource = MainFrame.DataTables("考试统计表")
        '设置窗体单表的排序
        MainFrame.Tables("销售协调销售考试显示_Table1").Sort = "年 asc,月 asc,试卷编号 asc,试卷 asc,工号 asc"

        ' The sort above places equal values next to each other, which row merging needs in order
        ' to join them into single cells.
        With MainFrame.Tables("销售协调销售考试显示_Table1")
            .MergeMode = MergeModeEnum.MergeRow '合并行
            .MergeCols.Add("年")
            .MergeCols.Add("月")
            .MergeCols.Add("试卷编号")
            .MergeCols.Add("试卷")
            .MergeCols.Add("工号")
            .MergeCols.Add("姓名")
            .AllowMerge = True '启用合并单元格, 设置MergeCols 后执行
        End With


        For Each dt In MainFrame.DataTables
            If dt.Name = "考试统计表" Then
                MainFrame.DataTables("考试统计表").GlobalHandler.DrawCell = True
            End If
        Next
        '进行汇总
        table = MainFrame.Tables("销售协调销售考试显示_Table1")
        ' Clearing first stops repeated clicks from stacking duplicate count subtotals.
        table.SubtotalGroups.Clear()
        table.GroupAboveData = False
        table.TreeVisible = True  '树形折叠
        table.SpillNode = True '溢出分组

        ' Counts 工号 values per 月 group. Because rows are per paper and person, a person who sat
        ' two different papers in one month is counted twice.
        gs = New SubtotalGroup
        gs.Aggregate = AggregateEnum.Count '选择聚合方式
        gs.GroupOn = "月" '设置分组依据列
        gs.TotalOn = "工号" '设置汇总字段
        gs.Caption = "{0} 月考试人数" '设置标题, 其中的 {0} 会用分组值替换
        table.SubtotalGroups.Add(gs)

        table.Subtotal(False) '进行小计
    End Sub

    Public Sub UserCode_表单A_控件_C1PictureBox1_Click(ByVal e As Foxtable.ControlEventArgs)
        MainFrame.Forms("琅琊阁_维护状态").Show()
    End Sub

    ''' <summary>
    ''' Delegates to button3's click handler, so this control does whatever button3 does.
    ''' </summary>
    Public Sub 表单E_分类_ControlClicked(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button3").performClick()
    End Sub

    Public Sub 劳资_辞退员工档案_打开时(ByVal e As Foxtable.FormEventArgs)
        ' Runs the "表头中文化函数" function on this form's grid, named by the form name plus "_Table1".
        MainFrame.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub 劳资_辞退员工档案_按钮_发送辞退通知_ControlClicked(ByVal e As Foxtable.ControlEventArgs)
        ' The ZMQX result decides the path: true shows a redirect message, false shows a refusal.
        If MainFrame.Functions.Execute("ZMQX", "【劳资_日常工作_销售离职流程表_劳资专员】") Then

            MsgBox("请前往人员档案中发送离职通知")
        Else
            MessageBox.Show("当前的操作人不是你,无权操作!")
            Return
        End If
    End Sub

    Public Sub 劳资_辞退员工档案_作废按钮_ControlClicked(ByVal e As Foxtable.ControlEventArgs)

        ' Enables grid editing and disables every other action button, leaving only 退出编辑模式
        ' available to leave this state.
        e.Form.Tables(e.Form.Name + "_Table1").AllowEdit = True
        e.Form.Controls("清除未归档数据").Enabled = False
        e.Form.Controls("导入数据").Enabled = False
        e.Form.Controls("导出数据").Enabled = False
        e.Form.Controls("归档").Enabled = False
        e.Form.Controls("撤销归档").Enabled = False
        e.Form.Controls("增加").Enabled = False
        e.Form.Controls("删除").Enabled = False
        e.Form.Controls("进入编辑模式").Enabled = False
        e.Form.Controls("退出编辑模式").Enabled = True
    End Sub

    Public Sub UserCode_劳资_销售专员_在职员工_发送试用转正_Click(ByVal e As Foxtable.ControlEventArgs)
        ' The creation form opens only when the ZMQX check passes for this permission key.
        If MainFrame.Functions.Execute("ZMQX", "劳资_评估_新员工胜任度评估_劳资") Then
            MainFrame.Forms("MK006_新员工胜任度评估_创建评估").Open()
        Else
            MessageBox.Show("没有权限")
            Return
        End If

    End Sub


    Public Sub 销售协调刷新订单信息_ControlClicked(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub


    Public Sub 劳资_辞退员工档案_按钮_刷新界面_ControlClicked(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Table = MainFrame.Tables(e.Form.Name & "_Table1")
        ' Reloads only cards in the '正常' state with beDel = 0.
        table.DataTable.LoadFilter = "lyg_fa_cards.sState = '正常' and lyg_fa_cards.beDel = 0 "
        table.DataTable.Load(True)

    End Sub

    Public Sub 招聘模块_所有员工简历_增加_点击(ByVal e As Foxtable.ControlEventArgs)
        ' Static keeps the last click time between calls. Its initial Nothing is Date.MinValue, so
        ' the first click always gets through.
        Static 点击刷新界面 As Date = Nothing
        Dim elapsed As System.TimeSpan
        elapsed = Now - 点击刷新界面
        点击刷新界面 = Now
        If elapsed.TotalMilliseconds < 1000 Then
        Else
            MainFrame.Functions.Execute("打开窗口通用方法", "V招聘模块_简历库工作台", 1)
        End If
    End Sub

    Public Sub UserCode_劳资_销售专员_在职员工_刷新界面_Click(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub UserCode_主页_医彩_拆分助手_Click(ByVal e As Foxtable.ControlEventArgs)
        MainFrame.Forms("医彩_拆分助手").Show()
    End Sub

    Public Sub UserCode_商务模块_品名矫正_删除_Click(ByVal e As Foxtable.ControlEventArgs)
        ' The current row is deleted and saved immediately, only after the user answers Yes.
        Dim result As DialogResult = System.Windows.Forms.MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If (result = DialogResult.Yes) Then
            MainFrame.Tables("商务模块_品名矫正").Current.Delete()
            MainFrame.Tables("商务模块_品名矫正").Save()
            MessageBox.Show("成功删除!")
        Else
            MessageBox.Show("已取消!")
        End If

    End Sub


    ''' <summary>
    ''' After OK confirmation, calls "社保减员" with the form's id and the status "已操作", then parses the
    ''' returned JSON. A code of 0 shows its error text; any other code clicks button3.
    ''' </summary>
    Public Sub 劳资_辞退员工档案_操作完成_ControlClicked(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("是否确认?", "确认", MessageBoxButtons.OKCancel)
        If result = DialogResult.OK Then


        Else
            Return
        End If
        ' The id control's value is converted to Integer here, so a non-numeric value fails before
        ' the function is called.
        Dim recordId As Integer = e.Form.Controls("id").value
        Dim sysResult As String = "已操作"
        Dim json As JObject = JObject.Parse(MainFrame.Functions.Execute("社保减员", recordId, sysResult))
        If CInt(json("code")) = 0 Then
            MsgBox(json("error"))
        Else
            e.Form.Controls("button3").performClick()
        End If

    End Sub


    Public Sub UserCode_劳资_销售专员_在职员工_查看实习员工_Click(ByVal e As Foxtable.ControlEventArgs)
        ' Switches to the first tab, then loads in-service sales interns not listed in
        ' lyg_hr_sales_special_resign and shows four columns.
        e.Form.Controls("TabControl1").SelectedIndex = 0
        Mainframe.Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = "a.员工编号 not in  (select staffId from lyg_hr_sales_special_resign) and a.雇佣状态='在职' and a.职员身份 ='销售' and a.人员类别= '实习协议'"
        Mainframe.Tables(e.Form.Name + "_Table1").DataTable.Load(True)
        Mainframe.Tables(e.Form.Name + "_Table1").SetColVisibleWidth("员工编号|-1|员工姓名|-1|入职日期|-1|人员类别|-1")


    End Sub


    Public Sub CGYHRKD_按钮_Click(ByVal e As Foxtable.ControlEventArgs)
        ' The connection function runs before the form is shown.
        MainFrame.Functions.Execute("连接用友数据库")
        MainFrame.Forms("行政模块_采购_用友入库单").Show()
    End Sub

    Public Sub UserCode_医易网_医生订单月度df合计表_按钮_刷新数据_Click(ByVal e As Foxtable.ControlEventArgs)
        Mainframe.Functions.Execute("打开窗口通用方法", "医易网_医生订单月度df合计表", 1)
    End Sub

    Public Sub 行政模块_采购_用友入库单_按钮_Click(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("Button1").PerformClick()
    End Sub

    Public Sub 行政_固定资产查漏补缺_公司_ComboList(ByVal e As Foxtable.ControlEventArgs)
        ' The dropdown items come from "获取下拉有效年", called with 2018.
        e.Sender.ComboList = Mainframe.Functions.Execute("获取下拉有效年", 2018)
    End Sub

    Public Sub 实验记录本_申请专利_打开时(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("patentType").text = "国内专利"
    End Sub

    Public Sub 实验记录本_个体户工商年报库_ControlClicked(ByVal e As Foxtable.ControlEventArgs)
        MainFrame.Forms("个体户管理").Show()
    End Sub

    Public Sub UserCode_实验记录本_专利信息录入_窗口传值_Click(ByVal e As Foxtable.ControlEventArgs)
        ' These MainFrame.vars keys are written before the shared person query form is shown, so
        ' they are set when it opens. The calling form's name and the 员工编号 to staffId mapping are
        ' included.
        Mainframe.vars("窗口传递人员字段") = "员工编号,员工姓名"
        Mainframe.vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Mainframe.vars("窗口传递人员字段条件") = "雇佣状态='在职' and 职员身份='非销售' "
        Mainframe.vars("通用模块_传递窗口名称") = e.Form.Name
        Mainframe.vars("通用模块_传递数据来源字段") = "员工编号"
        Mainframe.vars("通用模块_传递控件接收字段") = "staffId"
        Mainframe.forms("通用模块_人员信息_全自定义查询").show()
    End Sub

    Public Sub 行政模块_公司资产_加载用友固定资产名称_卡片编号_Click(ByVal e As Foxtable.ControlEventArgs)
        ' Strips "上海分公司" from the button text; for example, "上海分公司X" becomes "X". The result is
        ' the scope passed to both the connection function and Fill.
        Dim scope As String = e.Sender.Text.replace("上海分公司", "")
        MainFrame.Functions.Execute("连接用友数据源全部", scope)
        Dim table As Table = MainFrame.Tables(e.Form.Name & "_Table1")
        ' Loads undisposed cards (dDisposeDate null) that have a matching sCardID in
        ' fa_Q_YXKP_NEW, then gives the three columns captions.
        table.Fill("Select sAssetName,sAssetNum,sCardNum from fa_Cards where dDisposeDate Is null And exists(Select sCardId from fa_Q_YXKP_NEW where  fa_Cards.sCardID = fa_Q_YXKP_NEW.sCardID)", scope, True)
        table.Cols("sAssetName").Caption = "用友固定资产名称"
        table.Cols("sAssetNum").Caption = "用友固定资产编号"
        table.Cols("sCardNum").Caption = "用友固定卡片编号"
        table.DataTable.BuildHeader()
    End Sub

    Public Sub UserCode_劳资_销售专员_离职员工_刷新界面_Click(ByVal e As Foxtable.ControlEventArgs)
        ' Reloads departed staff ordered by 到职日期, earliest first.
        MainFrame.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 雇佣状态  = '离职' "
        MainFrame.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 到职日期 asc "
        MainFrame.Tables(e.Form.Name & "_table1").DataTable.Load(True)

    End Sub

    Public Sub 行政_采购_证书续签_打开时(ByVal e As Foxtable.ControlEventArgs)
        ' When unchecked, the second unit fields are disabled and also emptied, so values typed
        ' earlier are not left behind.
        If e.Sender.Checked = True Then
            e.Form.Controls("cInvUnit2").Enabled = True
            e.Form.Controls("cInvUnit2Num").Enabled = True
        Else
            e.Form.Controls("cInvUnit2").Enabled = False
            e.Form.Controls("cInvUnit2").text = ""
            e.Form.Controls("cInvUnit2Num").Enabled = False
            e.Form.Controls("cInvUnit2Num").value = Nothing
        End If
    End Sub

    Public Sub 实验记录本_通用_专利信息_按钮_Click(ByVal e As Foxtable.ControlEventArgs)
        ' Both field lists are pipe-separated with two entries each in matching order. Multiple
        ' selections are joined with ",", and the source table is 基础档案_员工.
        Mainframe.vars("窗口传递查询字段") = "员工编号,员工姓名"
        Mainframe.vars("窗口传递显示字段表头") = "员工编号|100|员工姓名|100"
        Mainframe.vars("窗口传递查询条件") = " 雇佣状态='在职' "
        Mainframe.vars("通用模块_传递窗口名称") = e.Form.Name
        Mainframe.vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Mainframe.vars("通用模块_传递控件接收字段") = "密抄人工号|密抄人姓名"
        Mainframe.vars("通用模块_传递多选分割符") = ","
        Mainframe.vars("窗口传递数据表名") = "基础档案_员工"
        '显示窗体,不卡住
        Mainframe.Forms("实验记录本_通用_数据多选").Show(200, 200)
    End Sub

    Public Sub 行政_公司资产_转让出售_打开承兑汇票_ControlClicked(ByVal e As Foxtable.ControlEventArgs)
        MainFrame.Forms("财务模块_承兑汇票管理_新增").Show()
    End Sub

    ''' <summary>
    ''' Copies the selected field row from Table2 into Table1 with a default width of 70, unless
    ''' Table1 already has that 字段英文名.
    ''' </summary>
    Public Sub 表单I_选择字段_ControlClicked(ByVal e As Foxtable.ControlEventArgs)
        If MainFrame.Tables(e.Form.Name & "_Table2").Current Is Nothing Then
            MsgBox("未选中要添加的列")
            Exit Sub
        End If

        Dim dt As Table
        dt = MainFrame.Tables(e.Form.Name & "_Table1")
        Dim fieldName As String
        fieldName = MainFrame.Tables(e.Form.Name & "_Table2").Current("fieldName")
        If dt.FindRow("字段英文名 ='" & fieldName & "'") = -1 Then
            dt.AddNew()
            dt.Current("字段名") = MainFrame.Tables(e.Form.Name & "_Table2").Current("fieldNameChs")
            dt.Current("字段英文名") = fieldName
            dt.Current("字段宽度") = 70
        Else
            MsgBox("要添加的行已存在")
            Exit Sub
        End If
        ' Reached only when a row was added, because the duplicate branch exits first.
        MainFrame.Tables(e.Form.Name & "_Table2").Current("是否已存在") = "是"
    End Sub

    Public Sub UserCode_安需管理_潜在客户_打开时(ByVal e As Foxtable.FormEventArgs)
        Dim table As Table = MainFrame.Tables(e.Form.Name & "_Table1")
        MainFrame.Functions.Execute("表头中文化函数", table.Name)
        ' Registers the orange "非医院终端" user style and sorts the newest createTime first.
        table.DataTable.AddUserStyle("非医院终端", Color.Orange, Color.Black)
        table.Sort = "createTime desc"
    End Sub

    Public Sub UserCode_安医安需同步_下方表格_默认选中时间段_Click(ByVal e As Foxtable.ControlEventArgs)
        ' Fills in today's year and month without zero padding; March gives "3".
        e.Form.Controls("年份").text = Year(Date.Today)
        e.Form.Controls("月份").text = Month(Date.Today)
    End Sub

    Public Sub 通用模块_归属办事处_清除_Click(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("办事处名称").text = ""
    End Sub

    Public Sub V销售协调_办事处管理_办事处_离职员工_打开时(ByVal e As Foxtable.FormEventArgs)
        ' Appending "" turns a null 办事处编号 into an empty string, and doubling single quotes keeps
        ' the value inside the quoted filter. Only staff with no 离职递交财务时间 are loaded.
        MainFrame.Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = " 办事处编号 ='" & (MainFrame.Tables("V销售协调_办事处管理_Table1").Current("办事处编号") & "").Replace("'", "''") & "' and 离职递交财务时间 is  null  "
        MainFrame.Tables(e.Form.Name & "_Table2").DataTable.Load(True)
    End Sub

    Public Sub V销售协调_办事处管理_办事处_离职员工_关闭时(ByVal e As Foxtable.FormEventArgs)
        ' Closing this form re-enables Button1 on the office edit form.
        MainFrame.Forms("V销售协调_办事处管理_办事处编辑").Controls("Button1").Enabled = True
    End Sub


    Public Sub UserCode_通用模块_数据同步_采购_供应商信息_Click(ByVal e As Foxtable.ControlEventArgs)
        Mainframe.Functions.Execute("自动同步供应商")
    End Sub

    Public Sub 中标项目_人工信息_基本月工资_失去焦点(ByVal e As Foxtable.ControlEventArgs)
        ' Rounds to two decimals; for example, 1234.567 is written back as "1234.57".
        Dim v1 As Double = e.Sender.value
        e.Sender.value = Format(v1, "0.00")
    End Sub

    Public Sub UserCode_人员招聘_入职员工_分年度_ComboList(ByVal e As Foxtable.ControlEventArgs)
        ' Builds the list from the current year down to 2023, each entry prefixed with "|". In
        ' 2025 this gives "|2025|2024|2023", and before 2023 the list is empty.
        Dim nowyear As Integer = Now.Year
        Dim combotext As String = ""
        For i As Integer = Now.Year To 2023 Step -1
            combotext = combotext + "|" + CStr(i)
        Next
        e.Sender.ComboList = combotext
    End Sub

End Module
