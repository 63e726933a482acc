Option Compare Text
Imports Foxtable

Partial Public Module UserCode
    ''' <summary>
    ''' Reads the two values a calling window left in Vars before opening this form: the text goes
    ''' to the 类型 control and the number to _Identify.
    ''' </summary>
    Sub 接收窗口传递参数(e As FormEventArgs)
        e.Form.Controls("类型").value = Vars("窗口传递参数文本")
        e.Form.Controls("_Identify").value = Vars("窗口传递参数数字")
    End Sub

    Sub 编辑入职邮件(e As ControlEventArgs)
        ' Opening the template editor depends on the ZMQX check for this named right. A false
        ' result only shows the message and opens nothing.
        If Functions.Execute("ZMQX", "【销售协调_人员_代表管理_编辑入职邮件】") Then

            ' Unloading before loading makes the template table be read again, so the editor shows
            ' the current stored templates.
            DataTables.Unload("ZM_基础档案_邮件模版")
            DataTables.Load("ZM_基础档案_邮件模版")

            With Tables("ZM_基础档案_邮件模版")
                ' Find returns -1 when no row in the 分类 column matches. The position then stays
                ' where it was, but -1 is still stored in Vars("r"), so code that reads it must
                ' test for -1.
                Dim r As Integer = .Find("销售开通协作系统", 0, "分类", False, True, False)
                If r > -1 Then
                    .Position = r
                End If
                Vars("r") = r
            End With

            ' Set before Open so the 通用邮件模板 form can read the edit flag while it loads.
            Vars("编辑权限") = "是"
            Forms("通用邮件模板").Open()
        Else
            MsgBox("你没有权限,请找协调主管开通权限")
        End If
    End Sub
    Sub 快速输入去空格(e As ControlEventArgs)
        e.Sender.text = e.Sender.text.trim
    End Sub
    Sub 快速输入筛选客户(e As ControlEventArgs)

        ' Doubling single quotes keeps a quote typed in the box from ending the like literal
        ' early.
        Dim key1 As String = Replace(e.Sender.text, "'", "''")
        Dim filter1 As String = ""
        For Each c As String In {"cCusName", "cCusCode"}
            filter1 = filter1 & " or " & c & " like '%" & key1 & "%'"
        Next

        ' The loop leaves a leading " or ". Trim() drops the space, Trim("o") removes the o, and
        ' Trim("r") removes the r. For example, " or cCusName like '%a%' or ..." becomes "
        ' cCusName like '%a%' or ...". Trailing characters are a quote, so they are untouched.
        filter1 = filter1.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter1

    End Sub
    Sub 关键字搜索资产(e As ControlEventArgs)
        Dim key1 As String = e.Sender.text
        Dim filter1 As String = ""
        ' Each listed column is matched with a contains-style like, joined by or, so a row shows
        ' if any one column holds the key.
        For Each c As String In {"sAssetName", "sAssetNum", "sDeviceNum", "newDeviceNum", "sStyle", "sStyleRemarks", "sFirstDutyName"}
            filter1 = filter1 & " or " & c & " like '%" & key1.Replace("'", "''") & "%'"
        Next
        filter1 = filter1.Trim().Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = filter1

    End Sub
    Sub 设置OA公司(e As ControlEventArgs)
        ' A contract type equal to this one branch value is mapped to its parent value. Every
        ' other contract type is copied to OACompany unchanged.
        If e.Form.Controls("劳动合同类型").value = "远山医药股份有限公司上海分公司" Then
            e.Form.Controls("OACompany").value = "远山医药股份有限公司"
        Else
            e.Form.Controls("OACompany").value = e.Form.Controls("劳动合同类型").value
        End If
    End Sub

    Sub 关闭窗口(e As ControlEventArgs)
        e.Form.Close
    End Sub

    Sub 窗口加载初始化明细表(e As FormEventArgs)

        Functions.Execute("连接嘉华数据源")
        e.Form.Controls("PlanInvOnStart").value = Now().Date
        e.Form.Controls("PlanInvOnEnd").value = Now().Date
        ' Start and end plan dates default to today, and the agent code defaults to "000012".
        e.Form.Controls("AgentNo").text = "000012"

        Dim table1 As Table = Foxtable.Tables(e.Form.Name & "_Table2")
        ' The columns are added to Table2's DataTable each time the form loads. String columns are
        ' given a length of 100.
        table1.DataTable.DataCols.Add("小号", GetType(String), 100)
        table1.DataTable.DataCols.Add("中号", GetType(String), 100)
        table1.DataTable.DataCols.Add("大号", GetType(String), 100)
        table1.DataTable.DataCols.Add("生产日期", GetType(Date))

        ' Runs after the columns are added, so the header function sees the table including the
        ' new columns.
        Functions.Execute("表头中文化函数", table1.Name)

    End Sub

    Sub 打开调休时长统计(e As ControlEventArgs)

        Functions.Execute("打开窗口通用方法", "非销调休时长统计列表", 2)

    End Sub
    Sub 触发查询(e As ControlEventArgs)
        e.Form.Controls("查询").PerformClick
    End Sub
    Public Sub 批量线上结算(e As ControlEventArgs)
        '使用勾选的明细行

        Dim table1 As Table = Tables(e.Form.Name & "_Table2")
        ' Only ticked rows are changed. When none are ticked, the sub exits before asking for
        ' confirmation.
        Dim rows As List(Of Row) = table1.GetCheckedRows
        If rows.Count = 0 Then
            MessageBox.Show("请选择需要线上结算的用户！")
            Exit Sub
        End If

        Dim result As DialogResult = MessageBox.Show("是否将选中的" & rows.Count & "人改为线上结算？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            '打开进度窗口
            Foxtable.Forms("进度条").Open()
            Dim pb As WinForm.ProgressBar = Foxtable.Forms("进度条").Controls("ProgressBar1")
            '初始化最大值，当前值
            pb.Maximum = rows.Count
            pb.Minimum = 0
            pb.Value = 0

            For Each r As Row In rows
                r.Item("settleType") = "线上结算"
                ' Each row is saved on its own inside the loop. A failure partway leaves the
                ' earlier rows already saved.
                r.Save()

                pb.Value += 1
            Next

            MessageBox.Show("操作成功！")

            '关闭窗口
            Foxtable.Forms("进度条").Close()
            ' Both tables are reloaded after the progress window closes, so the grids show the
            ' saved settleType values.
            Tables(e.Form.Name & "_Table1").DataTable.Load
            Tables(e.Form.Name & "_Table2").DataTable.Load
        End If
    End Sub

    Sub 打开考试成绩导出(e As ControlEventArgs)
        Foxtable.Forms("考试成绩导出").Open
    End Sub
    Sub 表格内容变化(e As ControlEventArgs)

    End Sub
    Sub 增员类型进入(e As ControlEventArgs)
        Dim strdhjj As String = e.Sender.text
        Dim thisZoneGS As String
        Dim belongedCompany As String = e.Form.Controls("belongedCompany").Text

        ' The region returned for the company decides both the first entry of the combo list and
        ' which button is enabled.
        thisZoneGS = Functions.Execute("获取公司区域", belongedCompany)


        If strdhjj.Contains("增员") Then
            e.Form.Controls("AFTypeAdd").Combolist = thisZoneGS & "|智联|前程"
            e.Form.Controls("TabControl1").SelectedIndex = 1
            ' Only the 德清 and 上海 regions change the two buttons. For any other region, button8 and
            ' button9 keep their current state.
            If thisZoneGS = "德清" Then
                e.Form.Controls("button8").Enabled = True
                e.Form.Controls("button9").Enabled = False
            ElseIf thisZoneGS = "上海" Then
                e.Form.Controls("button8").Enabled = False
                e.Form.Controls("button9").Enabled = True
            End If

        Else
            ' When the text lacks 增员, the form goes back to the first tab and the combo list is
            ' left as it was.
            e.Form.Controls("TabControl1").SelectedIndex = 0
        End If

    End Sub
    Sub 切换df列显示(e As ControlEventArgs)

        Dim table1 As Table = Tables(e.Form.Name & "_Table1")
        ' The button caption always names the action the next click will take, the opposite of the
        ' column's current visibility.
        If table1.Cols("df").Visible = True Then
            table1.Cols("df").Visible = False
            e.Sender.text = "显示df列"
        Else
            table1.Cols("df").Visible = True
            e.Sender.text = "不显示df列"
        End If

    End Sub
    Sub 接收传递编号(e As FormEventArgs)
        e.Form.Controls("id").Value = Vars("窗口传递参数数字")

    End Sub

    Sub 放大窗口(e As ControlEventArgs)

        ' Width and height are checked separately. For example, 1800 × 1.1 = 1980 is over 1920, so
        ' the width is clamped to 1920 and the message shows. A height of 900 becomes 990.
        If e.Form.BaseForm.Width * 1.1 > 1920 Then
            e.Form.BaseForm.Width = 1920
            MessageBox.Show("已缩放至最大！")
        Else
            e.Form.BaseForm.Width *= 1.1
        End If

        If e.Form.BaseForm.Height * 1.1 > 1080 Then
            e.Form.BaseForm.Height = 1080
        Else
            e.Form.BaseForm.Height *= 1.1
        End If

    End Sub
    Sub 关闭修改窗口(e As ControlEventArgs)
        e.Form.Close
    End Sub
    Sub 窗口加载刷新(e As FormEventArgs)
        e.Form.Controls("刷新").performClick
    End Sub
    Sub 关闭当前窗口(e As ControlEventArgs)
        e.Form.Close
    End Sub

    Sub 客户搜索(e As ControlEventArgs)

        Dim key As string=Replace(e.Sender.text, "'", "''")
        Dim table1 as table=Foxtable.Tables(e.Form.Name & "_Table1")
        ' Quotes are doubled before they enter the filter, and the two columns are joined with or.
        table1.Filter="cCusName like '%"&key &"%' or cCusCode like '%"&key &"%'"
    End Sub


    Sub 销售员搜索(e As ControlEventArgs)

        Dim key1 As String = Replace(e.Sender.text, "'", "''")
        Dim filter1 As String = ""
        ' Any of the three salesperson columns or endName may match. The same trim step as above
        ' strips the leading " or ".
        For Each c As String In {"firstSalor", "secondSalor", "thirdSalor", "endName"}
            filter1 = filter1 & " or " & c & " Like '%" & key1 & "%'"
        Next

        filter1 = filter1.Trim().Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = filter1
    End Sub
    Sub 触发归零(e As ControlEventArgs)
        e.Form.Controls("归零").performClick
    End Sub

    Sub 员工搜索(e As ControlEventArgs)
           ' The TextBox1 text, with quotes doubled, is repeated for each of eight columns, so a
           ' row matches when any of them contains the text.
           Foxtable.Tables(e.Form.Name & "_Table1").Filter="  员工编号  Like '%"& _
                                                                       Replace(e.Form.Controls("TextBox1").text, "'", "''") &"%'  or 员工姓名  Like '%"&  _
                                                                       Replace(e.Form.Controls("TextBox1").text, "'", "''") &"%'  or 公司邮箱  Like '%"&  _
                                                                       Replace(e.Form.Controls("TextBox1").text, "'", "''") &"%' or 工资卡号  Like '%"&  _
                                                                       Replace(e.Form.Controls("TextBox1").text, "'", "''") &"%'  or 工资卡分类  Like '%"&  _
                                                                       Replace(e.Form.Controls("TextBox1").text, "'", "''") &"%' or 工资卡备注  Like '%"&  _
                                                                       Replace(e.Form.Controls("TextBox1").text, "'", "''") &"%' or 雇佣状态  Like '%"&  _
                                                                       Replace(e.Form.Controls("TextBox1").text, "'", "''") &"%' or 职员身份  Like '%"&  _
                                                                       Replace(e.Form.Controls("TextBox1").text, "'", "''") &"%'   "

    End Sub
    Sub 清空新人员(e As ControlEventArgs)
        e.Form.Controls("newPerson").Value=""
    End Sub
    Sub 查询日志初始化(e As FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        With Foxtable.Tables(e.Form.Name & "_Table1")
            .Sort = "ddate asc"
            ' Freezes the first column so it stays in view while scrolling sideways.
            .Cols.Frozen = 1
        End With

        ' The range runs from day 1 of last month to day 1 of this month. In January,
        ' AddMonths(-1) also moves the year back, so the start falls in December of the prior
        ' year.
        e.Form.Controls("startDate").value = New Date(Now().AddMonths(-1).Year, Now().AddMonths(-1).Month, 1)
        e.Form.Controls("endDate").value = New Date(Now().Year, Now().Month, 1)
    End Sub

    Sub 打开投融汇导入(e As ControlEventArgs)
        Foxtable.Forms("医易网_投融汇_导入").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub


    Sub 绘制数量折线图(e As ControlEventArgs)
        Dim 结束日期 As Date = e.Form.Controls("endDate").value
        Dim 开始日期 As Date = e.Form.Controls("startDate").value
        Dim sql As String = e.Form.Controls("sql").text
        ' The query text in the sql control must contain the placeholder 条件. It is replaced by an
        ' inclusive dDate range built from the two date controls.
        sql = sql.Replace("条件", "DispatchList.dDate >= '" & 开始日期 & "' and DispatchList.dDate <= '" & 结束日期 & "'")
        Foxtable.Tables(e.Form.Name & "_Table1").Fill(sql, "用友数据源", True)
        Dim 表 As Table = Foxtable.Tables(e.Form.Name & "_Table1")

        Dim 折线图 As WinForm.Chart = e.Form.Controls("Chart1")
        折线图.ChartType = ChartTypeEnum.Spline
        '先清空一下数据
        折线图.SeriesList.Clear()
        折线图.AxisX.ClearValueLabel()

        Dim 线条组 As WinForm.ChartSeries = 折线图.SeriesList.Add()
        Dim 长度 As Integer = 表.Rows.Count
        '设置数据个数，并赋值
        线条组.Length = 长度
        Dim 日期 As Date
        Dim 月份 As Integer
        Dim 中途月份 As Integer = 0
        ' Points are plotted in row order by index, so the query's row order sets the order along
        ' the X axis.
        For i As Integer = 0 To 线条组.Length - 1
            线条组.X(i) = i
            '获取数据
            线条组.Y(i) = 表.Rows(i).Item("dailyTotalMoney")

            日期 = 表.Rows(i).Item("dDate")
            月份 = 日期.Month
            ' 中途月份 starts at 0, which no month equals, so the first point always gets the
            ' day-plus-month label. After that, only the first row of each new month repeats the
            ' month, and the others show just the day.
            If 月份 <> 中途月份 Then
                折线图.AxisX.SetValueLabel(i, " " & 日期.Day & vbCrLf & 日期.Month & "月")
                中途月份 = 月份
            Else
                折线图.AxisX.SetValueLabel(i, 日期.Day.ToString)
            End If
        Next

        折线图.AxisX.AnnoWithLabels = True
    End Sub
End Module
