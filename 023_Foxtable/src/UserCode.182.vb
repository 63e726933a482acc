' Form and button event handlers for Foxtable forms; each takes the form from the event argument
' and builds table names as the form name plus "_Table1" or "_table1". Handlers pass values to
' other forms through the global Vars store, which is written before a form is opened or a generic
' function is run, and read back in other forms' load handlers. Several handlers set a load filter
' and then call Load to re-query the bound table, or click another button to reuse its query. The
' exam handler builds a grouped summary table from a SQL join and shows it in a merged-cell grid.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    Public Sub AaAXGZamiPa5XALyi(ByVal e As Foxtable.ControlEventArgs)
        ' Both the form name and its table name are stored, joined by "|", so the form opened
        ' below can tell which form and table to use.
        Vars("窗口传递参数") = e.Form.Name & "|" & e.Form.Name & "_Table1" '调整之后函数中 传递窗口名称|表名称
        Dim fields As String = ""
        Dim StrArray As String = "权限|密码" '默认所有列都显示 不显示的弄到这里
        For Each dtcol As DataCol In Tables(e.Form.Name & "_Table1").DataTable.DataCols
            ' This is a substring test on the joined text, so a column named "权限" or "密码" is
            ' skipped, and so is any name that appears inside that text.
            If StrArray.Contains(dtcol.Name) Then
                Continue For
            Else
                fields = fields & dtcol.Name & "|"
            End If
        Next

        ' The list keeps a trailing separator: columns A and B give "A|B|".
        Vars("数据列") = fields '数据列 数据列标题|数据列 表头|数据列列宽 窗口参考表
        Forms("通用窗口显示").Open
    End Sub

    Public Sub AQ5z1kfAjjrtp57p6(ByVal e As Foxtable.ControlEventArgs)
        ' Clears every search input on the form by setting its text to empty.
        e.Form.Controls("CheckedComboBox1").text = ""
        e.Form.Controls("TextBox1").text = "" '英文名
        e.Form.Controls("ComboBox1").text = "" '证件类型
        e.Form.Controls("DateTimePicker1").text = ""  '开始时间
        e.Form.Controls("DateTimePicker2").text = ""  '结束时间
        e.Form.Controls("TextBox11").text = ""  '证件号码
        e.Form.Controls("TextBox2").text = ""  '手机号码
        e.Form.Controls("TextBox3").text = ""  '厂牌
        e.Form.Controls("TextBox9").text = ""  '较正
        e.Form.Controls("dropbox1").text = ""  '省份城市区域
        e.Form.Controls("ComboBox6").text = ""  '学历
        e.Form.Controls("ComboBox2").text = ""  '婚否
        e.Form.Controls("ComboBox7").text = ""  '是否有冠局经商
        e.Form.Controls("TextBox4").text = ""  '冠局公司
        e.Form.Controls("DateTimePicker3").text = ""  '入司日期
        e.Form.Controls("DateTimePicker4").text = ""  '转正日期
        e.Form.Controls("DateTimePicker11").text = ""  '开始时间
        e.Form.Controls("DateTimePicker12").text = ""  '结束时间
        e.Form.Controls("TextBox5").text = ""  '职务
        e.Form.Controls("ComboBox3").text = ""  '班主
        e.Form.Controls("DateTimePicker5").text = ""  '开始日期
        e.Form.Controls("DateTimePicker6").text = ""  '解职日期
        e.Form.Controls("DateTimePicker7").text = ""  '上次入司日期
        e.Form.Controls("DateTimePicker8").text = ""   '第二次离职时间
        e.Form.Controls("DateTimePicker9").text = ""   '第二次入司日期
        e.Form.Controls("DateTimePicker10").text = ""  '解职日期
        e.Form.Controls("TextBox6").text = ""  '薪资
        e.Form.Controls("TextBox7").text = ""  '合作社编号
        e.Form.Controls("TextBox8").text = ""  '合作社编号2

    End Sub

    Public Sub AW9Up6LduJFvZnp8l(ByVal e As Foxtable.ControlEventArgs)
        ' Only rows that match the filter are fetched from the backend when Load runs, newest 员工编号
        ' first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "雇佣状态 = '在职'  and 员工编号 like '1%' and 是否启用='false'  "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 desc "

        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub Aauy637dRE0IS3442(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        ' Both columns are shown as full dates after the headers are renamed.
        Tables(e.Form.Name & "_Table1").DataTable.DataCols("createTime").SetDateTimeFormat(Foxtable.DateTimeFormatEnum.FullDate)
        Tables(e.Form.Name & "_Table1").DataTable.DataCols("updateTime").SetDateTimeFormat(Foxtable.DateTimeFormatEnum.FullDate)

        Dim time As DateTime = DateTime.Now
        ' ct1 and ct2 default to the first and last day of the current month; in a 30-day month
        ' ct2 becomes the 30th. The query button is then clicked so the grid opens already
        ' filtered.
        e.Form.Controls("ct1").Value = New DateTime(time.Year, time.Month, 1)
        e.Form.Controls("ct2").Value = New DateTime(time.Year, time.Month, DateTime.DaysInMonth(time.Year, time.Month))
        e.Form.Controls("查询").PerformClick
    End Sub

    ''' <summary>
    ''' The source and target field lists are matched by position: 员工编号 goes to staffId and 员工姓名
    ''' goes to staffName.
    ''' </summary>
    Public Sub AzcMxWMm8PB1FpsKW(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "staffId|staffName"
        Functions.Execute("打开窗口通用方法", "通用模块_人员信息_快速查询", 1)
    End Sub

    Public Sub AjNP2bHPPhdhVMMet(ByVal e As Foxtable.ControlEventArgs)
        ' An empty filter makes the next Load fetch every row.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AbnzvGQAlEGTzo8Tw(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AkddsxhJiQmnHrjzC(ByVal e As Foxtable.ControlEventArgs)
        ' The three parts are joined with no separator, so the drop-down shows one run-together
        ' region string.
        Dim xzq As String = e.Form.Controls("province").text & e.Form.Controls("city").text & e.Form.Controls("district").text
        Dim target As String = e.Form.Controls("下拉窗口传递窗口名").text
        e.Form.DropDownBox.Value = xzq
        ' The drop-down is closed before the parts are copied, and the copy only happens if the
        ' target form is open. The district value goes into the target's "county" control.
        e.Form.DropDownBox.CloseDropdown()
        If Forms(target).Opened Then
            Forms(target).Controls("province").text = e.Form.Controls("province").text
            Forms(target).Controls("city").text = e.Form.Controls("city").text
            Forms(target).Controls("county").text = e.Form.Controls("district").text
        End If
    End Sub

    Public Sub At76vCfCmul8Y6OmU(ByVal e As Foxtable.ControlEventArgs)
        Forms("固定资产管理_调拨单列表").Show()
    End Sub

    Public Sub A3y3p4if8CIN8V0d9(ByVal e As Foxtable.FormEventArgs)
        ' Reads a value that another form stored in Vars before opening this one.
        e.Form.Controls("staffId").text = Vars("窗口传递参数文本")
    End Sub

    Public Sub AbuNB6cNJCv8DEPvt(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("窗口传递参数文本").text = Vars("窗口传递参数文本")
        ' Keeps only the text before the first "|"; with no "|", the whole text is kept.
        e.Form.Controls("matchType").text = Vars("窗口传递参数文本").split("|")(0)
        ' Clicking button1 runs its query with the values filled in above.
        e.Form.Controls("button1").performClick
    End Sub

    Public Sub AMY28NYEI9fus10AE(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub ABwabg0apYCvD8bCi(ByVal e As Foxtable.ControlEventArgs)
        Vars("编辑器校验") = 1
    End Sub

    Public Sub AfjvRurlrCUAHQIiu(ByVal e As Foxtable.ControlEventArgs)
        ' The total is sales minus rebates; for example, 500 and 80 give 420.
        e.Form.Controls("合计").value = e.Form.Controls("销售合计").value - e.Form.Controls("返利合计").value
    End Sub

    Public Sub AzsNKlU2sYC9vp7us(ByVal e As Foxtable.FormEventArgs)
        Dim table1 As Table = Tables(e.Form.Name & "_Table1")
        table1.DataTable.LoadFilter = "id is not null and id <> 2364" '一号店id
        table1.DataTable.Load()
        ' Sorting by province first and then by code keeps each province's codes together.
        table1.Sort = "province,code"
        Dim table2 As Table = Tables(e.Form.Name & "_Table2")
        table2.Sort = "changeDate desc"


        '表1表头中文化
        Dim cols1() As String = {"province", "code", "fullname"}
        Dim colsName1() As String = {"省份", "编码", "名称"}
        ' cols1 and colsName1 are parallel arrays, so the column at each index gets the caption at
        ' the same index. Every listed column must exist in the table.
        For i As Integer = 0 To cols1.Length - 1
            table1.Cols(cols1(i)).Caption = colsName1(i)
        Next
        table1.DataTable.BuildHeader()

        '表2表头中文化
        Dim cols2() As String = {"formerCode", "afterCode", "fullname", "changeDate", "changeType", "staffName", "province"}
        Dim colsName2() As String = {"变更前编码", "变更后编码", "名称", "变更日期", "变更类型", "变更人员", "省份"}
        For i As Integer = 0 To cols2.Length - 1
            table2.Cols(cols2(i)).Caption = colsName2(i)
        Next
        table2.DataTable.BuildHeader()
    End Sub

    Public Sub AypwBCl3iJwXQdTP3(ByVal e As Foxtable.ControlEventArgs)
        Dim tabCtl As Foxtable.WinForm.TabControl = e.Form.Controls("tabControl1")
        tabCtl.SelectedIndex = 0
    End Sub

    Public Sub AmmqV4Dqumb3E82UM(ByVal e As Foxtable.ControlEventArgs)
        Dim year As String = e.Form.Controls("年份").text
        Dim month As String = e.Form.Controls("月份").text
        ' Only empty fields are rejected. Other text is passed through Val, so "12月" gives 12 and
        ' text with no leading digits gives 0.
        If e.Form.Controls("年份").text = "" Or e.Form.Controls("月份").text = "" Then
            MessageBox.Show("尚未设置年月,请设置统计年月")
        Else
            Dim str As String
            str = "select {jc_TestLog}.UserIdCard as 工号,TotalScore as 总分,libraryno as 试卷,TestTime as 考试时间,subjectNO as 试卷编号,trueName as 姓名 from jc_testLog  inner join jc_user on jc_testLog.UserIDCard =jc_User.UserIDCard where year({jc_TestLog}.testtime)=" & CInt(Val(year)) & " and month({jc_TestLog}.testtime)=" & CInt(Val(month)) & "  "
            ' Rows are grouped by year, month, paper number, paper, staff ID and name, with 总分
            ' averaged in each group. The two date groups create the 年 and 月 columns that the sort
            ' and merge below rely on.
            Dim TableBuilder As New GroupTableBuilder("考试统计表", str, "考试系统数据源")
            TableBuilder.Groups.AddDef("考试时间", Foxtable.DateGroupEnum.Years, "年")
            TableBuilder.Groups.AddDef("考试时间", Foxtable.DateGroupEnum.Month, "月")
            TableBuilder.Groups.AddDef("试卷编号")
            TableBuilder.Groups.AddDef("试卷")
            TableBuilder.Groups.AddDef("工号")
            TableBuilder.Totals.AddDef("总分", Foxtable.AggregateEnum.Average1, 0)
            TableBuilder.Groups.AddDef("姓名")
            TableBuilder.Build()
            Foxtable.DataTables("考试统计表").GlobalHandler.DrawCell = True
            MainTable = Tables("表A")
            ' The form is shown before its table is bound, because the table "销售协调销售考试显示_Table1"
            ' is reached through the open form.
            Forms("销售协调销售考试显示").Show
            Tables("销售协调销售考试显示_Table1").DataSource = Foxtable.DataTables("考试统计表")
            Tables("销售协调销售考试显示_Table1").Sort = "年 asc,月 asc,试卷编号 asc,试卷 asc,工号 asc"
            With Tables("销售协调销售考试显示_Table1")
                ' Adjacent rows with equal values in these six columns are merged into one cell,
                ' which only works because the sort above puts those rows next to each other.
                .MergeMode = MergeModeEnum.Normal  '需合并列的合并方式
                .MergeCols.Add("年")
                .MergeCols.Add("月")
                .MergeCols.Add("试卷编号")
                .MergeCols.Add("试卷")
                .MergeCols.Add("工号")
                .MergeCols.Add("姓名")

                .AllowMerge = True
            End With
            Dim table1 As Foxtable.DataTable
            For Each table1 In DataTables
                If table1.Name = "考试统计表" Then
                    DataTables("考试统计表").GlobalHandler.DrawCell = True
                End If
            Next
        End If

    End Sub

    Public Sub A5Bsc6jxNVaKvi9tN(ByVal e As Foxtable.FormEventArgs)
        ' Fills site_id from a numeric value that another form placed in Vars.
        e.Form.Controls("site_id").value = Vars("窗口传递参数数字")
    End Sub

    Public Sub A9YV7RT6qM15CuSt7(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("导入公司发货数据").image = GetImage("noselect.png")
        e.Form.Controls("导入商业流向数据").image = GetImage("noselect.png")
    End Sub

    Public Sub ASkzTI8b3qhcnOWVZ(ByVal e As Foxtable.ControlEventArgs)
        ' Copies the text of the control that raised the event into changeType, so any button
        ' wired to this handler sets its own label as the change type.
        e.Form.Controls("changeType").text = e.Sender.text
    End Sub

    Public Sub ACN3DXXl9mkaz2ybX(ByVal e As Foxtable.ControlEventArgs)
        Forms("固定资产管理_辅助人员管理").show
    End Sub

    Public Sub A45kvkk5DwNWDRVRV(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "固定资产管理_用友核对_以用友为基础", 1)
    End Sub

    Public Sub AbAliPes901eTcegc(ByVal e As Foxtable.ControlEventArgs)
        ' Reuses the filter button's handler instead of repeating its query logic.
        e.Form.Controls("筛选").PerformClick
    End Sub

    Public Sub ATvPALdRZN8iyFgNT(ByVal e As Foxtable.ControlEventArgs)
        Dim filePath As String = "http://www.company.example/xiezuo/download/%E9%94%80%E5%94%AE%E4%B8%8A%E5%B2%97%E8%B5%84%E6%96%99.rar"
        Dim proc As New Foxtable.Process
        ' The process is started with a web address as its file, so the system's handler for that
        ' address opens it.
        proc.File = filePath
        proc.Start()
    End Sub
End Module
