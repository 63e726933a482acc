' Event handlers for Foxtable forms that load, filter, export and edit table rows, fill combo
' lists, and open other forms. Most handlers reach their tables by joining the form's own name
' with a suffix such as "_Table1", so the table names must follow that pattern. Some handlers pass
' values to other forms through shared Vars keys, and some run another handler's logic with
' PerformClick on a named button. Option Compare Text makes "=" string comparisons in this module
' ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Builds a row filter from the clicked tree node. The filter always starts with moneyBeClear =
    ''' 0 and gets one more condition for each level from the node up to the root: level 0 is
    ''' company, level 1 is staff identity and level 2 is social-security type. For example, a
    ''' level-1 node "销售" under the root "无" gives "moneyBeClear = 0 and 职员身份 ='销售' and 所属公司 Is
    ''' null". A node deeper than level 2 keeps only the base condition.
    ''' </summary>
    Sub AefZjMb0NDl1lZoh3(e As Foxtable.TreeViewEventArgs)
        Dim filter As String = "moneyBeClear = 0"
        If e.Node.Level = 0 Then
            If e.Node.Text = "无" Then
                filter += " and 所属公司 Is null"
            Else
                filter += " and 所属公司 = '" & e.Node.Text & "'"
            End If
        ElseIf e.Node.Level = 1 Then
            If e.Node.Text = "无" Then
                filter += " and 职员身份 is null"
            Else
                filter += " and 职员身份 ='" & e.Node.Text & "'"
            End If

            If e.Node.ParentNode.Text = "无" Then
                filter += " and 所属公司 Is null"
            Else
                filter += " and 所属公司 = '" & e.Node.ParentNode.Text & "'"
            End If
        ElseIf e.Node.Level = 2 Then
            ' At level 2 the marker for a null value is "无数据", not "无", so a level-2 node named
            ' "无" is matched as literal text.
            If e.Node.Text = "无数据" Then
                filter += " and 社保类型 is null"
            Else
                filter += " and 社保类型 ='" & e.Node.Text & "'"
            End If

            If e.Node.ParentNode.Text = "无" Then
                filter += " and 职员身份 is null"
            Else
                filter += " and 职员身份 ='" & e.Node.ParentNode.Text & "'"
            End If
            If e.Node.ParentNode.ParentNode.Text = "无" Then
                filter += " and 所属公司 Is null"
            Else
                filter += " and 所属公司 = '" & e.Node.ParentNode.ParentNode.Text & "'"
            End If
        End If
        ' Filter only narrows the rows already loaded, while LoadFilter changes what Load fetches.
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    ''' <summary>
    ''' LoadFilter and LoadOrder must be set before Load so that only active employees arrive,
    ''' highest employee number first.
    ''' </summary>
    Sub AJD2t0O05qpLl90JV(e As Foxtable.ControlEventArgs) '窗体加载，事件名称：Load
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "雇佣状态 = '在职'"
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 desc "
        Tables(e.Form.Name & "_table1").DataTable.Load()

        e.Form.Controls("提示").text = "*当前检索列表为所有员工"
    End Sub
    Sub Awc33XOd5sx3JiQkl(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        ' AddNew makes the new row Current, so the next two lines fill that new row from the
        ' form's text boxes.
        Dim drug As Table = Tables(e.Form.Name & "_进药详情")
        drug.AddNew
        drug.Current("终端医院名称") = e.Form.Controls("终端医院名称").text
        drug.Current("科室名称") = e.Form.Controls("科室名称").text
    End Sub

    ''' <summary>
    ''' Sets the bar's range to 0–100 and starts a one-second timer. The Timer handler below moves
    ''' the bar forward.
    ''' </summary>
    Sub AfzcA8YHARIh4ohv5(e As Foxtable.FormEventArgs) '窗体加载，事件名称：Load


        Dim pBar As Foxtable.WinForm.ProgressBar = e.Form.Controls("ProgressBar1") '进度条

        pBar.Maximum = 100

        pBar.Minimum = 0
        pBar.Value = 0

        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 1000 '间隔时间为毫秒1000毫秒=1秒
    End Sub

    Sub A9fD4Xgy4oRBgbZKh(e As Foxtable.FormEventArgs) ' 窗体_时间事件，事件名称：Timer

        Dim pBar As Foxtable.WinForm.ProgressBar = e.Form.Controls("ProgressBar1")

        ' Each tick adds one. The check stops the timer once the value reaches 99, about 99
        ' seconds after load, so the bar never reaches its maximum of 100.
        pBar.Value = pBar.Value + 1 '当触发窗体时间时进度条加一
        If pBar.Value > 98 Then
            e.Form.TimerEnabled = False
        End If

    End Sub


    Sub Ag3wSvCPoj5Axl2nT(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click

        '打开窗口通用方法，传递打开窗口的名称和关闭标识。(标识为1时打开页面时会自动关闭当前页面，为0时打开页面时当前页面保持开启状态）
        Functions.Execute("打开窗口通用方法", New Object() {"销售模块_个体工商户_打款列表", 1})
    End Sub

    Sub Aa3gaVgncGHNUyL7u(e As Foxtable.ControlEventArgs) '控件DoubleClick，事件名称：DoubleClick

        e.Form.Controls("TextBox1").text = ""
    End Sub



    ''' <summary>
    ''' Reloads the same active employees, this time ordered by hire date, oldest first. Load
    ''' replaces the rows already in the table.
    ''' </summary>
    Sub AiBoE8urF4nvorxGN(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 雇佣状态  = '在职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 到职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load

    End Sub

    ''' <summary>
    ''' Needs at least one of name or phone. Each non-blank value becomes a like-condition with
    ''' single quotes doubled, and the conditions are joined with AND. The phone condition also
    ''' excludes values that contain "@". For example, name "张" and an empty phone give "姓名 like
    ''' '%张%'".
    ''' </summary>
    Sub AKsp6SZMDA0o7nKF8(e As Foxtable.ControlEventArgs) '控件Leave，事件名称：Leave

        Dim name As String = e.Form.Controls("姓名").text.trim
        Dim tel As String = e.Form.Controls("联系电话").text.trim
        If name = "" And tel = "" Then
            MsgBox("请数据检索信息")
            Exit Sub
        End If

        Dim filterArr As New List(Of String)
        If name = "" Then
        Else
            filterArr.Add("姓名 like '%" & Replace(name, "'", "''") & "%'")
        End If

        If tel = "" Then
        Else
            filterArr.Add("联系电话 like '%" & Replace(tel, "'", "''") & "%' and 联系电话 not like '%@%'")
        End If

        Dim 筛选 As String = String.Join(" AND ", filterArr.ToArray)

        ' LoadTop 10 with the order _Identify desc loads at most ten matching rows, those with the
        ' highest _Identify values.
        With Tables(e.Form.Name & "_Table1")
            .DataTable.LoadFilter = 筛选
            .DataTable.LoadTop = 10
            .DataTable.LoadOrder = "_Identify desc"
            .DataTable.Load
        End With


    End Sub

    ''' <summary>
    ''' Exports only the visible rows of Table1 to an .xls file, with row numbers and cell styles,
    ''' then starts the saved file through Process. The handler on the Click event further down has
    ''' the same body.
    ''' </summary>
    Sub Ax06grW6pQN7mx7lU(e As Foxtable.ControlEventArgs) '控件Leave，事件名称：Leave
        Dim SFD As New SaveFileDialog
        SFD.Filter = "Excel文件|*.xls"

        If (SFD.ShowDialog() = DialogResult.OK) Then

            Dim flags As New SaveExcelFlags

            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True

            Tables(e.Form.Name & "_Table1").SaveExcel(SFD.FileName, "Sheet1", flags)

            Dim Proc As New Process
            Proc.File = SFD.FileName
            Proc.Start()
        End If
    End Sub


    ''' <summary>
    ''' Runs button2's own Click handler, so both buttons share that logic.
    ''' </summary>
    Sub Aov2tumeUlooaAu9n(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        e.Form.Controls("button2").performClick
    End Sub

    Sub AT6ADl82npDocRtDR(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Forms("代表管理_导入报销考试成绩").Show
    End Sub

    Sub A5cGBkY8ppkIV4FMp(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Forms("代表管理_查看主科室数量").Show
    End Sub


    ''' <summary>
    ''' Reject drops the unsaved edits of the current row in this fixed table before the form
    ''' closes.
    ''' </summary>
    Sub A321TMTe3ATZjvngA(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Tables("MK006_新员工胜任度评估_Table1").Current.Reject
        e.Form.Close
    End Sub

    Sub Al0wciHQ2y1tiLN9q(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Forms("考勤管理_销售").Show
    End Sub

    Sub A4KymXtmWwP9NUzOO(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Forms("商务模块_流向管理_公司发货数据清洗").Open
    End Sub

    ''' <summary>
    ''' The form opens only when ZMQX returns true for this permission key. Otherwise the user gets
    ''' a message and nothing opens.
    ''' </summary>
    Sub APUwP6HItemhq7Ckf(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click

        If Functions.Execute("ZMQX", New Object() {"劳资_评估_考评管理_劳资生成考评"}) Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        Forms("生成新员工考评").Open
        Forms("生成新员工考评").Show
    End Sub

    ''' <summary>
    ''' Clicking "重置" first lets its handler prepare Table1 before the header function runs on it.
    ''' </summary>
    Sub AFpiYjFm2sYkOy7O6(e As Foxtable.FormEventArgs) '窗体加载，事件名称：Load
        e.Form.Controls("重置").PerformClick
        Functions.Execute("表头中文化函数", New Object() {e.Form.Name & "_Table1"})
    End Sub

    ''' <summary>
    ''' Lists the years from 2019 to the year two months ahead. If today is in November of year Y,
    ''' AddMonths(2) lands in January of Y+1, so Y+1 is already offered. years starts as Nothing,
    ''' which "&amp;" treats as an empty string.
    ''' </summary>
    Sub AA2wKcRa8ylulFqzZ(e As Foxtable.ControlEventArgs) '控件Enter，事件名称：Enter
        Dim firstYear As Integer = 2019
        Dim years As String
        '循环遍历年份，并将每个年份添加到字符串中

        Dim currentTime As DateTime = Now()
        Dim lastPeriod As DateTime = currentTime.AddMonths(2)

        For i As Integer = firstYear To lastPeriod.Year
            years &= "|" & CStr(i)
        Next

        e.Sender.ComboList = years
    End Sub

    ''' <summary>
    ''' Builds " or hospital like '%text%'" for each field in the one-item array. Nothing &amp; " or
    ''' " yields " or ". The chained Trim calls strip the spaces, then "o", then "r" from both ends,
    ''' which removes the leading "or". The trailing "'" is never trimmed. For example, "abc" ends
    ''' as " hospital like '%abc%'".
    ''' </summary>
    Sub Aagz0Z9UTJWJh0TZH(e As Foxtable.ControlEventArgs) '控件Leave，事件名称：Leave
        Dim name As String = e.Sender.text ' 获取下拉框的值
        Dim filter As String

        For Each field As String In {"hospital"}
            filter = filter & " or " & field & " like '%" & Replace(name, "'", "''") & "%'" ' 构造筛选条件
        Next

        Dim result As String = filter.Trim().Trim("o").Trim("r")
        filter = result

        '将筛选条件应用到数据源上
        Tables(e.Form.Name & "_Table1").Filter = filter


    End Sub

    Sub A3R52vAMP7wg11QN1(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Dim SFD As New SaveFileDialog
        SFD.Filter = "Excel文件|*.xls"

        If (SFD.ShowDialog() = DialogResult.OK) Then

            Dim flags As New SaveExcelFlags

            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True

            Tables(e.Form.Name & "_Table1").SaveExcel(SFD.FileName, "Sheet1", flags)

            Dim Proc As New Process
            Proc.File = SFD.FileName
            Proc.Start()
        End If
    End Sub

    Sub AXz0RI5MhM4j95z1d(e As Foxtable.ControlEventArgs) '控件MouseHover，事件名称：MouseHover
        e.Sender.ShowToolTip("此处填写上月实际新增数,单位个!")
    End Sub

    Sub A53OGK4EilAS0PW3H(e As Foxtable.ControlEventArgs) '控件MouseLeave，事件名称：MouseLeave
        e.Sender.HideToolTip
    End Sub

    ''' <summary>
    ''' Keeps the loaded rows whose hospital name or department name contains the TextBox1 text,
    ''' with single quotes doubled. An empty box gives '%%'.
    ''' </summary>
    Sub AdyUayHsp4Wtwyg2v(e As Foxtable.ControlEventArgs) '控件ValueChanged，事件名称：ValueChanged
        Tables(e.Form.Name & "_Table1").Filter = "  终端医院名称  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  or 科室名称  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  "

    End Sub

    ''' <summary>
    ''' With no current row in Table3, nothing happens. Otherwise the row's area is shown in label1,
    ''' and Table2 is reloaded with only that company area.
    ''' </summary>
    Sub AxqXyKCbLR4Hlgqcq(e As Foxtable.ControlEventArgs) '控件_SelectedIndexChanged，事件名称：SelectedIndexChanged
        Dim t3 = Tables(e.Form.Name & "_Table3")
        If t3.Current Is Nothing Then
        Else
            Dim sqArea As String = t3.Current("area")

            e.Form.Controls("label1").text = sqArea

            Dim t2 = Tables(e.Form.Name & "_Table2")
            t2.DataTable.LoadFilter = "companyArea ='" & Replace(sqArea, "'", "''") & "'"
            t2.DataTable.Load
        End If
    End Sub

    ''' <summary>
    ''' The load conditions name 状态 with the "a." prefix, so the data behind both tables must expose
    ''' that column under the alias a. Each table is sorted by status after its rows are loaded.
    ''' </summary>
    Sub ANYb83MMzG0TMW0yJ(e As Foxtable.FormEventArgs) '窗体加载，事件名称：Load
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.状态 = '待审核' or a.状态 = '已审核' "
        Tables(e.Form.Name & "_Table1").DataTable.Load()


        Tables(e.Form.Name & "_Table1").Sort = "状态"


        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "a.状态 = '待审核' or a.状态 = '已审核'  "
        Tables(e.Form.Name & "_Table2").DataTable.Load()

        Tables(e.Form.Name & "_Table2").Select(0, 0)

        Tables(e.Form.Name & "_Table2").sort = "状态"
    End Sub

    ''' <summary>
    ''' The current pay month comes back as a Date, and only its year and month go to the import.
    ''' Button03's Click handler then runs.
    ''' </summary>
    Sub AspPs9bLMUl0K3AO3(e As Foxtable.ControlEventArgs) '控件Click，事件名称：Click
        Dim pz As Date = Functions.Execute("返回当前薪资年月")
        Functions.Execute("导入补贴数据", New Object() {pz.Year, pz.Month})
        e.Form.Controls("Button03").performClick
    End Sub

    Sub Ajv0nEsucK4ykmhBb(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        e.Form.Close
    End Sub

    ''' <summary>
    ''' An in-memory filter that shows only rows not yet imported.
    ''' </summary>
    Sub AhS8ExnUm4JUzVz3d(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Dim t1 As Table = Tables(e.Form.Name & "_Table1")
        t1.Filter = "是否已导入 = '否'"

    End Sub

    Sub AC59q1jkS417GYS6s(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click

    End Sub


    ''' <summary>
    ''' The three Vars keys are set before Open, so they hold this window's name and field names
    ''' when the selector form opens.
    ''' </summary>
    Sub AT8jKkxURn5CA3Fvp(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Vars("通用模块_传递窗口名称") = "代表管理_考勤通报管理" '将窗口的名称存储在临时变量中
        Vars("通用模块_传递数据来源字段") = "部门代码" '将数据来源字段的名称存储在临时变量中
        Vars("通用模块_传递控件接收字段") = "所属部门代码" '将控件接收字段的名称存储在临时变量中
        Forms("通用模块_组织架构_选择").Open '打开组织架构选择窗口
    End Sub

    ''' <summary>
    ''' The Save right after Delete writes the removal to the backend at once. The message only
    ''' appears when Table2 had a current row.
    ''' </summary>
    Sub A5CSWsZpxqZBXmuWM(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Dim 删除行 As DataRow = Tables(e.Form.Name & "_Table2").Current '获取子表当前行
        If 删除行 IsNot Nothing Then '检查当前行是否存在
            Tables(e.Form.Name & "_Table2").Current.Delete() '删除当前行
            Tables(e.Form.Name & "_Table2").Save() '保存更改
            MessageBox.Show("删除一行") '显示删除成功的消息
        End If

    End Sub

    Sub A2MeXgP8kqZedTVRd(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        ' Both Vars values list two names in the same order, separated by "|".
        Vars("通用模块_传递窗口名称") = e.Form.Name '将窗口的名称存储在临时变量中
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名" '将数据来源字段的名称存储在临时变量中
        Vars("通用模块_传递控件接收字段") = "staffId|staffName" '将控件接收字段的名称存储在临时变量中
        Forms("通用模块_人员信息_快速查询").Show '打开快速查询窗口
    End Sub

    Sub AmAnnnsxtcfbAygQq(e As Foxtable.ControlEventArgs) '按钮_Click，事件名称：Click
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 职员身份 ='销售' and 雇佣状态='在职' "
        Tables(e.Form.Name & "_Table1").DataTable.Load()


    End Sub


    ''' <summary>
    ''' Only if the table is present are the unsaved edits of its current row dropped. The form
    ''' closes either way.
    ''' </summary>
    Sub AkLVLPE9uJ3kciRvC(e As Foxtable.ControlEventArgs) '控件Leave，事件名称：Leave
        If Tables.Contains("劳资人事_工资说明") Then
            Tables("劳资人事_工资说明").Current.Reject()
        End If


        e.Form.Close()
    End Sub

    ''' <summary>
    ''' The row comes from the selected tree node of the form whose name is stored in Vars("窗口").
    ''' When checked, the box takes the largest newWXDepId in DepartmentList plus one: a maximum of
    ''' 57 gives 58. When unchecked, it goes back to that row's stored value.
    ''' </summary>
    Sub AlV4jLM30AJNHFOdD(e As Foxtable.ControlEventArgs) '控件_CheckedChanged，事件名称：CheckedChanged


        Dim currentRow As DataRow = Forms(Vars("窗口")).Controls("TreeView1").SelectedNode.DataRow


        If e.Sender.Checked Then
            e.Form.Controls("WXDepId").value = Functions.Execute("SQLExecuteReader", New Object() {"select max(newWXDepId) as WXDepId from DepartmentList"}).DataRows(0)("WXDepId") + 1
        Else
            e.Form.Controls("WXDepId").value = currentRow("newWXDepId")
        End If
    End Sub

    ''' <summary>
    ''' The fee box is editable only when the text is exactly "非固定".
    ''' </summary>
    Sub Ax73QKJQITmxSJW5V(e As Foxtable.ControlEventArgs) '控件Leave，事件名称：Leave

        If e.Sender.text = "非固定" Then
            e.Form.Controls("费用").Enabled = True
        Else
            e.Form.Controls("费用").Enabled = False
        End If

    End Sub

    Sub AUHrdg5UocVgJrLm6(e As Foxtable.ControlEventArgs) '控件Click，事件名称：Click

        e.Form.Controls("TextBox1").text = ""
        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = " 员工编号 desc "
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 职员身份 ='销售' and 雇佣状态='在职' "
        Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub

    ''' <summary>
    ''' Loads the region table on first use. City and District are cleared on every province change,
    ''' so lower-level picks from a previous province do not remain.
    ''' </summary>
    Sub Axv6JPaaSzLGrE8Cc(e As Foxtable.ControlEventArgs) '控件_EditValueChanged，事件名称：EditValueChanged


        If Not DataTables.Contains("基础档案_行政区域") Then DataTables.Load("基础档案_行政区域")


        e.Form.Controls("City").value = ""


        e.Form.Controls("District").value = ""

        Dim municipalities As String
        municipalities = "北京市天津市上海市重庆市"

        ' The four municipalities have no district level, so District is hidden for them.
        ' String.Contains also returns True for an empty text, which hides District too.
        If municipalities.Contains(e.Sender.text) Then
            e.Form.Controls("District").visible = False
        Else
            e.Form.Controls("District").visible = True
        End If

    End Sub

    ''' <summary>
    ''' Fills the dropdown from column 省 of the region table with empty filter and sort arguments.
    ''' </summary>
    Sub Aj4OACGAB1kj0del9(e As Foxtable.ControlEventArgs) '控件_DropDown，事件名称：DropDown

        If Not DataTables.Contains("基础档案_行政区域") Then DataTables.Load("基础档案_行政区域")

        Dim selectedProvince As String = e.Form.Controls("Province").Value

        e.Sender.ComboList = DataTables("基础档案_行政区域").GetComboListString("省", "", "")

    End Sub


End Module
