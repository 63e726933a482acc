' Event handlers for Foxtable forms: button clicks, form loads and value checks, each receiving
' the form and sender through its event args. Most handlers reach their grid by combining the form
' name with a suffix such as "_Table1". They then either set LoadFilter and call Load to fetch
' rows from the data source, or set Filter to narrow rows already loaded. Several handlers call
' ZMQX before acting, and others click another button through PerformClick, so the outcome depends
' on that button's handler. Option Compare Text makes the string comparisons below ignore case.
Option Compare Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports System.IO
Imports System.Web
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports System.Web.Security
Imports Microsoft.Office.Interop
Imports C1.C1Excel
Imports System.Drawing.Printing
Imports Foxtable

Partial Public Module UserCode
    
    ''' <summary>
    ''' Checks every entry in CheckedListBox1 by index; an empty list makes the loop run zero times.
    ''' </summary>
    Public Sub AWfR1ZN3sReu72d3N(ByVal e As Foxtable.ControlEventArgs)


        Dim clb As WinForm.CheckedListBox = e.Form.Controls("CheckedListBox1")


        '全选
        For i As Integer = 0 To clb.Items.Count - 1 Step 1
            clb.SetItemChecked(i, True)
        Next

    End Sub

    Public Sub AivReTKs3bDH7dwJ0(ByVal e As Foxtable.FormEventArgs)


        ' The page address is the project path plus "Attachments/ShowTmp" with ".htm" added on the
        ' next line.
        Dim url_tmp As String = OO_00oOO.ProjectPath & "Attachments/ShowTmp"
        e.Form.Controls("WebBrowser1").address = url_tmp & ".htm"

    End Sub

    Public Sub A6vqVLREJHyfWux4v(ByVal e As Foxtable.ControlEventArgs)


        Dim param_device_id As String = e.Form.Controls("device_id").text
        ' Doubling single quotes keeps the device id from closing the quoted literal early in the
        ' load filter.
        param_device_id = Replace(param_device_id, "'", "''")
        Dim mytb As Foxtable.Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        ' The device condition is always present, so the join below never yields an empty filter;
        ' with no dates it is just device_id='x'.
        Dim filterConditions As New List(Of String) From {$"device_id ='{param_device_id}'"}

        ' A date on or before 2025-01-01 counts as not set and adds no lower bound.
        If e.Form.Controls("startDate").value > New Date(2025, 1, 1) Then
            filterConditions.Add("collect_time >='" & e.Form.Controls("startDate").value & "'")
        End If
        If e.Form.Controls("endDate").value > New Date(2025, 1, 1) Then
            ' Adding a day and using a strict < includes the whole end day: an end date of 10
            ' March at midnight becomes collect_time < 11 March.
            filterConditions.Add("collect_time <'" & e.Form.Controls("endDate").value.adddays(1) & "'")
        End If
        mytb.DataTable.LoadFilter = String.Join(" AND ", filterConditions.ToArray())

        ' Descending order with LoadTop 5000 fetches the 5000 highest ids; Sort below applies the
        ' same order to the grid.
        mytb.DataTable.LoadOrder = "id desc"
        mytb.DataTable.LoadTop = 5000

        mytb.DataTable.Load()

        mytb.Sort = "id desc"
        mytb.DataTable.DataCols("collect_time").SetDateTimeFormat(DateTimeFormatEnum.ShortDateTime)
    End Sub

    Public Sub AsYenlUFRBkoeM2Sw(ByVal e As Foxtable.ControlEventArgs)


        OO_00oOO.Functions.Execute("打开窗口通用方法", "考勤管理_参考周", 1)

    End Sub

    Public Sub A8s3yAUnyUjBY9vtV(ByVal e As Foxtable.ControlEventArgs)


        ' Current is Nothing when no row is selected, and it is tested first because the later
        ' branches index Current.
        If OO_00oOO.Tables("直销系统_快递管理").Current Is Nothing Then
            MessageBox.Show("当前没有选择任何快递单!")
        ElseIf OO_00oOO.Tables("直销系统_快递管理").Current("快递公司") = "shentong" Then
            OO_00oOO.Forms("申通快递单").Open()
        ElseIf OO_00oOO.Tables("直销系统_快递管理").Current("快递公司") = "shunfeng" Then
            OO_00oOO.Forms("顺风快递单").Open()
        Else
            MessageBox.Show("开发中,尚未支持该家快递单模板!")
        End If

    End Sub

    Public Sub ARyHU1cPH4evRfmxy(ByVal e As Foxtable.ControlEventArgs)


        e.Form.Close()

    End Sub

    Public Sub AZKjF0xiglUWBXxDh(ByVal e As Foxtable.ControlEventArgs)


        Dim mytb As Foxtable.Table = OO_00oOO.Tables(e.Form.Name & "_Table2")

        mytb.DataTable.LoadFilter = "r.id is not null"
        mytb.DataTable.Load()

    End Sub

    Public Sub AMHvbiis1G5gRIWxG(ByVal e As Foxtable.ControlEventArgs)


        Dim y As String = e.Form.Controls("sYear").Value
        Dim m As String = e.Form.Controls("sMonth").Value
        Dim uno As String = e.Form.Controls("userNo").Text
        Dim uname As String = e.Form.Controls("userName").Text

        ' The "1=1 " seed lets each optional clause begin with "and"; a job number of A01 alone
        ' gives "1=1 and 工号 like '%A01%' ".
        Dim findfilter = "1=1 "
        If uno <> "" Then
            findfilter = findfilter & "and 工号 like '%" & Replace(uno, "'", "''") & "%' "
        End If
        If uname <> "" Then
            findfilter = findfilter & "and 员工姓名 like '%" & Replace(uname, "'", "''") & "%' "
        End If


        If y <> "" Then
            findfilter = findfilter & "and 年份='" & Replace(y, "'", "''") & "'"
        Else
            y = Now.Year
        End If

        If m <> "" Then
            findfilter = findfilter & "and 月份='" & Replace(m, "'", "''") & "'"
        Else
            m = Now.Month
        End If

        OO_00oOO.Tables(e.Form.Name & "_Table3").Filter = findfilter
        ' Clicking button2 after the filter is set runs that button's handler on the filtered
        ' rows.
        e.Form.Controls("button2").PerformClick()

    End Sub

    Public Sub ASomOvhA5zolyTNF4(ByVal e As Foxtable.ControlEventArgs)


        ' The current state is copied into 流程退回状态 before it is overwritten, so these two
        ' assignments cannot be swapped.
        OO_00oOO.Tables("G劳资模块_销售离职流程表_Table2").Current("流程退回状态") = OO_00oOO.Tables("G劳资模块_销售离职流程表_Table2").Current("当前状态")
        OO_00oOO.Tables("G劳资模块_销售离职流程表_Table2").Current("当前状态") = "2协调专员"
        e.Form.Close()
    End Sub

    Public Sub AEqeuwL8rBjvHHtTC(ByVal e As Foxtable.ControlEventArgs)


        OO_00oOO.Forms("考勤抽查_管理列表").Show()

    End Sub

    Public Sub APODsfzbQ0b3qxX1L(ByVal e As Foxtable.ControlEventArgs)


        ' Table1 gets non-deleted rows with standardId 0, and Table2 gets rows whose id no
        ' non-deleted hospital references.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0 and standardId=0"
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()

        OO_00oOO.Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "id not in (select standardId from lyg_basic_hospital where beDel=0)"
        OO_00oOO.Tables(e.Form.Name & "_Table2").DataTable.Load()

    End Sub

    Public Sub AGQ88n0M5O6IXwIbi(ByVal e As Foxtable.ControlEventArgs)


        ' Reject drops unsaved edits on the current employee row before the form closes.
        OO_00oOO.Tables("基础档案_员工").Current.Reject()
        e.Form.Close()


    End Sub

    Public Sub AP0iaptrmsAzfBQo4(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        ' Clearing first stops groups from piling up when the button is clicked again.
        tb.SubtotalGroups.Clear()
        tb.GroupAboveData = True
        tb.TreeVisible = True
        tb.SpillNode = True

        Dim group As SubtotalGroup

        ' Groups are added from the innermost level (secondSalor) out to province, each summing
        ' the same eight columns; "{0}" in the caption becomes the group's value.
        group = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        group.GroupOn = "secondSalor"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        group.Caption = "{0} 小计"
        tb.SubtotalGroups.Add(group)

        group = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        group.GroupOn = "firstSalor"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        group.Caption = "{0} 小计"
        tb.SubtotalGroups.Add(group)

        group = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        group.GroupOn = "city"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        group.Caption = "{0} 小计"
        tb.SubtotalGroups.Add(group)

        group = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        group.GroupOn = "province"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        group.Caption = "{0} 小计"
        tb.SubtotalGroups.Add(group)

        group = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        ' "*" groups all rows into one grand total row captioned 总计.
        group.GroupOn = "*"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        group.Caption = "总计"
        tb.SubtotalGroups.Add(group)
        '被占住了，需要占上排序字段

        tb.Sort = "province,city,firstSalor,secondSalor,moneyTotal asc"


        ' Subtotal runs after Sort because rows of one group must sit together; the sort keys
        ' follow the group columns from outermost to innermost.
        tb.Subtotal()

        e.Form.Controls("label4").visible = True
    End Sub

    Public Sub AS3oEvEJJ0nCP9BV1(ByVal e As Foxtable.ControlEventArgs)

        OO_00oOO.Tables(e.Form.Name & "_Table1").Undo()
    End Sub

    Public Sub Axrls0pD39XPyVyeZ(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Controls("button8").performClick()
    End Sub

    Public Sub AfcAhnhXWJamQzOyF(ByVal e As Foxtable.ControlEventArgs)


        ' If ZMQX returns True the control stays editable; otherwise it becomes read-only.
        If OO_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调主管") Then

        Else
            e.Sender.ReadOnly = BooleanEnum.True
        End If
    End Sub

    Public Sub AA7vcEeb1HRZ4KcP5(ByVal e As Foxtable.ControlEventArgs)


        ' Cancel rejects any week number outside 1–52, so 0 or 53 is not accepted.
        If e.Sender.value < 1 Or e.Sender.value > 52 Then
            MsgBox("周数要在1到52之间")
            e.Cancel = True

        End If
    End Sub

    Public Sub Ab8nM89o6K6rhhdFQ(ByVal e As Foxtable.ControlEventArgs)

        Dim op As WinForm.Control = CType(e.Sender, WinForm.Control)
        If TypeOf (op) Is WinForm.Button Then
            ' Static keeps the last click time across calls; on the first call x is the default
            ' Date, so the gap is very large.
            Static x As Date
            Dim ts As TimeSpan = Date.Now - x
            x = Date.Now
            If ts.TotalMilliseconds < 1000 Then
            End If
        End If
    End Sub

    Public Sub A9NUdFYOtgVQbjPrN(ByVal e As Foxtable.ControlEventArgs)


        ' The combo list holds the distinct cMaker values from orders dated within the last six
        ' months, with that date written into the SQL as a quoted literal.
        e.Sender.ComboList = OO_00oOO.Functions.Execute("SQLExecuteReader", "select distinct cMaker from lyg_yy_POMain where dPOdate > '" & Now.AddMonths(-6).Date & "'").getcomboliststring("cMaker")
    End Sub

    Public Sub AFKAcH1ZZyaoonwgF(ByVal e As Foxtable.ControlEventArgs)


        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0"
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub A8fGYTwpynk9vOZhI(ByVal e As Foxtable.ControlEventArgs)


        Dim dt As Foxtable.DataTable = OO_00oOO.Tables(e.Form.Name & "_table4").DataTable

        ' LoadPage counts from zero, so page 0 is the first page and nothing happens there.
        If dt.LoadPage > 0 Then
            '减少页码
            dt.LoadPage -= 1
            dt.Load()
            ' The label shows the page counting from one: LoadPage 2 displays "3/N".
            e.Form.Controls("Label1").Text = dt.LoadPage + 1 & "/" & dt.TotalPages
        End If
        dt = Nothing
    End Sub

    Public Sub A7f1kyc9nRnceq52F(ByVal e As Foxtable.ControlEventArgs)


        Dim mytable As Foxtable.Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        If mytable.Current Is Nothing Then
            MsgBox("未选中分组")
            Exit Sub
        End If

        Dim r As Foxtable.Row = mytable.Current

        ' The default group can never be emptied.
        If r("is_default") = 1 Then
            MsgBox("不能清空默认分组里的人员")
            Exit Sub
        End If

        ' A blank staff_id means nobody is assigned, so nothing is written.
        If r("staff_id") = "" Then
            MsgBox("已经没有负责人员,无需清空")
            Exit Sub
        End If

        r("staff_id") = ""
        r("staff_name") = ""

        ' The update time is stamped before Save so that the write includes it.
        r("last_update_time") = Now()
        r.Save()

    End Sub

    Public Sub AXHrgDs29Eep6oYWV(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub


    Public Sub AVOnBE4I4nOONAHAx(ByVal e As Foxtable.ControlEventArgs)


        ' Clicking 归零 runs that button's handler instead of repeating its logic here.
        e.Form.Controls("归零").performClick
    End Sub

    Public Sub AGuozKqtvTgarnFs1(ByVal e As Foxtable.ControlEventArgs)


        OO_00oOO.Forms("流向_流向匹配").Open()
        OO_00oOO.Forms("流向_流向匹配").Show()
    End Sub

    Public Sub AIs6SkoYZXz3nzyJB(ByVal e As Foxtable.ControlEventArgs)


        ' The same escaped text is matched against both the employee number and the name, so a hit
        ' in either column keeps the row.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "员工编号 like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or 员工姓名 like '%" & EscapeLikeFilterText(e.Sender.Text) & "%'"
    End Sub

    Public Sub AcSC7CpS5sFE4EuHB(ByVal e As Foxtable.ControlEventArgs)


        ' The clicked control's name becomes the 状态 value on the resume form, so each button here
        ' is named after a status.
        OO_00oOO.Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name

        e.Form.Close()

    End Sub

    Public Sub AUKxe6qofmyeevirU(ByVal e As Foxtable.ControlEventArgs)


        ' An empty Then branch means the export goes on only when ZMQX returns True.
        If OO_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then

        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"

        If dlg.ShowDialog() = DialogResult.OK Then
            Dim flag As New SaveExcelFlags
            flag.RowNumber = True
            flag.CellStyle = True
            ' VisibleOnly exports only the rows and columns currently visible, with row numbers
            ' and cell styles kept.
            flag.VisibleOnly = True

            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "薪资数据", flag)
            ' Starting a process on the saved file opens it in whatever program is registered for
            ' .xls.
            Dim p As New Foxtable.Process
            p.File = dlg.FileName

            p.Start()
        End If

    End Sub

    Public Sub Axf68OQKb82CWb8NW(ByVal e As Foxtable.ControlEventArgs)


        If OO_00oOO.Functions.Execute("ZMQX", "财务_日常工作_用友库存_编辑管理人员文本") Then
        Else
            MsgBox("您没有权限")

            Exit Sub
        End If

        ' Unlocks the notice text and enables button2, then disables the sender until something
        ' enables it again.
        e.Form.Controls("notice").ReadOnly = BooleanEnum.False
        e.Form.Controls("button2").Enabled = True
        e.Sender.Enabled = False
    End Sub

    Public Sub AfTDuwazXrwEYTokl(ByVal e As Foxtable.ControlEventArgs)


        OO_00oOO.Tables(e.Form.Name & "_table1").Filter = "  员工姓名  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or  证件号码 like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "'"
    End Sub

    Public Sub ACQ1kEA107UiNiveK(ByVal e As Foxtable.ControlEventArgs)


        ' Pairs of column name and width, separated by "|", tell SetColVisibleWidth which columns
        ' to show and how wide.
        Dim ts As String = "员工编号|50|员工姓名|70|所属公司|80|工资部门|70|社保类型|70|社保_社保基数|60|养老金_单位|60|养老金_个人|60|失业金_单位|60|失业金_个人|60|医疗保险_单位|60|医疗保险_个人|60|生育保险_单位|60|工伤保险_单位|60|社保小计_单位|60|社保小计_个人|60|公积金类型|70|公积金_公积金基数|60|公积金_单位|60|公积金_个人|60|服务费|60|上月未扣社保|60|上月未扣公积金|60|上月未扣服务费|60|社保|60|公积金|60|当月服务费|60|下月扣回社保|60|下月扣回公积金|60|下月扣回服务费|60"

        OO_00oOO.Tables(e.Form.Name & "_Table1").SetColVisibleWidth(ts)
        OO_00oOO.Tables(e.Form.Name & "_Table1").Sort = "社保类型,所属公司"
    End Sub

    Public Sub AdNU6vqqlzuCAvY1J(ByVal e As Foxtable.ControlEventArgs)


        If OO_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then

        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        OO_00oOO.Forms("薪资模块_新增社保变更").Show()
    End Sub

    Public Sub ACAIDLkRTGlahX7ut(ByVal e As Foxtable.ControlEventArgs)


        OO_00oOO.Forms("固定资产管理_固定资产盘点").Show()
    End Sub

    Public Sub ApmUUSANZfeKjWByp(ByVal e As Foxtable.ControlEventArgs)


        ' Position 0 is the first row and cannot move up, and no current row means there is
        ' nothing to move.
        If OO_00oOO.Tables(e.Form.Name & "_Table1").Current Is Nothing OrElse OO_00oOO.Tables(e.Form.Name & "_Table1").Position <= 0 Then Exit Sub
        ' The current row moves up by one place and is then saved, which persists the new
        ' position.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Move(OO_00oOO.Tables(e.Form.Name & "_Table1").Position - 1)

        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub

    Public Sub AWiZRyLyea9ik9LJ7(ByVal e As Foxtable.FormEventArgs)


        ' Loading the form clicks 刷新, so the data is fetched the same way as a manual refresh.
        e.Form.Controls("刷新").PerformClick()
    End Sub

    Public Sub AYuut04RNgWU5BPCk(ByVal e As Foxtable.ControlEventArgs)
        ' Reject discards unsaved edits on the current staff row before the form closes.
        OO_00oOO.Tables("管理模块_全国市场人员管理_Table1").Current.Reject()

        e.Form.Close()
    End Sub


End Module
