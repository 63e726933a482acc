' Event handlers for a Foxtable application, each called with the form and control that raised the
' event and working on the form's tables and controls. Most handlers find their table by joining
' the form name with a suffix such as "_Table1", so a form only works with them if it has tables
' named that way. Data is reached through OO_00oOO's tables, forms, functions and shared
' variables. Handlers load data in two steps: set a load filter or SQL, then load. Option Compare
' Text makes the string comparisons in this module ignore case.
Option Compare Text

Namespace Foxtable
Partial Public Module UserCode

    Public Sub ARooWM7BfPqPU6dqu(ByVal e As Foxtable.ControlEventArgs)
        ' Builds a print preview of the permission catalogue. Row 0 holds the column headers, and
        ' each table row j goes into table row j + 1.
        Dim doc As New PrintDoc
        Dim body As New C1.C1Preview.RenderTable
        Dim tbl = OO_00oOO.Tables("基础档案_权限目录")
        Dim cols As String() = {"分组", "模块", "权限"}

        body.Width = "Auto"
        body.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
        body.Style.Font = tbl.Font

        Dim i, j As Integer
        For i = 0 To cols.Length - 1
            body.Cells(0, i).Text = cols(i)
            body.Cells(0, i).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
            ' Each column takes its print width from the matching source column, so the three
            ' names must exist in that table.
            body.Cols(i).Width = tbl.Cols(cols(i)).PrintWidth
            If tbl.Cols(cols(i)).IsNumeric OrElse tbl.Cols(cols(i)).IsDate Then
                body.Cols(i).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
            End If
            For j = 0 To tbl.Rows.Count - 1
                body.Cells(j + 1, i).Text = tbl.Rows(j).Item(cols(i))
            Next
        Next
        body.Style.GridLines.All = New C1.C1Preview.LineDef(System.Drawing.Color.Gray)
        body.CellStyle.Spacing.All = 0.5
        body.Rows(0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
        ' Marks the first row as a table header so it repeats on every page when the table splits.
        body.RowGroups(0, 1).Header = C1.C1Preview.TableHeaderEnum.All
        doc.Body.Children.Add(body)
        doc.Preview()
    End Sub

    Public Sub AEMDAqqhIHygxRAwk(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AgX5HBhP5LccTiqa1(ByVal e As Foxtable.ControlEventArgs)
        '明细表加锁
        Dim dtl = OO_00oOO.Tables(e.Form.Name & "" & "_table2")

        ' Locks this control while the detail table has any rows, and unlocks it when the table is
        ' empty.
        If dtl.Count = 0 Then
            e.Sender.ReadOnly = BooleanEnum.No
        Else
            e.Sender.ReadOnly = BooleanEnum.Yes
            e.Sender.ShowToolTip("存在清单明细,已锁定", 3000)
        End If
    End Sub

    Public Sub Ax71Vp3EwN3wJfQid(ByVal e As Foxtable.ControlEventArgs)

        ' Doubling single quotes keeps typed text such as O'Neil from ending the string literal.
        ' The text is matched against name, email or staff number.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & Replace(CStr(e.Form.Controls("查询").text), "'", "''") & "%'  or  公司邮箱  Like '%" & Replace(CStr(e.Form.Controls("查询").text), "'", "''") & "%' or  员工编号  Like '%" & Replace(CStr(e.Form.Controls("查询").text), "'", "''") & "%'    "

    End Sub

    Public Sub AlcKjQVyMvKs3ZJmS(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("商务模块_流向管理_商业流向数据清洗").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub ABGPYTyXSOyr7NXM7(ByVal e As Foxtable.ControlEventArgs)
        '用友工资表带入告警
        Dim lastday As Date
        Dim year, month As Integer
        year = Now.Year
        month = Now.Month
        ' DaysInMonth gives the last day of the month, e.g. 30 April 2019 when run in April 2019.
        lastday = New Date(year, month, Date.DaysInMonth(year, month))
        ' Replaces the placeholder in the stored SQL with the month's last day in quotes, using
        ' the default Date-to-string conversion.
        Dim smartSql As String = e.Form.Controls("sqlBasic").text.replace("*截止日期*", "'" & lastday & "'")


        ' Adds a where clause for the current year and month. The stored SQL must use alias a and
        ' have no where clause of its own.
        Dim SqlStr As String = smartSql & " where a.belongedYear =" & year & " and a.belongedMonth = " & month & " and (a.belongedCompany = '浙江我武生物科技股份有限公司' or a.belongedCompany = '浙江我武生物科技股份有限公司上海分公司') "
        ' Wraps the query as a subquery and counts headcount per category and payroll department.
        SqlStr = "select f.部门大类,f.工资部门,count(*) as 人数 from (" & SqlStr & ") f group by f.部门大类,f.工资部门"

        OO_00oOO.Tables(e.Form.Name & "_table1").Fill(SqlStr, "精武门最高数据源", True)
        OO_00oOO.Tables(e.Form.Name & "_table1").Sort = "部门大类"
        ' The string holds pairs of column name and width, separated by "|".
        Dim strcol As String = "部门大类|60|工资部门|70|人数|40|"
        OO_00oOO.Tables(e.Form.Name & "_table1").SetColVisibleWidth(strcol)

        With OO_00oOO.Tables(e.Form.Name & "_table1")
            ' Merges adjacent cells with the same category so each category shows as one block.
            .MergeMode = MergeModeEnum.MergeOnCols
            .MergeCols.Clear()
            .MergeCols.Add("部门大类")
            .MergeSort = "部门大类"
            .AllowMerge = True
        End With

        '分组设置
        Dim dt = OO_00oOO.Tables("薪资模块_统计_Table1")

        ' Clears earlier groups first, so repeated clicks do not stack duplicate subtotal rows.
        dt.SubtotalGroups.Clear()
        dt.GroupAboveData = False
        dt.TreeVisible = True
        dt.SpillNode = True

        Dim categoryGroup As New Foxtable.SubtotalGroup
        ' Sum adds up the 人数 values under each category.
        categoryGroup.Aggregate = AggregateEnum.Sum
        categoryGroup.GroupOn = "部门大类"
        categoryGroup.TotalOn = "人数"
        categoryGroup.Caption = "{0} 小计"
        dt.SubtotalGroups.Add(categoryGroup)
        dt.Subtotal()
    End Sub

    Public Sub A0SnskeAcgpabpFwK(ByVal e As Foxtable.ControlEventArgs)
        Dim tb = OO_00oOO.Tables(e.Form.Name & "_Table1")
        tb.Filter = "是否已导入 = '是'"
    End Sub

    Public Sub AamcfyCIhYPGHwQAY(ByVal e As Foxtable.ControlEventArgs)

        Dim belongedYear, belongedMonth As Integer
        belongedYear = e.Form.Controls("belongedYear").value
        belongedMonth = e.Form.Controls("belongedMonth").value

        ' Zero means the year or month was not chosen. The user is told, and nothing loads.
        If belongedYear = 0 Or belongedMonth = 0 Then
            MsgBox("请先选择日期")
            Exit Sub
        End If


        ' The filter only takes effect when Load runs on the next line, so the two steps must stay
        ' in this order.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.belongedYear = " & belongedYear & " and belongedMonth = " & belongedMonth

        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub ANN2yv1G5pw1IgawL(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("changeType").text = e.Sender.text
    End Sub

    Public Sub AErtfKv8VUeinBUIv(ByVal e As Foxtable.ControlEventArgs)
        ' Loads only rows whose beDel is 0.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0"

        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub ACuqjkmHuIprWuB45(ByVal e As Foxtable.FormEventArgs)
        Dim tableName As String = e.Form.Name & "_Table1"
        ' Localises the column headers, then clicks the form's refresh button so data loads when
        ' the form opens.
        OO_00oOO.Functions.Execute("表头中文化函数", tableName)
        e.Form.Controls("刷新").PerformClick()
    End Sub

    Public Sub Ad1JEdzEBnScbNUoy(ByVal e As Foxtable.ControlEventArgs)
        '委外零售等售前申请单用友发货单价校验
        If OO_00oOO.Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") Or OO_00oOO.Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        ' When this function returns true, the click is dropped as a repeat.
        If OO_00oOO.Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If
        OO_00oOO.Forms("商务模块_用友发货单价校验").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub ArPJSrEeHaiyZ30Y6(ByVal e As Foxtable.ControlEventArgs)
        ' This tooltip pairs with the handler below, which hides it.
        e.Sender.ShowToolTip("此处填写上月销量总金额,单位万!不清楚销量的,可填估计值或0")
    End Sub

    Public Sub AZxyvVE479bZnQSmV(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Public Sub Aq8GYANXQQgIp9vax(ByVal e As Foxtable.ControlEventArgs)
        ' The year list comes from a function given 2019 as its argument.
        e.Sender.ComboList = OO_00oOO.Functions.Execute("获取下拉有效年", 2019)
    End Sub

    Public Sub AfpnIqnlT6kaCISf6(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("费控_销量计划").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub


    Public Sub AQLw6rHUFvd3DeV84(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "雇佣状态 = '离职'"
    End Sub

    Public Sub As7KUPxfEAvgnXgY2(ByVal e As Foxtable.ControlEventArgs)
        Dim resumeName, job As String
        resumeName = e.Form.Controls("resumeName").text
        job = e.Form.Controls("job").text

        ' Builds the candidate name, job and a link ending in the form's id, then puts the text on
        ' the clipboard for pasting.
        Dim msg As String = "候选人:" + resumeName & vbNewLine
        msg += "岗位:" & job & vbNewLine
        msg += "面试记录链接: " & "https://erp.hr-portal.example/personnel-mobile-pro/interview-evaluation-detail?id=" & e.Form.Controls("id").value
        System.Windows.Forms.Clipboard.SetText(msg)
    End Sub

    Public Sub ApCZ4FCZbr8CQS0jb(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("流向_原始流向").Open(Integer.MaxValue, Integer.MaxValue)
        OO_00oOO.Forms("流向_原始流向").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub ACHF2k4WhLcVCamhb(ByVal e As Foxtable.ControlEventArgs)
        ' An empty load filter makes the next Load bring in every row.
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""

        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AWCSEsHNlF9xMxwDo(ByVal e As Foxtable.ControlEventArgs)
        Dim _text As String = Replace(CStr(e.Sender.text), "'", "''")
        Dim _condition As String = ""
        For Each cc As String In {"staffName", "staffId"}
            ' Each pass adds " or col like '%text%'". For text "li" this gives " or staffName like
            ' '%li%' or staffId like '%li%'".
            _condition += " or " & cc & " like '%" & _text & "%'"
        Next
        ' Trim drops the outer spaces. The first character set removes the leading "o" and the
        ' second removes the "r". The expression ends with a quote, so its end is left as it was.
        _condition = _condition.Trim.Trim("o").Trim("r")
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = _condition
    End Sub

    Public Sub AeZL2nC2cUvJzfGoF(ByVal e As Foxtable.ControlEventArgs)
        ' Clears the direct chief's name and staff id together so they stay consistent.
        e.Form.Controls("directChiefName").text = ""
        e.Form.Controls("directChiefStaffId").text = ""
    End Sub

    Public Sub Ax9zYpfKAeTUugsW6(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AH3voT2erBSOqPmlt(ByVal e As Foxtable.ControlEventArgs)
        '市场管理_查看当地题人员本部门周报
        If OO_00oOO.Functions.Execute("ZMQX", "销售协调_人员_代表管理_查看全部工作汇报") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        OO_00oOO.Vars.Var("科室id") = e.Form.Controls("窗口传递参数数字").value
        OO_00oOO.Forms("市场管理_查看科室周汇报").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AwAAzLYIzaICOqXf6(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table = OO_00oOO.Tables(e.Form.Name & "_Table3")

        ' Re-reads the current row from the database by its id and copies every grid column by
        ' name. Each column in the grid needs a field of the same name in the query result.
        If tb.Current IsNot Nothing Then
            Dim cmd As String = "select app.*,warehouse.wName from lyg_inventory_apply app left join lyg_warehouse warehouse on app.wId = warehouse.wId where app.id ="
            Dim id As Integer
            id = tb.Current.Item("id")
            cmd &= id
            Dim row As DataRow
            row = OO_00oOO.Functions.Execute("SQLExecuteReader", cmd).DataRows(0)
            For Each column As Col In tb.Cols
                tb.Current.Item(column.Name) = row.Item(column.Name)
            Next
        End If
        ' Resets the triggering control to 0 once the refresh is done.
        e.Sender.value = 0
    End Sub

    Public Sub AF7fDSl1ljUWqCBhE(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub A63YdSaNd8OnhUPP3(ByVal e As Foxtable.ControlEventArgs)
        ' The page is set before the print document is generated, so the size and zero margins
        ' apply to this print.
        e.Form.Page.Width = 200 '毫米
        e.Form.Page.Height = 140 '毫米
        '边距设为0
        e.Form.Page.LeftMargin = 0
        e.Form.Page.RightMargin = 0
        e.Form.Page.TopMargin = 0
        e.Form.Page.BottomMargin = 0

        Dim doc As Foxtable.PrintDoc
        doc = e.Form.GernatePrintDoc
        doc.Print()

        e.Form.Close()


    End Sub

    Public Sub AoHnEZLucXXAEydt4(ByVal e As Foxtable.ControlEventArgs)
        '逾期处罚清单编制,取名字
        Dim tb As Table
        Dim a, b As String
        tb = e.Form.Controls("Table1").Table
        a = e.Form.Controls("TextBox1").value
        b = e.Form.Controls("ComboBox1").value
        ' A new row is added only when both the text box and the combo box have a value.
        If a = "" OrElse b = "" Then
        Else
            tb.AddNew()
        End If

    End Sub

    Public Sub AyXEkXBrsbx3sXaQh(ByVal e As Foxtable.ControlEventArgs)
        ' Numbers the rows in grid order starting at 2 and saves each row at once. Three rows get
        ' 2, 3 and 4.
        Dim i As Integer = 2
        For Each dr As Row In OO_00oOO.Tables(e.Form.Name & "_Table1").Rows
            dr("WXDepId") = i
            dr.Save()
            i += 1
        Next
    End Sub

    Public Sub AZRVpoZvdDErpzMOk(ByVal e As Foxtable.ControlEventArgs)
        Dim colNames As String()
        colNames = {"部门", "日期", "上级领导_工作积极性", "周数", "上级领导_交流沟通能力", "上级领导_特殊关注事件",
         "上级领导_同时处理多样事物能力", "上级领导_学习能力", "上级领导_执行力", "上级领导工号", "上级领导姓名",
         "员工编号", "员工姓名", "直属上级工号", "直属上级姓名", "直属上级_工作积极性", "直属上级_交流沟通能力",
         "直属上级_特殊关注事件", "直属上级_同时处理多样事务能力", "直属上级_学习能力", "直属上级_执行力",
         "职位", "工作积极性_具体事例", "工作积极性_说明", "交流沟通能力_具体事例", "交流沟通能力_说明",
         "特殊关注事件_具体事例", "特殊关注事件_说明", "同时处理多样事物能力_具体事例", "同时处理多样事物能力_说明",
         "学习能力_具体事例", "学习能力_说明", "执行力_具体事例", "执行力_说明"}

        Dim ss As String
        ' Turns on every evaluation field so the form can be edited. Button2 is turned on and
        ' Button5 off.
        For Each ss In colNames
            e.Form.Controls(ss).enabled = True
        Next
        e.Form.Controls("Button2").enabled = True
        e.Form.Controls("Button5").enabled = False
    End Sub

    Public Sub AYK1tihGygL5kJ3Yg(ByVal e As Foxtable.ControlEventArgs)
        ' Shows the leave management form.
        OO_00oOO.Forms("考勤管理_销售请假管理").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
End Module


End Namespace
