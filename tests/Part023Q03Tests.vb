Imports System.IO
Imports Foxtable
Imports Xunit

''' <summary>The jobs of 023's files in shared/jobs/f023_q03, raised through the handlers bound as the host binds them.</summary>
Public Class Part023Q03Tests

    ''' <summary>A new session with 023 loaded, the rights given, and a form with the text boxes named.</summary>
    Private Shared Function Session(ByVal form As String, ByVal rights As String, ByVal ParamArray boxes() As String) As WinForm.Form
        ' Registers the DtSourceOne connection on the data.db file under the folder that Start
        ' returns for 023. Every Exec, Grid and getScalar call with an empty source name in the
        ' tests below then reads and writes this one database file.
        Connections.Add(DtSourceOne, Path.Combine(Start("023_Foxtable"), "data.db"))
        ' The rights string is kept as given. Later tests write each right wrapped in 【】, and an
        ' empty string means the session holds no right at all.
        _初始加载权限 = rights
        ' The form is registered before its boxes are added, so handlers that look controls up by
        ' name through the form find them.
        Dim f As WinForm.Form = Forms.Add(form)
        For Each b As String In boxes
            ' Each extra name becomes a plain text box. Handlers read these boxes by name, and
            ' tests fill them through Text or Value before raising an event.
            f.Controls.Add(Of WinForm.TextBox)(b)
        Next
        Return f
    End Function

    ''' <summary>A control of the form with one event bound to a handler.</summary>
    Private Shared Function Bound(Of T As {WinForm.Control, New})(ByVal f As WinForm.Form, ByVal name As String, ByVal evt As String, ByVal handler As String) As T
        ' The control is added under the given name first, and the event is bound to it
        ' afterwards. A handler that looks up its own sender by name therefore finds the same
        ' object the test holds.
        Dim c As T = f.Controls.Add(Of T)(name)
        ' The event name must match what the test later raises or clicks, or the handler never
        ' runs.
        c.Bind(evt, handler)
        Return c
    End Function

    ''' <summary>Points the data source at a new SQLite file of the session and runs the statements there.</summary>
    Private Shared Sub Source(ByVal name As String, ByVal file As String, ByVal ParamArray statements() As String)
        ' Registers or re-points the named connection at a file under ProjectPath. Handlers that
        ' query through that source name then see only what the statements below create.
        Connections.Add(name, Path.Combine(ProjectPath, file))
        ' Statements run one at a time in the given order, so each create table must come before
        ' the inserts that fill it.
        For Each sql As String In statements
            Call New SQLCommand With {.ConnectionName = name, .CommandText = sql}.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>Clicks a button bound to the handler: without the right it shows the message and the form stays closed,
    ''' with it the form opens. Returns the button.</summary>
    Private Shared Function RightOpens(ByVal f As WinForm.Form, ByVal handler As String, ByVal message As String, ByVal right As String, ByVal target As String) As WinForm.Button
        ' The target form is registered before any click, so the handler's lookup finds it and its
        ' Opened flag can be checked while it is still closed.
        Forms.Add(target)
        ' The button takes the handler's own name as its control name. Two RightOpens calls on one
        ' form therefore never collide.
        Dim b As WinForm.Button = Bound(Of WinForm.Button)(f, handler, "Click", handler)
        ' MessageBoxes.Answer returns the text of every box shown during the action. Requiring
        ' exactly the refusal proves that nothing else was shown before the handler stopped.
        Assert.Equal({message}, MessageBoxes.Answer(Sub() b.PerformClick()))
        Assert.False(Forms(target).Opened)
        ' Overwrites whatever rights the session began with. Only the one bracketed right is held
        ' for the second click.
        _初始加载权限 = "【" & right & "】"
        ' A click made straight after the rights change does not yet open the form, as the
        ' evaluation test shows, so the second click waits a full second.
        Threading.Thread.Sleep(1000)
        b.PerformClick()
        Assert.True(Forms(target).Opened)
        Return b
    End Function

    ''' <summary>Types the text into the control and raises the event its handler is bound to.</summary>
    Private Shared Sub Typed(ByVal c As WinForm.Control, ByVal evt As String, ByVal text As String)
        ' The text is set before the event is raised because the handler reads the control's
        ' current text rather than an event argument.
        c.Text = text
        c.Raise(evt)
    End Sub

    Private Shared Function Texts(ByVal t As Table, ByVal col As String) As String()
        ' Appending an empty string turns a null cell into "" before CStr, so missing values
        ' compare as empty text. Rows come back in the table's current sort and filter.
        Return t.Rows.Select(Function(r) CStr(r(col) & "")).ToArray()
    End Function

    <Fact>
    Public Sub CustomerAttachmentOpensTheSelectedFile()
        ' An empty rights string is enough here because opening an attachment is not gated by any
        ' right.
        Dim f As WinForm.Form = Session("商务模块_客户管理", "")
        Exec("create table 客户 (客户编号 text)", "insert into 客户 values ('C1')")
        ' The archive grid holds the single customer row, and its current row supplies the
        ' customer number that the handler puts into the path.
        Grid("商务模块_客户档案", "Select * From 客户")
        Dim list As WinForm.ListBox = Bound(Of WinForm.ListBox)(f, "ListBox1", "DoubleClick", "A5zMINhLevI2A97qa")
        list.ComboList = "a.pdf|b.jpg"
        ' Index 1 picks the second entry of the pipe-separated ComboList, b.jpg, so the path must
        ' use the selection and not the first item.
        list.SelectedIndex = 1
        ' Host.Ran is cleared so that the assertion sees only the process start caused by the
        ' double-click.
        Host.Ran.Clear()
        list.Raise("DoubleClick")
        ' The opened path joins the file host's customer-archive folder, the current customer's
        ' number and the selected file name, each separated by a slash.
        Assert.Equal({"Process.Start(http://files.example/WEB2015/sysfile/客户档案/C1/b.jpg)"}, Host.Ran)
    End Sub

    <Fact>
    Public Sub StatusFilterShowsTheTickedStatuses()
        Dim f As WinForm.Form = Session("流向", "")
        ' Three rows with distinct statuses let the filter be checked both for keeping the ticked
        ' values and for dropping the unticked one.
        Exec("create table 流向 (status text)", "insert into 流向 values ('A'), ('B'), ('C')")
        Dim t As Table = Grid("流向_Table1", "Select * From 流向")
        Dim status As WinForm.CheckedComboBox = Bound(Of WinForm.CheckedComboBox)(f, "status", "SelectedIndexChanged", "status_SelectedIndexChanged")
        ' A CheckedComboBox holds its ticked items as one comma-separated value. The handler must
        ' split "A,C" into two separate statuses.
        status.Value = "A,C"
        status.Raise("SelectedIndexChanged")
        ' B is gone and A and C remain in their original order. This shows that the ticked
        ' statuses become an any-of filter on the status column.
        Assert.Equal({"A", "C"}, Texts(t, "status"))
    End Sub

    <Fact>
    Public Sub NewEmployeeNeedsTheEditRightAndTheCertificateIsNamedAfterTheEmployee()
        Dim f As WinForm.Form = Session("劳资模块_人员档案", "")
        ' Without the personnel edit right the click shows the greeting refusal and the
        ' new-employee form stays closed. After the right is granted, the same button opens it.
        RightOpens(f, "A6MplhMjxTweXQoeK", "您好,您没有权限", "劳资_日常工作_人员档案_人员信息编辑", "劳资模块_人员档案_新增员工new")

        Exec("create table 员工 (员工编号 text, 员工姓名 text)", "insert into 员工 values ('E1', '张三')")
        ' The certificate handler takes the employee's name from the current row of this grid,
        ' which is its first and only row.
        Grid("劳资模块_人员档案_员工管理_Table1", "Select * From 员工")
        Host.Ran.Clear()
        ' Host.Ran is cleared first, so the recorded calls are exactly those made by the
        ' certificate click.
        Bound(Of WinForm.Button)(f, "在职证明", "Click", "AQFub5PkEgYogmq5K").PerformClick()
        ' The Word report is built into the Reports folder under a file name that joins the
        ' certificate title and the current employee's name with an underscore.
        Assert.Contains(Host.Ran, Function(s) s.StartsWith("WordReport.Build(") AndAlso s.EndsWith("Reports\在职证明_张三.doc)"))
        ' The Show call for the same file must be the last recorded call, so the report is
        ' displayed only after it has been built.
        Assert.Equal("WordReport.Show(" & ProjectPath & "Reports\在职证明_张三.doc)", Host.Ran.Last())
    End Sub

    <Fact>
    Public Sub ContractEndIsStartPlusTermMonthsAndTheTypeTogglesItsFields()
        ' The session boxes stand in for every field the two handlers below read or toggle. The
        ' type handler needs all of them present.
        Dim f As WinForm.Form = Session("劳资模块_劳动合同", "", "合同开始日期", "合同到期日期", "劳动合同签订类别", "劳动合同续签次数",
                                        "劳动合同期限类别", "试用到期日期", "试用期限")
        ' The term box is bound on TextChanged, so the end date is recomputed as the number of
        ' months is typed.
        Dim term As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "合同期限", "TextChanged", "A76CXpoGUIR9JRv3E")
        ' The start is the last day of a January in a leap year. This forces the month arithmetic
        ' to meet a shorter month.
        f.Controls("合同开始日期").Text = "2024-01-31"
        Typed(term, "TextChanged", "1")
        ' One month after the last day of January lands on the last day of February, the 29th in
        ' this leap year. The date is clamped to the month's end rather than carried into March.
        Assert.Equal(#2/29/2024#, CDate(f.Controls("合同到期日期").Text))

        ' The contract type combo is bound on ValueChanged, and its value decides which of the
        ' term and trial-period fields can be edited.
        Dim type As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "合同类型", "ValueChanged", "合同类型_ValueChanged")
        Typed(type, "ValueChanged", "试用合同")
        ' A trial contract has no term in months, so the term box is disabled and the trial period
        ' box is enabled instead.
        Assert.False(term.Enabled)
        Assert.True(f.Controls("试用期限").Enabled)
        ' Switching back to a labour contract reverses both states. The handler therefore sets
        ' both fields on every change rather than only the ones that differ.
        Typed(type, "ValueChanged", "劳动合同")
        Assert.True(term.Enabled)
        Assert.False(f.Controls("试用期限").Enabled)
    End Sub

    <Fact>
    Public Sub ReturningAResignationKeepsTheOldStateAndTheCategoryPicksTheReasons()
        Dim f As WinForm.Form = Session("G劳资模块_销售离职流程表", "")
        ' The one process row starts at the state shown, with no return state recorded.
        Exec("create table 流程 (当前状态 text, 流程退回状态 text)", "insert into 流程 values ('3劳资专员', null)")
        Dim t As Table = Grid("G劳资模块_销售离职流程表_Table2", "Select * From 流程")
        ' The form is shown first so that the handler's closing of it can be observed through
        ' Opened.
        f.Show()
        Bound(Of WinForm.Button)(f, "退回", "Click", "AQWDuPnhxNmjPxUXy").PerformClick()
        ' Returning copies the old current state into the return-state column before overwriting
        ' the current state. The row therefore remembers where it was sent back from.
        Assert.Equal({"3劳资专员", "12协调专员"}, {t.Current("流程退回状态"), t.Current("当前状态")})
        ' A successful return closes the form.
        Assert.False(f.Opened)

        Dim leave As WinForm.Form = Forms.Add("劳资模块_人员离职_新增离职")
        Dim reason As WinForm.ComboBox = leave.Controls.Add(Of WinForm.ComboBox)("离职原因")
        ' The leave category is bound on TextChanged, and every change rebuilds the reason list in
        ' the separate reason combo.
        Dim kind As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(leave, "离职类别", "TextChanged", "AZ0GP0tsj1rcH6fW4")
        ' Each case pairs a category text with the reason list it must produce. The empty category
        ' falls through to the list the handler uses for anything that is neither passive nor
        ' active.
        For Each c In {({"被动", "纪律|业绩|其他"}), ({"主动", "招聘|管理|薪资/发展|其他"}), ({"", "连续矿工|其他"})}
            kind.Text = c(0)
            kind.Raise("TextChanged")
            ' The reason list is replaced each time rather than appended to, because each
            ' assertion compares the whole ComboList.
            Assert.Equal(c(1), reason.ComboList)
        Next
    End Sub

    <Fact>
    Public Sub AppointmentNoticeFillsThePlaceholdersAndTemplatesNeedTheRight()
        ' The boxes include the template, position, superior and result fields that the add
        ' handler reads or writes.
        Dim f As WinForm.Form = Session("劳资模块_任命通知", "", "操作类型", "基础模板", "上级编号", "职务", "上级姓名", "TextBox1")
        Exec("create table 员工 (员工编号 text, 员工姓名 text)", "insert into 员工 values ('7', '李四')")
        Grid("劳资模块_任命通知_Table1", "Select * From 员工")
        Dim list As WinForm.ListBox = f.Controls.Add(Of WinForm.ListBox)("协调下属列表")
        ' The bracketed names are placeholders that the add handler replaces in the base template
        ' to build the notice text.
        f.Controls("基础模板").Text = "[上级姓名]任命[下属姓名列表]为[职务],[生效日期]起"
        f.Controls("职务").Value = "组长"
        f.Controls.Add(Of WinForm.DateTimePicker)("生效日期").Value = #3/1/2024#
        f.Controls("上级编号").Value = "M1"
        ' The same add button is clicked twice, first to add the current employee and then to try
        ' adding that employee again.
        Dim pick As WinForm.Button = Bound(Of WinForm.Button)(f, "添加", "Click", "AEIk0O4LZmzRRoSTt")
        pick.PerformClick()
        ' Each list item joins the employee number and name with a pipe.
        Assert.Equal({"7|李四"}, list.Items.Cast(Of String)())
        ' The name-list placeholder expands to each chosen name preceded by a comma. The date is
        ' written as year, month and day with two-digit month and day and the Chinese unit
        ' characters, and the superior placeholder becomes the fixed text shown.
        Assert.Equal("营销中心任命,李四为组长,2024年03月01日起", f.Controls("TextBox1").Text)
        ' A second click with the same current employee only shows the duplicate notice.
        Assert.Equal({"该员工已选取"}, MessageBoxes.Answer(Sub() pick.PerformClick()))
        ' The duplicate is refused, so the list still holds one item.
        Assert.Single(list.Items)

        ' The template button needs the non-sales onboarding template edit right, and with it the
        ' mail template form opens.
        RightOpens(f, "EditResignationMailTemplateButton_Click", "你没有权限", "劳资_日常工作_人员档案_非销入职通知模板编辑", "通用邮件模板新")
        ' Before opening the template form, the handler passes the template's name through the
        ' shared window-parameter variable.
        Assert.Equal("销售离职通知邮件模板", Vars("窗口传递参数文本"))
    End Sub

    <Fact>
    Public Sub SalarySheetLoadsTheMonthBeforeLastWeekAndPayrollNeedsTheRight()
        Dim f As WinForm.Form = Session("管理模块_薪资数据表超市", "", "y", "m", "应出勤天数", "Label1")
        ' The navigation bar gets one page because the load handler works with the bar's pages.
        Dim bar As WinForm.NavBar = f.Controls.Add(Of WinForm.NavBar)("NavBar1")
        bar.NavPages.Add("p1")
        ' Today minus seven days, then minus one month, gives the period the load handler picks.
        ' Early in a month, seven days back already falls in the previous month, so the sheet
        ' lands two months back.
        Dim month As Date = Date.Now.AddDays(-7).AddMonths(-1)
        ' E2 carries the deletion flag and E3 belongs to an old period, so each can only be left
        ' out for its own reason.
        Exec("create table 薪资 (员工编号 text, beDel integer, belongedYear text, belongedMonth text)",
             "insert into 薪资 values ('E1', 0, '" & month.Year & "', '" & month.Month & "'), ('E2', 1, '" & month.Year & "', '" & month.Month & "'), ('E3', 0, '2001', '1')")
        Dim t As Table = Grid("管理模块_薪资数据表超市_Table1", "Select * From 薪资 a")
        ' Binding AfterLoad before Show makes the handler run as part of opening the form.
        f.Bind("AfterLoad", "AquIVzBVzWjTrKK0L")
        f.Show()
        ' The title joins the year, 年, the month without a leading zero and 月薪资.
        Assert.Equal(month.Year & "年" & month.Month & "月薪资", f.Text)
        ' Only E1 is both undeleted and in the computed period.
        Assert.Equal({"E1"}, Texts(t, "员工编号"))
        ' The load handler freezes the first two columns.
        Assert.Equal(2, t.Cols.Frozen)

        Forms.Add("薪资模块_生成薪资")
        Dim make As WinForm.Button = Bound(Of WinForm.Button)(f, "生成薪资", "Click", "A9cU2DjpNjDEOc6OI")
        ' Generating payroll needs a right the session lacks, so the refusal is shown and the
        ' generate form stays closed.
        Assert.Equal({"你没有权限"}, MessageBoxes.Answer(Sub() make.PerformClick()))
        Assert.False(Forms("薪资模块_生成薪资").Opened)
    End Sub

    <Fact>
    Public Sub BatchInsuranceRemovesFirstAndTheBaseDataKeepsTheRights()
        ' The session holds the salary management right, which the batch and query handlers below
        ' check.
        Dim f As WinForm.Form = Session("薪资模块_社保处理", "【劳资_日常工作_薪资模块_薪资管理】", "belongedCompany", "socialSecurityType", "keyWord")
        ' Staff A has an old basic row. The change table holds an addition with a new insurance
        ' type and base, plus a removal for the same staff member, both pending.
        Exec("create table lyg_hr_social_security_change (id integer primary key, staffId text, staffName text, belongedCompany text, changeType text, statusSS text, statusAF text, socialSecurityType text, SS_basic double, accumulateFundType text, AF_basic double)",
             "create table lyg_hr_payment_basic (id integer primary key, staffId text, belongedCompany text, socialSecurityType text, SS_basic double, accumulateFundType text, AF_basic double)",
             "insert into lyg_hr_payment_basic (staffId, socialSecurityType, SS_basic) values ('A', '旧', 100)",
             "insert into lyg_hr_social_security_change values (1, 'A', '甲', '', '增员', '待处理', '无需操作', '上海', 5000, '', 0), (2, 'A', '甲', '', '减员', '待处理', '无需操作', '', 0, '', 0)")
        Grid("薪资模块_社保处理_Table1", "Select * From lyg_hr_social_security_change")
        ' One click processes every pending change row in the grid.
        Bound(Of WinForm.Button)(f, "批量处理", "Click", "A5vzg5pMVu9Iy1WEp").PerformClick()
        ' The single basic row ends up with the addition's type. This is the outcome when the
        ' removal is handled before the addition, so the removal cannot undo the new row.
        Assert.Equal("上海", getScalar(DtSourceOne, "select socialSecurityType from lyg_hr_payment_basic"))

        ' The data-permission table is left empty, so rights alone decide the permission clause.
        Exec("create table lyg_data_permission (id integer primary key, staffId text, domain text, condition text)",
             "create table 基础 (enabled integer, belongedCompany text, socialSecurityType text, staffName text, staffId text)")
        Dim t As Table = Grid("薪资模块_基础数据_Table1", "Select * From 基础 a")
        ' The query button lives on the base-data form. The three condition boxes are added to
        ' that form afterwards because the handler reads them from there.
        Dim query As WinForm.Button = Bound(Of WinForm.Button)(Forms.Add("薪资模块_基础数据"), "查询", "Click", "AsioWoXUDyG3oSIhp")
        For Each c As String In {"belongedCompany", "socialSecurityType", "keyWord"}
            Forms("薪资模块_基础数据").Controls.Add(Of WinForm.TextBox)(c)
        Next
        ' A keyword containing an apostrophe checks that the quote is doubled inside the like
        ' patterns.
        Forms("薪资模块_基础数据").Controls("keyWord").Text = "O'B"
        query.PerformClick()
        ' The keyword is matched against name or staff number with the quote doubled. Holding the
        ' salary management right turns the permission clause into 1=1, which lets every row
        ' through.
        Assert.Equal("enabled=1 AND (a.staffName like '%O''B%' or a.staffId like '%O''B%') and (1=1)", t.DataTable.LoadFilter)
        ' Clearing the rights changes only the permission part of the next filter.
        _初始加载权限 = ""
        query.PerformClick()
        ' With no right and no permission rows, the clause becomes 1=0 and the load matches
        ' nothing.
        Assert.EndsWith("and (1=0)", t.DataTable.LoadFilter)
    End Sub

    <Fact>
    Public Sub DayColumnsAreCaptionedAndEscortLeaveNeedsAnOnlyChildWithAnAgedParent()
        Dim f As WinForm.Form = Session("考勤管理_非销考勤历史", "", "belongedYear", "belongedMonth")
        ' Thirty-one day columns, add_1 to add_31, are created so that any month fits.
        Exec("create table 考勤 (staffId text, staffName text, belongedYear integer, belongedMonth integer, " &
             String.Join(", ", Enumerable.Range(1, 31).Select(Function(i) "add_" & i & " text")) & ")")
        Dim t As Table = Grid("考勤管理_非销考勤历史_Table1", "Select * From 考勤")
        f.Controls("belongedYear").Value = "2024"
        f.Controls("belongedMonth").Value = "2"
        ' The refresh click recaptions the day columns for the year and month in the boxes.
        Bound(Of WinForm.Button)(f, "刷新", "Click", "AUjESECzPl7bi2saP").PerformClick()
        ' Day columns are captioned as month-day with two digits each. February of this leap year
        ' has a 29th, so add_29 gets a real caption.
        Assert.Equal({"02-01", "02-29"}, {t.Cols("add_1").Caption, t.Cols("add_29").Caption})
        ' The refresh freezes the first four columns.
        Assert.Equal(4, t.Cols.Frozen)

        Dim g As WinForm.Form = Forms.Add("考勤管理_陪护假")
        g.Controls.Add(Of WinForm.TextBox)("雇佣状态")
        g.Controls.Add(Of WinForm.TextBox)("职员身份")
        ' A is an only child outside the 上海 area, B is not an only child, and C is in 上海. All
        ' three share the same early pDate and contract category.
        Exec("create table 员工 (_Identify integer primary key, 员工编号 text, 雇佣状态 text, 职员身份 text, area text, pDate datetime, 人员类别 text, beSingleChild integer, " &
             "当前周期_是否有陪护假 text, 当前周期_开始日期 datetime, 当前周期_结束日期 datetime, 当前周期_总天数 integer, 当前周期_已请天数 double)",
             "insert into 员工 (员工编号, area, pDate, 人员类别, beSingleChild) values ('A', '非上海', '1950-01-01', '劳动合同', 1), ('B', '非上海', '1950-01-01', '劳动合同', 0), ('C', '上海', '1950-01-01', '劳动合同', 1)",
             "create table 假期 (id integer primary key, type text, beDel integer, ensured integer, staffType text, staffId text, startDate datetime, totalDays double)")
        Dim staff As Table = Grid("考勤管理_陪护假_Table1", "Select * From 员工 a")
        Grid("考勤管理_陪护假_Table2", "Select * From 假期")
        ' The query click computes the escort-leave fields for every staff row.
        Bound(Of WinForm.Button)(g, "查询", "Click", "AsyO7gwT3c4eIiX3D").PerformClick()
        ' Only A qualifies. B fails the only-child check and C the area check, while the date and
        ' category are the same for all three.
        Assert.Equal({"是", "否", "否"}, Texts(staff, "当前周期_是否有陪护假"))
        ' A qualifying row gets a five-day total for the current cycle.
        Assert.Equal(5, staff.Rows(0)("当前周期_总天数"))
    End Sub

    <Fact>
    Public Sub CheckInExportPadsTheNumberAndNeedsRowsAndSupervisorsAloneEdit()
        Dim f As WinForm.Form = Session("考勤管理_销售打卡", "", "表单日期")
        ' The progress form carries the bar that the export updates row by row.
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        Exec("create table 打卡 (员工编号 text, 员工姓名 text, 性别 text, 部门分组 text, inImgPath text, inCreateTime datetime, inHospitalName text, inAddress text, inRemark text, outImgPath text, outCreateTime datetime, outRemark text)",
             "create table 协调 (协调人员 text)", "insert into 协调 values ('王五')")
        Dim t As Table = Grid("考勤管理_销售打卡_Table1", "Select * From 打卡")
        Grid("考勤管理_销售打卡_Table2", "Select * From 协调")
        ' The form date is what the export writes in the first column of each data row.
        f.Controls("表单日期").Value = #3/4/2024#
        Dim export As WinForm.Button = Bound(Of WinForm.Button)(f, "导出", "Click", "AOu36OqjHb2KImz2J")
        ' With no rows the export shows the no-data notice before opening the progress form, so no
        ' file dialog is needed.
        Assert.Equal({"没有数据"}, MessageBoxes.Answer(Sub() export.PerformClick()))
        Assert.False(Forms("进度条").Opened)

        ' Number 42 is short enough to show the padding, and the empty out-fields show how blank
        ' values are handled.
        Exec("insert into 打卡 (员工编号, 员工姓名, outImgPath, outCreateTime, outRemark) values ('42', '张三', '', null, null)")
        ' The grid is reloaded so that it sees the row just inserted.
        t.DataTable.Load()
        Dim file As String = Path.Combine(ProjectPath, "check.xls")
        ' ChoosingFile answers the save dialog with the given path and runs the export.
        Part025Tests.ChoosingFile(file, Sub() export.PerformClick())
        Using book As New NPOI.HSSF.UserModel.HSSFWorkbook(IO.File.OpenRead(file))
            ' Row 1 is the first data row under the header. It holds the form date as
            ' year-month-day, the number padded to five digits so 42 becomes 00042, and the name.
            Assert.Equal({"2024-03-04", "00042", "张三"}, Enumerable.Range(0, 3).Select(Function(c) book.GetSheet("销售考勤报表").GetRow(1).GetCell(c).StringCellValue))
        End Using
        ' The progress form is closed again after a successful export.
        Assert.False(Forms("进度条").Opened)

        ' The remark box is bound on Enter, so the edit check runs as soon as the box takes focus.
        Dim box As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "备注", "Enter", "AbDjpTu0OZ0HcLq0x")
        box.Raise("Enter")
        ' Entering the box makes it read-only here, where the coordinator table holds only one
        ' unrelated name.
        Assert.Equal(BooleanEnum.True, box.ReadOnly)
    End Sub

    <Fact>
    Public Sub EvaluationGuidanceFollowsTheCategoryAndGeneratingNeedsEitherRight()
        Dim f As WinForm.Form = Session("人员评估", "", "填写要求", "Label15")
        ' The category combo drives both the guidance text and the visibility of Label15.
        Dim category As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "类别", "ValueChanged", "AwzRxqg1DrJ5EYIoS")
        Typed(category, "ValueChanged", "人员基本素质")
        ' The basic-quality category fills the guidance with its own criteria, starting with 抗压能力,
        ' and shows the label.
        Assert.StartsWith("抗压能力", f.Controls("填写要求").Text)
        Assert.True(f.Controls("Label15").Visible)
        Typed(category, "ValueChanged", "其他")
        ' Any other category puts the plain prompt back into the guidance box and hides the label.
        Assert.Equal("填写要求", f.Controls("填写要求").Text)
        Assert.False(f.Controls("Label15").Visible)

        Forms.Add("生成年度考评")
        Dim make As WinForm.Button = Bound(Of WinForm.Button)(f, "生成年度考评", "Click", "A5aKNycZ0AvoKdp7Y")
        ' The pause before the first click keeps it clear of any earlier click in the session.
        Threading.Thread.Sleep(1000)
        Assert.Equal({"你没有权限"}, MessageBoxes.Answer(Sub() make.PerformClick()))
        ' This is one of the two rights that unlock the annual evaluation.
        _初始加载权限 = "【劳资_评估_考评管理_BP】"
        make.PerformClick()
        ' A click made at once after the right is granted still leaves the form closed.
        Assert.False(Forms("生成年度考评").Opened)
        Threading.Thread.Sleep(1000)
        ' After a one-second pause the same right opens the form.
        make.PerformClick()
        Assert.True(Forms("生成年度考评").Opened)
    End Sub

    <Fact>
    Public Sub ClassTraineesLeaveOutThoseEnrolled()
        Dim f As WinForm.Form = Session("培训班", "")
        ' Class 1 holds A, and B is enrolled only in class 2. C has left and D is sales staff, so
        ' each can be excluded for its own reason.
        Exec("create table 班 (id integer, 培训时间 datetime)", "insert into 班 values (1, '2024-01-01')",
             "create table 学员 (classId integer, 员工编号 text)", "insert into 学员 values (1, 'A'), (2, 'B')",
             "create table 员工 (员工编号 text, 雇佣状态 text, 职员身份 text)",
             "insert into 员工 values ('A', '在职', '非销售'), ('B', '在职', '非销售'), ('C', '离职', '非销售'), ('D', '在职', '销售')")
        Grid("培训班_Table1", "Select * From 班")
        Grid("培训班_Table2", "Select * From 学员")
        Dim staff As Table = Grid("培训班_Table3", "Select * From 员工")
        ' The load handler fills the staff grid with the people who could still join the class.
        f.Bind("AfterLoad", "AE8fDzmywsslpIBao")
        f.Show()
        ' Only B remains: in service, non-sales and not already in class 1.
        Assert.Equal({"B"}, Texts(staff, "员工编号"))
    End Sub

    <Fact>
    Public Sub NineTypeResultFillsItsColumnsAndARegionCodeArrangesProvinceAndCity()
        Dim f As WinForm.Form = Session("招聘模块_人才库", "")
        ' The nine-type result is nine values separated by colons, one for each target column. The
        ' second row has only two parts.
        Exec("create table 人才 (九型结果 text, 长 text, 成 text, 来 text, 同 text, 共 text, 司 text, 公 text, 和 text, 我9 text, 安排省份 text, 安排城市 text)",
             "insert into 人才 (九型结果) values ('1:2:3:4:5:6:7:8:9'), ('1:2')",
             "create table 区域 (地区编码 text, 地区名称 text)", "insert into 区域 values ('3301', '浙江'), ('330102', '杭州')")
        Dim t As Table = Grid("V招聘模块_招聘人才库", "Select * From 人才")
        Dim split As WinForm.Button = Bound(Of WinForm.Button)(f, "拆分", "Click", "A72LCcjhziTOb2JD4")
        split.PerformClick()
        ' Parts are written to the columns in order: the first part to 长, the fifth to 共 and the
        ' ninth to 我9.
        Assert.Equal({"1", "5", "9"}, {t.Current("长"), t.Current("共"), t.Current("我9")})
        t.Position = 1
        ' A row that does not split into nine parts shows the format notice.
        Assert.Equal({"九型测试结果格式不正确"}, MessageBoxes.Answer(Sub() split.PerformClick()))
        ' Nothing is written to a malformed row, so its first column stays empty.
        Assert.Equal("", t.Current("长") & "")

        Grid("基础档案_行政区域", "Select * From 区域")
        ' The arranged province and city are written to this table's current row, not to the
        ' talent grid above.
        Dim resumes As Table = Grid("招聘培训_简历库", "Select * From 人才")
        Dim code As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "地区编码", "TextChanged", "ALa6LuUuR7wXXXoiD")
        ' Setting Text without raising lets the handler below be run under MessageBoxes.Answer so
        ' its notice can be captured.
        code.Text = "330102"
        ' 330102 is looked up as a whole for the city, and its first four characters, 3301, for
        ' the province. Success is reported in a box.
        Assert.Equal({"成功安排地点"}, MessageBoxes.Answer(Sub() code.Raise("TextChanged")))
        ' Both names land on the current resume row.
        Assert.Equal({"浙江", "杭州"}, {resumes.Current("安排省份"), resumes.Current("安排城市")})
    End Sub

    <Fact>
    Public Sub WebsiteJobEditorNeedsItsModuleAndLoadsTheJobText()
        Dim f As WinForm.Form = Session("官网招聘编辑", "", "Label1", "Label2", "TextBox1", "部门", "职位", "发布时间")
        f.Controls.Add(Of WinForm.WebBrowser)("WebBrowser1")
        f.Controls.Add(Of WinForm.CheckBox)("启用")
        ' The load handler both checks the passed parameters and fills the editor.
        f.Bind("AfterLoad", "AyTrfc1ZVTrkSm9wU")
        Forms.Add("官网招聘模块")
        ' With the module form closed and no id or table name passed, opening shows the parameter
        ' error.
        Assert.Equal({"参数错误,请联系管理员"}, MessageBoxes.Answer(Sub() f.Show()))
        ' The editor closes itself after the error.
        Assert.False(f.Opened)

        ' The website source holds job 5 with HTML text, an enabled flag and the fields the form
        ' shows.
        Source("官网数据源", "web.db", "create table jobs (_Identify integer, 岗位介绍 text, 启用 bit, 部门 text, 职位 text, 发布时间 text)", "insert into jobs values (5, '<p>招聘</p>', 1, '销售部', '代表', '2024-01-02')")
        ' The id and the table name are passed through shared variables that the load handler
        ' reads.
        Vars("官网招聘编辑传递ID") = 5
        Vars("官网招聘编辑传递表名") = "jobs"
        ' The module form is opened first, as the load handler requires.
        Forms("官网招聘模块").Show()
        f.Show()
        ' The job's HTML goes into TextBox1 and the position into its own box.
        Assert.Equal({"<p>招聘</p>", "代表"}, {f.Controls("TextBox1").Text, f.Controls("职位").Text})
        ' The stored bit value 1 ticks the enabled check box.
        Assert.True(f.Controls("启用").Checked)
        ' The timer is started, so the editor keeps running on ticks after load.
        Assert.True(f.TimerEnabled)
    End Sub

    <Fact>
    Public Sub WeeklyPlanSavesOnlyWhenOpenAndCompleteAndWeeksStayInRange()
        Dim f As WinForm.Form = Session("销售模块_周计划编辑", "", "weekReportStart")
        ' Row 1 is already approved, row 2 is pending with an empty required field, and row 3 is
        ' pending and complete.
        Exec("create table 计划 (_Identify integer primary key, 审核状态 text, 上月实际新增 integer, 上月实际销量 integer, 本月计划新增 integer, 本月计划销量 integer, 本月至今新增 integer)",
             "insert into 计划 values (1, '已审核', 1, 1, 1, 1, 1), (2, '待审', null, 1, 1, 1, 1), (3, '待审', 1, 1, 1, 1, 1)")
        Dim plans As Table = Grid("销售模块_周计划表", "Select * From 计划")
        ' Plans and details are two tables over the same database table, so a save is visible
        ' through both.
        Dim details As Table = Grid("销售模块_周计划明细表", "Select * From 计划")
        Dim save As WinForm.Button = Bound(Of WinForm.Button)(f, "保存", "Click", "AtPdp7jNYFrRUZbvB")
        f.Show()
        ' The approved row is edited only to show that the edit is not saved.
        plans.Current("本月计划新增") = 9
        ' An approved plan is refused before any field check.
        Assert.Equal({"已审核计划无法编辑保存!"}, MessageBoxes.Answer(Sub() save.PerformClick()))
        plans.Position = 1
        Assert.Equal({"上月实际新增必填项!"}, MessageBoxes.Answer(Sub() save.PerformClick()))
        ' A failed field check keeps the form open.
        Assert.True(f.Opened)
        plans.Position = 2
        plans.Current("本月计划新增") = 7
        save.PerformClick()
        ' Only the value 7 exceeds 1 in the database, so the 9 typed into the approved row was
        ' never written.
        Assert.Equal("7", getScalar("", "select group_concat(本月计划新增) from 计划 where 本月计划新增 > 1"))
        ' The details table already shows the saved value for the third row.
        Assert.Equal(7, details.Rows(2)("本月计划新增"))
        ' A successful save closes the form.
        Assert.False(f.Opened)

        ' Both boxes are bound on Validating, and the handler sets Cancel to keep focus on a bad
        ' value.
        Dim last As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "weekReportEnd", "Validating", "ArLgUWdquUmhqfreM")
        Dim week As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "周数", "Validating", "Al7Mv2kHfCzHnXBwQ")
        f.Controls("weekReportStart").Value = 10
        ' With the start week at 10, an end of 9 is before the start and 16 spans 6 weeks past it.
        ' 53 and 0 fall outside the range of 1 to 52 for either box.
        For Each c In {({last, 9, "结束周不能小于开始周"}), ({last, 16, "统计的周数不能超过5周"}), ({last, 53, "周数要在1到52之间"}), ({week, 0, "周数要在1到52之间"}), ({week, 53, "周数要在1到52之间"})}
            c(0).Value = c(1)
            ' Raise returns the event arguments, which are captured inside the lambda so Cancel
            ' can be checked afterwards.
            Dim e As Object = Nothing
            Assert.Equal({CStr(c(2))}, MessageBoxes.Answer(Sub() e = c(0).Raise("Validating")))
            Assert.True(e.Cancel)
        Next
        ' 15 minus 10 is 5, exactly the limit, while 16 gave 6. The span is counted as the end
        ' minus the start.
        last.Value = 15
        Assert.False(last.Raise("Validating").Cancel)
    End Sub

    <Fact>
    Public Sub NewCustomerOrPatientNeedsADepartmentAndMarketRowsTakeAColourWithTheRight()
        Dim f As WinForm.Form = Session("销售模块_工作台", "")
        ' The first market row has an empty department and the second has one, so only the second
        ' can take a patient or a customer.
        Exec("create table 市场 (_Identify integer primary key, 终端医院名称 text, 科室名称 text, 人员类别 text)", "insert into 市场 (终端医院名称, 科室名称) values ('甲院', ''), ('甲院', '内科')")
        Dim market As Table = Grid("销售模块_工作台_我的市场", "Select * From 市场")
        Forms.Add("销售模块_工作台_新增患者档案")
        Dim patient As WinForm.Button = Bound(Of WinForm.Button)(f, "新增患者档案", "Click", "AFwnxuDjqvtLkNv8e")
        ' With no current row at all, the patient button refuses just as it does for a row without
        ' a department.
        market.Position = -1
        Assert.Equal({"添加患者档案必须先选择对应的科室!"}, MessageBoxes.Answer(Sub() patient.PerformClick()))
        market.Position = 1
        patient.PerformClick()
        Assert.True(Forms("销售模块_工作台_新增患者档案").Opened)
        ' A current row whose department is empty is refused by the customer button as well.
        market.Position = 0
        Forms.Add("销售模块_工作台_新增客户信息")
        Dim add As WinForm.Button = Bound(Of WinForm.Button)(f, "新增客户信息", "Click", "AbwZMV26Dmb4FZzDL")
        Assert.Equal({"添加客户信息必须先选择对应的科室!"}, MessageBoxes.Answer(Sub() add.PerformClick()))
        Assert.False(Forms("销售模块_工作台_新增客户信息").Opened)
        market.Position = 1
        add.PerformClick()
        Assert.True(Forms("销售模块_工作台_新增客户信息").Opened)

        Dim g As WinForm.Form = Forms.Add("市场安排总览")
        Dim overview As Table = Grid("市场安排总览_Table1", "Select * From 市场")
        ' The colour button on the overview writes 黄色 into the staff-category column of the
        ' current row.
        Dim yellow As WinForm.Button = Bound(Of WinForm.Button)(g, "黄色", "Click", "A9AQQSoFdjp6bdnil")
        Assert.Equal({"您好,您没有权限"}, MessageBoxes.Answer(Sub() yellow.PerformClick()))
        ' Without the row edit right nothing is written.
        Assert.True(overview.Current.IsNull("人员类别"))
        _初始加载权限 = "【销售协调_市场_市场安排总览_行编辑】"
        yellow.PerformClick()
        ' Only the current row is coloured. The other row keeps a null, which group_concat skips.
        Assert.Equal("黄色", getScalar("", "select group_concat(人员类别) from 市场"))
    End Sub

    <Fact>
    Public Sub GrowthRatesSkipAnEmptyLastYear()
        Dim f As WinForm.Form = Session("市场营销部_销售统计表", "", "今年合计", "上年同期", "汇总增长率", "去年销量", "合计", "增长率", "月增长30需发货", "月增长30还需发货")
        ' A change of the total box recomputes the overall growth rate.
        Dim total As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "汇总", "ValueChanged", "AUS2khVbyKM2h42dB")
        f.Controls("今年合计").Value = 120
        f.Controls("上年同期").Value = 100
        total.Raise("ValueChanged")
        ' This year 120 over last year 100 gives (120 - 100) / 100 = 0.2.
        Assert.Equal(0.2, CDbl(f.Controls("汇总增长率").Value), 6)
        ' A zero last-year figure cannot be divided by.
        f.Controls("上年同期").Value = 0
        total.Raise("ValueChanged")
        ' The rate keeps its previous value instead of being recomputed.
        Assert.Equal(0.2, CDbl(f.Controls("汇总增长率").Value), 6)

        ' A change of the month box recomputes the targets for 30 percent growth.
        Dim month As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "月", "ValueChanged", "Aplx0tr56sEhWfmzL")
        f.Controls("去年销量").Value = 100
        f.Controls("合计").Value = 120
        month.Raise("ValueChanged")
        ' Last year's 100 times 1.3 needs 130 shipped, and with 120 already shipped, 10 more are
        ' needed.
        Assert.Equal({130.0, 10.0}, {CDbl(f.Controls("月增长30需发货").Value), CDbl(f.Controls("月增长30还需发货").Value)}.Select(Function(v) Math.Round(v, 6)))
    End Sub

    <Fact>
    Public Sub CardTypeFillsTheBankAndFeeBudgetComputesUsableAndSurplus()
        Dim f As WinForm.Form = Session("销售模块_银行卡管理_新增", "", "银行类型")
        Dim card As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "卡类型", "TextChanged", "Ar7ZVoVmTRs0j4fFg")
        ' A known bank card type fills in its bank and locks the bank box.
        Typed(card, "TextChanged", "工行卡")
        Assert.Equal("中国工商银行", f.Controls("银行类型").Text)
        Assert.False(f.Controls("银行类型").Enabled)
        ' A consumption card has no bank, so the box is cleared and unlocked for typing.
        Typed(card, "TextChanged", "消费卡")
        Assert.Equal("", f.Controls("银行类型").Text)
        Assert.True(f.Controls("银行类型").Enabled)

        Dim g As WinForm.Form = Forms.Add("费用预算")
        ' Every budget box starts blank so that only the values set below take part in the sums.
        For Each n As String In {"salesMoney", "standard_ratio", "usable", "actual_sc", "actual_kh", "actual_tf", "actual_ll", "actual_fz", "blance", "surplus", "actual_ratio", "surplus_ratio"}
            g.Controls.Add(Of WinForm.TextBox)(n).Text = ""
        Next
        For Each v In {({"salesMoney", "10000"}), ({"standard_ratio", "0.05"}), ({"actual_sc", "100"}), ({"actual_kh", "200"}), ({"blance", "20"})}
            g.Controls(v(0)).Text = v(1)
        Next
        ' The hidden value box triggers the recalculation when its value changes.
        Dim change As WinForm.TextBox = Bound(Of WinForm.TextBox)(g, "valuechange", "ValueChanged", "A79vNnJO1NbU8LD2I")
        change.Value = 1
        change.Raise("ValueChanged")
        ' The usable amount is sales times the standard ratio: 10000 times 0.05 gives 500.
        Assert.Equal(500.0, CDbl(g.Controls("usable").Value))
        ' Spent is 100 + 200 = 300, so the surplus is 500 - 300 + 20 = 220. The actual ratio is
        ' 300 / 500 = 0.6 and the surplus ratio 220 / 500 = 0.44.
        Assert.Equal({220.0, 0.6, 0.44}, {"surplus", "actual_ratio", "surplus_ratio"}.Select(Function(n) CDbl(g.Controls(n).Text)))
        ' The trigger is reset to 0 after the calculation.
        Assert.Equal(0, change.Value)
    End Sub

    <Fact>
    Public Sub FlowNoticesFindTheMailboxesAndSendOneMailARow()
        Dim f As WinForm.Form = Session("直销系统_流转单", "", "Button2")
        ' The staff number holds an apostrophe, and the directory mailbox has spaces around it.
        Exec("create table 流转 (工号 text, 报销人 text, 年 integer, 月 integer, 邮箱 text, 发送状态 bit, " &
             "内勤 text, 报销单据张数 integer, 报销金额 double, 一级营销中心审核金额 double, 营销中心备注 text, 财务专员备注 text, 出纳实际支付或汇出金额 double, 区域 text)", "insert into 流转 (工号, 报销人, 年, 月) values ('O''1', '张三', 2024, 3)",
             "create table 通讯录 (工号 text, 公司邮箱 text)", "insert into 通讯录 values ('O''1', ' zs@corp.example ')")
        Dim t As Table = Grid("直销系统_流转单", "Select * From 流转")
        Grid("直销系统_销售通讯录", "Select * From 通讯录")
        ' The query click fills each row's mailbox from the directory by staff number, then
        ' reports completion.
        Assert.Equal({"完成!"}, MessageBoxes.Answer(Sub() Bound(Of WinForm.Button)(f, "查询", "Click", "AuJicbEmLOx65kkUL").PerformClick()))
        ' The spaces are trimmed from the copied mailbox.
        Assert.Equal("zs@corp.example", t.Rows(0)("邮箱"))
        Using smtp As New Smtp.SmtpServer
            ' The mail host points at the loopback address where the local test server listens.
            mailHost = "127.0.0.1"
            Assert.Equal({"发送完毕!"}, MessageBoxes.Answer(Sub() Bound(Of WinForm.Button)(f, "发送", "Click", "AVRmf3O9aBsIjHrjB").PerformClick()))
            Dim mail As Smtp.ReceivedMail = Nothing
            ' Sending happens in the background, so the test waits up to ten seconds for the
            ' message to arrive.
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            ' Each mail goes to the row's mailbox and to the fixed HR notice mailbox, in that
            ' order.
            Assert.Equal({"zs@corp.example", "hr.notice@company.example"}, mail.Recipients)
        End Using
        ' The row's sent flag is set once its mail has gone.
        Assert.True(CBool(t.Rows(0)("发送状态")))
        ' Button2 shows the progress as sent over total, here one of one.
        Assert.Equal("4.正在发送(1/1)", f.Controls("Button2").Text)
    End Sub

    <Fact>
    Public Sub FlowMatchExportWritesTheChosenFieldsAndNothingOnCancel()
        Dim f As WinForm.Form = Session("商务模块_流向匹配", "")
        ' These 25 fields are the export columns. 备注 is added to the table but is not among them.
        Dim fields As String = "省,多流向,是否直供,是否生效,一级,二级,三级,终端,代码,价格1号,价格2号,价格3号,价格4号,价格5号,返利1号,返利2号,返利3号,返利4号,返利5号,再返1号,再返2号,再返3号,再返4号,再返5号,假流向"
        Exec("create table 匹配 (_Identify integer primary key, " & String.Join(", ", fields.Split(","c).Select(Function(c) c & " text")) & ", 备注 text)",
             "insert into 匹配 (省, 终端, 备注) values ('浙江', '甲院', 'x')")
        ' AddTable registers the table under the name the export handler looks up.
        Host.AddTable("外部_商务流向_流向匹配", "", "Select * From 匹配")
        Dim export As WinForm.Button = Bound(Of WinForm.Button)(f, "导出", "Click", "AhrstceUS3BqVYFS4")
        Dim file As String = Path.Combine(ProjectPath, "match.xls")
        ' Cancelling the file dialog shows no message and writes no file.
        Assert.Empty(Part025Tests.ChoosingFile(Nothing, Sub() export.PerformClick()))
        Assert.False(IO.File.Exists(file))
        Assert.Equal({"导出成功"}, Part025Tests.ChoosingFile(file, Sub() export.PerformClick()))
        Using book As New NPOI.HSSF.UserModel.HSSFWorkbook(IO.File.OpenRead(file))
            Dim sheet = book.GetSheetAt(0)
            ' LastCellNum is one past the last cell index, so 25 means the header has exactly the
            ' chosen fields and 备注 is left out.
            Assert.Equal(25, sheet.GetRow(0).LastCellNum)
            ' The first column holds the header and then the row's province.
            Assert.Equal({"省", "浙江"}, {sheet.GetRow(0).GetCell(0).StringCellValue, sheet.GetRow(1).GetCell(0).StringCellValue})
        End Using
    End Sub

    <Fact>
    Public Sub NewRebateNeedsOneOfThreeRights()
        Dim f As WinForm.Form = Session("商务模块_流向管理新", "")
        ' The coordinator-supervisor right is one of the three rights that open rebate management.
        RightOpens(f, "AtE8PKHcpuV4wi2vp", "你没有权限", "商务_销售_商务销售管理_协调主管", "商务模块_流向管理新_返利管理")

        ' Eight numeric columns are created so that the subtotal has sums to compute.
        Dim nums As String = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        Exec("create table 返利 (name text, secondSalor text, firstSalor text, province text, drugType text, " & String.Join(", ", nums.Split(","c).Select(Function(c) c & " double")) & ")",
             "insert into 返利 (secondSalor, firstSalor, province, drugType, moneyTotal) values ('乙', '甲', '浙江', '畅迪', 100), ('乙', '甲', '浙江', '畅迪', 50)")
        Dim t As Table = Grid("商务模块_流向管理新_Table1", "Select * From 返利")
        ' The label starts hidden because the subtotal click is expected to show it.
        f.Controls.Add(Of WinForm.TextBox)("label4").Visible = False
        Bound(Of WinForm.Button)(f, "小计", "Click", "ACw77wGWcfh5IoMwx").PerformClick()
        ' Rows.Count(True) and Rows(i, True) include group rows. The grand total is found by its
        ' name text among them.
        Dim total As Row = Enumerable.Range(0, t.Rows.Count(True)).Select(Function(i) t.Rows(i, True)).First(Function(r) r.IsGroup AndAlso r("name") & "" = "总计")
        ' The grand total sums both rows: 100 + 50 = 150.
        Assert.Equal(150.0, CDbl(total("moneyTotal")))
        Assert.True(f.Controls("label4").Visible)
    End Sub

    <Fact>
    Public Sub SupplyFormLoadsTheRowsOfThePassedId()
        Dim f As WinForm.Form = Session("物资_明细", "", "物资id")
        ' AfterLoad is bound before the data exists because the table only has to be ready by the
        ' time Show runs.
        f.Bind("AfterLoad", "AVZ6ZeAVLMnIwRXxF")
        Exec("create table 物资 (wId integer)", "insert into 物资 values (5), (81)")
        Dim t As Table = Host.AddTable(f.Name & "_Table1", "", "Select * From 物资")
        ' The supply id is passed as text through the shared window variable.
        Vars("窗口传递参数文本") = "5"
        f.Show()
        ' Only id 5 is loaded, and 81 is left out.
        Assert.Equal({"5"}, Texts(t, "wId"))
        ' The passed id is also written into the form's id box.
        Assert.Equal("5", f.Controls("物资id").Value)
    End Sub

    <Fact>
    Public Sub CustomerUploadNeedsANumberAndTheKeepingTermSetsTheDate()
        Dim f As WinForm.Form = Session("商务模块_客户档案编辑", "")
        ' The customer number is empty, which is the case the upload guards against.
        Exec("create table 客户 (客户编号 text, 附件 text)", "insert into 客户 values ('', null)")
        Grid("商务模块_客户档案", "Select * From 客户")
        Host.Ran.Clear()
        Assert.Equal({"尚未填写客户档案编号!"}, MessageBoxes.Answer(Sub() Bound(Of WinForm.Button)(f, "上传", "Click", "A71Vh7B3V47AhFRmz").PerformClick()))
        ' The refusal comes before any upload step runs.
        Assert.Empty(Host.Ran)

        ' The keeping term is bound on ValueChanged, and the handler replaces the chosen term with
        ' the expiry date it means.
        Dim term As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "保存有效期", "ValueChanged", "AFD3RIFCIShjnlmEc")
        term.ComboList = "5年|15年|永久"
        term.Value = "5年"
        term.Raise("ValueChanged")
        ' A 5-year term becomes today plus five years.
        Assert.Equal(Date.Today.AddYears(5), CDate(term.Value))
        term.Value = "永久"
        term.Raise("ValueChanged")
        ' A permanent term has no expiry, so the value is cleared to null.
        Assert.Null(term.Value)
    End Sub

    <Fact>
    Public Sub RequisitionStatusSetsItsButtonsAndCourierSaveChecksTheRecipient()
        Dim f As WinForm.Form = Session("商务模块_畅点领料", "", "applyDate", "remarks")
        ' The nine buttons are the ones the status handler enables or disables together.
        For i As Integer = 1 To 9
            f.Controls.Add(Of WinForm.Button)("button" & i)
        Next
        Dim status As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "status", "TextChanged", "AS4AowxCIhq7dRvft")
        Typed(status, "TextChanged", "已提交")
        ' A submitted request disables buttons 1 to 6 and enables 7 to 9.
        Assert.Equal({False, False, False, False, False, False, True, True, True}, Enumerable.Range(1, 9).Select(Function(i) CBool(f.Controls("button" & i).Enabled)))
        ' Once submitted, the apply date can no longer be edited.
        Assert.True(CBool(f.Controls("applyDate").ReadOnly))

        Dim order As WinForm.Form = Forms.Add("商务模块_点刺液订单")
        Dim fields As String() = {"备注", "部门", "采血针订单", "出库单回执日期", "客户类型", "点刺液订单", "发票签收回执日期", "方式", "粉尘螨", "负责人", "负责人工号", "金额", "领料原因", "录入人", "录入人工号", "录入日期", "日期", "审核人", "审核人工号", "审核日期", "收货人", "收货地址", "收货人电话", "阳性对照", "一次性实用采血针", "阴性对照", "状态", "总数量", "Button1", "Button3", "Button5", "Button6"}
        For Each n As String In fields
            ' Every order field starts disabled except Button3, so the unlock can be seen flipping
            ' each of them.
            order.Controls.Add(Of WinForm.TextBox)(n).Enabled = n = "Button3"
        Next
        Dim unlock As WinForm.Button = Bound(Of WinForm.Button)(order, "修改", "Click", "AZ5UJcarW30izFGWC")
        order.Controls("状态").Text = "已审核"
        ' An approved order is refused, and its fields stay locked.
        Assert.Equal({"您好,您没有权限"}, MessageBoxes.Answer(Sub() unlock.PerformClick()))
        Assert.False(order.Controls("金额").Enabled)
        order.Controls("状态").Text = "待审核"
        unlock.PerformClick()
        ' A pending order has its fields enabled, Button6 among them.
        Assert.True(order.Controls("金额").Enabled AndAlso order.Controls("Button6").Enabled)
        ' Button3 is switched the other way from the fields.
        Assert.False(order.Controls("Button3").Enabled)

        Dim g As WinForm.Form = Forms.Add("直销系统_快递编辑")
        Exec("create table 快递 (_Identify integer primary key, 快递公司 text, 收件人 text, 收件人联系电话 text)", "insert into 快递 (快递公司, 收件人, 收件人联系电话) values ('顺丰', '', '1')")
        Dim t As Table = Grid("直销系统_快递管理", "Select * From 快递")
        g.Show()
        Dim save As WinForm.Button = Bound(Of WinForm.Button)(g, "保存", "Click", "ADsKCJxo2zmKLqPLJ")
        ' The phone is changed in the grid but the recipient is still empty.
        t.Current("收件人联系电话") = "139"
        Assert.Equal({"没有填写收件人!"}, MessageBoxes.Answer(Sub() save.PerformClick()))
        ' The save is refused before writing, so the stored phone is still the old value.
        Assert.Equal("顺丰||1", getScalar("", "select 快递公司 || '|' || 收件人 || '|' || 收件人联系电话 from 快递"))
        t.Current("收件人") = "O'Hara"
        ' A recipient containing an apostrophe is saved without breaking the statement.
        save.PerformClick()
        ' Both the recipient and the new phone reach the database.
        Assert.Equal("O'Hara|139", getScalar("", "select 收件人 || '|' || 收件人联系电话 from 快递"))
        ' A successful save closes the form.
        Assert.False(g.Opened)
    End Sub

    <Fact>
    Public Sub StockPointsAreMadeForEveryPureSalesRow()
        Dim f As WinForm.Form = Session("进销存_库存管理", "")
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        Exec("create table 纯销 (三级分销 text)", "insert into 纯销 values ('甲药房'), ('乙药房')")
        Grid("销售纯销表", "Select * From 纯销")
        ' A local server stands in for the inventory API and records every storage it is asked to
        ' create.
        Using jxc As New JxcApi.JxcServer
            ' The handler calls the API at the address held in jxcApiHost.
            jxcApiHost = jxc.Url
            Bound(Of WinForm.Button)(f, "创建库存点", "Click", "AH9JiEub0pdGa1mXx").PerformClick()
            ' One storage is created for each pure-sales row, in row order.
            Assert.Equal({"甲药房", "乙药房"}, jxc.Storages.Values)
        End Using
        ' After the last row the progress form shows the count and the last name joined by a pipe,
        ' and the bar stands at 2.
        Assert.Equal({"2|乙药房", "2"}, {Forms("进度条").Text, CStr(Forms("进度条").Controls("ProgressBar1").Value)})
        ' The progress form is closed when the run ends.
        Assert.False(Forms("进度条").Opened)
        Using jxc As New JxcApi.JxcServer
            jxcApiHost = jxc.Url
            ' The second button, run against a fresh server, creates the same storages.
            Bound(Of WinForm.Button)(f, "创建库存点2", "Click", "ALBZwe0oasgRQiVjl").PerformClick()
            Assert.Equal({"甲药房", "乙药房"}, jxc.Storages.Values)
        End Using
    End Sub

    <Fact>
    Public Sub TaobaoCsvImportKeepsACommaInsideQuotes()
        Dim f As WinForm.Form = Session("淘宝订单", "", "当前数据")
        f.Controls.Add(Of WinForm.Button)("button6")
        Exec("create table 订单 (id integer)")
        ' The grid starts with no rows. The import is expected to fill it with columns taken from
        ' the file.
        Dim t As Table = Grid("淘宝订单_Table1", "Select * From 订单 Where 1 = 0")
        Dim csv As String = Path.Combine(ProjectPath, "taobao.csv")
        ' The order number is written as ="T1", the way spreadsheet exports keep leading text, and
        ' the address is a quoted field that contains a comma.
        File.WriteAllText(csv, "店铺名称,订单编号,收货地址" & vbLf & "甲店,=""T1"",""浙江省,杭州市""")
        Part025Tests.ChoosingFile(csv, Sub() Bound(Of WinForm.Button)(f, "button8", "Click", "AUuLzNbTV11GYjTqr").PerformClick())
        ' The =" wrapper is stripped, and the comma inside the quotes stays part of the address.
        Assert.Equal({"T1", "浙江省,杭州市"}, {Texts(t, "订单编号")(0), Texts(t, "收货地址")(0)})
        ' After import the current-data label names the main table.
        Assert.Equal("主表", f.Controls("当前数据").Text)
    End Sub

    <Fact>
    Public Sub ResumeDeadlineShowsTheSalesTabForASalesPosition()
        Dim f As WinForm.Form = Session("V招聘模块_简历查看new", "", "职位")
        Dim tabs As WinForm.TabControl = f.Controls.Add(Of WinForm.TabControl)("TabControl1")
        ' Five tab pages are added, and the handler shows or hides the last one.
        For i As Integer = 0 To 4
            tabs.TabPages.Add(New WinForm.TabPage With {.Name = "p" & i})
        Next
        Dim deadline As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "简历截止日", "TextChanged", "Aidc5iBNT9wVdu0at")
        ' The position is read when the deadline changes, so it must be set first.
        f.Controls("职位").Text = "医药代表"
        Typed(deadline, "TextChanged", "2025-03-01")
        ' A sales position shows the fifth tab.
        Assert.True(tabs.TabPages(4).Visible)
        f.Controls("职位").Text = "会计"
        Typed(deadline, "TextChanged", "2025-03-02")
        ' Any other position hides the fifth tab.
        Assert.False(tabs.TabPages(4).Visible)
    End Sub

    <Fact>
    Public Sub InventoryResultColumnIsAddedOnlyOnce()
        Dim f As WinForm.Form = Session("库存账查询", "")
        ' 12 in the main unit and 4 per second unit.
        Exec("create table 库存 (cInvNum2 real, cInvUnit2Num integer)", "insert into 库存 values (12, 4)")
        Dim t As Table = Grid("库存账查询_Table1", "Select * From 库存")
        Dim b As WinForm.Button = Bound(Of WinForm.Button)(f, "结果", "Click", "AtIBZbomRLPslgW5Q")
        b.PerformClick()
        ' A second click must not fail on the column the first click added.
        b.PerformClick()
        ' The result is 12 / 4 = 3.
        Assert.Equal(3D, CDec(t.Rows(0)("result")))
    End Sub

    <Fact>
    Public Sub YouzanCsvImportNeedsItsPaymentColumnAndSubtotalsNeedTheAdminView()
        Dim f As WinForm.Form = Session("医易网_订单", "", "当前数据")
        f.Controls.Add(Of WinForm.Button)("button6")
        Exec("create table 订单 (id integer)")
        Dim t As Table = Grid("医易网_订单_Table1", "Select * From 订单 Where 1 = 0")
        Dim import As WinForm.Button = Bound(Of WinForm.Button)(f, "导入", "Click", "A6CZzUUx5Wvpi0LXN")
        Dim csv As String = Path.Combine(ProjectPath, "youzan.csv")
        ' The header has the payment-time column this import requires. The first order number is
        ' wrapped as ="A1", and a product field is quoted because it contains a comma.
        File.WriteAllText(csv, "订单号,买家付款时间,商品" & vbLf & "=""A1"",2024-03-01,""药,盒""" & vbLf & "A2,2024-03-02,药")
        Part025Tests.ChoosingFile(csv, Sub() import.PerformClick())
        ' Both order numbers come through, the wrapped one unwrapped.
        Assert.Equal({"A1", "A2"}, Texts(t, "订单号"))
        Assert.Equal({"药,盒", "药"}, Texts(t, "商品"))
        ' After this import the current-data label names the detail table.
        Assert.Equal("明细表", f.Controls("当前数据").Text)

        Dim g As WinForm.Form = Forms.Add("医易网_订单2")
        g.Controls.Add(Of WinForm.Button)("button6")
        Grid("医易网_订单2_Table1", "Select * From 订单 Where 1 = 0")
        ' A header without the payment-time column marks the file as something other than the
        ' expected detail export.
        File.WriteAllText(csv, "订单号,付款" & vbLf & "A1,2024-03-01")
        ' The import is refused with a notice to check the file.
        Assert.Equal({"所导入的表非有赞明细表,请检查"}, Part025Tests.ChoosingFile(csv, Sub() Bound(Of WinForm.Button)(g, "导入", "Click", "A6CZzUUx5Wvpi0LXN").PerformClick()))

        Exec("create table 销量 (drug_shop text, changdi_1 double, changdi_2 double, changdi_3 double, changdi_4 double, changdi_5 double, sum_money double)")
        ' The sales grid here loads only one column, so no admin view has been set up.
        Dim sales As Table = Grid("医易网销量_Table1", "Select changdi_1 From 销量")
        Dim subtotal As WinForm.Button = Bound(Of WinForm.Button)(f, "小计行", "Click", "Awe9d16SCFiu0fDG9")
        ' Subtotals are refused outside the admin view.
        Assert.Equal({"请选择管理员视图"}, MessageBoxes.Answer(Sub() subtotal.PerformClick()))
        ' No subtotal groups are made.
        Assert.Empty(sales.SubtotalGroups)
    End Sub

    <Fact>
    Public Sub AcceptanceBillFilterReadsNormalAsNotDiscountedAndJournalDeleteRecounts()
        Dim f As WinForm.Form = Session("财务_承兑汇票", "", "endDateStart", "endDateEnd", "receiveDateStart", "receiveDateEnd", "billType", "financeStatus", "billNum")
        ' B1 is a bank bill already discounted or transferred, B2 is a bank bill in hand, and B3
        ' is a commercial bill in hand.
        Exec("create table 票据 (endDate datetime, receiveDate datetime, billType text, financeStatus text, billNum text)",
             "insert into 票据 values ('2024-05-01', '2024-01-01', '银承', '已贴现或已转让', 'B1'), ('2024-05-01', '2024-02-01', '银承', '在手', 'B2'), ('2024-05-01', '2024-03-01', '商承', '在手', 'B3')")
        Dim t As Table = Grid("财务_承兑汇票_Table1", "Select * From 票据")
        ' The normal status is not stored in the data as such. The filter has to turn it into a
        ' negative condition.
        f.Controls("financeStatus").Text = "正常"
        f.Controls("billType").Text = "银承"
        Bound(Of WinForm.Button)(f, "查询", "Click", "AQemphOUB2QboQaa1").PerformClick()
        ' The type becomes an equality, and normal becomes not equal to discounted-or-transferred.
        ' The conditions are joined with AND, with the spaces exactly as the handler writes them.
        Assert.Equal(" billType = '银承'  AND financeStatus <> '已贴现或已转让'", t.Filter)
        ' Only the bank bill in hand passes.
        Assert.Equal({"B2"}, Texts(t, "billNum"))

        Dim g As WinForm.Form = Forms.Add("财务_日记账")
        g.Controls.Add(Of WinForm.TextBox)("总笔数")
        g.Controls.Add(Of WinForm.TextBox)("总金额")
        ' Three entries of 10, 20 and 5.
        Exec("create table 日记 (_Identify integer primary key, 金额 double, beDel integer)", "insert into 日记 (金额, beDel) values (10, 0), (20, 0), (5, 0)")
        Dim journal As Table = Grid("财务_日记账_Table1", "Select * From 日记")
        ' Position 1 is the entry of 20.
        journal.Position = 1
        Assert.Equal({"删除一行"}, MessageBoxes.Answer(Sub() Bound(Of WinForm.Button)(g, "删除", "Click", "AsskKVWpgaNfp9WmF").PerformClick()))
        ' After the deletion the totals are recounted from the rows left: 2 entries and 10 + 5 =
        ' 15.
        Assert.Equal({2.0, 15.0}, {CDbl(g.Controls("总笔数").Value), CDbl(g.Controls("总金额").Value)})
    End Sub

    <Fact>
    Public Sub SpotCheckNeedsAProbabilityAndRepairButtonsCountTheirStatus()
        Dim f As WinForm.Form = Session("固定资产管理_抽查", "", "probability", "sKeeper", "miniMoney")
        f.Controls.Add(Of WinForm.CheckBox)("CheckBox1")
        Exec("create table 卡片 (sState text, sType text, dblValueAndTax double, sKeeper text, 随机种子 integer)")
        Dim t As Table = Grid("固定资产管理_抽查_Table1", "Select * From 卡片")
        ' A zero probability cannot draw any card.
        f.Controls("probability").Value = 0
        Dim pick As WinForm.Button = Bound(Of WinForm.Button)(f, "抽取", "Click", "A71UYCsScRs3yQN8g")
        Assert.Equal({"抽查概率不能为0"}, MessageBoxes.Answer(Sub() pick.PerformClick()))
        f.Controls("probability").Value = 30
        ' A non-zero probability without a keeper is refused next.
        Assert.Equal({"请选择保管人"}, MessageBoxes.Answer(Sub() pick.PerformClick()))
        ' Neither refusal changes the load filter.
        Assert.Equal("", t.DataTable.LoadFilter & "")

        Dim g As WinForm.Form = Forms.Add("固定资产管理_维修")
        g.Controls.Add(Of WinForm.Button)("刷新")
        For Each n As String In {"待维修", "维修中", "维修完成"}
            ' Each status button starts with its bare status as its caption.
            g.Controls.Add(Of WinForm.Button)(n).Text = n
        Next
        Exec("create table lyg_table_caption (tableName text, fieldName text, caption text)",
             "create table lyg_fa_cards_repair (id integer, repairStatus text)", "insert into lyg_fa_cards_repair values (1, '待维修'), (2, '待维修'), (3, '维修中'), (4, '报废')")
        Grid("固定资产管理_维修_Table1", "Select * From lyg_fa_cards_repair")
        g.Bind("AfterLoad", "AI71D28vDbSmzGIrV")
        g.Show()
        ' Each caption gets its count in parentheses. A status with no records keeps its bare
        ' caption, and scrapped records are counted nowhere.
        Assert.Equal({"待维修(2)", "维修中(1)", "维修完成"}, {"待维修", "维修中", "维修完成"}.Select(Function(n) CStr(g.Controls(n).Text)))
    End Sub

    <Fact>
    Public Sub MaterialIssueChecksTheQuantityAndAddsADetailRow()
        Dim fields As String() = {"物料编号", "名称", "规格型号", "CAS", "批号", "是否批次相关", "单位类别", "单位", "数量", "生产厂家", "存放位置", "质检状态"}
        ' The maximum boxes hold the stock limits the issue is checked against.
        Dim f As WinForm.Form = Session("物料管理_出库", "", fields.Concat({"主单位最大值", "第二单位最大值"}).ToArray())
        f.Controls.Add(Of WinForm.CheckBox)("选择第二单位")
        ' The second tab is selected first so that the return to the first tab can be seen.
        f.Controls.Add(Of WinForm.TabControl)("tabControl1").SelectedIndex = 1
        Exec("create table 子表 (" & String.Join(", ", fields.Select(Function(c) c & " text")) & ")", "create table 库存 (是否已调用 text)", "insert into 库存 values ('否')")
        Dim details As Table = Grid("物料管理子表", "Select * From 子表")
        Dim stock As Table = Grid("物料管理_出库_Table1", "Select * From 库存")
        Dim issue As WinForm.Button = Bound(Of WinForm.Button)(f, "出库", "Click", "出库_Click")
        ' Five is the limit in the main unit.
        f.Controls("主单位最大值").Value = 5
        ' A quantity of 0 asks for a quantity, and 6 is over the limit of 5.
        For Each c In {({0, "请填写要出库的数量"}), ({6, "出库数量超过库存数量,无法出库"})}
            f.Controls("数量").Value = c(0)
            Assert.Equal({CStr(c(1))}, MessageBoxes.Answer(Sub() issue.PerformClick()))
        Next
        ' Neither refusal adds a detail row.
        Assert.Equal(0, details.Rows.Count)
        ' Exactly 5 is allowed, since only going over the limit is refused.
        f.Controls("数量").Value = 5
        f.Controls("名称").Value = "乙醇"
        issue.PerformClick()
        Assert.Equal({"乙醇"}, Texts(details, "名称"))
        ' The stock row is marked as already used.
        Assert.Equal("是", stock.Current("是否已调用"))
        ' After issuing, the first tab is selected again.
        Assert.Equal(0, f.Controls("tabControl1").SelectedIndex)
    End Sub

    <Fact>
    Public Sub ArchiveReadingAddsAnOpenEntryAndLabNotebookOpensForAdding()
        Dim f As WinForm.Form = Session("行政模块_档案管理", "")
        Exec("create table 登记 (操作方式 text, 状态 text)")
        Dim t As Table = Grid("行政模块_档案管理_Table6", "Select * From 登记")
        Forms.Add("行政模块_档案管理_操作登记")
        ' A reading opens the registration form after adding a row marked as reading and open.
        Bound(Of WinForm.Button)(f, "档案查阅", "Click", "A6vj0bETDsBciN6rq").PerformClick()
        Assert.Equal({"查阅|未结"}, t.Rows.Select(Function(r) r("操作方式") & "|" & r("状态")))
        Assert.True(Forms("行政模块_档案管理_操作登记").Opened)

        t.Position = 0
        ' A copy adds a second row marked as copying and closed, keeping the first row.
        Bound(Of WinForm.Button)(f, "档案复印", "Click", "AyxoQ2JODDXVKWHtX").PerformClick()
        Assert.Equal({"查阅|未结", "复印|已结"}, t.Rows.Select(Function(r) r("操作方式") & "|" & r("状态")))

        Exec("create table 档案 (archiveName text, beDel integer, status text, orderNo integer, no integer)",
             "insert into 档案 values ('O''Brien', 0, '归档', 1, 1), ('O''Brien', 0, '借出', 2, 1), ('O''Brien', 1, '归档', 3, 1), ('O''Brien', 0, '归档', 4, 2), ('甲', 0, '归档', 5, 1)")
        Dim books As Table = Grid("行政模块_档案管理_Table1", "Select * From 档案 book")
        Dim name As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "档案名称", "ValueChanged", "A2HML2amNwwYwzZTd")
        ' The name contains an apostrophe so the generated condition has to double it.
        name.Value = "O'Brien"
        name.Raise("ValueChanged")
        ' Only undeleted archived rows of that name load, ordered with the higher number first.
        Assert.Equal({"4", "1"}, Texts(books, "orderNo"))
        ' An empty name clears the list instead of matching everything.
        name.Value = ""
        name.Raise("ValueChanged")
        Assert.Equal(0, books.Rows.Count)

        Forms.Add("实验记录本_总库_新增编辑")
        Bound(Of WinForm.Button)(f, "新增", "Click", "A3SWnh50NK0K2ystS").PerformClick()
        ' Adding passes the word for new through the shared window variable before opening the
        ' notebook editor.
        Assert.Equal("新增", Vars("窗口传递参数文本"))
        Assert.True(Forms("实验记录本_总库_新增编辑").Opened)
    End Sub

    <Fact>
    Public Sub DormImportTakesRowsUntilTheFirstBlankAndCancelLeavesAnEmptyTable()
        Dim f As WinForm.Form = Session("行政模块_宿舍管理", "")
        ' An old column and row show what the import does to the existing table.
        Exec("create table 宿舍 (旧列 text)", "insert into 宿舍 values ('x')")
        Dim t As Table = Grid("行政模块_宿舍管理_Table1", "Select * From 宿舍")
        Dim import As WinForm.Button = Bound(Of WinForm.Button)(f, "导入", "Click", "AisTJIaYAwBbWODf0")
        ' The file dialog is cancelled.
        Part025Tests.ChoosingFile(Nothing, Sub() import.PerformClick())
        ' The table is emptied of rows and columns even when the dialog is cancelled.
        Assert.Equal({0, 0}, {t.Rows.Count, t.Cols.Count})

        Dim file As String = Path.Combine(ProjectPath, "dorm.xls")
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim sheet = book.CreateSheet("宿舍")
        ' The blank name on the fourth row is followed by one more filled row.
        For Each r In {({"宿舍名称", "押金"}), ({"一号楼", "500"}), ({"二号楼", "600"}), ({"", "700"}), ({"三号楼", "800"})}
            Dim row = sheet.CreateRow(sheet.PhysicalNumberOfRows)
            row.CreateCell(0).SetCellValue(r(0))
            row.CreateCell(1).SetCellValue(r(1))
        Next
        Using out As FileStream = IO.File.Create(file)
            book.Write(out)
        End Using
        Part025Tests.ChoosingFile(file, Sub() import.PerformClick())
        ' Rows are taken only until the first blank name, so the row after the blank is dropped.
        Assert.Equal({"一号楼|500", "二号楼|600"}, t.Rows.Select(Function(r) r("宿舍名称") & "|" & r("押金")))
    End Sub

    <Fact>
    Public Sub DispatchChartLabelsTheMonthOnlyWhenItChanges()
        Dim f As WinForm.Form = Session("用友_发货统计", "", "sql")
        f.Controls.Add(Of WinForm.DateTimePicker)("startDate")
        f.Controls.Add(Of WinForm.DateTimePicker)("endDate")
        Dim chart As WinForm.Chart = f.Controls.Add(Of WinForm.Chart)("Chart1")
        ' Three days that cross from one month into the next.
        Source("用友数据源", "u8.db", "create table DispatchList (dDate datetime, dailyTotalMoney double)", "insert into DispatchList values ('2024-01-30', 10), ('2024-01-31', 20), ('2024-02-01', 30)")
        ' The handler runs whatever query is in the sql box against the source.
        f.Controls("sql").Text = "Select dDate, dailyTotalMoney From DispatchList Order By dDate"
        Exec("create table 发货 (dDate datetime, dailyTotalMoney double)")
        Grid("用友_发货统计_Table1", "Select * From 发货")
        f.Bind("AfterLoad", "Al5IG1I89jpd8jr7Q")
        f.Show()
        ' The first point and the first point of a new month get the day with a leading space, a
        ' line break and the month. A point in the same month gets the day alone.
        Assert.Equal({" 30" & vbNewLine & "1月", "31", " 1" & vbNewLine & "2月"}, chart.AxisX.ValueLabels.Values)
        ' The third point's value is that day's total.
        Assert.Equal(30.0, chart.SeriesList(0).Y(2))
        ' The end date defaults to today on load.
        Assert.Equal(Date.Today, f.Controls("endDate").Value)
    End Sub

    <Fact>
    Public Sub DeviceDataNeedsAtMostSixDevicesAndAStartAfterMay2025()
        Dim f As WinForm.Form = Session("PLC_设备数据", "", "device_id", "sql")
        f.Controls.Add(Of WinForm.Button)("button1")
        f.Controls.Add(Of WinForm.DateTimePicker)("startDate")
        f.Controls.Add(Of WinForm.DateTimePicker)("endDate")
        Dim query As WinForm.Button = Bound(Of WinForm.Button)(f, "查询", "Click", "APvHHurUviUYcO5x7")
        Exec("create table lyg_table_caption (tableName text, fieldName text, caption text)", "create table 数据 (device_id text, v double)")
        Dim t As Table = Grid("PLC_设备数据_Table1", "Select * From 数据")
        ' The second device id contains an apostrophe.
        Source("factory", "factory.db", "create table data (device_id text, v double)", "insert into data values ('D1', 1), ('D''2', 2), ('D3', 3)")
        f.Controls("device_id").Text = "1,2,3,4,5,6,7"
        ' Seven comma-separated devices are over the limit of six.
        Assert.Equal({"无法同时选择超过6个设备"}, MessageBoxes.Answer(Sub() query.PerformClick()))
        f.Controls("device_id").Text = "D1,D'2"
        f.Controls("startDate").Value = #4/30/2025#
        f.Controls("endDate").Value = #6/1/2025#
        ' A start before the cut-off in the message is refused.
        Assert.Equal({"不能没有开始时间,且不能小于2025.5.1"}, MessageBoxes.Answer(Sub() query.PerformClick()))
        ' The refusal loads nothing.
        Assert.Equal(0, t.Rows.Count)
        f.Controls("startDate").Value = #5/2/2025#
        ' *deviceId* is a placeholder in the stored query, and the handler replaces it with the
        ' quoted device list.
        f.Controls("sql").Text = "Select device_id, v From data Where device_id in (*deviceId*)"
        query.PerformClick()
        ' The apostrophe is doubled inside the quoted list, so the device containing it still
        ' matches.
        Assert.Equal({"D1", "D'2"}, Texts(t, "device_id"))
    End Sub

    <Fact>
    Public Sub PatentReminderIsSoftDeletedOnlyWhenNormalAndTheAttachmentGetsItsId()
        ' The session holds the patent module's overall right, which the delete handler checks.
        Dim f As WinForm.Form = Session("证券模块_专利提醒", "【证券_知识产权_专利模块_总权限】", "id")
        ' The first reminder is finished and the second is normal.
        Exec("create table 提醒 (_Identify integer primary key, status text)", "insert into 提醒 (status) values ('已完成'), ('正常')")
        Dim t As Table = Grid("证券模块_专利提醒_Table1", "Select * From 提醒")
        Dim delete As WinForm.Button = Bound(Of WinForm.Button)(f, "删除", "Click", "AEdOEb6qpgLaCAS05")
        ' Only a normal reminder can be deleted, and the first row is finished.
        Assert.Equal({"当前状态不支持删除"}, MessageBoxes.Answer(Sub() delete.PerformClick()))
        t.Position = 1
        ' Cancelling the confirmation leaves both statuses unchanged.
        MessageBoxes.Answer(Sub() delete.PerformClick(), Windows.Forms.DialogResult.Cancel)
        Assert.Equal("已完成,正常", getScalar("", "select group_concat(status) from 提醒"))
        MessageBoxes.Answer(Sub() delete.PerformClick())
        ' Deleting only marks the row as deleted, and the row stays in the table.
        Assert.Equal("已完成,已删除", getScalar("", "select group_concat(status) from 提醒"))

        Forms.Add("证券模块_专利数据_添加附件")
        f.Controls("id").Value = 12
        Bound(Of WinForm.Button)(f, "附件", "Click", "A4w7kh0izehj8ZCE3").PerformClick()
        ' The id is passed as a number through the numeric window variable.
        Assert.Equal(12, Vars("窗口传递参数数字"))
        Assert.True(Forms("证券模块_专利数据_添加附件").Opened)
        _初始加载权限 = ""
        ' Without the right, the delete is refused outright.
        Assert.Equal({"你没有权限"}, MessageBoxes.Answer(Sub() delete.PerformClick()))
    End Sub

    <Fact>
    Public Sub DataColumnRightsLeaveOutRightsAndPasswords()
        Dim f As WinForm.Form = Session("系统_角色权限", "")
        Exec("create table 角色 (角色 text, 权限 text, 密码 text, 备注 text)")
        Grid("系统_角色权限_Table1", "Select * From 角色")
        Forms.Add("通用窗口显示")
        ' Builds the list of columns offered for column rights and opens the common display
        ' window.
        Bound(Of WinForm.Button)(f, "数据列权限", "Click", "ApcbCnvk8SvBQ7vrp").PerformClick()
        ' The rights and password columns are left out, and each remaining name is followed by a
        ' pipe.
        Assert.Equal("角色|备注|", Vars("数据列"))
        ' The form name and table name are passed together, separated by a pipe.
        Assert.Equal("系统_角色权限|系统_角色权限_Table1", Vars("窗口传递参数"))
        Assert.True(Forms("通用窗口显示").Opened)
    End Sub

    <Fact>
    Public Sub SavingANodeRelabelsItAndReturnsToBrowsing()
        Dim f As WinForm.Form = Session("基础档案_组织架构", "")
        For Each n As String In {"增加", "修改", "删除", "撤销", "反撤", "放弃", "保存", "选择", "部门代码", "部门名称", "使用"}
            ' Only save is enabled, which is the editing state the confirm button leaves.
            f.Controls.Add(Of WinForm.Button)(n).Enabled = n = "保存"
        Next
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        tree.Enabled = False
        ' The tree is disabled and its selected node is the one being edited.
        tree.SelectedNode = tree.Nodes.Add("01")
        Exec("create table 架构 (_Identify integer primary key, 部门代码 text, 部门名称 text)", "insert into 架构 (部门代码, 部门名称) values ('0102', '旧')")
        Dim t As Table = Grid("基础档案_组织架构", "Select * From 架构")
        t.Current("部门名称") = "财务"
        ' Confirming saves the current row and relabels the selected node.
        Bound(Of WinForm.Button)(f, "确定", "Click", "AcEDOkNGy1zBwrBmj").PerformClick()
        ' The node text is the last two characters of the code plus a space and the name, so code
        ' 0102 becomes 02 followed by the name.
        Assert.Equal("02 财务", tree.SelectedNode.Text)
        Assert.Equal("财务", getScalar("", "select 部门名称 from 架构"))
        ' Browsing is restored: add and delete are enabled, and so is the tree.
        Assert.True(f.Controls("增加").Enabled AndAlso f.Controls("删除").Enabled AndAlso tree.Enabled)
        ' Save is disabled again.
        Assert.False(f.Controls("保存").Enabled)
    End Sub

    <Fact>
    Public Sub MailboxGetsTheDomainOnceAndWorkOrdersToggleTheirFilter()
        Dim f As WinForm.Form = Session("系统_开通邮箱", "", "公司邮箱状态")
        Dim mail As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "公司邮箱", "LostFocus", "AfWwNJ2SzhEA8YKPC")
        Typed(mail, "LostFocus", "zhang")
        ' A bare user name gets the company domain appended and a normal mailbox status.
        Assert.Equal({"zhang@company.example", "正常"}, {mail.Text, f.Controls("公司邮箱状态").Text})
        mail.Text = "li@other.example"
        f.Controls("公司邮箱状态").Text = ""
        mail.Raise("LostFocus")
        ' An address that already has an @ is left as typed, and the status is not set.
        Assert.Equal({"li@other.example", ""}, {mail.Text, f.Controls("公司邮箱状态").Text})

        Dim g As WinForm.Form = Forms.Add("琅琊阁管理员后台")
        Exec("create table 工单 (_Identify integer primary key, 工单状态 text, 提交日期 datetime, status text, solveTime datetime)",
             "insert into 工单 (工单状态, status, solveTime) values ('待处理', '已处理', '2024-01-01'), ('已完成', '待处理', null)")
        Dim orders As Table = Grid("琅琊阁管理员后台_Table1", "Select * From 工单")
        Dim toggle As WinForm.Button = Bound(Of WinForm.Button)(g, "切换", "Click", "AQFop2QKLH8Rdcpa8")
        toggle.Text = "显示待处理工单"
        ' The first click filters to pending orders and relabels the button to show all.
        toggle.PerformClick()
        Assert.Equal({1, "显示所有工单"}, {orders.Rows.Count, toggle.Text})
        ' The second click clears the filter and puts the first label back.
        toggle.PerformClick()
        Assert.Equal({2, "显示待处理工单"}, {orders.Rows.Count, toggle.Text})

        ' A second grid over the same table supplies the current row for marking.
        Dim visits As Table = Grid("琅琊阁管理员后台_Table2", "Select * From 工单")
        Dim mark As WinForm.Button = Bound(Of WinForm.Button)(g, "已处理", "Click", "AMyzbSZsMUBC0xlr1")
        ' A row already processed is refused.
        Assert.Equal({"已经处理完毕了"}, MessageBoxes.Answer(Sub() mark.PerformClick()))
        ' The refused row keeps its solve time.
        Assert.Equal(#1/1/2024#, visits.Current("solveTime"))
        visits.Position = 1
        Assert.Equal({"已成功标记为已处理"}, MessageBoxes.Answer(Sub() mark.PerformClick()))
        ' After marking, both rows read as processed.
        Assert.Equal("已处理,已处理", getScalar("", "select group_concat(status) from 工单"))
    End Sub

    <Fact>
    Public Sub HospitalDeleteAsksFirstAndDoesNothingWithoutARow()
        Dim f As WinForm.Form = Session("基础档案_终端医院管理", "")
        Exec("create table 医院 (_Identify integer primary key, 名称 text)", "insert into 医院 (名称) values ('甲院'), ('乙院')")
        Dim t As Table = Grid("基础档案_终端医院", "Select * From 医院")
        Dim delete As WinForm.Button = Bound(Of WinForm.Button)(f, "删除", "Click", "A6YCb3n2HQ6Q6NICl")
        ' Answering no keeps both rows.
        Assert.Equal({"确认删除吗?"}, MessageBoxes.Answer(Sub() delete.PerformClick(), Windows.Forms.DialogResult.No))
        Assert.Equal(2L, getScalar("", "select count(*) from 医院"))
        MessageBoxes.Answer(Sub() delete.PerformClick(), Windows.Forms.DialogResult.Yes)
        ' Answering yes deletes the current row, which is the first.
        Assert.Equal("乙院", getScalar("", "select group_concat(名称) from 医院"))
        t.Filter = "名称 = '无'"
        ' With no row shown, the handler returns before asking.
        Assert.Empty(MessageBoxes.Answer(Sub() delete.PerformClick(), Windows.Forms.DialogResult.Yes))
    End Sub

    <Fact>
    Public Sub InAppMailNeedsATitleAndLeavesTheResultForTheCaller()
        Dim f As WinForm.Form = Session("系统_站内信", "", "title", "发件人工号", "发件人姓名", "收件人工号", "抄送人工号", "密抄人工号", "内容暂存", "附件路径")
        For Each n As String In {"公共账号", "是否加密", "是否在已发送中保留"}
            f.Controls.Add(Of WinForm.CheckBox)(n)
        Next
        Dim send As WinForm.Button = Bound(Of WinForm.Button)(f, "发送", "Click", "AiDIAoNncdxOiQgs7")
        ' A local server stands in for the platform and queues every message it receives.
        Using lyg As New LygPlatform.LygServer
            ' The client is registered with the id and secret the send handler authenticates with.
            lyg.AddClient(newLygClientId, newLygClientSecret)
            newLygIp = lyg.HostAndPort
            f.Show()
            Assert.Equal({"请填写站内信标题!"}, MessageBoxes.Answer(Sub() send.PerformClick()))
            ' A missing title stops the send before any call to the platform.
            Assert.True(lyg.Messages.IsEmpty)
            For Each v In {({"title", "会议"}), ({"发件人工号", "E1"}), ({"收件人工号", "E2"}), ({"内容暂存", "明天开会"})}
                f.Controls(v(0)).Value = v(1)
            Next
            send.PerformClick()
            Dim sent As Newtonsoft.Json.Linq.JObject = Nothing
            Assert.True(lyg.Messages.TryDequeue(sent))
            ' Recipients are sent as a toIds array.
            Assert.Equal({"E2"}, sent("toIds").Values(Of String)())
        End Using
        ' The send result is left in a shared variable for the caller to read.
        Assert.Equal("成功", Vars("邮件发送结果"))
        ' The form closes after sending.
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub PickerVarsAreSetBeforeOpeningAndTheTreePickerWritesTheIdAndClears()
        Dim f As WinForm.Form = Session("管理模块_全国市场人员管理_变更部门", "", "上级编号", "上级姓名")
        Dim picker As WinForm.Form = Forms.Add("通用模块_人员信息_查询")
        Bound(Of WinForm.Button)(f, "变更部门", "Click", "变更部门_Control12_Click").PerformClick()
        Assert.True(picker.Opened)
        ' Both field lists are set before the picker opens, as pipe-separated pairs in the same
        ' order.
        Assert.Equal({"员工编号|员工姓名", "上级编号|上级姓名"}, {Vars("通用模块_传递数据来源字段"), Vars("通用模块_传递控件接收字段")})

        Exec("create table 架构 (id integer, 名称 text)", "insert into 架构 values (7, '财务')")
        Dim tree As WinForm.TreeView = Bound(Of WinForm.TreeView)(picker, "TreeView1", "NodeClick", "AP5XGzMGmCgCxJJxZ")
        Dim node As WinForm.TreeNode = tree.Nodes.Add("财务")
        ' The node carries the structure row with id 7, and that row is where the picker reads
        ' from.
        node.DataRow = Grid("通用模块_组织架构", "Select * From 架构").DataTable.DataRows(0)
        tree.Raise("NodeClick", node)
        ' Clicking the node writes the row's id into both receiving controls.
        Assert.Equal({"7", "7"}, {f.Controls("上级编号").Text, f.Controls("上级姓名").Text})
        ' The passing variables are cleared after use.
        Assert.Equal({"", "", ""}, {Vars("通用模块_传递窗口名称"), Vars("通用模块_传递数据来源字段"), Vars("通用模块_传递控件接收字段")})
        ' The picker closes.
        Assert.False(picker.Opened)
    End Sub

    <Fact>
    Public Sub KeywordFiltersDoubleQuotesAndDropTheLeadingOr()
        Dim f As WinForm.Form = Session("劳资模块_员工查询", "")
        Exec("create table 员工 (员工编号 text, 员工姓名 text, 公司邮箱 text, 部门分组 text, 年龄 integer)",
             "insert into 员工 values ('E1', 'O''Brien', 'ob@corp.example', '销售', 30), ('E2', '张三', 'zs@corp.example', 'Bro', 40)")
        Dim t As Table = Grid("劳资模块_员工查询_Table1", "Select * From 员工")
        Dim box As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "查询", "TextChanged", "EmployeeSearchBox_TextChanged")
        Typed(box, "TextChanged", "O'Brien")
        ' Each of the four columns is matched with like, and the quote in the keyword is doubled.
        Assert.Equal("员工编号 like '%O''Brien%' or 员工姓名 like '%O''Brien%' or 公司邮箱 like '%O''Brien%' or 部门分组 like '%O''Brien%'", t.Filter)
        ' Only the row with the apostrophe name matches.
        Assert.Equal({"E1"}, Texts(t, "员工编号"))

        Dim all As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "全文", "TextChanged", "AZX9uLNOwfiiLOAHK")
        Typed(all, "TextChanged", "Br")
        ' The full-text filter keeps a leading space where its first or was dropped.
        Assert.Equal(" 员工编号 like '%Br%' or 员工姓名 like '%Br%' or 公司邮箱 like '%Br%' or 部门分组 like '%Br%'", t.Filter)
        ' Br matches one name and one department.
        Assert.Equal({"E1", "E2"}, Texts(t, "员工编号"))
    End Sub

    <Fact>
    Public Sub MovingAStaffInRefusesADuplicate()
        Dim f As WinForm.Form = Session("劳资模块_人员移入", "")
        Exec("create table 员工 (员工编号 text, 员工姓名 text)", "insert into 员工 values ('E1', '张三')", "create table 名单 (员工编号 text, 员工姓名 text)")
        Grid("劳资模块_人员移入_Table1", "Select * From 员工")
        Dim list As Table = Grid("劳资模块_人员移入_Table2", "Select * From 名单")
        Dim move As WinForm.Button = Bound(Of WinForm.Button)(f, "移入", "Click", "AN2Hx706s7euflFco")
        move.PerformClick()
        ' The first move copies the current employee's number and name into the list.
        Assert.Equal({"E1|张三"}, list.Rows.Select(Function(r) r("员工编号") & "|" & r("员工姓名")))
        ' The same employee is refused a second time.
        Assert.Equal({"已存在当前员工,无法添加"}, MessageBoxes.Answer(Sub() move.PerformClick()))
        ' The refusal adds nothing.
        Assert.Equal(1, list.Rows.Count)
    End Sub

    <Fact>
    Public Sub ChosenColumnExportNeedsAColumnAndACancelledDialogWritesNothing()
        Dim f As WinForm.Form = Session("销售协调销售考试显示", "")
        Dim columns As WinForm.CheckedListBox = f.Controls.Add(Of WinForm.CheckedListBox)("CheckedListBox1")
        ' The check boxes carry the column names that the export writes.
        columns.Items.AddRange({"姓名", "成绩"})
        Exec("create table 考试 (姓名 text, 成绩 double)", "insert into 考试 values ('张三', 90)")
        Grid("销售协调销售考试显示_Table1", "Select * From 考试")
        Dim export As WinForm.Button = Bound(Of WinForm.Button)(f, "导出", "Click", "AUb1qp7D3Tb8jYxlb")
        ' With no column ticked, the export is refused.
        Assert.Equal({"至少要选择一列"}, MessageBoxes.Answer(Sub() export.PerformClick()))
        ' Only the score column is ticked.
        columns.SetItemChecked(1, True)
        Dim file As String = Path.Combine(ProjectPath, "exam.xls")
        Host.Ran.Clear()
        Part025Tests.ChoosingFile(Nothing, Sub() export.PerformClick())
        ' A cancelled dialog writes no file.
        Assert.False(IO.File.Exists(file))
        Part025Tests.ChoosingFile(file, Sub() export.PerformClick())
        Using book As New NPOI.HSSF.UserModel.HSSFWorkbook(IO.File.OpenRead(file))
            ' The sheet holds only the ticked column.
            Assert.Equal("成绩", book.GetSheetAt(0).GetRow(0).GetCell(0).StringCellValue)
            ' The score is written as a number, not as text.
            Assert.Equal(90.0, book.GetSheetAt(0).GetRow(1).GetCell(0).NumericCellValue)
        End Using
        ' The written file is opened, and that is the only call recorded.
        Assert.Equal({"Process.Start(" & file & ")"}, Host.Ran)
    End Sub

    <Fact>
    Public Sub DeDuplicationKeepsTheFirstTrimmedValue()
        Dim f As WinForm.Form = Session("通用模块_数据导入_去重", "", "窗口传递参数文本")
        ' The table and column to de-duplicate are passed together, separated by a pipe.
        f.Controls("窗口传递参数文本").Text = "导入|名称"
        ' The first two values are equal once trimmed, and one value is empty.
        Exec("create table 导入 (_Identify integer primary key, 名称 text)", "insert into 导入 (名称) values (' A'), ('A'), (''), ('B')")
        Grid("通用模块_数据导入_去重_Table1", "Select * From 导入")
        Bound(Of WinForm.Button)(f, "去重", "Click", "A1o8NXkMg2uqYeYkI").PerformClick()
        ' The first occurrence is kept in trimmed form, the later duplicate and the empty value
        ' are gone, and B stays.
        Assert.Equal("A,B", getScalar("", "select group_concat(名称) from 导入"))
    End Sub

    <Fact>
    Public Sub CloseAndDelegatingButtonsRunTheirTargetOnce()
        Dim f As WinForm.Form = Session("通用_按钮", "", "startNum")
        f.Controls("startNum").Value = 5
        ' The reset button's value holds a date in the middle of a month.
        Dim zero As WinForm.Button = Bound(Of WinForm.Button)(f, "归零", "Click", "AyYfhsOyUpCFJHK92")
        zero.Value = #3/15/2024#
        Bound(Of WinForm.Button)(f, "筛选", "Click", "AuJsjTqDwXs2zP8l4").PerformClick()
        ' The filter button runs the reset, which moves the value to the first day of its month.
        Assert.Equal(#3/1/2024#, zero.Value)
        zero.Value = #1/1/2000#
        zero.PerformClick()
        ' A value already on the first of a month is left unchanged.
        Assert.Equal(#1/1/2000#, zero.Value)
        f.Show()
        Bound(Of WinForm.Button)(f, "关闭", "Click", "AvT11NarlD64YPdME").PerformClick()
        ' The close button closes its form.
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub FormOpenSplitsTheOperationAndNeedsItsParameters()
        Dim f As WinForm.Form = Session("薪资模块_总流程编辑", "", "operate", "no", "id")
        f.Controls.Add(Of WinForm.RadioButton)("r1")
        f.Controls.Add(Of WinForm.RadioButton)("r2")
        f.Bind("AfterLoad", "A9nvvHJK4zVnKzorh")
        Vars("窗口传递参数文本") = ""
        ' An empty parameter text shows the insufficient-parameters notice.
        Assert.Equal({"参数不足！"}, MessageBoxes.Answer(Sub() f.Show()))
        ' The form closes itself after that notice.
        Assert.False(f.Opened)
        Vars("窗口传递参数文本") = "新增|A001"
        Vars("窗口传递参数数字") = 0
        f.Show()
        ' The text is split on the pipe into operation and number. A numeric parameter of 0 leaves
        ' the id empty.
        Assert.Equal({"新增", "A001", Nothing}, {f.Controls("operate").Value, f.Controls("no").Value, f.Controls("id").Value})
        ' A numeric parameter of 0 ticks the first option.
        Assert.True(f.Controls("r1").Checked)
        f.Close()
        Vars("窗口传递参数文本") = "编辑|9"
        Vars("窗口传递参数数字") = 1
        f.Show()
        ' For an edit the second part of the text goes into the id box as well.
        Assert.Equal("9", f.Controls("id").Value)
        ' A numeric parameter of 1 ticks the second option.
        Assert.True(f.Controls("r2").Checked)
    End Sub

    <Fact>
    Public Sub CourierDeleteWritesTheDeletion()
        ' The session holds the courier delete right.
        Dim f As WinForm.Form = Session("常用工具_基础档案_快递管理", "【常用工具_基础档案_快递管理_商务删除】")
        Exec("create table 快递 (_Identify integer primary key, 收件人 text)", "insert into 快递 (收件人) values ('a'), ('b'), ('c')")
        Dim t As Table = Grid(f.Name & "_Table1", "Select * From 快递")
        t.Position = 0
        Bound(Of WinForm.Button)(f, "删除", "Click", "AupKcuKYQnJCN4hVI").PerformClick()
        ' The current row is deleted from the database, leaving 2 of 3.
        Assert.Equal(2L, CLng(getScalar("", "select count(*) from 快递")))
    End Sub

    <Fact>
    Public Sub OpenerShowsTheExportSettings()
        Dim f As WinForm.Form = Session("代表管理", "")
        Forms.Add("代表管理_导出设置")
        Bound(Of WinForm.Button)(f, "导出", "Click", "AeqZcfTDLrZiiItk7").PerformClick()
        ' The export button opens the export settings form.
        Assert.True(Forms("代表管理_导出设置").Opened)
        Host.Ran.Clear()
        Bound(Of WinForm.Button)(f, "二维码", "Click", "AEHArqBVPm6CObP0k").PerformClick()
        ' The QR button opens the shared file preview through a process start.
        Assert.Equal({"Process.Start(https://erp.company.example/portal-pc-pro/nologin/ShareFilePreview?id=5225&shareToken=YOUR_SHARE_TOKEN)"}, Host.Ran)

        For Each n As String In {"y", "m", "staffId", "sourceWindow", "sourceTable"}
            f.Controls.Add(Of WinForm.TextBox)(n)
        Next
        ' This button reuses the reset handler above, which moves its value to the first of the
        ' month.
        Dim query As WinForm.Button = Bound(Of WinForm.Button)(f, "button1", "Click", "AyYfhsOyUpCFJHK92")
        query.Value = #5/20/2024#
        Dim param As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "参数", "TextChanged", "A7GDrzbnuCQEQIwps")
        Typed(param, "TextChanged", "2024|5|E1|来源窗口|来源表")
        ' The parameter text is split on pipes into the five boxes in order.
        Assert.Equal({"2024", "5", "E1", "来源窗口", "来源表"}, {"y", "m", "staffId", "sourceWindow", "sourceTable"}.Select(Function(n) CStr(f.Controls(n).Text)))
        ' Setting the parameters also runs the query button, which resets its date to the first of
        ' the month.
        Assert.Equal(#5/1/2024#, query.Value)
    End Sub

    <Fact>
    Public Sub ClearingRefusesArchivedRowsAndElseDeletesTheShownRows()
        Dim f As WinForm.Form = Session("司库前收计划", "")
        ' Month 1 is archived, and months 2 and 3 are drafts.
        Exec("create table 计划 (_Identify integer primary key, 月份 integer, 状态 text)", "insert into 计划 (月份, 状态) values (1, '已归档'), (2, '草稿'), (3, '草稿')")
        Dim t As Table = Grid("司库前收计划_Table1", "Select * From 计划")
        Dim clear As WinForm.Button = Bound(Of WinForm.Button)(f, "清除", "Click", "Arc7uL3n2DF0zH5oc")
        ' While any shown row is archived, clearing is refused.
        Assert.Equal({"当前存在已归档数据,无法执行清除操作!"}, MessageBoxes.Answer(Sub() clear.PerformClick()))
        ' The filter hides the archived row.
        t.Filter = "月份 > 1"
        ' Answering no to the confirmation adds a cancelled notice and keeps every row.
        Assert.Equal({"确认删除吗?点击是将删除当前显示的所有数据!", "已取消"}, MessageBoxes.Answer(Sub() clear.PerformClick(), Windows.Forms.DialogResult.No))
        Assert.Equal(3L, getScalar("", "select count(*) from 计划"))
        MessageBoxes.Answer(Sub() clear.PerformClick(), Windows.Forms.DialogResult.Yes)
        ' Answering yes deletes only the shown rows, so the archived row stays.
        Assert.Equal("已归档", getScalar("", "select group_concat(状态) from 计划"))

        Exec("insert into 计划 (月份, 状态) values (4, '草稿')")
        t.Filter = ""
        t.DataTable.Load()
        Dim delete As WinForm.Button = Bound(Of WinForm.Button)(f, "删除", "Click", "AbkyjM7XowGjJCd7G")
        ' The current row at position 0 is archived and cannot be deleted.
        Assert.Equal({"已归档数据无法删除,如需删除请先撤销归档"}, MessageBoxes.Answer(Sub() delete.PerformClick()))
        t.Position = 1
        delete.PerformClick()
        ' Position 1 is the new draft, which is deleted, while the archived row stays.
        Assert.Equal("已归档", getScalar("", "select group_concat(状态) from 计划"))
    End Sub

    <Fact>
    Public Sub ColumnListsAndConditionsJoinAsTheFilterNeeds()
        Dim f As WinForm.Form = Session("高级筛选", "", "显示列名", "connectCondition", "conditionTotal", "tableName")
        Dim list As WinForm.CheckedListBox = Bound(Of WinForm.CheckedListBox)(f, "显示列表", "ItemCheck", "显示列表_ItemCheck")
        list.Items.AddRange({"AB", "CD"})
        ' Each shown column is stored as its name followed by a pipe, -1 and another pipe.
        f.Controls("显示列名").Text = "AB|-1|CD|-1|"
        list.Raise("ItemCheck", 1, False)
        ' Unticking CD removes its whole entry.
        Assert.Equal("AB|-1|", f.Controls("显示列名").Text)
        list.Raise("ItemCheck", 1, True)
        ' Ticking it again appends the entry at the end.
        Assert.Equal("AB|-1|CD|-1|", f.Controls("显示列名").Text)

        Exec("create table 条件 (c text)", "insert into 条件 values ('a'), ('b')", "create table 数据 (v integer)", "insert into 数据 values (1), (5)")
        Grid("高级筛选_Table2", "Select * From 条件")
        Dim data As Table = Grid("数据表", "Select * From 数据")
        f.Controls("conditionTotal").Text = "v > 2"
        f.Controls("tableName").Text = "数据表"
        Dim apply As WinForm.Button = Bound(Of WinForm.Button)(f, "应用", "Click", "AT2juRfzAEZp81yY1")
        ' Applying needs a connector of AND or OR.
        Assert.Equal({"需要选择条件关系,是OR还是AND"}, MessageBoxes.Answer(Sub() apply.PerformClick()))
        f.Controls("connectCondition").Text = "AND"
        apply.PerformClick()
        ' The combined condition is applied to the data table named in tableName.
        Assert.Equal({"5"}, Texts(data, "v"))

        Dim operators As WinForm.ComboBox = f.Controls.Add(Of WinForm.ComboBox)("fieldCondition")
        Dim field As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "field", "TextChanged", "AObQFL67w86ADUpla")
        Exec("create table 字段 (v integer, s text)")
        Grid("字段表", "Select * From 字段")
        f.Controls("tableName").Text = "字段表"
        Typed(field, "TextChanged", "s")
        ' A text column offers equals and contains.
        Assert.Equal("等于|包含", operators.ComboList)
        Typed(field, "TextChanged", "v")
        ' A numeric column offers the five comparisons.
        Assert.Equal("大于|大于等于|等于|小于等于|小于", operators.ComboList)

        Exec("create table 条件2 (condition text)", "insert into 条件2 values ('v > 2'), ('v < 9'), ('v <> 5')")
        Dim conditions As Table = Grid("高级筛选_Table2", "Select * From 条件2")
        f.Controls("connectCondition").Text = "or"
        ' Deleting removes the current condition, the first one, and rebuilds the total.
        Bound(Of WinForm.Button)(f, "删除条件", "Click", "Afj8fVahLuA09T55o").PerformClick()
        ' The remaining conditions are joined with the connector as typed.
        Assert.Equal("v < 9 or v <> 5", f.Controls("conditionTotal").Text)

        Dim g As WinForm.Form = Forms.Add("销售员管理_显示列")
        Dim names As String() = {"工号", "姓名", "性别", "省份", "城市", "销售总监", "销售经理", "区域经理", "销售组长", "协调代表", "职位", "销售级别", "岗位", "入职日期", "协调专员", "所负责市场", "考勤记录", "费用使用特点", "费用使用点数", "积极性", "沟通能力", "负项", "总评", "冲击力", "传播力", "意志力", "思辨力"}
        For Each n As String In names
            g.Controls.Add(Of WinForm.CheckBox)(n)
        Next
        g.Controls.Add(Of WinForm.TextBox)("TextBox1")
        Exec("create table 销售员 (" & String.Join(", ", names.Select(Function(n) n & " text")) & ")")
        Grid("销售员管理_显示列_Table1", "Select * From 销售员")
        Dim show As WinForm.Button = Bound(Of WinForm.Button)(g, "显示列", "Click", "ATeucSTwECj3cwZGt")
        ' With nothing ticked, the text box stays empty.
        show.PerformClick()
        Assert.Equal("", g.Controls("TextBox1").Text & "")
        g.Controls("姓名").Checked = True
        show.PerformClick()
        ' Ticked columns are written in 【】 brackets.
        Assert.Equal("【姓名】", g.Controls("TextBox1").Text)
    End Sub

    <Fact>
    Public Sub YearListsCountFromThisYear()
        Dim f As WinForm.Form = Session("年份", "")
        Dim box As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "年", "Enter", "AiucoKtNmsUMBIBXs")
        box.Raise("Enter")
        ' The year list runs from this year down to 2023, each year preceded by a pipe.
        Assert.Equal(String.Concat(Enumerable.Range(2023, Date.Now.Year - 2022).Reverse().Select(Function(n) "|" & n)), box.ComboList)
        Dim pick As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(f, "时间", "Loaded", "下拉选择时间_Loaded")
        pick.Raise("Loaded")
        Dim y As Integer = Date.Now.Year
        ' The list holds this year and the next four, then the years before this one down to 2000.
        Assert.Equal(String.Join("|", Enumerable.Range(y, 5).Concat(Enumerable.Range(2000, y - 2000).Reverse())), pick.ComboList)
    End Sub

    <Fact>
    Public Sub DateRangeAddsOneCheckedRowADay()
        Dim f As WinForm.Form = Session("日期选择", "", "开始时间", "结束时间")
        Exec("create table 空 (x text)")
        Dim t As Table = Grid("日期选择_table1", "Select * From 空")
        f.Controls("开始时间").Value = #3/1/2024#
        f.Controls("结束时间").Value = #3/3/2024#
        Bound(Of WinForm.Button)(f, "生成", "Click", "AnVYYZrshb4Zh3Vjm").PerformClick()
        ' One row for each day from start to end, both ends included.
        Assert.Equal({#3/1/2024#, #3/2/2024#, #3/3/2024#}, t.Rows.Select(Function(r) CDate(r("日期"))))
        ' Every generated row is checked.
        Assert.True(t.Rows.All(Function(r) r.Checked))
    End Sub

    <Fact>
    Public Sub TreeSearchWrapsToTheStart()
        Dim f As WinForm.Form = Session("树查找", "", "a", "startNum")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("treeview1")
        For i As Integer = 0 To 9
            tree.Nodes.Add("n" & i, If(i = 2, "财务部", "部门" & i))
        Next
        f.Controls("a").Text = "财务"
        ' The search starts at node 7, past the match at node 2.
        f.Controls("startNum").Value = 7
        Dim find As WinForm.Button = Bound(Of WinForm.Button)(f, "查找", "Click", "AmtDx54fKsQl7hrF7")
        find.PerformClick()
        ' The search wraps to the start and finds the only match.
        Assert.Equal("财务部", tree.SelectedNode.Text)
        ' The next start is saved as one past the match.
        Assert.Equal(3, f.Controls("startNum").Value)
        f.Controls("a").Text = "人事"
        ' A term with no match shows the not-found notice.
        Assert.Equal({"未找到"}, MessageBoxes.Answer(Sub() find.PerformClick()))
    End Sub

    <Fact>
    Public Sub ContractListLoadsStaffInServiceAndFlagsPendingRequests()
        Dim f As WinForm.Form = Session("劳资人事_合同管理", "", "年", "月")
        f.Controls.Add(Of WinForm.Button)("银行卡管理")
        f.Controls.Add(Of WinForm.Button)("button27")
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        Exec("create table 基础档案_员工 (员工编号 text, 劳资雇佣状态 text, 雇佣状态 text, 职员身份 text, 入职日期 datetime, startDate datetime, endDate datetime, trialEndDate datetime)",
             "insert into 基础档案_员工 (员工编号, 劳资雇佣状态, 雇佣状态, 职员身份, 入职日期) values ('B', '在职', '在职', '非销售', '2020-01-01'), ('A', '在职', '在职', '非销售', '2019-01-01'), ('C', '离职', '离职', '非销售', '2018-01-01')",
             "create table 个人工具_补换卡申请 (员工编号 text, 状态 text)", "insert into 个人工具_补换卡申请 values ('A', '待处理')",
             "create table lyg_basic_reStaffInfoRecord (staffId text, status text)", "insert into lyg_basic_reStaffInfoRecord values ('C', '待审核')")
        Dim t As Table = Grid("劳资人事_合同管理_Table1", "Select * From 基础档案_员工 a")
        f.Bind("AfterLoad", "A6dT6Gy6nxHteIhgV")
        f.Show()
        ' Only staff in service load, in the order asserted.
        Assert.Equal({"A", "B"}, Texts(t, "员工编号"))
        ' The end-date column is captioned as the current contract's end date.
        Assert.Equal("当前合同_结束日期", t.Cols("endDate").Caption)
        ' A pending card request for a loaded employee turns the bank card button red.
        Assert.Equal(Color.Red, f.Controls("银行卡管理").BackColor)
        ' The pending record belongs to C, who is not loaded, so the second button stays
        ' uncoloured.
        Assert.NotEqual(Color.Red, f.Controls("button27").BackColor)
        ' The progress form is closed after loading.
        Assert.False(Forms("进度条").Opened)

        Dim g As WinForm.Form = Forms.Add("劳资人事_合同到期")
        g.Controls.Add(Of WinForm.TabControl)("TabControl1")
        Exec("create table ralrinor_hr_sales_special_resign (staffId text)", "insert into ralrinor_hr_sales_special_resign values ('S3')",
             "create table 销售 (员工编号 text, 雇佣状态 text, 职员身份 text)", "insert into 销售 values ('S1', '在职', '销售'), ('S2', '在职', '销售'), ('S3', '在职', '销售')",
             "create table 合同 (staffId text, contractType text, endDate datetime)",
             "insert into 合同 values ('S1', '劳务合同', '" & Date.Today.AddMonths(1).ToString("yyyy-MM-dd") & "'), ('S2', '劳动合同', '" & Date.Today.AddYears(2).ToString("yyyy-MM-dd") & "'), ('S3', '劳动合同', '" & Date.Today.ToString("yyyy-MM-dd") & "')")
        Dim due As Table = Grid("劳资人事_合同到期_Table1", "Select a.员工编号, c.endDate From 销售 a Left Join 合同 c On a.员工编号 = c.staffId")
        Bound(Of WinForm.Button)(g, "三个月内到期", "Click", "AxVwFzbF3wb1nECw7").PerformClick()
        ' Only S1 is listed as due within three months.
        Assert.Equal({"S1"}, Texts(due, "员工编号"))
        ' The end-date column is recaptioned as the due date.
        Assert.Equal("到期日期", due.Cols("endDate").Caption)
        ' The second tab is selected.
        Assert.Equal(1, g.Controls("TabControl1").SelectedIndex)
    End Sub

    <Fact>
    Public Sub ResignationLayoutFollowsItsFlagAndTheRecordTabShowsTheHistory()
        Dim f As WinForm.Form = Session("G劳资模块_销售离职流程表", "", "离职类别", "label8", "发起部门", "离职原因类别判断", "label12", "离职原因类别判断详细", "离职原因",
                                        "节点1是否需要收回第三方社保凭证", "节点9是否收回第三方社保凭证", "button92", "Label25", "操作记录")
        ' The flag is set and the resource id is 5. Only the first record belongs to that
        ' resource.
        Exec("create table 流程 (节点9是否收回第三方社保凭证 text, resourceId integer)", "insert into 流程 values ('是', 5)",
             "create table lyg_resourceRecord (id integer primary key, resourceId integer, staffId text, content text, modifyTime datetime)",
             "insert into lyg_resourceRecord (resourceId, staffId, content, modifyTime) values (5, 'E1', '提交', '2024-03-01 09:30:00'), (6, 'E2', '其他', '2024-03-02 10:00:00')")
        Grid("G劳资模块_销售离职流程表_Table2", "Select * From 流程")
        Grid("G劳资模块_特殊销售再离职流程表_Table2", "Select * From 流程")
        ' The layout handler runs on Switching.
        f.Bind("Switching", "Form1_Switching")
        f.Controls("离职类别").Text = "劝退"
        f.Controls("离职原因类别判断").Text = "其他原因"
        f.Controls("节点1是否需要收回第三方社保凭证").Text = "是"
        f.Raise("Switching")
        ' Without the editor flag the reason is not copied.
        Assert.Equal("", f.Controls("离职原因").Text)
        Vars("编辑器校验") = 1
        f.Raise("Switching")
        ' With the flag set, the switch shows the department, the detailed reason and button92.
        Assert.True(f.Controls("发起部门").Visible AndAlso f.Controls("离职原因类别判断详细").Visible AndAlso f.Controls("button92").Visible)
        ' The category is copied into the reason, and the node-9 flag takes the node-1 value.
        Assert.Equal({"其他原因", "是"}, {f.Controls("离职原因").Text, f.Controls("节点9是否收回第三方社保凭证").Text})
        ' The flag is reset to 0 after use.
        Assert.Equal(0, Vars("编辑器校验"))

        Dim tabs As WinForm.TabControl = Bound(Of WinForm.TabControl)(f, "TabControl1", "TabChanging", "TabPage13_Changing")
        ' Moving to tab 2 loads no history.
        tabs.Raise("TabChanging", 2)
        Assert.Equal("", f.Controls("操作记录").Text)
        tabs.Raise("TabChanging", 3)
        ' Tab 3 shows the resource's record as minute-precision time, staff id and content.
        Assert.Equal("2024-03-01 09:30 E1 提交", f.Controls("操作记录").Text)
    End Sub

    <Fact>
    Public Sub TaxImportMergesTheWorkbooksFirstSheetAndSaves()
        Dim f As WinForm.Form = Session("薪资模块_个税导入", "")
        Exec("create table 个税 (_Identify integer primary key, 工号 text, 个税 double)", "insert into 个税 (工号, 个税) values ('OLD', 1)")
        Dim t As Table = Grid("个税导入内部表", "Select * From 个税")
        Dim file As String = Path.Combine(ProjectPath, "tax.xls")
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim sheet = book.CreateSheet("Sheet1")
        For Each r In {({"工号", "个税"}), ({"E1", "12.5"})}
            Dim row = sheet.CreateRow(sheet.PhysicalNumberOfRows)
            row.CreateCell(0).SetCellValue(r(0))
            row.CreateCell(1).SetCellValue(r(1))
        Next
        Using out As FileStream = IO.File.Create(file)
            book.Write(out)
        End Using
        Part025Tests.ChoosingFile(file, Sub() Bound(Of WinForm.Button)(f, "导入", "Click", "AxzW8TLdu8WrWdfar").PerformClick())
        ' The sheet's row is saved with its tax value.
        Assert.Equal("E1:12.5", getScalar("", "select 工号 || ':' || 个税 from 个税 where 工号 <> 'OLD'"))
    End Sub

    <Fact>
    Public Sub RestDayNeedsAPersonAndAConfirmAndTheAttendanceExportNeedsARight()
        Dim f As WinForm.Form = Session("代表管理", "")
        ' The first rep row has no number or name.
        Exec("create table 代表 (工号 text, 员工姓名 text)", "insert into 代表 values ('', ''), ('S1', '王五')")
        Dim reps As Table = Grid("代表管理_Table3", "Select * From 代表")
        Forms.Add("代表管理_业务员固休日_编辑")
        Dim add As WinForm.Button = Bound(Of WinForm.Button)(f, "添加固休日", "Click", "AuJXqvGMoEU12nXC2")
        ' An empty person is refused before any confirmation.
        Assert.Equal({"请先选择需要添加固休日的人员！"}, MessageBoxes.Answer(Sub() add.PerformClick()))
        reps.Position = 1
        Assert.Equal({"是否要为【王五】添加固休日？"}, MessageBoxes.Answer(Sub() add.PerformClick(), Windows.Forms.DialogResult.No))
        ' Answering no to the confirmation keeps the editor closed.
        Assert.False(Forms("代表管理_业务员固休日_编辑").Opened)
        MessageBoxes.Answer(Sub() add.PerformClick(), Windows.Forms.DialogResult.Yes)
        Assert.True(Forms("代表管理_业务员固休日_编辑").Opened)
        ' The operation, number and name are passed separated by pipes.
        Assert.Equal("新增|S1|王五", Vars("窗口传递参数文本"))

        Grid("代表管理_Table2", "Select * From 代表")
        Dim export As WinForm.Button = Bound(Of WinForm.Button)(f, "导出", "Click", "Af6iYhZK9ptvGAyO7")
        Dim file As String = Path.Combine(ProjectPath, "sales.xls")
        ' The attendance export is refused without the salary management right.
        Assert.Equal({"你没有权限"}, Part025Tests.ChoosingFile(file, Sub() export.PerformClick()))
        Assert.False(IO.File.Exists(file))
        _初始加载权限 = "【劳资_日常工作_薪资模块_薪资管理】"
        Part025Tests.ChoosingFile(file, Sub() export.PerformClick())
        Using book As New NPOI.HSSF.UserModel.HSSFWorkbook(IO.File.OpenRead(file))
            ' The sheet holds a header and one row for each of the two reps.
            Assert.Equal(3, book.GetSheet("销售考勤表").PhysicalNumberOfRows)
        End Using
    End Sub

    <Fact>
    Public Sub MidYearReviewPrintsOnePagePerRowAndStaffPrintsListAndCharts()
        Dim f As WinForm.Form = Session("人员评估_年中", "")
        ' Split on spaces gives the remaining column names, each created as text.
        Exec("create table 评估 (被考核者 text, 工号 text, 部门 text, " & String.Join(", ", Split("职位 考核者 日期 积极性1 积极性2 学习能力1 学习能力2 沟通能力1 沟通能力2 执行力1 执行力2 并发能力1 并发能力2 特殊关注1 特殊关注2 领导评语记录 被考核者意见 是否同意考评 本人说明 本人对公司建议").Select(Function(c) c & " text")) & ")",
             "insert into 评估 (被考核者, 工号, 部门) values ('张三', 'E1', '销售'), ('李四', 'E2', '财务')")
        ' The print handler works on the current table.
        CurrentTable = Grid("人员评估_年中_Table1", "Select * From 评估")
        PrintDoc.Output.Clear()
        Bound(Of WinForm.Button)(f, "打印", "Click", "PrintMidYearReviewButton_Click").PerformClick()
        Dim doc As PrintDoc = PrintDoc.Output.Single().Value
        ' Each row adds two body items, so two rows give four.
        Assert.Equal(4, doc.Body.Children.Count)
        Dim second As Object = doc.Body.Children(3)
        ' The fourth item is the second row's table, with the name and number in the first row.
        Assert.Equal({"李四", "E2"}, {CStr(second.Cells(0, 1).Text), CStr(second.Cells(0, 3).Text)})

        Exec("create table 基础档案_员工 (员工编号 text, 员工姓名 text, 部门代码 text, 性别 text, 雇佣状态 text, 人员类别 text, 劳动合同类型 text, 部门大类 text)",
             "insert into 基础档案_员工 values ('E1', '张三', '01', '男', '在职', '劳动合同', '浙江我武生物科技股份有限公司', '销售'), ('E2', '李四', '02', '女', '在职', '劳动合同', '浙江我武生物科技股份有限公司上海分公司', '研发'), ('E3', '王五', '02', '男', '在职', '劳动合同', '浙江我武生物科技股份有限公司', '销售')")
        Grid("基础档案_员工", "Select * From 基础档案_员工")
        PrintDoc.Output.Clear()
        Bound(Of WinForm.Button)(f, "打印员工", "Click", "A8f1ifGfCHWO1PmV4").PerformClick()
        Dim list As Object = PrintDoc.Output.Single().Value.Body.Children(0)
        ' Row 0 is the header, and the third employee is in data row 3.
        Assert.Equal({"员工编号", "E3", "王五"}, {CStr(list.Cells(0, 0).Text), CStr(list.Cells(3, 0).Text), CStr(list.Cells(3, 1).Text)})

        Dim g As WinForm.Form = Forms.Add("劳资模块_人数统计")
        Grid("劳资模块_人数统计_Table1", "Select * From 基础档案_员工")
        PrintDoc.Output.Clear()
        Bound(Of WinForm.Button)(g, "饼图", "Click", "A7CV2dJofWwvD51qy").PerformClick()
        Dim charts As Object = PrintDoc.Output.Single().Value.Body.Children(1)
        Dim counts As Object = charts.Cells(0, 0).Area.Children(1)
        ' The counts table lists the category, its count and its share as a percentage with two
        ' decimals: 1 of 3 gives 33.33.
        Assert.Equal({"研发", "1", "33.33"}, {CStr(counts.Cells(2, 0).Text), CStr(counts.Cells(2, 1).Text), CStr(counts.Cells(2, 2).Text)})
        ' The sales category has 2.
        Assert.Equal({"销售", "2"}, {CStr(counts.Cells(3, 0).Text), CStr(counts.Cells(3, 1).Text)})
    End Sub

    <Fact>
    Public Sub PreJobExamAccountOpensOnceThroughTheExamSystem()
        Dim f As WinForm.Form = Session("招聘模块_预上岗考试", "")
        f.Controls.Add(Of WinForm.Button)("button3")
        Exec("create table lyg_hr_pre_job_exam (id integer primary key, resumeId integer, username text, name text, phone text, email text, exam_status text)",
             "insert into lyg_hr_pre_job_exam (username, name, exam_status) values ('13800000000', '张三', '未开启')")
        Dim t As Table = Grid("招聘模块_预上岗考试_Table1", "Select * From lyg_hr_pre_job_exam")
        Dim open As WinForm.Button = Bound(Of WinForm.Button)(f, "开启", "Click", "ArajqNCNkcBRCJdeF")
        Using exam As New Exam.ExamServer
            ExamApiHost = exam.Url
            open.PerformClick()
            ' Opening sets the row's exam status to opened.
            Assert.Equal("开启", t.Current("exam_status"))
            ' The exam server holds an account under the phone number.
            Assert.True(exam.Accounts.ContainsKey("13800000000"))
            ' An opened account is not opened twice.
            Assert.Equal({"已开启,无需重复开启"}, MessageBoxes.Answer(Sub() open.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub WorkbenchFiltersByTheFilledBoxesAndSubordinatePlansLoadByTheirNumbers()
        Dim f As WinForm.Form = Session("销售模块_销售工作台", "", "年度", "工作周", "医院", "审核状态")
        Exec("create table 计划 (_Identify integer primary key, 年度 integer, 工作周 integer, 医院 text, 审核状态 text, 代表工号 text)",
             "insert into 计划 (年度, 工作周, 医院, 审核状态, 代表工号) values (2024, 5, '甲院', '待审', 'S1'), (2024, 6, '甲院', '待审', 'S2'), (2024, 5, '乙院', '已审', 'S3')")
        Dim t As Table = Grid("销售模块_销售工作台_Table3", "Select * From 计划")
        f.Controls("年度").Value = 2024
        f.Controls("医院").Value = "甲"
        Dim query As WinForm.Button = Bound(Of WinForm.Button)(f, "查询", "Click", "A6mt1Wm34AMcMzuSy")
        query.PerformClick()
        ' Numbers become equalities and text becomes like patterns. Empty boxes are skipped, and
        ' the rest are joined with And.
        Assert.Equal(" 年度 = 2024  And  医院 like '%甲%'", t.Filter)
        ' Only the rows of that year whose hospital name contains the text match.
        Assert.Equal(2, t.Rows.Count)
        f.Controls("年度").Text = ""
        f.Controls("医院").Text = ""
        query.PerformClick()
        ' All boxes empty gives all three rows.
        Assert.Equal(3, t.Rows.Count)

        Dim plans As Table = Grid("销售模块_销售工作台_下属管理计划", "Select * From 计划")
        Dim coach As WinForm.Button = Bound(Of WinForm.Button)(f, "下属辅导", "Click", "AHqI6shlZMkcOU92i")
        ' The direct subordinates' numbers are passed as a quoted, comma-separated list.
        Vars("直接下属工号数组") = "'S1','S3'"
        coach.PerformClick()
        ' Only those subordinates' plans load.
        Assert.Equal({"S1", "S3"}, Texts(plans, "代表工号").OrderBy(Function(x) x))
        Vars("直接下属工号数组") = ""
        coach.PerformClick()
        ' An empty list loads no rows.
        Assert.Equal(0, plans.Rows.Count)
    End Sub

    <Fact>
    Public Sub WebsiteResumeListComesFromTheAssessmentSource()
        Dim f As WinForm.Form = Session("官网简历", "")
        ' The website resumes come from the assessment source.
        Source("测评结果数据源", "cms.db", "create table cms_jobbook (姓名 text, 提交日期 datetime)", "insert into cms_jobbook values ('旧', '2024-01-01'), ('新', '2024-02-01')")
        Exec("create table 空 (x text)")
        Dim t As Table = Grid("官网简历_Table1", "Select * From 空")
        f.Bind("AfterLoad", "A2r2MvPJKwi5Fphte")
        f.Show()
        ' The rows are ordered newest first.
        Assert.Equal({"新", "旧"}, Texts(t, "姓名"))
    End Sub

    <Fact>
    Public Sub DoctorListFollowsTheMarketAndCharacterNotesPrintInOneParagraph()
        Dim f As WinForm.Form = Session("销售模块_开单", "")
        Exec("create table 客户 (终端医院名称 text, 科室名称 text, 医生名称 text, 性格评价 text)",
             "insert into 客户 values ('O''Hara', '内科', '李医生', '直率'), ('O''Hara', '外科', '王医生', '谨慎'), ('甲院', '内科', '赵医生', '')",
             "create table 市场 (终端医院名称 text, 科室名称 text)", "insert into 市场 values ('O''Hara', '内科')", "create table 开单 (开单医生 text)")
        Grid("基础档案_终端客户", "Select * From 客户")
        Grid("销售模块_销售工作台_Table1", "Select * From 市场")
        Dim t As Table = Grid("销售模块_开单_Table1", "Select * From 开单")
        f.Bind("AfterLoad", "A8NdZlZNv4UoiBG9w")
        f.Show()
        ' The doctor list holds only the doctors of the current market's hospital and department.
        Assert.Equal("李医生", t.Cols("开单医生").ComboList)
        ' Doctors can only be picked from the list, not typed in.
        Assert.False(t.Cols("开单医生").AllowDirectType)

        Grid("销售模块_开单_Table4", "Select * From 客户 Where 医生名称 <> '赵医生'")
        PrintDoc.Output.Clear()
        Bound(Of WinForm.Button)(f, "打印", "Click", "AgNKnaSMhEbik3tH9").PerformClick()
        Dim text As Object = PrintDoc.Output.Single().Value.Body.Children.Single()
        ' All notes go into one paragraph of ten parts.
        Assert.Equal(10, text.Content.Count)
        ' Each doctor's name is followed by the character note two parts later.
        Assert.Equal({"李医生", "直率", "王医生"}, {CStr(text.Content(1)), CStr(text.Content(3)), CStr(text.Content(6))})
    End Sub

    <Fact>
    Public Sub PlanStatisticsNeedTheRightAndOpenOnThePlanOfTheDrug()
        Dim f As WinForm.Form = Session("销量计划数_畅皓", "", "planYear", "drugType")
        Dim stats As WinForm.Form = Forms.Add("销量计划数_统计新")
        For Each n As String In {"planYear", "drugType", "员工编号", "员工姓名"}
            stats.Controls.Add(Of WinForm.TextBox)(n)
        Next
        stats.Bind("AfterLoad", "AGj8aFBan6AAjgKXx")
        Exec("create table 计划 (staffId text, staffName text)", "insert into 计划 values ('S1', '王五')")
        Grid("销量计划数_畅皓_Table2", "Select * From 计划")
        f.Controls("planYear").Value = 2024
        f.Controls("drugType").Text = "畅皓"
        Dim count As WinForm.Button = Bound(Of WinForm.Button)(f, "统计数", "Click", "AmPTEqZLbcY5TgP6x")
        ' Statistics are refused without the overview right.
        Assert.Equal({"你没有权限"}, MessageBoxes.Answer(Sub() count.PerformClick()))
        _初始加载权限 = "【销售协调_市场_销量计划数_总览】"
        ' With the right but the form not shown, the handler reports an error.
        Assert.Equal({"错误"}, MessageBoxes.Answer(Sub() count.PerformClick()))
        ' The error leaves the statistics form closed.
        Assert.False(stats.Opened)
        f.Show()
        count.PerformClick()
        ' The year and drug are passed separated by a pipe, and the statistics form takes the
        ' staff of the plan.
        Assert.Equal({"2024|畅皓", "S1", "王五"}, {Vars("窗口传递参数文本"), stats.Controls("员工编号").Text, stats.Controls("员工姓名").Text})
    End Sub

    <Fact>
    Public Sub BatchCountsTheNeighbouringRowsOfTheAreaAndTheOverviewMergesItsGroups()
        Dim f As WinForm.Form = Session("市场安排总览", "")
        ' The middle three rows share one area, with a different area on each side.
        Exec("create table 总览 (省份 text, 区域 text, 经理 text, 促销市场 text)", "insert into 总览 (区域) values ('东'), ('西'), ('西'), ('西'), ('东')")
        Dim t As Table = Grid("市场安排总览_Table1", "Select * From 总览")
        ' Position 2 is inside the run of three.
        t.Position = 2
        Dim batch As WinForm.CheckBox = Bound(Of WinForm.CheckBox)(f, "批量", "CheckedChanged", "AdJflxYWntdIGFoxE")
        batch.Checked = True
        batch.Raise("CheckedChanged")
        ' Batch counts the neighbouring rows that share the current area.
        Assert.Equal("批量:涉及3行", batch.Text)
        batch.Checked = False
        batch.Raise("CheckedChanged")
        ' Unticking restores the plain caption.
        Assert.Equal("批量", batch.Text)

        f.Bind("AfterLoad", "A0P0n6bSyHEhtsNZ3")
        f.Show()
        ' Load merges province, area and manager.
        Assert.Equal({"省份", "区域", "经理"}, t.MergeCols)
        Assert.True(t.AllowMerge)
        ' The promotion market column is widened.
        Assert.Equal(300, t.Cols("促销市场").Width)
    End Sub

    <Fact>
    Public Sub FlowExportWithFormulasWritesRatesAsLiteralsAndCancelWritesNothing()
        Dim f As WinForm.Form = Session("商务模块_流向数据", "")
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        ' Twenty-eight numeric columns, c01 to c28.
        Dim cols As String() = Enumerable.Range(1, 28).Select(Function(i) "c" & i.ToString("00")).ToArray()
        Exec("create table 流向 (" & String.Join(", ", cols.Select(Function(c) c & " double")) & ")",
             "insert into 流向 (c01) values (1)",
             "insert into 流向 (c01, c19, c20, c21, c22, c23, c24, c25, c26, c27, c28) values (2, 10, 11, 12, 13, 14, 1, 2, 3, 4, 5)")
        Grid("商务模块_流向数据_Table1", "Select * From 流向")
        Dim export As WinForm.Button = Bound(Of WinForm.Button)(f, "导出", "Click", "AtKFIWWNCzHbrdmsH")
        Dim file As String = Path.Combine(ProjectPath, "flow.xls")
        MessageBoxes.Answer(Sub() export.PerformClick(), Windows.Forms.DialogResult.Cancel)
        ' Cancelling the first question writes no file.
        Assert.False(IO.File.Exists(file))
        ' Answering no keeps the formulas.
        Part025Tests.ChoosingFile(file, Sub() export.PerformClick(), Windows.Forms.DialogResult.No)
        Using book As New NPOI.HSSF.UserModel.HSSFWorkbook(IO.File.OpenRead(file))
            Dim sheet = book.GetSheetAt(0)
            ' The formula multiplies columns K to O of the row by each difference. The differences
            ' are written as literal numbers from c19 to c23 minus c24 to c28.
            Assert.Equal("K3*(10-1)+L3*(11-2)+M3*(12-3)+N3*(13-4)+O3*(14-5)", sheet.GetRow(2).GetCell(15).CellFormula)
            ' Empty values are written as 0.
            Assert.Equal("K4*(0-0)+L4*(0-0)+M4*(0-0)+N4*(0-0)+O4*(0-0)", sheet.GetRow(3).GetCell(15).CellFormula)
        End Using
        Dim plain As String = Path.Combine(ProjectPath, "plain.xls")
        Host.Ran.Clear()
        Part025Tests.ChoosingFile(plain, Sub() Bound(Of WinForm.Button)(f, "下载流向数据", "Click", "下载流向数据_Click").PerformClick(), Windows.Forms.DialogResult.Yes)
        Using book As New NPOI.HSSF.UserModel.HSSFWorkbook(IO.File.OpenRead(plain))
            ' Answering yes writes the values as plain numbers.
            Assert.Equal(NPOI.SS.UserModel.CellType.Numeric, book.GetSheet("流向数据").GetRow(2).GetCell(19).CellType)
        End Using
        ' The plain download opens its file afterwards.
        Assert.Equal({"Process.Start(" & plain & ")"}, Host.Ran)
    End Sub

    <Fact>
    Public Sub LogisticsSubtotalCountsWaybillsAndStockCheckFillsSevenHospitals()
        Dim f As WinForm.Form = Session("快递管理_物流", "")
        ' One row has no tracking number.
        Exec("create table 运单 (trackingNo text, logistics text)", "insert into 运单 values ('SF1', '顺丰'), ('', '顺丰'), ('ZT1', '中通')")
        Dim t As Table = Grid("快递管理_物流_Table1", "Select * From 运单")
        Bound(Of WinForm.Button)(f, "小计", "Click", "AtZRZGpcaxz9VepFG").PerformClick()
        Dim groups = Enumerable.Range(0, t.Rows.Count(True)).Select(Function(i) t.Rows(i, True)).Where(Function(r) r.IsGroup).Select(Function(r) CStr(r("logistics")))
        ' Each group shows its row count and the count of rows that have a tracking number.
        Assert.Equal({"合计行数:2,有效运单数:1", "合计行数:1,有效运单数:1"}, groups.OrderByDescending(Function(x) x))
        ' The logistics column is widened.
        Assert.Equal(200, t.Cols("logistics").Width)

        Dim g As WinForm.Form = Forms.Add("畅皓_库存核查")
        For i As Integer = 1 To 7
            For Each n As String In {"医院名称", "查库存日期", "1号", "2号", "3号", "4号", "5号"}
                g.Controls.Add(Of WinForm.TextBox)(n & i)
            Next
        Next
        Dim json As WinForm.TextBox = g.Controls.Add(Of WinForm.TextBox)("测试")
        ' The JSON holds seven objects, each with a name and a value for the first slot.
        json.Text = "[" & String.Join(",", Enumerable.Range(1, 7).Select(Function(i) "{""name"":""院" & i & """,""1号"":" & i & "}")) & "]"
        Dim fill As WinForm.Button = Bound(Of WinForm.Button)(g, "填充", "Click", "AU2FXcBpcEfjEwEZ0")
        fill.PerformClick()
        ' Each object fills the boxes with its index: the first and the seventh names, and the
        ' seventh value.
        Assert.Equal({"院1", "院7", "7"}, {CStr(g.Controls("医院名称1").Value), CStr(g.Controls("医院名称7").Value), CStr(g.Controls("1号7").Value)})
        json.Text = "[{""name"":""院1""}]"
        ' A list shorter than seven makes the handler throw.
        Assert.ThrowsAny(Of Exception)(Sub() fill.PerformClick())
    End Sub

    <Fact>
    Public Sub WarehouseStockMarksTheBatchesAlreadyIssued()
        Dim f As WinForm.Form = Session("物料管理_库存选择", "", "wId")
        Exec("create table 库存 (cInvId integer, cInvName text, cInvStd text, cInvUnit text, cInvNum double, beBatch integer, factoryName text, batchNum text, enabledDate datetime, place text, alias text, wId integer)",
             "insert into 库存 (cInvId, cInvName, cInvNum, batchNum, wId) values (1, '乙醇', 5, 'B1', 3), (2, '丙酮', 2, 'B2', 3), (3, '空', 0, 'B3', 3), (4, '别库', 9, 'B4', 4)",
             "create table 子表 (物料编号 integer, 批号 text)", "insert into 子表 values (1, 'B1')")
        Grid("物料管理子表", "Select * From 子表")
        Dim t As Table = Grid("物料管理_库存选择_Table1", "Select * From 库存 a")
        ' The warehouse id is passed as a number.
        Vars("窗口传递参数数字") = 3
        f.Bind("AfterLoad", "AgsokIRd21htzlq2O")
        f.Show()
        ' Only stocked rows of warehouse 3 load, and the batch already issued is marked as used.
        Assert.Equal({"乙醇:是", "丙酮:"}, t.Rows.Select(Function(r) r("cInvName") & ":" & r("是否已调用")))
        ' The name column is captioned.
        Assert.Equal("物料名称", t.Cols("cInvName").Caption)
    End Sub

    <Fact>
    Public Sub WhitelistMovesTheTickedOrdersToOfflineSettlement()
        Dim f As WinForm.Form = Session("医易网_白名单", "")
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        Exec("create table 用户 (_Identify integer primary key, 名称 text, settleType text)", "insert into 用户 (名称, settleType) values ('甲', '线上结算'), ('乙', '线上结算')")
        Dim t As Table = Grid("医易网_白名单_Table1", "Select * From 用户")
        Grid("医易网_白名单_Table2", "Select * From 用户")
        Dim add As WinForm.Button = Bound(Of WinForm.Button)(f, "加入白名单", "Click", "ATXqdzx2SN4JJYn2P")
        ' With nothing checked, adding is refused.
        Assert.Equal({"请选择需要添加的用户！"}, MessageBoxes.Answer(Sub() add.PerformClick()))
        t.CheckRow(1, True)
        Assert.Equal({"是否添加选中的1人进入白名单？"}, MessageBoxes.Answer(Sub() add.PerformClick(), Windows.Forms.DialogResult.No))
        ' Answering no changes nothing.
        Assert.Equal("线上结算,线上结算", getScalar("", "select group_concat(settleType) from 用户"))
        MessageBoxes.Answer(Sub() add.PerformClick(), Windows.Forms.DialogResult.Yes)
        ' The checked user is moved to offline settlement.
        Assert.Equal("线上结算,线下结算", getScalar("", "select group_concat(settleType) from 用户 order by _Identify"))
        ' The progress form is closed after the run.
        Assert.False(Forms("进度条").Opened)
    End Sub

    <Fact>
    Public Sub CheckingAPermissionNodeChecksItsChildrenAndCollectsTheNames()
        Dim f As WinForm.Form = Session("系统_角色权限", "", "权限")
        Dim tree As WinForm.TreeView = Bound(Of WinForm.TreeView)(f, "TreeView1", "AfterCheck", "ADyNLWmHxgClODbZd")
        Dim sales As WinForm.TreeNode = tree.Nodes.Add("销售")
        sales.Nodes.Add("销售_工作台")
        sales.Nodes.Add("销售_周计划")
        tree.Nodes.Add("劳资")
        sales.Checked = True
        tree.Raise("AfterCheck", sales)
        ' Ticking a parent ticks its children. Each name is written after a line break.
        Assert.Equal(vbCrLf & "销售" & vbCrLf & "销售_工作台" & vbCrLf & "销售_周计划", f.Controls("权限").Text)
        sales.Checked = False
        tree.Raise("AfterCheck", sales)
        ' Unticking the parent clears the names.
        Assert.Equal("", f.Controls("权限").Text & "")
    End Sub

    <Fact>
    Public Sub RegionCodeFillsEachLevelAndBlanksTheLowerOnes()
        Dim f As WinForm.Form = Session("基础档案_区域", "", "国", "省", "市", "县")
        ' The codes have 2, 4, 6 and 8 characters for country, province, city and county.
        Exec("create table 区域 (地区编码 text, 地区名称 text)", "insert into 区域 values ('86', '中国'), ('8633', '浙江'), ('863301', '杭州'), ('86330102', '上城')")
        Grid("基础档案_行政区域", "Select * From 区域")
        Dim code As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "地区编码", "TextChanged", "AudE2hu7vDmXC9Wob")
        Typed(code, "TextChanged", "86330102")
        ' Each level is filled from its prefix.
        Assert.Equal({"中国", "浙江", "杭州", "上城"}, {"国", "省", "市", "县"}.Select(Function(n) CStr(f.Controls(n).Text)))
        Typed(code, "TextChanged", "8633")
        ' A shorter code blanks the lower levels.
        Assert.Equal({"中国", "浙江", "", ""}, {"国", "省", "市", "县"}.Select(Function(n) CStr(f.Controls(n).Text)))
    End Sub

    <Fact>
    Public Sub DeviceLogLoadsTheWholeEndDayNewestFirst()
        Dim f As WinForm.Form = Session("PLC_扣电日志", "", "device_id")
        Exec("create table 日志 (id integer, device_id text, time datetime)",
             "insert into 日志 values (1, 'D''1', '2025-02-28 23:00:00'), (2, 'D''1', '2025-03-01 10:00:00'), (3, 'D''1', '2025-03-02 08:00:00'), (4, 'D''1', '2025-03-03 00:00:01'), (5, 'D2', '2025-03-01 11:00:00')")
        Dim t As Table = Grid("PLC_扣电日志_Table1", "Select * From 日志")
        f.Controls("device_id").Text = "D'1"
        f.Controls.Add(Of WinForm.DateTimePicker)("startDate").Value = #3/1/2025#
        f.Controls.Add(Of WinForm.DateTimePicker)("endDate").Value = #3/2/2025#
        Bound(Of WinForm.Button)(f, "查询", "Click", "AmrHohvdqLrcCSKfz").PerformClick()
        ' The end day is included in full, but the next day's first second is not. The rows are
        ' newest first.
        Assert.Equal({"3", "2"}, Texts(t, "id"))
        ' Loading is capped at 5000 rows.
        Assert.Equal(5000, t.DataTable.LoadTop)
    End Sub

    <Fact>
    Public Sub NoticeDeleteNeedsARowAndTheRightThenReloadsTheList()
        Dim f As WinForm.Form = Session("证券_投资者关系", "")
        ' The news source holds two announcements and one news item.
        Source("测评结果数据源", "cms.db", "create table cms_news (_Identify integer primary key, smallid integer, smallName text, title text, about text, addtime datetime)", "insert into cms_news values (1, 16, '公告', '年报', '', '2024-01-01'), (2, 17, '公告', '季报', '', '2024-02-01'), (3, 5, '新闻', '其他', '', '2024-03-01')")
        Exec("create table 公告 (编号 integer, 公告标题 text)")
        Dim t As Table = Grid("证券_投资者关系_Table1", "Select * From 公告")
        Dim delete As WinForm.Button = Bound(Of WinForm.Button)(f, "删除", "Click", "AIywawfZMpoyd46jS")
        ' With no row, the delete is refused.
        Assert.Equal({"没有可删除的行!"}, MessageBoxes.Answer(Sub() delete.PerformClick()))
        Exec("insert into 公告 values (2, '季报')")
        t.DataTable.Load()
        ' A row without the right is refused.
        Assert.Equal({"您没有执行该项操作的权限!"}, MessageBoxes.Answer(Sub() delete.PerformClick()))
        _初始加载权限 = "【证券_官网维护_投资者关系_删除公告】"
        Assert.Equal({"删除成功!"}, MessageBoxes.Answer(Sub() delete.PerformClick()))
        ' After deleting, the list reloads with only the remaining announcement.
        Assert.Equal({"年报"}, Texts(t, "公告标题"))
        ' The row is deleted from the news source, leaving 2.
        Assert.Equal(2L, New SQLCommand With {.ConnectionName = "测评结果数据源", .CommandText = "select count(*) from cms_news"}.ExecuteScalar())
    End Sub

    <Fact>
    Public Sub OrgTreeTakesTwoCharacterCodesAtTheTopAndAccountTemplateFillsItsPlaceholders()
        Dim f As WinForm.Form = Session("基础档案_组织架构", "", "信息账号参数", "电脑账号参数", "email", "信息账号")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        ' The codes mix top-level and child codes, and one head is set.
        Exec("create table 架构 (部门代码 text, 部门名称 text, 负责人 text)", "insert into 架构 values ('0101', '会计', ''), ('01', '财务', '张三'), ('02', '人事', ''), ('0201', '招聘', '')")
        Grid("基础档案_组织架构", "Select * From 架构")
        Bound(Of WinForm.Button)(f, "刷新", "Click", "Ai5497GDgPqdrOees").PerformClick()
        ' The top-level nodes use two-character codes. A head's name is added in parentheses only
        ' when it is set.
        Assert.Equal({"01 财务(张三)", "02 人事"}, tree.Nodes.Select(Function(n) n.Text))
        ' The children follow their parent.
        Assert.Equal({"01", "0101", "02", "0201"}, tree.AllNodes.Select(Function(n) n.Name))
        ' The first top node is expanded.
        Assert.True(tree.Nodes(0).Expanded)

        f.Controls("信息账号参数").Text = "账号:*电脑账号* 邮箱:*公司邮箱*"
        f.Controls("电脑账号参数").Text = "corp\*电脑用户名*"
        f.Controls("email").Text = "zs@company.example"
        Dim user As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "username", "TextChanged", "Aua9vr7nfpvAIevWC")
        Typed(user, "TextChanged", " zs ")
        ' The user name is trimmed into the computer account template, which is then placed into
        ' the info template along with the mailbox.
        Assert.Equal("账号:corp\zs 邮箱:zs@company.example", f.Controls("信息账号").Text)
        Typed(user, "TextChanged", "")
        ' An empty user name leaves the account part empty.
        Assert.Equal("账号: 邮箱:zs@company.example", f.Controls("信息账号").Text)
    End Sub

    <Fact>
    Public Sub WorkOrderEditorTakesTheTemplateOnceAndSyncsBackOnEachTick()
        Dim f As WinForm.Form = Session("工作单新增", "", "TextBox1", "工作单模版")
        Dim browser As WinForm.WebBrowser = f.Controls.Add(Of WinForm.WebBrowser)("WebBrowser1")
        Exec("create table 工作单 (_Identify integer primary key, 内容 text)", "insert into 工作单 (内容) values (null)")
        Dim t As Table = Grid("基础档案_工作单", "Select * From 工作单")
        f.Controls("工作单模版").Text = "<p>模板</p>"
        f.Bind("AfterLoad", "工作单新增_Loaded")
        f.Bind("TimerTick", "TimerEvent")
        f.Show()
        ' The template is copied into the work order's content on load.
        Assert.Equal("<p>模板</p>", t.Current("内容"))
        ' The timer ticks every 500 milliseconds.
        Assert.Equal(500, f.TimerInterval)
        Vars("编辑器校验") = 0
        f.Raise("TimerTick")
        ' The first tick sets the editor flag to 1.
        Assert.Equal(1, Vars("编辑器校验"))
        Dim page As Object = browser.BaseControl
        page.Document.Window.Frames(0).Document.Body.InnerHtml = "<p>改过</p>"
        f.Raise("TimerTick")
        ' Later ticks copy the editor's HTML back into TextBox1.
        Assert.Equal("<p>改过</p>", f.Controls("TextBox1").Text)

        Dim g As WinForm.Form = Forms.Add("基础档案_终端医院管理")
        Exec("create table 医院 (省份 text, 城市 text, 终端医院名称 text)", "insert into 医院 values ('浙江', '杭州', '甲院'), ('上海', '上海', 'O''Hara'), ('浙江', '宁波', '乙院')")
        Dim hospitals As Table = Grid("基础档案_终端医院管理_table2", "Select * From 医院")
        g.Controls.Add(Of WinForm.TextBox)("textbox1").Text = "浙江"
        Bound(Of WinForm.Button)(g, "搜索", "Click", "A9dgI1UkzA6dY7Jjw").PerformClick()
        ' The search matches by province.
        Assert.Equal({"甲院", "乙院"}, Texts(hospitals, "终端医院名称"))
        g.Controls("textbox1").Text = "O'H"
        g.Controls("搜索").PerformClick()
        ' A search term with an apostrophe still matches.
        Assert.Equal({"O'Hara"}, Texts(hospitals, "终端医院名称"))
    End Sub

    <Fact>
    Public Sub MultiPickerWritesTheChosenValuesAndTheChooserLeavesOutThoseChosen()
        Dim caller As WinForm.Form = Session("调用窗口", "", "编号", "姓名")
        Dim f As WinForm.Form = Forms.Add("通用模块_人员选择")
        Exec("create table 选中 (员工编号 text, 员工姓名 text)", "insert into 选中 values ('E1', '张三'), ('E2', '李四')")
        Grid("通用模块_人员选择_Table2", "Select * From 选中")
        Vars("通用模块_传递窗口名称") = "调用窗口"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        ' The caller form, the source fields and the receiving controls are each passed as
        ' pipe-separated lists.
        Vars("通用模块_传递控件接收字段") = "编号|姓名"
        f.Show()
        Bound(Of WinForm.Button)(f, "保存", "Click", "AAhRDL2mGVjmpKbX8").PerformClick()
        ' Each receiving control gets all chosen values joined by pipes.
        Assert.Equal({"E1|E2", "张三|李四"}, {caller.Controls("编号").Text, caller.Controls("姓名").Text})
        ' The picker closes.
        Assert.False(f.Opened)

        For Each n As String In {"条件一", "条件二", "条件三", "条件四", "条件五", "条件六", "条件汇总"}
            f.Controls.Add(Of WinForm.TextBox)(n)
        Next
        Exec("create table 员工 (员工编号 text, 员工姓名 text, 公司邮箱 text, 省份 text, 城市 text, 劳动合同类型 text, 人员类别 text, 职员身份 text, 性别 text, 是否选中 integer)",
             "insert into 员工 (员工编号, 员工姓名, 省份, 性别, 是否选中) values ('E1', '张三', '浙江', '男', null), ('E2', '张四', '浙江', '女', 0), ('E3', '张五', '浙江', '男', 1), ('E4', '李六', '上海', '男', null)")
        f.Controls("条件一").Text = "张"
        f.Controls("条件四").Text = "男"
        Grid("通用模块_人员选择_Table2", "Select * From 员工")
        Bound(Of WinForm.Button)(f, "查询", "Click", "Button24_Click").PerformClick()
        ' Already chosen and non-matching rows are left out.
        Assert.Equal({"E1"}, Texts(Tables("通用模块_人员选择_Table2"), "员工编号"))
        ' The combined condition starts by excluding the already chosen rows.
        Assert.StartsWith("(是否选中 is null or 是否选中 <> 1 ) and (员工编号 like '%张%'", f.Controls("条件汇总").Text)
    End Sub

    <Fact>
    Public Sub RegionNodeLoadsItsRowsAndClosingResetsTheParameters()
        Dim f As WinForm.Form = Session("办事处管理", "")
        Exec("create table 区域 (省 text, 市 text)", "insert into 区域 values ('浙江', '杭州')",
             "create table 办事处 (province text, city text, beDel integer)", "insert into 办事处 values ('浙江', '杭州', 0), ('浙江', '宁波', 0), ('浙江', '杭州', 1), ('上海', '上海', 0)")
        Dim regions As Table = Grid("办事处管理_区域", "Select * From 区域")
        Dim t As Table = Grid("办事处管理_Table1", "Select * From 办事处")
        Dim tree As WinForm.TreeView = Bound(Of WinForm.TreeView)(f, "TreeView1", "NodeClick", "AEkSZTDHXMTX3ijDk")
        Dim province As WinForm.TreeNode = tree.Nodes.Add("浙江")
        province.DataRow = regions.DataTable.DataRows(0)
        Dim city As WinForm.TreeNode = province.Nodes.Add("杭州")
        city.DataRow = regions.DataTable.DataRows(0)
        tree.Raise("NodeClick", province)
        ' A province node loads that province's undeleted offices.
        Assert.Equal({"杭州", "宁波"}, Texts(t, "city"))
        tree.Raise("NodeClick", city)
        ' A city node narrows the list to the city.
        Assert.Equal({"杭州"}, Texts(t, "city"))

        f.Bind("AfterClose", "A8twQEw5Y0phY6GD2")
        Vars("窗口传递参数数字") = 5
        Vars("窗口传递参数文本") = "编辑|5"
        f.Show()
        f.Close()
        ' Closing resets both window parameters.
        Assert.Equal({0, ""}, {Vars("窗口传递参数数字"), Vars("窗口传递参数文本")})
    End Sub

    ''' <summary>An .xls file of one sheet per entry, each sheet's rows as given.</summary>
    Private Shared Function Workbook(ByVal name As String, ByVal ParamArray sheets() As KeyValuePair(Of String, String()())) As String
        ' The file is written under ProjectPath, and its full path is returned.
        Dim file As String = Path.Combine(ProjectPath, name)
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        For Each s In sheets
            Dim sheet = book.CreateSheet(s.Key)
            For r As Integer = 0 To s.Value.Length - 1
                ' Rows are created from index 0, so the first given row is the sheet's first row.
                Dim row = sheet.CreateRow(r)
                For c As Integer = 0 To s.Value(r).Length - 1
                    ' Every cell is written as text.
                    row.CreateCell(c).SetCellValue(s.Value(r)(c))
                Next
            Next
        Next
        Using out As FileStream = IO.File.Create(file)
            book.Write(out)
        End Using
        Return file
    End Function

    <Fact>
    Public Sub HeaderMappedImportTakesNumberedColumnsAndTheWizardListsSheetsAndFields()
        Dim f As WinForm.Form = Session("销量导入", "", "TextBox1")
        Exec("create table 销量 (id text, 畅迪1号 text, 畅迪2号 text, 畅迪3号 text, 畅迪4号 text, 畅迪5号 text, 年 text, 月 text)", "insert into 销量 (id) values ('old')")
        Dim t As Table = Grid("销量导入_Table1", "Select * From 销量")
        Dim file As String = Workbook("sales.xls", New KeyValuePair(Of String, String()())("数据", {
            ({"标题"}), ({"id", "1号", "备注", "年", "月"}), ({"A1", "10", "x", "2024", "3"}), ({"A2", "20", "y", "2024", "3"}), ({"", "30", "z", "2024", "3"})}),
            New KeyValuePair(Of String, String()())("其他", {({"来源一", "", "来源二"})}))
        Part025Tests.ChoosingFile(file, Sub() Bound(Of WinForm.Button)(f, "导入数据", "Click", "导入数据_Click").PerformClick())
        ' 1号 maps to the first-slot column, rows stop at the blank id, and the old row is
        ' replaced.
        Assert.Equal({"A1:10:2024", "A2:20:2024"}, t.Rows.Select(Function(r) r("id") & ":" & r("畅迪1号") & ":" & r("年")))

        Dim g As WinForm.Form = Forms.Add("通用模块_数据导入")
        g.Controls.Add(Of WinForm.TextBox)("TextBox1").Value = file
        Dim sheets As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(g, "ComboBox1", "DropDown", "AhX1hdWm5qZF7lGtP")
        sheets.Raise("DropDown")
        ' The sheet list follows the workbook's order.
        Assert.Equal({"数据", "其他"}, sheets.Items)
        Exec("create table 映射 (来源字段 text, 接收字段 text)")
        Grid("通用模块_数据导入_Table1", "Select * From 映射")
        g.Controls.Add(Of WinForm.TableControl)("Table1")
        Vars("通用模块_数据导入_表名") = "销量导入_Table1"
        sheets.Bind("ValueChanged", "AFFTwGqjF60R6hblJ")
        sheets.Value = "其他"
        sheets.Raise("ValueChanged")
        Dim map As Table = Tables("通用模块_数据导入_Table1")
        ' The chosen sheet's header is listed without its empty cell.
        Assert.Equal({"来源一", "来源二"}, Texts(map, "来源字段"))
        ' The receiving list starts with an empty choice, followed by the target columns.
        Assert.Equal("|id|畅迪1号|畅迪2号|畅迪3号|畅迪4号|畅迪5号|年|月", map.Cols("接收字段").ComboList)
    End Sub

    <Fact>
    Public Sub SalarySupermarketOpensOnThePayrollMonthAndHeadcountsGroupByCompanyTypeStaffTypeAndDepartment()
        Dim f As WinForm.Form = Session("薪资模块_薪资数据表超市", "", "y", "m", "应出勤天数", "Label1")
        ' The payroll month is the current month.
        Dim month As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
        Exec("create table lyg_table_caption (tableName text, fieldName text, caption text)", "insert into lyg_table_caption values ('', 'staffId', '工号')",
             "create table 薪资 (staffId text, paymentDepartment text, staffType text, belongedCompanyType text, bankName text, pay double, beDel integer, belongedYear text, belongedMonth text)",
             "insert into 薪资 values ('E2', '财务', '非销售', '正式', '', 10, 0, '" & month.Year & "', '" & month.Month & "'), ('E1', '财务', '非销售', '正式', '', 20, 0, '" & month.Year & "', '" & month.Month & "'), " &
             "('E3', '销售部', '销售', '正式', '', 30, 0, '" & month.Year & "', '" & month.Month & "'), ('E4', '财务', '非销售', '正式', '', 1, 1, '" & month.Year & "', '" & month.Month & "')")
        Dim t As Table = Grid("薪资模块_薪资数据表超市_Table1", "Select * From 薪资 a")
        f.Bind("AfterLoad", "AVGYEbeM6MvKaKppD")
        f.Show()
        Assert.Equal(month.Year & "年" & month.Month & "月薪资", f.Text)
        ' The deleted row is left out, and the rest are sorted by staff id.
        Assert.Equal({"E1", "E2", "E3"}, Texts(t, "staffId"))
        ' The captions come from the caption table, and the bank column drops down the bank
        ' picker.
        Assert.Equal({"工号", "薪资模块_选择银行"}, {t.Cols("staffId").Caption, t.Cols("bankName").DropForm})
        ' Pay has a grand total.
        Assert.True(t.Cols("pay").GrandTotal)

        Bound(Of WinForm.Button)(f, "人数统计", "Click", "AdWlSIracXa4TAuEi").PerformClick()
        Dim groups = Enumerable.Range(0, t.Rows.Count(True)).Select(Function(i) t.Rows(i, True)).Where(Function(r) r.IsGroup).Select(Function(r) CStr(r("staffId")))
        ' Groups are made by company type, staff type and department, each with its count.
        Assert.Equal({"正式 合计:3人", "销售 合计:1人", "销售部 合计:1人", "非销售 合计:2人", "财务 合计:2人"}, groups)
    End Sub

    <Fact>
    Public Sub TemplateEditorOpensOnTheChosenTemplateAndSyncsTheEditor()
        Dim f As WinForm.Form = Session("招聘模块_简历库", "")
        ' The second template belongs to the nine-type category.
        Exec("create table 模版 (分类 text, 标题 text, 邮件参数 text)", "insert into 模版 values ('录用', '录用通知', 'A'), ('九型性格测试模板', '九型测试', '[姓名]|[日期]')")
        Grid("ZM_基础档案_邮件模版", "Select * From 模版")
        Dim editor As WinForm.Form = Forms.Add("通用邮件模板")
        For Each n As String In {"邮件标题", "编辑", "保存", "内容"}
            editor.Controls.Add(Of WinForm.TextBox)(n)
        Next
        editor.Controls("编辑").Visible = False
        editor.Controls.Add(Of WinForm.ComboBox)("ComboBox1")
        Dim browser As WinForm.WebBrowser = editor.Controls.Add(Of WinForm.WebBrowser)("WebBrowser1")
        editor.Bind("AfterLoad", "AivUidieXZFYzt7pu")
        editor.Bind("TimerTick", "HtmlEditorSync")
        Dim open As WinForm.Button = Bound(Of WinForm.Button)(f, "九型模板", "Click", "AKH6VuLkUlP8IOlH3")
        Assert.Equal({"您没有权限"}, MessageBoxes.Answer(Sub() open.PerformClick()))
        ' Without the right, the editor stays closed.
        Assert.False(editor.Opened)
        _初始加载权限 = "【招聘_人才中心_简历库_录用通知模板编辑】"
        open.PerformClick()
        Assert.True(editor.Opened)
        ' The editor opens on the nine-type template, with its parameters in the list.
        Assert.Equal({"九型测试", "[姓名]|[日期]"}, {editor.Controls("邮件标题").Text, editor.Controls("ComboBox1").ComboList})
        Assert.True(editor.Controls("编辑").Visible)
        ' Save starts disabled.
        Assert.False(editor.Controls("保存").Enabled)
        editor.Controls("内容").Text = "<p>模板</p>"
        editor.Raise("TimerTick")
        Dim page As Object = browser.BaseControl
        ' A tick loads the content into the editor frame.
        Assert.Equal("<p>模板</p>", page.Document.Window.Frames(0).Document.Body.InnerHtml)
        page.Document.Window.Frames(0).Document.Body.InnerHtml = "<p>新</p>"
        editor.Raise("TimerTick")
        ' The next tick copies edits back.
        Assert.Equal("<p>新</p>", editor.Controls("内容").Text)
    End Sub

    <Fact>
    Public Sub GateHeadcountCountsDistinctMorningEntriesForEachOf241Days()
        Dim f As WinForm.Form = Session("考勤管理_门禁人数", "")
        Dim today As String = Date.Today.ToString("yyyy-MM-dd")
        Source("考勤机数据源新", "gate.db", "create table mj_jl_real (user_serial integer, jl_sj datetime, Gate_bh text)", "create table st_door_real (bh text)",
               "insert into mj_jl_real values (1, '" & today & " 08:00:00', '2019121113400705'), (1, '" & today & " 08:30:00', '2019121113514431'), (2, '" & today & " 07:00:00', '2019121113400705'), " &
               "(3, '" & today & " 10:00:00', '2019121113400705'), (4, '" & today & " 08:00:00', '9'), (0, '" & today & " 08:00:00', '2019121113400705')")
        Exec("create table 空 (x text)")
        Dim t As Table = Grid("考勤管理_门禁人数_Table1", "Select * From 空")
        f.Bind("AfterLoad", "AnL23gmhktfQLUgpf")
        f.Show()
        ' Today and the 240 days before it give 241 rows.
        Assert.Equal(241, t.Rows.Count)
        Assert.Equal({Date.Today, Date.Today.AddDays(-1)}, {CDate(t.Rows(0)("日期")), CDate(t.Rows(1)("日期"))})
        ' Today counts users 1 and 2 once each. Yesterday has no entries.
        Assert.Equal({2, 0}, {CInt(t.Rows(0)("人数")), CInt(t.Rows(1)("人数"))})
    End Sub

    <Fact>
    Public Sub DayCellOpensTheMarkerWithTheRowIdAndItsStateColumn()
        Dim f As WinForm.Form = Session("考勤管理_非销考勤历史", "")
        Exec("create table 考勤 (id1 integer, staffName text, day12A text, img12 text)", "insert into 考勤 values (7, '张三', '正常', '')")
        Dim t As Table = Grid("考勤管理_非销考勤历史_Table3", "Select * From 考勤")
        Dim marker As WinForm.Form = Forms.Add("考勤管理_非销考勤特殊状态标记")
        Dim edit As WinForm.Button = Bound(Of WinForm.Button)(f, "标记", "Click", "AVWD6rqf66ngmfgla")
        ' Column 1 is not a day column.
        t.Select(0, 1, 0, 1)
        edit.PerformClick()
        ' A non-day cell does not open the marker.
        Assert.False(marker.Opened)
        t.Select(0, 2, 0, 2)
        edit.PerformClick()
        ' The day column passes the row id and its state column.
        Assert.Equal("7|state12", Vars("窗口传递参数文本"))
        Assert.True(marker.Opened)
    End Sub

    <Fact>
    Public Sub RuleBuilderJoinsTheTickedTermsAndSettingsSaveNeedsTheirFields()
        Dim f As WinForm.Form = Session("点刺_规则公式", "")
        For i As Integer = 1 To 9
            f.Controls.Add(Of WinForm.CheckBox)("c" & i).Text = "C" & i
            f.Controls.Add(Of WinForm.CheckBox)("p" & i).Text = "P" & i
            f.Controls.Add(Of WinForm.TextBox)("r" & i).Value = ""
        Next
        Dim rules As WinForm.Form = Forms.Add("点刺_特殊费用规则")
        rules.Controls.Add(Of WinForm.TextBox)("公式1")
        rules.Show()
        Dim build As WinForm.Button = Bound(Of WinForm.Button)(f, "确定", "Click", "AqTtygH9j4CXzVstM")
        Vars("窗口传递参数文本") = ""
        ' An empty target is refused.
        Assert.Equal({"参数错误！"}, MessageBoxes.Answer(Sub() build.PerformClick()))
        Vars("窗口传递参数文本") = "公式1"
        f.Controls("c1").Checked = True
        f.Controls("p1").Checked = True
        f.Controls("r1").Value = "5"
        f.Controls("r2").Value = "3"
        f.Controls("p3").Checked = True
        f.Controls("r3").Value = "2"
        f.Show()
        build.PerformClick()
        ' Ticked terms are multiplied, and rates are added.
        Assert.Equal("C1*P1*5+3+P3*2", rules.Controls("公式1").Value)
        ' The builder closes after writing the formula.
        Assert.False(f.Opened)

        Dim g As WinForm.Form = Forms.Add("内勤模块_计算设定编辑")
        Exec("create table 设定 (_Identify integer primary key, 终端医院名称 text, 是否按渠道区分库存 text, 计算模式 text, 计算模式备注 text)",
             "insert into 设定 (终端医院名称, 是否按渠道区分库存, 计算模式) values ('甲院', '是', '人工计算')")
        Dim t As Table = Grid("内勤模块_计算设定", "Select * From 设定")
        Host.AddTable("内勤模块_费用管理_计算设定_Table1", t.DataTable)
        g.Show()
        Dim save As WinForm.Button = Bound(Of WinForm.Button)(g, "保存", "Click", "AwGy0v2Tyh8tiR8JI")
        ' Manual mode needs a remark.
        Assert.Equal({"计算模式备注不可为空!"}, MessageBoxes.Answer(Sub() save.PerformClick()))
        t.Current("计算模式备注") = "按月"
        save.PerformClick()
        ' The remark is saved.
        Assert.Equal("按月", getScalar("", "select 计算模式备注 from 设定"))
        ' The form closes.
        Assert.False(g.Opened)
    End Sub

    <Fact>
    Public Sub StaffSearchLeavesOutThoseAlreadyChosenAndThirdTierListSkipsRelatedOnes()
        Dim f As WinForm.Form = Session("代表可选客户", "")
        Exec("create table 计划 (名称 text)", "insert into 计划 values ('p')",
             "create table 已选 (员工编号 text)", "insert into 已选 values ('E1')",
             "create table 员工 (员工编号 text, 部门分组 text, 部门名称 text, 员工姓名 text, 公司邮箱 text)",
             "insert into 员工 values ('E1', '', '', '张三', ''), ('E2', '', '', '张四', ''), ('E3', '', '', '李五', '')")
        Dim plans As Table = Grid("代表可选客户_Table1", "Select * From 计划")
        Grid("代表可选客户_Table2", "Select * From 已选")
        Dim staff As Table = Grid("代表可选客户_Table3", "Select * From 员工")
        Dim search As WinForm.TextBox = Bound(Of WinForm.TextBox)(f, "搜索", "TextChanged", "AakuIbhI5KxTl44rP")
        Typed(search, "TextChanged", "张")
        ' Chosen staff are left out.
        Assert.Equal({"E2"}, Texts(staff, "员工编号"))
        Typed(search, "TextChanged", "")
        ' An empty search lists everyone else.
        Assert.Equal({"E2", "E3"}, Texts(staff, "员工编号"))

        Dim g As WinForm.Form = Forms.Add("商务模块_新增返利_三级分销")
        Exec("create table lyg_table_caption (tableName text, fieldName text, caption text)",
             "create table lyg_sales_thirdSalor_relation (thirdSalorId integer)", "insert into lyg_sales_thirdSalor_relation values (1)",
             "create table 三级 (id integer, name text, createTime datetime)", "insert into 三级 values (1, '甲', '2024-01-01'), (2, '乙', '2024-01-02'), (3, '丙', '2024-01-03')")
        Dim third As Table = Grid("商务模块_新增返利_三级分销_Table1", "Select * From 三级")
        g.Bind("AfterLoad", "A7wbMVyjUYk1OLtIS")
        g.Show()
        ' Related tiers are left out, and the rest are newest first.
        Assert.Equal({"丙", "乙"}, Texts(third, "name"))
    End Sub

    <Fact>
    Public Sub StatusTreeLoadsTheStatusOrTheTalentPoolAPageAtATime()
        Dim f As WinForm.Form = Session("招聘模块_简历状态", "", "Label1")
        Exec("create table 简历 (姓名 text, 状态 text, 优秀人才集 integer, 预计到岗时间 datetime)",
             "insert into 简历 values ('甲', '5', 0, null), ('乙', '12', 1, '2024-03-01'), ('丙', '12', 0, '2024-02-01'), ('丁', '', 1, null)")
        Dim t As Table = Grid("招聘模块_简历状态_table4", "Select * From 简历")
        Dim tree As WinForm.TreeView = Bound(Of WinForm.TreeView)(f, "TreeView1", "NodeClick", "A63OBFrcZAxP6bXeI")
        Dim root As WinForm.TreeNode = tree.Nodes.Add("0", "全部")
        Dim talent As WinForm.TreeNode = root.Nodes.Add("22", "优秀人才集")
        Dim training As WinForm.TreeNode = root.Nodes.Add("12", "培训")
        tree.Raise("NodeClick", root)
        Assert.Equal({"甲", "乙", "丙"}, Texts(t, "姓名"))
        ' The root loads every status except the empty one, 2000 rows a page, on a single page.
        Assert.Equal({"2000", "1/1"}, {CStr(t.DataTable.LoadTop), f.Controls("Label1").Text})
        tree.Raise("NodeClick", talent)
        ' The talent node loads by its flag.
        Assert.Equal({"乙", "丁"}, Texts(t, "姓名"))
        tree.Raise("NodeClick", training)
        Assert.Equal({"丙", "乙"}, Texts(t, "姓名"))
        ' Training is sorted by arrival date.
        Assert.Equal("预计到岗时间", t.Sort)
    End Sub

    <Fact>
    Public Sub OrderSubtotalsRewriteEachGroupAsCountAndAmount()
        Dim f As WinForm.Form = Session("医易网_订单查询", "")
        Exec("create table 订单 (名称 text, province text, city text, hospitalName text, 订单号 text, price double)",
             "insert into 订单 values ('a', '浙江', '杭州', '甲院', 'O1', 10), ('b', '浙江', '杭州', '甲院', 'O2', 5), ('c', '浙江', '宁波', '乙院', '', 7), ('d', '', '上海', '丙院', 'O3', 1)")
        Dim t As Table = Grid("医易网_订单查询_Table1", "Select * From 订单")
        Bound(Of WinForm.Button)(f, "小计", "Click", "AP85bjB3DnCmV9SgP").PerformClick()
        Dim groups = Enumerable.Range(0, t.Rows.Count(True)).Select(Function(i) t.Rows(i, True)).Where(Function(r) r.IsGroup).ToList()
        Dim zhejiang As Row = groups.First(Function(r) CStr(r("名称")) = "浙江 省份小计")
        ' Groups are rewritten as count and amount.
        Assert.Equal("订单量：2；总计金额：15", zhejiang("province"))
        ' Orders without a number count as zero.
        Assert.Equal("订单量：0；总计金额：0", groups.First(Function(r) CStr(r("名称")) = "乙院 市场小计")("hospitalName"))
        ' An empty province is shown as a dash.
        Assert.Equal("-", t.Rows(3)("province"))
        ' The city column is widened.
        Assert.Equal(200, t.Cols("city").Width)
    End Sub

    <Fact>
    Public Sub NewCustomerGetsALicenceGridWithItsCategoriesAndTheCompanyBoxFiltersWhileDropped()
        Dim f As WinForm.Form = Session("商务模块_客户管理_新增客户", "")
        Exec("create table 客户 (_Identify integer primary key, 名称 text)", "create table 分类 (证照分类 text)", "insert into 分类 values ('营业执照'), ('许可证')",
             "create table 空 (x text)")
        Dim customers As Table = Grid("商务模块_客户管理_Table1", "Select * From 客户")
        Grid("商务模块_客户档案_证照分类", "Select * From 分类")
        Dim licences As Table = Grid("商务模块_客户管理_新增客户_Table1", "Select * From 空")
        f.Bind("AfterLoad", "Agl0iW2KClRukusYH")
        f.Show()
        ' Load adds one new customer row.
        Assert.Equal(1, customers.Rows.Count)
        Assert.Equal({"证照名称", "有效期"}, licences.Cols.Cast(Of Col).Select(Function(c) c.Name))
        ' The categories fill the licence list.
        Assert.Equal("营业执照|许可证", licences.Cols("证照名称").ComboList)

        Exec("create table 商业 (单位名称 text, 区域 text, 地址 text, 联系人 text)", "insert into 商业 values ('甲医药', '华东', '', ''), ('乙公司', '华北', '', '')")
        Dim companies As Table = Grid("商业公司客户选择窗口_Table1", "Select * From 商业")
        Dim box As WinForm.DropDownBox = Bound(Of WinForm.DropDownBox)(f, "商业公司", "TextChanged", "AdXU6SpfUrdqA6xom")
        Typed(box, "TextChanged", "华东")
        ' While closed, typing does not filter.
        Assert.Equal(2, companies.Rows.Count)
        box.OpenDropDown()
        box.Raise("TextChanged")
        ' While dropped down, typing filters by area.
        Assert.Equal({"甲医药"}, Texts(companies, "单位名称"))
        Typed(box, "TextChanged", "")
        ' Empty text clears the filter.
        Assert.Equal(2, companies.Rows.Count)
    End Sub

    <Fact>
    Public Sub LabelSplitsLongAddressesAndShipmentLockFollowsItsFlags()
        Dim fields As String() = {"寄件人", "寄件人1", "寄件单位", "寄件地址", "寄件人联系电话", "收件人", "收件单位", "收件人联系电话", "Label11", "Label02"}
        Dim f As WinForm.Form = Session("快递单打印", "", fields)
        Exec("create table 快递 (收件地址 text, 寄件人 text, 寄件单位 text, 寄件地址 text, 寄件人联系电话 text, 收件人 text, 收件单位 text, 收件人联系电话 text)",
             "insert into 快递 (收件地址, 寄件人, 收件人) values ('" & New String("甲"c, 20) & "乙乙乙乙乙乙', '王五', 'O''Hara')")
        Grid("基础工具快递管理_Table1", "Select * From 快递")
        f.Bind("AfterLoad", "AxflyevpQ8sgsqqUP")
        f.Show()
        ' The address is split after 20 characters.
        Assert.Equal({New String("甲"c, 20), "乙乙乙乙乙乙"}, {f.Controls("Label11").Text, f.Controls("Label02").Text})
        ' The sender fills two labels.
        Assert.Equal({"王五", "王五", "O'Hara"}, {f.Controls("寄件人").Text, f.Controls("寄件人1").Text, f.Controls("收件人").Text})

        Dim lockable As String() = {"shipmentDate", "cSOCode", "customerName", "shipmentNo", "logistics", "trackingNo", "receiptInfo", "returnDate", "beReceipt", "receivingAddress", "consignee", "consigneePhone", "remark", "processNo", "totalWeight", "保存", "beLock", "beSend"}
        Dim g As WinForm.Form = Session("发货编辑", "", lockable)
        Dim state As WinForm.ComboBox = Bound(Of WinForm.ComboBox)(g, "状态", "ValueChanged", "AY3I1QFVrqtX8OHF9")
        g.Controls("beLock").Value = 0
        g.Controls("beSend").Value = 1
        state.Value = "1"
        state.Raise("ValueChanged")
        ' The sent state locks the fields and hides save.
        Assert.False(g.Controls("logistics").Enabled OrElse g.Controls("remark").Enabled OrElse g.Controls("保存").Visible)
        state.Value = "0"
        state.Raise("ValueChanged")
        ' Unlocking opens them again.
        Assert.True(g.Controls("logistics").Enabled AndAlso g.Controls("remark").Enabled AndAlso g.Controls("保存").Visible)
        ' The tracking number and order code stay locked.
        Assert.False(g.Controls("trackingNo").Enabled OrElse g.Controls("cSOCode").Enabled)
    End Sub

    <Fact>
    Public Sub InventoryRowRefreshCopiesTheStorageAndItsItemFromTheDataSource()
        Dim f As WinForm.Form = Session("物料管理_库存", "")
        Exec("create table lyg_inventory_storage (id integer, cInvId integer, cInvNum double)", "insert into lyg_inventory_storage values (5, 9, 12.5)",
             "create table lyg_inventory_item (cInvId integer, isBatch integer, alias text, cInvUnit2Num double, cInvUnit2 text, physicalType text, temperatureType text, specialType text)",
             "insert into lyg_inventory_item values (9, 1, '酒精', 10, '箱', '液体', '常温', '')",
             "create table 库存 (id integer, cInvId integer, cInvNum double, beBatch text, alias text, cInvUnit2Num double, cInvUnit2 text, physicalType text, temperatureType text, specialType text)",
             "insert into 库存 (id, cInvId, cInvNum) values (5, 9, 1)")
        Dim t As Table = Grid("物料管理_库存_Table2", "Select * From 库存")
        Bound(Of WinForm.Button)(f, "刷新行", "Click", "AhChDcDMdbEUBdx9D").PerformClick()
        ' The row is refreshed from the storage and its item. The batch flag 1 becomes 是.
        Assert.Equal({"12.5", "是", "酒精", "箱"}, {CStr(t.Current("cInvNum")), t.Current("beBatch"), t.Current("alias"), t.Current("cInvUnit2")})

        Dim g As WinForm.Form = Forms.Add("固定资产管理_查询")
        g.Controls.Add(Of WinForm.TextBox)("b")
        Exec("create table 资产 (sDeviceNum text, newDeviceNum text, sStyleRemarks text, sAssetName text, sStyle text, keepStaffId text, keepStaffName text, sFirstDutyName text, sFirstDutyStaffId text)",
             "insert into 资产 (sDeviceNum, sAssetName, keepStaffName) values ('D1', '电脑', '张三'), ('D2', '电脑', '李四'), ('D3', '桌子', '张三')")
        Dim assets As Table = Grid("固定资产管理_查询_Table1", "Select * From 资产")
        Dim a As WinForm.TextBox = Bound(Of WinForm.TextBox)(g, "a", "TextChanged", "AUvWnogChrn62qf6O")
        a.Text = "电脑"
        g.Controls("b").Text = "张"
        a.Raise("TextChanged")
        ' Both boxes are matched.
        Assert.Equal({"D1"}, Texts(assets, "sDeviceNum"))
        a.Text = ""
        g.Controls("b").Text = ""
        a.Raise("TextChanged")
        ' Empty boxes give 1=1.
        Assert.Equal("1=1", assets.Filter)
    End Sub

    <Fact>
    Public Sub SelectionReportNeedsItsTitleFieldsAndEverySupplierName()
        Dim f As WinForm.Form = Session("设备选型", "", "deviceName", "basicRequirement", "type")
        Exec("create table 供应商 (supplierName text)", "insert into 供应商 values ('甲厂'), ('')")
        Grid("设备选型_Table1", "Select * From 供应商")
        Dim export As WinForm.Button = Bound(Of WinForm.Button)(f, "导出报告", "Click", "ExportSelectionReport")
        f.Controls("deviceName").Text = "离心机"
        f.Controls("basicRequirement").Text = "  "
        ' A blank requirement is refused.
        Assert.Equal({"basicRequirement不能为空"}, MessageBoxes.Answer(Sub() export.PerformClick()))
        f.Controls("basicRequirement").Text = "高速"
        f.Controls("type").Text = "台式"
        ' An empty supplier name is refused.
        Assert.Equal({"供货厂商名称不能为空"}, MessageBoxes.Answer(Sub() export.PerformClick()))
    End Sub

    <Fact>
    Public Sub OnboardingTextNeedsAMailboxAndTheLeaveMailFillsItsPlaceholders()
        Dim f As WinForm.Form = Session("劳资模块_人员档案_员工管理", "", "邮件标题", "离职邮件模版", "TextBox1")
        Exec("create table 员工 (员工编号 text, 员工姓名 text, 公司邮箱 text, 省份 text, 城市 text, 提出离职时间 text)",
             "insert into 员工 values ('E1', '张三', '', '浙江', '杭州', '2024-03-01'), ('E2', '李四', 'ls@company.example', '上海', '上海', '')")
        Dim t As Table = Grid("劳资模块_人员档案_员工管理_Table2", "Select * From 员工")
        Forms.Add("系统_发送入职通知短信")
        Dim sms As WinForm.Button = Bound(Of WinForm.Button)(f, "入职短信", "Click", "ArNSpyjviS5OmSjpH")
        ' An empty mailbox is refused.
        Assert.Equal({"公司邮箱为空格,请先开通邮箱"}, MessageBoxes.Answer(Sub() sms.PerformClick()))
        Assert.False(Forms("系统_发送入职通知短信").Opened)
        t.Position = 1
        sms.PerformClick()
        ' The employee number is passed.
        Assert.Equal("E2", Vars("窗口传递参数文本"))
        Assert.True(Forms("系统_发送入职通知短信").Opened)

        Grid("劳资模块_人员档案_员工管理_Table1", "Select * From 员工")
        Dim mail As WinForm.Form = Forms.Add("通用邮件模板离职")
        For Each n As String In {"邮件标题", "离职邮件模版", "TextBox1"}
            mail.Controls.Add(Of WinForm.TextBox)(n)
        Next
        mail.Controls.Add(Of WinForm.WebBrowser)("WebBrowser1")
        mail.Controls("离职邮件模版").Text = "[姓名]([工号])于[开始办理离职日期]在[省份][城市]办理离职,[姓名]"
        mail.Bind("AfterLoad", "A3MZrrE4TBa3UlMuv")
        mail.Show()
        ' The title is built from the row.
        Assert.Equal("【协作系统】【离职通知】浙江 杭州 销售 张三离职通知!", mail.Controls("邮件标题").Text)
        ' The placeholders are filled.
        Assert.Equal("张三(E1)于2024-03-01在浙江杭州办理离职,张三", mail.Controls("TextBox1").Text)
        ' The timer starts.
        Assert.True(mail.TimerEnabled)
    End Sub
    <Fact>
    Public Sub TestInvitationGoesToTheCandidatesQQMailAndHr()
        Dim f As WinForm.Form = Session("招聘模块_人才库", "")
        ' The QQ number has spaces around it.
        Exec("create table 人才 (姓名 text, QQ号码 text)", "insert into 人才 values ('Li Lei', ' 12345 ')")
        Grid("招聘人才库", "Select * From 人才")
        Using smtp As New Smtp.SmtpServer
            ' The mail host points at the local server.
            companyMailHost = "127.0.0.1"
            Assert.Equal({"测试通知发送成功!"}, MessageBoxes.Answer(Sub() Bound(Of WinForm.Button)(f, "邀请", "Click", "ARuoMaRBQc1f4CARz").PerformClick()))
            Dim mail As Smtp.ReceivedMail = smtp.Messages.Take()
            ' The trimmed QQ number's mailbox and the HR mailbox receive the mail.
            Assert.Equal({"12345@qq.com", "hr@company.example"}, mail.Recipients)
            ' The quoted-printable body is decoded to check the subject.
            Assert.Contains("Li Lei,您的我武生物在线测试邀请!", Uri.UnescapeDataString(Text.RegularExpressions.Regex.Replace(mail.Data, "=([0-9A-F]{2})", "%$1")))
            ' The base64 body is decoded to check the greeting.
            Assert.Contains("尊敬的候选人,Li Lei:", Text.Encoding.UTF8.GetString(Convert.FromBase64String(mail.Data.Split({vbCrLf & vbCrLf}, 2, StringSplitOptions.None)(1))))
        End Using
    End Sub

    ' J023.XS.6
    <Fact>
    Public Sub ChanghaoMatchingWritesEachRowsSpecialFeeAfterTheConfirmation()
        Dim f As WinForm.Form = Session("内勤模块_畅皓特殊费用", "")
        Exec("create table lyg_sales_special_fee_changhao (matchType text, matchId text, matchName text, province text, city text, rule text, status text, beDel integer)",
             "insert into lyg_sales_special_fee_changhao (matchType, matchId, rule, status, beDel) values ('医院匹配', 'H1', 'salesNum*price*0.5', '生效中', 0), ('科室匹配', 'K1', 'salesNum', '生效中', 0), ('医院匹配', 'H1', '100', '已停用', 0)",
             "create table 销售 (hospitalId text, officeId text, storageId text, salesNum real, price real, tsFee real)",
             "insert into 销售 values ('H1', 'K1', 'S1', 10, 2, 1), ('H2', 'K2', 'S2', 5, 3, 7)")
        Forms.Add("进度条").Controls.Add(Of WinForm.ProgressBar)("ProgressBar1")
        Dim t As Table = Grid("内勤模块_畅皓特殊费用_Table1", "Select * From 销售")
        Dim match As WinForm.Button = Bound(Of WinForm.Button)(f, "匹配", "Click", "AVH7C3z70CsthoHKl")
        MessageBoxes.Answer(Sub() match.PerformClick(), Windows.Forms.DialogResult.Cancel)
        ' Cancelling keeps the old fees.
        Assert.Equal({"1", "7"}, Texts(t, "tsFee"))
        Assert.Equal({"该功能将匹配下方表格中的特殊费用数据,耗时较久,是否确认继续"}, MessageBoxes.Answer(Sub() match.PerformClick()))
        ' The first row sums 10 times 2 times 0.5, which is 10, plus 10 for 20. The unmatched row
        ' becomes 0.
        Assert.Equal({"20", "0"}, Texts(t, "tsFee"))
        ' The progress form closes.
        Assert.False(Forms("进度条").Opened)
    End Sub
    ' J023.PAY.2
    <Fact>
    Public Sub TaxImportReplacesTheTableWithTheChosenWorkbooksSheet1()
        Dim f As WinForm.Form = Session("个税导入", "")
        Exec("create table 个税 (_Identify integer primary key, staffId text, tax real)", "insert into 个税 (staffId, tax) values ('old', 1)")
        Dim t As Table = Grid("个税导入内部表", "Select * From 个税")
        Dim file As String = Workbook("tax.xls", New KeyValuePair(Of String, String()())("Sheet1", {New String() {"staffId", "tax"}, New String() {"E1", "30"}}),
                                      New KeyValuePair(Of String, String()())("Sheet2", {New String() {"staffId"}, New String() {"E2"}}))
        Dim import As WinForm.Button = Bound(Of WinForm.Button)(f, "导入", "Click", "AxzW8TLdu8WrWdfar")
        ' The import runs twice.
        Part025Tests.ChoosingFile(file, Sub() import.PerformClick())
        Part025Tests.ChoosingFile(file, Sub() import.PerformClick())
        ' Only Sheet1's row remains.
        Assert.Equal({"E1"}, Texts(t, "staffId"))
        Dim saved As Foxtable.DataTable = New SQLCommand With {.CommandText = "Select staffId, tax From 个税"}.ExecuteReader()
        ' The saved row is in the database.
        Assert.Equal({"E1|30"}, saved.DataRows.Select(Function(r) r("staffId") & "|" & r("tax")))
    End Sub
    ''' <summary>A 用友 account (its data-source name is the form's 数据源) holding receipts P00001 (普通采购, 2024-03-05,
    ''' maker O'Hara, vendor 甲供应), P00002 (委外), P3 (a short code) and P00004 (2024-02-01, already received).</summary>
    Private Shared Sub U8Receipts(ByVal f As WinForm.Form, ByVal where As String)
        Source("UFDATA_001", "u8.db", "create table PurBillVouch (cPBVCode text, dPBVDate text, cPBVMaker text, cVenCode text, rdId integer)",
               "create table rdrecord01 (id integer, dDate text, cbustype text, cDefine10 text, cDefine11 text)", "create table rdrecords01 (id integer, autoId integer)",
               "create table vendor (cVenCode text, cVenName text)", "insert into vendor values ('V1', '甲供应'), ('V2', '乙供应')",
               "insert into PurBillVouch values ('P00001', '2024-03-05', 'O''Hara', 'V1', 1), ('P00002', '2024-03-06', 'O''Hara', 'V1', 2), ('P3', '2024-03-07', 'O''Hara', 'V1', 3), ('P00004', '2024-02-01', 'O''Hara', 'V2', 4)",
               "insert into rdrecord01 values (1, '2024-03-05', '普通采购', 'K1', 'I1'), (2, '2024-03-06', '委外', 'K2', 'I2'), (3, '2024-03-07', '普通采购', 'K3', 'I3'), (4, '2024-02-01', '普通采购', 'K4', 'I4')",
               "insert into rdrecords01 values (4, 40)")
        ' The source name is written into the form.
        f.Controls("数据源").Text = "UFDATA_001"
        ' The placeholder is replaced by the keeper columns.
        f.Controls("sql").Text = "Select PurBillVouch.cPBVCode As cPBVCode, vendor.cVenName As cVenName, *验收人保管人* From PurBillVouch Inner Join rdrecord01 On rdrecord01.id = PurBillVouch.rdId " &
            "Inner Join vendor On vendor.cVenCode = PurBillVouch.cVenCode Left Join rdrecords01 On rdrecords01.id = rdrecord01.id Where " & where
        Exec("create table 入库 (cPBVCode text)")
    End Sub

    ' J023.XZ.6
    <Fact>
    Public Sub U8ReceiptsFillWithTheFilledConditionsAndTheKeeperColumns()
        Dim f As WinForm.Form = Session("行政模块_采购_用友入库单", "", "cPBVstart", "cPBVend", "cPBVMaker", "dDateStart", "dDateEnd", "cVenName", "数据源", "sql")
        U8Receipts(f, "*条件*")
        Dim t As Table = Grid("行政模块_采购_用友入库单_Table1", "Select * From 入库")
        Dim query As WinForm.Button = Bound(Of WinForm.Button)(f, "查询", "Click", "ARaUox42YRmyWtWLc")
        query.PerformClick()
        ' The commissioned receipt is left out.
        Assert.Equal({"P00001", "P3", "P00004"}, Texts(t, "cPBVCode"))
        f.Controls("cPBVstart").Value = "2024-03-01"
        f.Controls("cPBVMaker").Value = "O'Hara"
        f.Controls("cVenName").Value = "甲"
        query.PerformClick()
        ' The filled conditions narrow the list, and the keeper columns are added.
        Assert.Equal({"P00001|甲供应|K1|I1", "P3|甲供应|K3|I3"}, t.Rows.Select(Function(r) r("cPBVCode") & "|" & r("cVenName") & "|" & r("cDefine10") & "|" & r("cDefine11")))
    End Sub

    <Fact>
    Public Sub MonthsReceiptsKeepTheUnreceivedOrdinaryPurchasesWithFullCodes()
        Dim f As WinForm.Form = Session("行政模块_采购_本月入库", "", "dPBVstart", "dPBVend", "cPBVMaker", "数据源", "sql")
        U8Receipts(f, "*条件*")
        Dim t As Table = Grid("行政模块_采购_本月入库_Table1", "Select * From 入库")
        Dim query As WinForm.Button = Bound(Of WinForm.Button)(f, "查询", "Click", "AoSTleveTu0Hcj2UM")
        query.PerformClick()
        ' Only unreceived ordinary purchases with full codes remain.
        Assert.Equal({"P00001"}, Texts(t, "cPBVCode"))
        f.Controls("cPBVMaker").Value = "O'Hara"
        query.PerformClick()
        ' The maker condition keeps the same row.
        Assert.Equal({"P00001"}, Texts(t, "cPBVCode"))
    End Sub
    ' J023.XZ.1
    <Fact>
    Public Sub SelectionReportLaysTheExportOutUnderItsTitleAndFooter()
        Dim f As WinForm.Form = Session("设备选型", "", "deviceName", "basicRequirement", "type", "FormNum", "parameters", "verifiedPerson")
        Exec("create table 供应商 (supplierName text, price text)", "insert into 供应商 values ('甲厂', '100')")
        Grid("设备选型_Table1", "Select * From 供应商")
        ' Each box is given its value as both Text and Value.
        For Each p In {"deviceName|离心机", "basicRequirement|" & New String("高"c, 80), "type|上海研发", "FormNum|XF-1", "parameters|1万转", "verifiedPerson|张三"}
            f.Controls(p.Split("|"c)(0)).Text = p.Split("|"c)(1)
            f.Controls(p.Split("|"c)(0)).Value = p.Split("|"c)(1)
        Next
        Dim file As String = Path.Combine(ProjectPath, "选型.xls")
        Part025Tests.ChoosingFile(file, Sub() Bound(Of WinForm.Button)(f, "导出报告", "Click", "ExportSelectionReport").PerformClick())
        Using book As New NPOI.HSSF.UserModel.HSSFWorkbook(IO.File.OpenRead(file))
            Dim sheet = book.GetSheet("选型报告")
            Dim text = Function(cell As String) sheet.GetRow(New NPOI.SS.Util.CellReference(cell).Row)?.GetCell(New NPOI.SS.Util.CellReference(cell).Col)?.ToString()
            ' The cells follow the layout.
            Assert.Equal({"设   备   选   型   报   告", "单号:XF-1", "设备名称:", "离心机", "基本要求规格:", New String("高"c, 80), "1万转", "技术质量标准确认人:", "张三", "supplierName", "甲厂", "100", "设备使用小组意见:", "采购主管对供应商选择的倾向意见和依据:", "总经理决定"},
                         {"B1", "B2", "B3", "D3", "F3", "G3", "M3", "B4", "E4", "C5", "C6", "F6", "B7", "K7", "B13"}.Select(text))
            ' The title is merged across the row.
            Assert.Contains("B1:O1", Enumerable.Range(0, sheet.NumMergedRegions).Select(Function(k) sheet.GetMergedRegion(k).FormatAsString()))
            ' A note sits at the bottom.
            Assert.StartsWith("*说明", text("B16"))
            ' The title and field rows are taller.
            Assert.Equal({40.0F, 60.0F}, {sheet.GetRow(0).HeightInPoints, sheet.GetRow(2).HeightInPoints})
        End Using
    End Sub

    <Fact>
    Public Sub CategoryGridMergesAllCellsOfACategory()
        Dim f As WinForm.Form = Session("分类", "")
        Exec("create table 分类 (分类 text)")
        Dim t As Table = Grid("分类_Table1", "Select * From 分类")
        f.Bind("AfterLoad", "ADxTIES1iukI3I0R1")
        f.Open()
        ' Cells of a category merge in All mode.
        Assert.Equal("All", t.MergeMode.ToString())
        ' Only the category column merges.
        Assert.Equal({"分类"}, t.MergeCols)
    End Sub

    <Fact>
    Public Sub LeaversOfTheMonthAreTheNonSalesStaffWhoLeftThen()
        Dim f As WinForm.Form = Session("离职", "", "y", "m")
        Exec("create table 离职 (姓名 text, 职员身份 text, 离职日期 datetime)",
             "insert into 离职 values ('甲', '非销售', '2020-06-15'), ('乙', '销售', '2020-06-15'), ('丙', '非销售', '2020-07-01'), ('丁', '非销售', '2019-06-10')")
        Dim t As Table = Grid("离职_Table1", "Select * From 离职")
        f.Controls("y").Value = "2020"
        f.Controls("m").Value = "6"
        Bound(Of WinForm.Button)(f, "查询", "Click", "A3zZASI1wmWHZO0JU").PerformClick()
        ' Only non-sales staff who left in that month are listed.
        Assert.Equal({"甲"}, Texts(t, "姓名"))
    End Sub

    ' J023.XZ.6
    <Fact>
    Public Sub DepartmentTreeShowsEachDepartmentWithItsCodeUnderItsParent()
        Dim f As WinForm.Form = Session("用友部门", "")
        Source("UFDATA_002", "u8.db", "create table fa_Departments (sName text, sNum text, sNum1 text, sNum2 text, sNum3 text, sNum4 text, sNum5 text, iLevel integer)",
               "insert into fa_Departments (sName, sNum, sNum1, sNum2, iLevel) values ('公司', '0', '0', null, 0), ('总部', '01', '01', null, 1), ('销售部', '0101', '01', '0101', 2), ('生产部', '0102', '01', '0102', 2), ('分公司', '02', '02', null, 1)")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        Dim b As WinForm.Button = Bound(Of WinForm.Button)(f, "部门", "Click", "Ad2dj5ExkG4Egbod0")
        ' The button text names the source.
        b.Text = "UFDATA_002"
        b.PerformClick()
        ' Departments are shown with their codes, children under parents, and the root is skipped.
        Assert.Equal({"总部(01)", "总部(01)\销售部(0101)", "总部(01)\生产部(0102)", "分公司(02)"}, tree.AllNodes.Select(Function(n) n.FullPath))
    End Sub

    <Fact>
    Public Sub OperationTypeGivesEveryRowTheChosenCompany()
        Dim f As WinForm.Form = Session("维护费新增", "", "status", "belongedCompany")
        Exec("create table 维护 (belongedCompany text)", "insert into 维护 values (null), (null)")
        Dim t As Table = Grid("维护费新增_Table1", "Select * From 维护")
        f.Controls("belongedCompany").Text = "示例公司"
        Typed(Bound(Of WinForm.TextBox)(f, "操作类型", "TextChanged", "AUOFjZIDel6nHHEu6"), "TextChanged", "新增")
        ' Every row gets the company.
        Assert.Equal({"示例公司", "示例公司"}, Texts(t, "belongedCompany"))
    End Sub

    <Fact>
    Public Sub SaveKeepsTheRowWhereItStands()
        Dim f As WinForm.Form = Session("专利", "")
        Exec("create table 专利 (_Identify integer primary key, 名称 text)", "insert into 专利 (名称) values ('a'), ('b')")
        Dim t As Table = Grid("专利_Table1", "Select * From 专利")
        t.Position = 1
        t.Current("名称") = "c"
        Bound(Of WinForm.Button)(f, "保存", "Click", "AcHG8MAjQIIRYBwLk").PerformClick()
        ' The row stays where it stands.
        Assert.Equal({"a", "c"}, Texts(t, "名称"))
        ' The change is saved.
        Assert.Equal("c", CStr(New SQLCommand With {.CommandText = "select 名称 from 专利 where _Identify = 2"}.ExecuteScalar()))
    End Sub
End Class
