Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Filters two tables of the calling form from one text box: Table1 on 员工编号 or 员工姓名, Table2 on
    ''' staffId or staffName, each as a contains-match between '%' wildcards. The tables are found
    ''' by the form name plus "_Table1" or "_Table2", so every form wired to this handler must own
    ''' both tables. The text passes through EscapeLikeFilterText before it goes into the filter
    ''' string. For example, typing "03" keeps rows whose number or name contains "03" in both
    ''' grids.
    ''' </summary>
    Public Sub ApQ6ZrhOzM3FxtEBU(ByVal e As Foxtable.ControlEventArgs) '员工信息筛选
        Tables(e.Form.Name & "_Table1").Filter = "员工编号 like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or 员工姓名 like '%" & EscapeLikeFilterText(e.Sender.Text) & "%'  "
        Tables(e.Form.Name & "_Table2").Filter = "staffId like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or staffName like '%" & EscapeLikeFilterText(e.Sender.Text) & "%'  "
    End Sub

    ''' <summary>
    ''' Closes only the form that raised the event.
    ''' </summary>
    Public Sub AlROgZHauE2iTgSvX(ByVal e As Foxtable.ControlEventArgs) '员工信息关闭
        e.Form.Close()
    End Sub

    Public Sub A55GEP14TVeRuAJc2(ByVal e As Foxtable.ControlEventArgs) '员工新闻关闭
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' The captions are applied to Table1 first, then the 刷新 button's click handler runs, so the
    ''' load reuses the refresh logic rather than repeating it.
    ''' </summary>
    Public Sub AQYiBewnwU2g0GMkD(ByVal e As Foxtable.FormEventArgs) '窗体加载
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        e.Form.Controls("刷新").PerformClick
    End Sub

    Public Sub A5KhEkJ2uNX4XKm0I(ByVal e As Foxtable.ControlEventArgs) '进入员工信息
        ' Runs the 归零 button's handler, so entering this control resets the form the same way that
        ' button does.
        e.Form.Controls("归零").performClick()
    End Sub

    Public Sub AwMGfbuOT40QyCc8t(ByVal e As Foxtable.ControlEventArgs) '进销存提交有问必答
        Forms("销售模块_工作台_提交有问必答").Open()
    End Sub

    Public Sub AawkkVs2OceSTYvAQ(ByVal e As Foxtable.FormEventArgs) '加载窗体


        ' Year and month both come from Now.AddMonths(-1), so in January the year rolls back by
        ' one and the month becomes 12, which taking Now.Year directly would not give.
        e.Form.Controls("belongedYear").value = (Now.AddMonths(-1)).Year
        e.Form.Controls("belongedMonth").value = (Now.AddMonths(-1)).Month


        ' button4 is clicked only after both values are set, so its handler sees the defaulted
        ' period.
        e.Form.Controls("button4").performClick()

    End Sub

    Public Sub A5LoDAc1m66pRFC4c(ByVal e As Foxtable.ControlEventArgs) '跳转育儿假
        ' The shared variable is set before the window opens, so the opened window can read "销售"
        ' from Vars when it loads.
        Vars.Var("窗口传递参数文本") = "销售"
        Functions.Execute("打开窗口通用方法", "假期管理_育儿假管理", 2)
    End Sub

    Public Sub A7YhUjnurN7UpY8IQ(ByVal e As Foxtable.ControlEventArgs) '导出EXCEL
        Dim myFileDialog As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        ' Only the .xls type is offered, and nothing is written unless the user confirms the
        ' dialog.
        myFileDialog.Filter = "Excel文件|*.xls"
        If myFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim Flags As Foxtable.SaveExcelFlags = New Foxtable.SaveExcelFlags
            Flags.RowNumber = True
            Flags.CellStyle = True
            ' With VisibleOnly set, the current filter and hidden columns decide what goes into
            ' the sheet. Row numbers and cell styles are kept too.
            Flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(myFileDialog.FileName, "Sheet1", Flags)

            ' Starts a process on the saved file, so it opens in whatever program the system
            ' associates with .xls.
            Dim myp As New Foxtable.Process
            myp.File = myFileDialog.FileName
            myp.Start()
        End If

    End Sub

    Public Sub AYU8ghh8IzruU1DKz(ByVal e As Foxtable.ControlEventArgs) '更新
        e.Form.Controls("筛选").PerformClick
    End Sub

    Public Sub AGgsbGINiokiHKOMm(ByVal e As Foxtable.ControlEventArgs) '新闻筛选


        ' The button caption names the next action. When it reads 显示所有, the filter is cleared and
        ' the caption becomes 显示启用. When it reads 显示启用, only rows with 启用 true are kept and the
        ' caption switches back. Any other caption does nothing. Both branches sort newest 发布时间
        ' first.
        If e.Sender.text = "显示所有" Then
            Tables(e.Form.Name & "_Table2").Filter = ""
            e.Sender.text = "显示启用"
            Tables(e.Form.Name & "_Table2").Sort = "发布时间 desc"
        ElseIf e.Sender.text = "显示启用" Then
            Tables(e.Form.Name & "_Table2").Filter = "启用 = 'true'"
            e.Sender.text = "显示所有"
            Tables(e.Form.Name & "_Table2").Sort = "发布时间 desc"
        End If

    End Sub

    Public Sub AfN7DMUeboqnkexVE(ByVal e As Foxtable.ControlEventArgs) '点击区间触发

        ' Keeps the two labels and two date pickers visible only while the checkbox is ticked.
        If e.Form.Controls("checkrange").checked Then

            e.Form.Controls("开始").Visible = True
            e.Form.Controls("结束").Visible = True
            e.Form.Controls("DateTimePicker1").Visible = True
            e.Form.Controls("DateTimePicker2").Visible = True

        Else
            e.Form.Controls("开始").Visible = False
            e.Form.Controls("结束").Visible = False
            e.Form.Controls("DateTimePicker1").Visible = False
            e.Form.Controls("DateTimePicker2").Visible = False

        End If


    End Sub

    Public Sub AezzOdCS3wzfrlo7Y(ByVal e As Foxtable.ControlEventArgs) '触发创建母案例

        Tables(e.Form.Name & "_Table1").AddNew()

        ' After AddNew, Current is the new row, so saving it here writes the empty record at once
        ' instead of leaving it pending.
        Tables(e.Form.Name & "_Table1").Current.Save()

    End Sub

    Public Sub AWjIH5TgfyWjnxHhl(ByVal e As Foxtable.ControlEventArgs) '获取试卷基础信息

        ' The JSON reply must hold a "data" array whose items have "name" and "id".
        Dim str As String = Functions.Execute("获取指定科目的试卷列表", 39)
        Dim array As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.Linq.JObject.Parse(str).Item("data")
        Dim pname As String
        For i As Integer = 0 To array.Count - 1
            ' Each item is prepended as "name:id|". pname starts as Nothing, which concatenates as
            ' empty, so two items A:1 and B:2 give "B:2|A:1|": the order is reversed and the list
            ' ends with a separator. An empty array leaves pname as Nothing.
            pname = array.Item(i).Item("name").ToString() & ":" & array.Item(i).Item("id").ToString() & "|" & pname
        Next
        e.Form.Controls("paper").combolist = pname

    End Sub

    Public Sub A1IhugwY5MFKEcUF9(ByVal e As Foxtable.ControlEventArgs) '合同申请

        Functions.Execute("打开窗口通用方法", "劳资模块_人员档案_合同审批管理", 1)

    End Sub

    Public Sub AwVoeY8qZBctNXdeO(ByVal e As Foxtable.ControlEventArgs) '职位编辑
    End Sub

    Public Sub AFT2yEkgZw16WmUN7(ByVal e As Foxtable.ControlEventArgs) '提示数据来源

        ' Shows the explanation for 1500 milliseconds.
        e.Sender.ShowToolTip("该数据自动计算,为当年计划数同比上年预估数增长率", 1500)

    End Sub

    Public Sub ArPXNmdEkMS0yqrO3(ByVal e As Foxtable.FormEventArgs) '表头中文化

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        ' Only a positive number passed through Vars narrows the load. Otherwise Table1 keeps
        ' whatever its default loading gives.
        If Vars.Var("窗口传递参数数字") > 0 Then


            ' LoadFilter must be set before Load so that only rows with that mainid are fetched.
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "mainid=" & Vars.Var("窗口传递参数数字")

            Tables(e.Form.Name & "_Table1").DataTable.Load()

        End If

    End Sub

    Public Sub AuiPX1rJJaQSc0Ma1(ByVal e As Foxtable.ControlEventArgs) '新建总预算明细


        ' A confirmed budget cannot get new detail rows. Otherwise the new row is tied to the
        ' header by copying mainId from the form.
        If e.Form.Controls("status").text = "已确认" Then

            MsgBox("当前状态已确认,无法进行修改")

        Else

            Tables(e.Form.Name & "_table1").AddNew()
            Tables(e.Form.Name & "_table1").Current("mainId") = e.Form.Controls("mainId").value

        End If


    End Sub

    Public Sub A5O77c26fFQARKfWQ(ByVal e As Foxtable.FormEventArgs) '装入委托单拜访记录

        Dim hospitalId As String = Vars.Var("医院id")

        ' Single quotes in the id are doubled so the value stays inside the quoted literal of the
        ' load filter.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "hospitalId = '" & Replace(hospitalId, "'", "''") & "'"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "日期 desc"

        Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
        ' Keeps the first two columns in place while the user scrolls sideways.
        Tables(e.Form.Name & "_Table1").Cols.Frozen = 2

    End Sub

    Public Sub ADnwahokIPpMeyKDH(ByVal e As Foxtable.ControlEventArgs) '手动 窗体性别比

        Dim sqlBasic As String = e.Form.Controls("sqlBasic").text
        Dim sqlPart As String
        ' Wraps the base SQL kept in the sqlBasic control with a filter for the current year and
        ' month and two named companies. The next line nests this as subquery f and counts people
        ' per 部门大类 and 性别.
        sqlPart = sqlBasic & " where a.belongedYear =" & Now.Year & " and a.belongedMonth = " & Now.Month & " and (a.belongedCompany = '示例公司' or a.belongedCompany = '示例公司上海分公司') "
        sqlPart = "select f.部门大类,f.性别,count(*) as 人数 from (" & sqlPart & ") f group by f.部门大类,f.性别"

        Tables(e.Form.Name & "_table1").Fill(sqlPart, "精武门最高数据源", True)

        Tables(e.Form.Name & "_table1").Sort = "部门大类"

        ' The width string alternates column name and width, each followed by "|".
        Dim size As String = "部门大类|60|性别|60|人数|40|"

        Tables(e.Form.Name & "_table1").SetColVisibleWidth(size)

        '设置mergecol后要开启allowmerge才行
        With Tables(e.Form.Name & "_table1")
            .MergeMode = 1
            .MergeCols.Clear()
            .MergeCols.Add("部门大类")
            .MergeSort = "部门大类"
            .AllowMerge = True
        End With

        ' The subtotal settings target the fixed table 薪资模块_统计_Table1, not the form-derived name
        ' used above.
        With Tables("薪资模块_统计_Table1")
            .SubtotalGroups.Clear()

            ' GroupAboveData set to False places each subtotal row below its group. The group sums
            ' 人数 per 部门大类, and the group value fills {0} in the caption.
            .GroupAboveData = False
            .TreeVisible = True
            .SpillNode = True

            Dim group As New SubtotalGroup()
            group.Aggregate = AggregateEnum.Sum
            group.GroupOn = "部门大类"
            group.TotalOn = "人数"
            group.Caption = "{0} 小计"
            .SubtotalGroups.Add(group)
            .Subtotal(False)
        End With

    End Sub

    Public Sub AZdIlXm5mGj4uF3WP(ByVal e As Foxtable.ControlEventArgs) '一键导出当前表格
        Syscmd.Project.QuickExport()


    End Sub

    Public Sub ANq3WmPBuXbOGps2u(ByVal e As Foxtable.ControlEventArgs) '选择全部行
        For Each cc As Foxtable.Row In Tables(e.Form.Name & "_Table1").Rows
            ' Ticks the Checked flag on every row in the Rows collection of Table1.
            cc.Checked = True
        Next
    End Sub


    Public Sub ASgQGsL3qaE5El8GC(ByVal e As Foxtable.FormEventArgs) '窗体载入


        ' The two arrays are matched by index, so they must stay the same length and in the same
        ' order. A name missing from either array shifts every caption after it.
        Dim cloumnNames() As String = {"cCusCode", "cCusName", "cd1Num", "cd2Num", "cd3Num", "cd4Num", "cd5Num", "cd1NumAlert", "cd2NumAlert", "cd3NumAlert", "cd4NumAlert", "cd5NumAlert", "updateTime", "province"}
        Dim cloumnChsNames() As String = {"客户编号", "客户名称", "登记库存_1号", "登记库存_2号", "登记库存_3号", "登记库存_4号", "登记库存_5号", "预警库存_1号", "预警库存_2号", "预警库存_3号", "预警库存_4号", "预警库存_5号", "更新日期", "省份"}

        For i As Integer = 0 To cloumnNames.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(cloumnNames(i)).Caption = cloumnChsNames(i)
        Next

        ' BuildHeader runs after the captions are set so the header reflects them.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()


        With Tables(e.Form.Name & "_Table1")
            .DataTable.AddUserStyle("库存紧张", Color.Red, Color.Black)
        End With
    End Sub

    Public Sub ApyBBazCvPNDM613X(ByVal e As Foxtable.ControlEventArgs) '填写搜索 ，有@以后堵塞筛选


        Dim s As String = e.Sender.text
        ' Only the last comma-separated segment is searched. For "a@b, c" the segment "c" is
        ' filtered and Panel1 is shown. For "a@b, c@" or a trailing comma the segment has an "@"
        ' or is empty, so Panel1 is hidden and the last filter stays.
        Dim s1 As String = s.Split(",")(s.Split(",").Length - 1).Trim()

        If s1.Split("@").Length < 2 And s1.Trim() <> "" Then

            e.Form.Controls("Panel1").visible = True
            Tables(e.Form.Name & "_Table1").Filter = "员工姓名 like '%" & EscapeLikeFilterText(s1) & "%' or 公司邮箱 like '%" & EscapeLikeFilterText(s1) & "%'"

        Else

            e.Form.Controls("Panel1").visible = False

        End If

    End Sub

    Public Sub AgKkv0D4l0fAjQ72j(ByVal e As Foxtable.ControlEventArgs) '新按钮 北上广 平均工资 已废弃

    End Sub

    Public Sub ASsI9nHtqpcO5mFPX(ByVal e As Foxtable.FormEventArgs) '窗体加载

        ' Defaults y and m to the previous month in the same way as the other load handler,
        ' including the January rollback.
        e.Form.Controls("y").Value = Now.AddMonths(-1).Year
        e.Form.Controls("m").Value = Now.AddMonths(-1).Month

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

    End Sub

    Public Sub Aqh0lQAAkJWXipT14(ByVal e As Foxtable.ControlEventArgs) '统一冲减无薪计薪天数

        ' The payroll period comes from the function, not from the clock. The calculation runs
        ' before Button03's handler.
        Dim newTime As DateTime = Functions.Execute("返回当前薪资年月")

        Functions.Execute("计算缺勤病假加班", newTime.Year, newTime.Month)
        e.Form.Controls("Button03").performClick()

    End Sub

    Public Sub ALMJNG2GDZLa6SRCM(ByVal e As Foxtable.ControlEventArgs) '查看大图
        ' Stops with a message when Table1 has no current row.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("没有数据")
        Else
            Dim Current As Foxtable.Row = Tables(e.Form.Name & "_Table1").Current

            Dim path As String
            Dim Url As String
            If Current("outImgPath") <> "" Then
                path = Current("outImgPath")
                ' The remote path is mapped to a local file under ProjectPath\RemoteFiles by
                ' replacing its host prefix with salesSign. The result is handed to the viewer
                ' through Vars before it opens.
                Url = ProjectPath & "RemoteFiles\" & Current("outImgPath").replace("https://files.company.example", "salesSign")

                Vars.Var("窗口传递参数文本") = Url
            Else
                ' Exits before the viewer form is shown, so no image window opens for a row
                ' without outImgPath.
                MsgBox("没有图片")
                Exit Sub

            End If
            Forms("代表管理_考勤签到管理_查看大图").Show(0, 0)

        End If

    End Sub

    Public Sub AINPh7agggiBTAqE2(ByVal e As Foxtable.ControlEventArgs) '加载选项


        Dim thisYear As Integer
        thisYear = Now.Year

        Dim menuStr_year As String = ""

        ' Counts down from the current year to 2023. Each year is prefixed with "|", so the list
        ' starts with a separator, newest year first.
        For i As Integer = Now.Year To 2023 Step -1

            menuStr_year = menuStr_year & "|" & i
        Next

        e.Sender.ComboList = menuStr_year

    End Sub

    Public Sub A6LQ4nZXsNUKCbV0I(ByVal e As Foxtable.FormEventArgs) '窗体加载

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        ' Table1's captions are set before button1's handler runs.
        e.Form.Controls("button1").performclick()

    End Sub


    Public Sub A5UON1bQ4rRMqTOFn(ByVal e As Foxtable.ControlEventArgs) '下拉选项加载
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2025)

    End Sub

    Public Sub As23HyTCDmscvyNXC(ByVal e As Foxtable.ControlEventArgs) '中标管理

        ' When the guard function returns true, the click is dropped and the form is not opened
        ' again.
        If Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If

        Forms("商务模块_销售管理_中标价格管理").Show(0, 0)

    End Sub


    Public Sub As5XiLyDRhySNCtPY(ByVal e As Foxtable.ControlEventArgs)

    End Sub

End Module
