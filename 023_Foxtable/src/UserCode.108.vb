' Event handlers for Foxtable forms, each run by a button click, a text change or a form load.
' Most work on the form's grid table, found by the form name plus "_Table1" or "_Table2". They
' filter these tables by typed text, load them, export them to Excel, print one as a preview, page
' through results with a counter and a hidden button click, and build a grouped exam table shown
' on another form. Values pass between forms through Vars entries that are set before the target
' form is shown.
Option Compare Text
Imports System.Reflection
Imports Foxtable
Imports System.Web.Security
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Net.Sockets
Imports System.Data.SqlClient

Partial Public Module UserCode

    ''' <summary>
    ''' Builds a print preview from the fixed cols list: row 0 holds the headers, and each table row
    ''' dr goes to preview row dr + 1.
    ''' </summary>
    Public Sub AjUzUbRy3bS5x6AuY(ByVal e As Foxtable.ControlEventArgs)
        '声明PrintDoc对象
        Dim pd As New PrintDoc
        Dim r As New C1.C1Preview.RenderTable
        Dim t As Table = Tables("商务模块_流向管理_商业公司历史进出存_Table1")

        '加载你要打印的表格中所有的行列
        r.Width = "Auto"
        ' A preview wider than the page is split across pages horizontally rather than cut off.
        r.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded

        Dim dr, dc As Integer
        ' Every name here must be a column of t, because t.Cols(name) supplies the print width and
        ' alignment for the matching preview column.
        Dim cols() = New String() {"年", "月", "区域", "购货单位", "进货1号", "进货2号", "进货3号", "进货4号", "进货5号", "销量1号", "销量2号", "销量3号", "销量4号", "销量5号", "库存1号", "库存2号", "库存3号", "库存4号", "库存5号"}
        r.Style.Font = t.Font
        For dc = 0 To cols.Length - 1
            r.Cells(0, dc).Text = cols(dc)
            r.Cells(0, dc).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
            r.Cols(dc).Width = t.Cols(cols(dc)).PrintWidth
            ' Numeric and date columns are right-aligned for the whole column; the header row is
            ' set back to centre further down.
            If t.Cols(cols(dc)).IsNumeric OrElse t.Cols(cols(dc)).IsDate Then
                r.Cols(dc).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
            End If
            ' Fills column dc for every row of t; when t has no rows, only the header row prints.
            For dr = 0 To t.Rows.Count - 1
                r.Cells(dr + 1, dc).Text = t.Rows(dr)(cols(dc))
            Next
        Next
        r.Style.GridLines.All = New C1.C1Preview.LineDef(Color.Gray)
        r.CellStyle.Spacing.All = 0.5
        '强制把标题行横向放在中间
        r.Rows(0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center

        '设置每一页都输出标题行
        r.RowGroups(0, 1).Header = C1.C1Preview.TableHeaderEnum.All

        pd.Body.Children.Add(r)
        pd.Preview()

    End Sub

    ''' <summary>
    ''' Next page: with num 3 and maxNum 5, num becomes 4; with num 5, only the message shows and
    ''' nothing changes. Button1 is then clicked so its handler runs with the new page number.
    ''' </summary>
    Public Sub AXNQ4N07UsOe5mUae(ByVal e As Foxtable.ControlEventArgs)
        Dim number As Integer = e.Form.Controls("num").Value
        If number < e.Form.Controls("maxNum").Value Then
            number = number + 1
        Else
            MessageBox.Show("已经是最后一页了，无法向后翻页！")
            Exit Sub
        End If
        e.Form.Controls("num").Value = number
        e.Form.Controls("Button1").PerformClick()


    End Sub

    ''' <summary>
    ''' Runs the 查询 button's handler first, then passes this form's _Table1 name to 表头中文化函数.
    ''' </summary>
    Public Sub AueO2Hj0LlNX0Ts4f(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("查询").PerformClick()
        Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")

    End Sub

    ''' <summary>
    ''' Empty text resets the filter to an always-true expression. Otherwise the text may match
    ''' anywhere in the creator or recipient id or name, and single quotes are doubled so they stay
    ''' inside the literal.
    ''' </summary>
    Public Sub AOYfz8jZf1QEFhLxK(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else

            Tables(e.Form.Name & "_Table1").Filter = "createStaffId like '%" & e.Sender.Text.Replace("'", "''") & "%' or createStaffName like '%" & e.Sender.Text.Replace("'", "''") & "%' or recipientStaffId like '%" & e.Sender.Text.Replace("'", "''") & "%' or recipientStaffName like '%" & e.Sender.Text.Replace("'", "''") & "%' "
        End If
    End Sub

    Public Sub ADxSDVByLiUDIyses(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button2").PerformClick()
    End Sub

    ''' <summary>
    ''' Reloads the form's _Table1 DataTable from its data source.
    ''' </summary>
    Public Sub ATrEwZpBqBYUFnRZU(ByVal e As Foxtable.ControlEventArgs)
        Dim WorkTable As Table = Tables(e.Form.Name & "_Table1")
        WorkTable.DataTable.Load()
    End Sub

    ''' <summary>
    ''' The load condition uses only the month m: for m = 3 it reads month(出生日期) = 3, limited to 在职
    ''' staff and ordered by 入职日期. LoadFilter and LoadOrder are set before Load so that the query
    ''' uses them.
    ''' </summary>
    Public Sub AWQYcU2qQkVoLU98N(ByVal e As Foxtable.ControlEventArgs)
        Dim y As Integer = e.Form.Controls("年").value
        Dim m As Integer = e.Form.Controls("月").value

        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "  month(出生日期)  = " & m & " and  雇佣状态='在职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "

        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AvUgURUYHjxSM8GLa(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Saves _Table1 to the chosen .xls file under the sheet name 代表工作汇报统计表; a cancelled dialog
    ''' writes nothing.
    ''' </summary>
    Public Sub AjXMxUHn9sv4NpZlc(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"

        If sfd.ShowDialog() = DialogResult.OK Then
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "代表工作汇报统计表")
        End If

    End Sub

    ''' <summary>
    ''' Empty text gives like '%%', which keeps every row where any of the three fields is non-null.
    ''' </summary>
    Public Sub AnMTPoC39gAVOoHe5(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Filter = "工号 like '%" & e.Sender.Text.Replace("'", "''") & "%' or 姓名 like '%" & e.Sender.Text.Replace("'", "''") & "%' or 文件名 like '%" & e.Sender.Text.Replace("'", "''") & "%' "
    End Sub

    Public Sub AM4wkgINjefZUyg9W(ByVal e As Foxtable.ControlEventArgs)
        Dim year As String = e.Form.Controls("年份").text
        Dim month As String = e.Form.Controls("月份").text
        Dim strSQL As String
        ' An empty year or month, or one that does not parse as an integer, gets the same message
        ' and stops the handler.
        If e.Form.Controls("年份").text = "" Or e.Form.Controls("月份").text = "" Then
            MessageBox.Show("尚未设置年月,请设置统计年月")
            Exit Sub
        End If
        Dim yearNum, monthNum As Integer
        If Not Integer.TryParse(year, yearNum) OrElse Not Integer.TryParse(month, monthNum) Then
            MessageBox.Show("尚未设置年月,请设置统计年月")
            Exit Sub
        End If


        ' Joins the exam log to the user table on the ID card number and keeps one year and month.
        ' Only the parsed integers are put into the SQL text.
        strSQL = "select {jc_TestLog}.UserIdCard as 工号,libraryno as 试卷,TotalScore as 总分,TestTime as 考试时间,subjectNO as 试卷编号,trueName as 姓名 from jc_testLog inner join jc_user on jc_testLog.UserIDCard =jc_User.UserIDCard  where year({jc_TestLog}.testtime)=" & yearNum & " and month({jc_TestLog}.testtime)=" & monthNum & "   "
        ' Groups by the year and month of 考试时间 (as 年 and 月) and then by the listed columns; Build
        ' produces the DataTable 考试统计表.
        Dim s As New GroupTableBuilder("考试统计表", strSQL, "考试系统数据源")
        s.Groups.AddDef("考试时间", DateGroupEnum.Year, "年")
        s.Groups.AddDef("考试时间", DateGroupEnum.Month, "月")
        s.Groups.AddDef("试卷编号")
        s.Groups.AddDef("试卷")
        s.Groups.AddDef("工号")
        s.Groups.AddDef("姓名")
        s.Groups.AddDef("总分")
        s.Build()
        DataTables("考试统计表").GlobalHandler.DrawCell = True
        MainTable = Tables("表A")
        ' The display form is opened before its _Table1 gets the new data source, sort and merge
        ' settings.
        Forms("销售协调销售考试显示").Show()
        Tables("销售协调销售考试显示_Table1").DataSource = DataTables("考试统计表")
        Tables("销售协调销售考试显示_Table1").Sort = "年 asc,月 asc,试卷编号 asc,试卷 asc,工号 asc"
        With Tables("销售协调销售考试显示_Table1")
            ' MergeCol merges equal neighbouring cells down each listed column; the sort above
            ' places equal values next to each other so that they merge.
            .MergeMode = MergeModeEnum.MergeCol
            .MergeCols.Add("年")
            .MergeCols.Add("月")
            .MergeCols.Add("试卷编号")
            .MergeCols.Add("试卷")
            .MergeCols.Add("工号")
            .MergeCols.Add("姓名")
            .AllowMerge = True
        End With
    End Sub

    Public Sub AWULH0I2p2xrkNHBm(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("部门负责人").text = ""
        e.Form.Controls("负责人工号").text = ""
    End Sub

    Public Sub AscgF9ojeQyvZmHPP(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    ''' <summary>
    ''' The ZMQX check must return True, or the handler stops before anything is exported.
    ''' </summary>
    Public Sub AY0DT2srQLkQwQ8sQ(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调主管") = False Then
            MsgBox("你没有权限")
            Exit Sub
        End If

        '导出数据，选择导出的字段
        Dim fields As String = "省份|60|员工编号|40|员工姓名|60|在职状态|50|工资结算建议|50|起始日|70|截止日|70|出勤天数|40|计薪天数|40|产假天数|40|事假天数|40|旷工天数|40|病假天数|40|年假天数|40|其他带薪假天数|40|值班天数|40|备注|100|入职日期|70|离职日期|70|迟到扣款|40|旷工扣款|40|周计划扣款|40|考试扣款|40|罚扣合计|40|奖励|40|周计划情况|70|考试成绩|40|考核工资|60|协调主管备注|70|协调人员|70"

        ' Only the listed columns stay visible, at the given widths (name|width pairs). With
        ' VisibleOnly, the export contains just these. The filter is cleared so that every row is
        ' exported.
        Tables(e.Form.Name & "_Table2").SetColVisibleWidth(fields)
        Tables(e.Form.Name & "_Table2").Filter = ""

        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog() = DialogResult.OK Then
            Dim f As New SaveExcelFlags
            f.RowNumber = True
            f.CellStyle = True
            f.VisibleOnly = True

            Tables(e.Form.Name & "_Table2").SaveExcel(sfd.FileName, "销售考勤表", f)
            '加入打开文件代码
            Dim proc As New Foxtable.Process
            proc.File = sfd.FileName
            proc.Start()

        End If

        ' Whether or not a file was saved, restores the screen layout: 部门名称 replaces 省份, 协调人员 is
        ' hidden, and rows sort by 在职状态. The filter stays cleared.
        Dim s As String = "部门名称|70|员工编号|40|员工姓名|60|在职状态|50|工资结算建议|50|起始日|70|截止日|70|出勤天数|40|计薪天数|40|产假天数|40|事假天数|40|旷工天数|40|病假天数|40|年假天数|40|其他带薪假天数|40|值班天数|40|备注|100|入职日期|70|离职日期|70|迟到扣款|40|旷工扣款|40|周计划扣款|40|考试扣款|40|罚扣合计|40|奖励|40|周计划情况|70|考试成绩|40|考核工资|60|协调主管备注|70"
        Tables(e.Form.Name & "_Table2").SetColVisibleWidth(s)
        Tables(e.Form.Name & "_Table2").Sort = "在职状态"

    End Sub

    ''' <summary>
    ''' Discards the pending changes on the current row before the form closes.
    ''' </summary>
    Public Sub AbWc2ZHBciWGu6DMa(ByVal e As Foxtable.ControlEventArgs)
        Tables("销售模块_院外活动").Current.Reject()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Leaves edit mode: the grid becomes read-only and every button is enabled except 退出编辑模式.
    ''' </summary>
    Public Sub A5yUJfbNcswnYllKq(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name + "_Table1").AllowEdit = False
        e.Form.Controls("清除未归档数据").Enabled = True
        e.Form.Controls("导入数据").Enabled = True
        e.Form.Controls("导出数据").Enabled = True
        e.Form.Controls("归档").Enabled = True
        e.Form.Controls("撤销归档").Enabled = True
        e.Form.Controls("增加").Enabled = True
        e.Form.Controls("删除").Enabled = True
        e.Form.Controls("进入编辑模式").Enabled = True
        e.Form.Controls("退出编辑模式").Enabled = False
    End Sub

    ''' <summary>
    ''' Takes the id that the opening form stored in Vars.
    ''' </summary>
    Public Sub A9sngXJI9hmYlRq73(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("id").value = Vars("窗口传递参数数字")
    End Sub

    ''' <summary>
    ''' Empty text shows all rows, and "12" filters to 工作周 = 12. Text that is not a number leaves
    ''' the previous filter in place.
    ''' </summary>
    Public Sub AHpiCCfJtLE0jSMNU(ByVal e As Foxtable.ControlEventArgs)
        Dim week As Integer
        If e.Sender.text = "" Then
            Tables("销售模块_周计划管理_Table1").Filter = "1=1"
        ElseIf Integer.TryParse(e.Sender.text, week) Then
            Tables("销售模块_周计划管理_Table1").Filter = " 工作周 = " & week & " "
        End If
    End Sub

    Public Sub AsISIibhqfULDtO3b(ByVal e As Foxtable.ControlEventArgs)
        Forms("固定资产管理_辅助人员管理").Show()
    End Sub

    ''' <summary>
    ''' Copies the HTML of WebBrowser1's first frame into TextBox1, and only once a frame exists.
    ''' While 编辑器校验 is 0, the current log row's 内容 is first written into the frame and the flag is
    ''' set to 1, so later runs keep the user's edits.
    ''' </summary>
    Public Sub AwB2DlyRbL3Dw2U0K(ByVal e As Foxtable.FormEventArgs)

        If e.Form.ExistControl("WebBrowser1") Then
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then

                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = Tables("个人模块_工作日志_table2").Current("内容")
                    Vars("编辑器校验") = 1
                End If

                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml

            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the Vars read by the person picker: the fields, header widths, a condition on 销售
    ''' staff, and the calling form. Source fields 员工编号|员工姓名 map in order to the controls
    ''' xtdbStaffId|xtdb. All of these are set before the picker is shown.
    ''' </summary>
    Public Sub A2yv8cDV4ltI7BSAW(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递人员字段条件") = " 职员身份='销售' "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "xtdbStaffId|xtdb"

        '打开窗口，选择人员
        Forms("通用模块_人员信息_全自定义查询").Show()

    End Sub

    ''' <summary>
    ''' Filters _Table2 to names containing the typed text, with single quotes doubled.
    ''' </summary>
    Public Sub Ak4BsYe06C0o5ejQO(ByVal e As Foxtable.ControlEventArgs)
        Dim s As String = Replace(e.Sender.text, "'", "''")
        Tables(e.Form.Name & "_Table2").Filter = "员工姓名 like '%" & s & "%'"
    End Sub

    ''' <summary>
    ''' Matches the textbox1 text anywhere in either the name or the company e-mail field.
    ''' </summary>
    Public Sub A8Z6zVrxrszwoeTO4(ByVal e As Foxtable.ControlEventArgs)
        Tables("销售协调销售架构管理_Table1").Filter = "  员工姓名  like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%' or  公司邮箱  like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%'  "

    End Sub

End Module
