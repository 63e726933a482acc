' Event handlers for Foxtable forms. They toggle controls, fill year drop-down lists, filter and
' page tables, load an HTML editor, export to Excel and open other forms. Forms pass parameters
' through shared Vars entries. A caller writes "窗口传递参数文本" (pipe-separated text), "窗口传递参数数字" or the
' "通用模块_" keys, and the opened form's after-open handler reads them. The editor form relies on a
' fixed order: the before-open and after-open handlers reset "编辑器校验" to 0, and the timer sets it
' to 1 after filling the editor once.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode
 '*********
    Public Sub AELtEcI63aS7UgDQi(e As Foxtable.ControlEventArgs) '按钮单击AELtEcI63aS7UgDQi
        ' Switches the form into edit mode: the mailbox fields and suffix become editable, Button1
        ' is disabled and Button2 is enabled.
        e.Form.Controls("公司邮箱").Enabled = True
        e.Form.Controls("公司邮箱状态").Enabled = True
        e.Form.Controls("Button1").Enabled = False
        e.Form.Controls("Button2").Enabled = True
        e.Form.Controls("后缀").Enabled = True
    End Sub

    Public Sub ACOWEC7VXyMkfAogU(e As FormEventArgs) '窗口之前打开事件ACOWEC7VXyMkfAogU
        ' Not applies to the whole comparison, so the form closes itself unless "办事处_信息编辑" is
        ' already open.
        If Not Forms("办事处_信息编辑").Opened = True Then
            MsgBox("数据错误")
            e.Form.Close()
        End If
    End Sub

    Public Sub ASIs458r7q5AqcQfb(e As Foxtable.ControlEventArgs) '下拉列表打开事件ASIs458r7q5AqcQfb
        ' 下拉年，传值格式为字符串，多个间用|分隔
        Dim GD_Start_Year As Integer = 2019
        Dim strList As String

        ' The upper bound is the year two months from now. In November 2024 the list runs 2019
        ' through 2025, and each pass prepends "|", so the string starts with "|".
        For i As Integer = GD_Start_Year To Now.AddMonths(2).Year
            strList = strList & "|" & i
        Next

        e.Sender.ComboList = strList
    End Sub

    Public Sub AfcdOWEfNgNgwcnnd(e As Foxtable.ControlEventArgs) '按钮单击AfcdOWEfNgNgwcnnd
        Forms("固定资产管理_调拨单列表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AEVG20X96RUfye6v9(e As Foxtable.ControlEventArgs) '下拉列表打开事件AEVG20X96RUfye6v9
        ' 2018 is passed as the starting year, and the function's returned string becomes the
        ' list.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2018)
    End Sub

    Public Sub AZhAOcotoaLT5HNDA(e As Foxtable.ControlEventArgs) '下拉列表打开事件AZhAOcotoaLT5HNDA
        '定义开始对比年份，早于它的不允许修改
        Dim BD1_start_year As Integer = Now.Year
        Dim strList As String = ""

        ' Counts down from the current year to 2023, so newer years come first. In 2025 this gives
        ' "|2025|2024|2023".
        For i As Integer = Now.Year To 2023 Step -1
            strList = strList & "|" & i
        Next

        e.Sender.ComboList = strList
    End Sub

    Public Sub AwtoakfAqhJ5OIOzz(e As FormEventArgs) '窗口之后打开事件AwtoakfAqhJ5OIOzz
        ' Copies the window name that the caller left in Vars into a control on this form.
        e.Form.Controls("下拉窗口传递窗口名").text = Vars("下拉窗口传递窗口名")
    End Sub

    Public Sub AojtHVxVk8DD7hOm7(e As Foxtable.ControlEventArgs) '组合文本框文本改变事件AojtHVxVk8DD7hOm7
        Dim inputtext As String = e.Sender.text
        ' Doubles single quotes so the typed text cannot end the quoted filter literal early.
        inputtext = inputtext.Replace("'", "''")
        Dim table As Table = Tables.Item(e.Form.Name & "_Table1")
        ' A row stays visible when any of region, staff number or name contains the text.
        Dim filterText As String = "区域 like '%" & inputtext & "%' or 工号 like '%" & inputtext & "%' or 姓名 like '%" & inputtext & "%'"
        table.Filter = filterText
    End Sub

    Public Sub AWa35Elm2HolCq5aC(e As Foxtable.ControlEventArgs) '按钮单击AWa35Elm2HolCq5aC
        Forms("内勤模块_进出存管理_提成计算").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AcxqXk3swu1T7U353(e As FormEventArgs) '窗口之后打开事件AcxqXk3swu1T7U353
        Dim wbContr As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        wbContr.Address = ProjectPath & "Attachments\editor\examples\default.html"
        ' The timer handler fills the editor only while this flag is 0. Resetting it here and in
        ' the before-open event makes the content load again on every open.
        Vars("编辑器校验") = 0
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 1000
    End Sub

    Public Sub AZqVTxuoWg3g9flAH(e As FormEventArgs) '窗口之前打开事件AZqVTxuoWg3g9flAH
        Vars("编辑器校验") = 0
    End Sub

    Public Sub AVOeyq3HnGrkYKPxc(e As FormEventArgs) '窗口计时器事件AVOeyq3HnGrkYKPxc
        If e.Form.ExistControl("WebBrowser1") = True Then
            ' Polls once per second until the editor page has created its frame. Before that point
            ' the frame's document cannot be written.
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                If Vars("编辑器校验") = 0 Then
                    Dim dr As Foxtable.DataRow = DataTables("ZM_基础档案_邮件模版").Find("[分类] = '邮件类型1'")
                    ' Writes the "内容" field of the template whose category is "邮件类型1" into the
                    ' editor body. The browser is then disabled, which keeps the text read-only.
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = dr.Item("内容")
                    e.Form.Controls("WebBrowser1").enabled = False
                    Vars("编辑器校验") = 1
                End If
            End If
        End If
    End Sub

    Public Sub AJPjKIZDS624L82CX(e As Foxtable.ControlEventArgs) '按钮单击AJPjKIZDS624L82CX
        Dim dig As New SaveFileDialog
        ' The filter restricts saving to .xls. The export then writes row numbers and cell styles
        ' and skips hidden columns.
        dig.Filter = "Excel文件|*.xls"
        If dig.ShowDialog = DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            Tables.Item(e.Form.Name & "_Table1").SaveExcel(dig.FileName, "行政日常工作", sf)
            Dim p As New Foxtable.Process
            ' Opens the saved file with its associated program right after export.
            p.File = dig.FileName
            p.Start()
        End If
    End Sub

    Public Sub AuwtgArFj4yKguHyA(e As FormEventArgs) '窗口之后打开事件AuwtgArFj4yKguHyA
        Vars("窗口传递参数文本") = ""
        Vars("窗口传递参数数字") = 0
    End Sub

    Public Sub ASc3xwrIyQq5hnitE(e As Foxtable.ControlEventArgs) '按钮单击ASc3xwrIyQq5hnitE
        Dim table As Foxtable.DataTable = DataTables("基础档案_快递管理")
        ' LoadPage counts from zero, so page 0 cannot go back any further.
        If table.LoadPage > 0 Then
            table.LoadPage = table.LoadPage - 1
            table.Load()
            ' Adds 1 back for display. Moving from LoadPage 2 to 1 shows 【2/N】.
            e.Form.Controls("TextBox1").Value = "【" & table.LoadPage + 1 & "/" & table.TotalPages & "】"
        End If
    End Sub

    Public Sub A5m8UvylJZq8C8R7h(e As FormEventArgs) '窗口之后打开事件A5m8UvylJZq8C8R7h
        ' Expects the text "year|month": index 0 fills the year control and index 1 fills the
        ' month control.
        e.Form.Controls("saleYear").value = Vars("窗口传递参数文本").split("|")(0)
        e.Form.Controls("saleMonth").value = Vars("窗口传递参数文本").split("|")(1)
        Functions.Execute("表头中文化函数", Tables(e.Form.Name & "_Table1").Name)
        Dim table2 As Table = Tables(e.Form.Name & "_Table2")
        table2.DataTable.DataRows.Clear(True)
        Dim table_table1 As Table = Tables(e.Form.Name & "_Table1")
        table_table1.DataTable.DataRows.Clear(True)
        ' Registers the style "匹配失败" (red background, black text) so rows can be marked with it
        ' later.
        table_table1.DataTable.AddUserStyle("匹配失败", System.Drawing.Color.Red, System.Drawing.Color.Black)
    End Sub

    Public Sub AooxbRcKF2FWyVfL4(e As Foxtable.ControlEventArgs) '按钮单击AooxbRcKF2FWyVfL4
        Dim senderControl As Foxtable.WinForm.Control = e.Sender
        '1秒内只允许按一次 开始-----------------------------------
        If TypeOf senderControl Is Foxtable.WinForm.Button Then
            Static StartTime As Date
            Dim elapsed As TimeSpan
            ' StartTime is Static and keeps its value between clicks. Elapsed time is measured
            ' before StartTime is reset, so every click, even a rejected one, restarts the
            ' one-second window. The first click measures from Date.MinValue and always passes.
            elapsed = Date.Now - StartTime:   StartTime = Date.Now
            If elapsed.TotalMilliseconds < 1000 Then
                Exit Sub
            End If
        End If
        '1秒内只允许按一次 结束------------------------------------|

    End Sub

    Public Sub AZqkWvbhE7U1dqMYR(e As FormEventArgs) '窗口之后打开事件AZqkWvbhE7U1dqMYR
        ' 参数1：年份。参数2：季度。参数3：员工编号
        Dim pramsArray As String() = Vars("窗口传递参数文本").split("|")
        ' Fewer than three pipe-separated parts means year, quarter or staff ID is missing, so
        ' nothing is loaded.
        If pramsArray.Length < 3 Then
            MessageBox.Show("参数不足！")
            Exit Sub
        End If

        Dim thisYear As String = pramsArray(0)
        Dim thisQuarter As String = pramsArray(1)
        Dim staffId As String = pramsArray(2)

        Dim previousYear As Integer
        Dim previousQuarter As String

        ' Maps the quarter to the one before it. Only the first quarter wraps to the prior year:
        ' 2024 第一季度 gives 2023 第四季度. The string year converts implicitly for the subtraction.
        If thisQuarter = "第一季度" Then
            previousQuarter = "第四季度"
            previousYear = thisYear - 1
        ElseIf thisQuarter = "第二季度" Then
            previousQuarter = "第一季度"
            previousYear = thisYear
        ElseIf thisQuarter = "第三季度" Then
            previousQuarter = "第二季度"
            previousYear = thisYear
        ElseIf thisQuarter = "第四季度" Then
            previousQuarter = "第三季度"
            previousYear = thisYear
        Else
            MessageBox.Show("季度错误！")
            Exit Sub
        End If

        Dim safeStaffId As String = staffId.Replace("'", "''")
        ' Loads the staff member's previous-quarter rows, minus any office that already has a row
        ' for the current quarter in lyg_sales_manageBonus_detail. Quotes in the staff ID are
        ' doubled for the literal.
        Dim filter As String = "belongedYear=" & previousYear & " and quarter='" & previousQuarter & "' and staffId='" & safeStaffId & "' and officeId not in (select officeId from lyg_sales_manageBonus_detail where belongedYear=" & thisYear & " and quarter='" & thisQuarter & "' and staffId='" & safeStaffId & "') "

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub A2EJMxJxtsuHNOeSx(e As Foxtable.ControlEventArgs) '按钮单击A2EJMxJxtsuHNOeSx
        If Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            ' Exits when no row is selected, since Current would be Nothing.
            If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
            ' Sets the person category to "蓝色" on the selected row and saves only that row right
            ' away.
            Tables(e.Form.Name & "_Table1").Current.Item("人员类别") = "蓝色"
            Tables(e.Form.Name & "_Table1").Current.Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub

    Public Sub AKgJd6UK38Vk99eCv(e As Foxtable.ControlEventArgs) '按钮单击AKgJd6UK38Vk99eCv

    End Sub

    Public Sub Axblu5cwmWBfIMygv(e As Foxtable.ControlEventArgs) '组合文本框文本改变事件Axblu5cwmWBfIMygv
        Dim inputtext As String = e.Sender.text
        inputtext = inputtext.Replace("'", "''")
        Dim filterText As String = ""
        ' Builds one LIKE test per column and joins them with OR, so a row matches when any of the
        ' four columns contains the text.
        For Each item As String In {"province", "storageName", "city", "fullname"}
            filterText = filterText & " or " & item & " like '%" & inputtext & "%'"
        Next
        ' The string starts with " or ". Trim removes the spaces, then Trim("o") and Trim("r")
        ' remove the leading "or". The end is "%'", so it is not affected.
        filterText = filterText.Trim.Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = filterText
    End Sub

    Public Sub AV9GzB48mkhIa2bwr(e As FormEventArgs) '窗口之后打开事件AV9GzB48mkhIa2bwr
        ' Clicks the reset button in code, so the form opens in the same state a manual reset
        ' gives.
        e.Form.Controls("重置").PerformClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub APOylb8one1pt24zS(e As Foxtable.ControlEventArgs) '按钮单击APOylb8one1pt24zS
        e.Form.Controls("归零").performClick()
    End Sub

    Public Sub A9Oi46yK4ncP5Sjxi(e As FormEventArgs) '窗口之后打开事件A9Oi46yK4ncP5Sjxi
        Dim nameoldArray As String() = {"drugShopName", "createTime", "createStaffId", "remark", "province"}
        Dim namenewArray As String() = {"非医院终端名", "创建时间", "创建人", "备注", "省份"}
        Dim T As Table = Tables(e.Form.Name & "_Table1")

        ' Captions are paired by index, so both arrays must stay the same length and in matching
        ' order.
        For i As Integer = 0 To nameoldArray.Length - 1
            T.Cols(nameoldArray(i)).Caption = namenewArray(i)
        Next
        T.DataTable.BuildHeader()
        T.SetColVisibleWidth("province|90|drugShopName|252|remark|130|createStaffId|102|createTime|90")
        ' Rows with beDel null count as not deleted, the same as 0.
        T.DataTable.LoadFilter = "beDel = 0 or beDel is null"
        T.DataTable.Load()
        T.Sort = "createTime desc"
    End Sub

    Public Sub AQJDnKmdRlS8uX1oU(e As Foxtable.ControlEventArgs) '初始化窗口时AQJDnKmdRlS8uX1oU
        ' Queries the operation record only when the control has a value. With an empty value, the
        ' text box keeps whatever it had.
        If e.Sender.Value <> "" Then
            e.Form.Controls("operateRecord").text = Functions.Execute("查询记录", e.Sender.Value)
        End If
    End Sub

    Public Sub AbDQFfrG6jeFJu3gQ(e As FormEventArgs) '窗口之后打开事件AbDQFfrG6jeFJu3gQ
        e.Form.Controls("id").value = Vars("窗口传递参数数字")
    End Sub

    Public Sub ALIm7vjnZcUpELV8u(e As Foxtable.ControlEventArgs) '按钮单击ALIm7vjnZcUpELV8u
        Tables(e.Form.Name & "_Table1").Filter = "isUsed = 1"
    End Sub

    Public Sub AO30vBaAhLBOEqpjH(e As Foxtable.ControlEventArgs) '按钮单击AO30vBaAhLBOEqpjH

    End Sub

    Public Sub AuEwJDkV3PKahqxnb(e As FormEventArgs) '窗口之后打开事件AuEwJDkV3PKahqxnb
        ' On every open, rows with an empty or null department are deleted from this table.
        DataTables("OA系统导出数据表").DeleteFor("  部门='' or 部门 is null ")
    End Sub

    Public Sub AGwfSzeSUhBSf0FFP(e As Foxtable.ControlEventArgs) '按钮单击AGwfSzeSUhBSf0FFP
        ' The permission check runs only when the operation is not "新增". A new account has no ID
        ' to check yet.
        If e.Form.Controls("操作").text <> "新增" Then
            Dim accountId As Integer = e.Form.Controls("id").value

            If Not Functions.Execute("是否有修改总管理人权限", accountId) Then
                MsgBox("您没有权限")
                Exit Sub
            End If
        End If

        Vars("通用模块_传递窗口名称") = e.Form.Name
        ' The two lists pair by position: 员工编号 fills accountMainManagerId and 员工姓名 fills
        ' accountMainManagerName on the form named above.
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "accountMainManagerId|accountMainManagerName"
        Forms("通用模块_人员信息_快速查询").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

End Module
