' Event handlers for many unrelated Foxtable forms and controls: record locking, data loading and
' filtering, grouped statistics, Excel export, input checks and window navigation. Most handlers
' reach a form's grid through the convention that it is named after the form plus "_Table1".
' Handlers hand data to the windows they open through shared Vars entries and named helper
' functions run with Functions.Execute, and one handler clears those Vars. Some handlers work only
' by clicking other buttons, so they depend on those buttons' own handlers.
Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

Partial Public Module UserCode

    Public Sub A9kmK4AYo7Akqm4qU(e As FormEventArgs)
        ' When the current flow record is archived, all fifteen text boxes become read-only;
        ' nothing here enables them again for other states.
        If Tables("商务模块_终端流向").Current("状态") = "已归档" Then
            e.Form.Controls("TextBox1").Enabled = False
            e.Form.Controls("TextBox10").Enabled = False
            e.Form.Controls("TextBox11").Enabled = False
            e.Form.Controls("TextBox12").Enabled = False
            e.Form.Controls("TextBox13").Enabled = False
            e.Form.Controls("TextBox14").Enabled = False
            e.Form.Controls("TextBox15").Enabled = False
            e.Form.Controls("TextBox2").Enabled = False
            e.Form.Controls("TextBox3").Enabled = False
            e.Form.Controls("TextBox4").Enabled = False
            e.Form.Controls("TextBox5").Enabled = False
            e.Form.Controls("TextBox6").Enabled = False
            e.Form.Controls("TextBox7").Enabled = False
            e.Form.Controls("TextBox8").Enabled = False
            e.Form.Controls("TextBox9").Enabled = False
        End If
    End Sub

    Public Sub A6Wx7THm1aZ74YMfR(e As Foxtable.ControlEventArgs)
        Dim ids As List(Of String)
        Dim answer As DialogResult
        ' Only rows ticked in the form's grid are considered, not the selected row.
        Dim rows As List(Of Row) = Tables(e.Form.Name & "_Table1").GetCheckedRows()
        ids = New List(Of String)
        Dim dr As Row
        If rows.Count = 0 Then
            MessageBox.Show("请选择需要作废的数据!")
        Else
            For Each dr In rows
                ' Only rows whose status is send-failed or unsent can be voided; one row in any
                ' other state cancels the whole action before anything is passed on.
                If dr("status") <> "发送失败" And dr("status") <> "未发送" Then
                    MessageBox.Show("发送成功的数据无法作废!作废的数据请勿重复作废!")
                    Return
                End If
                ids.Add(dr("id"))
            Next
            answer = MessageBox.Show("确认作废选中的" & rows.Count & "条数据?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If answer = DialogResult.Yes Then
                ' The ids go to the void window as one comma-separated string through a shared
                ' variable, so that window must read it after opening.
                Vars("窗口传递参数文本") = String.Join(",", ids.ToArray())
                Forms("销售模块_报量邮件作废").Show()
            End If
        End If
    End Sub

    Public Sub AQORIoktUJZfD793V(e As Foxtable.ControlEventArgs)
        ' Resets the status selector to the unsent value.
        e.Form.Controls("status").Value = "未发送"
    End Sub

    Public Sub AowQ8hMN1qWKPce5V(e As Foxtable.ControlEventArgs)
        Dim startDate, endDate As Date
        Dim month As Integer
        Dim year As Integer = e.Form.Controls("年").text
        month = e.Form.Controls("月").text
        ' The range covers the whole chosen month, from day 1 to the month's last day; for month 2
        ' in a leap year DaysInMonth gives 29.
        startDate = New Date(year, month, 1)
        endDate = New Date(year, month, Date.DaysInMonth(year, month))
        ' The dates are put into the filter as quoted text and the table is reloaded from that
        ' filter, so rows already loaded outside the month are dropped.
        Tables("流向_原始数据_Table1").DataTable.LoadFilter = " 日期 >= '" & startDate & "' And 日期 <= '" & endDate & "'   "
        Tables("流向_原始数据_Table1").DataTable.Load()
    End Sub

    Public Sub AqYJOfNe6BUXihxqu(e As Foxtable.ControlEventArgs)
        ' Accepts the emergency phone only when it has exactly 11 characters; otherwise focus goes
        ' back to the field.
        If e.Form.Controls("紧急联系人电话").text.length <> 11 Then
            MessageBox.Show("格式错误")
            e.Form.Controls("紧急联系人电话").Select()
        End If
    End Sub

    Public Sub AWwSj7K9ttQQDKr4B(e As Foxtable.ControlEventArgs)
        Dim span As TimeSpan
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' The tenure column is added at run time the first time this runs, so the grid need not
        ' define it.
        If Not t.DataTable.DataCols.Contains("在职时长") Then t.DataTable.DataCols.Add("在职时长", GetType(Double))
        Dim entryDate, leaveDate As Date
        Dim dr As Row
        For Each dr In t.Rows
            entryDate = dr("入职日期")
            leaveDate = dr("离职日期")
            span = leaveDate - entryDate
            ' Tenure is the day difference divided by 30 and rounded to two decimals; for example,
            ' 45 days gives 1.5.
            dr("在职时长") = Math.Round(span.Days / 30, 2)
        Next
    End Sub

    Public Sub ANu5Wm651bixur5dy(e As Foxtable.ControlEventArgs)
        Dim columns As String = e.Form.Controls("aggregate").text
        If columns = "" Then
            MsgBox("请先选择要统计的列")
        Else
            ' Builds the grouped table from the form's grid data; the grouping columns follow the
            ' order of the checks below, not the order of the user's choices.
            Dim builder As New GroupTableBuilder("销量统计表2", Tables(e.Form.Name & "_Table1").DataTable)
            If columns.Contains("省份") Then
                builder.Groups.AddDef("province")
            End If
            If columns.Contains("城市") Then
                builder.Groups.AddDef("city")
            End If
            If columns.Contains("医院") Then
                builder.Groups.AddDef("hName")
            End If
            If columns.Contains("科室") Then
                builder.Groups.AddDef("officeName")
            End If
            ' Each person role adds two grouping columns, a name and a staff id.
            If columns.Contains("员工") Then
                builder.Groups.AddDef("staffId")
                builder.Groups.AddDef("staffName")
            End If
            If columns.Contains("销售经理") Then
                builder.Groups.AddDef("xsjl")
                builder.Groups.AddDef("xsjlStaffId")
            End If
            If columns.Contains("区域经理") Then
                builder.Groups.AddDef("qyjl")
                builder.Groups.AddDef("qyjlStaffId")
            End If
            If columns.Contains("销售组长") Then
                builder.Groups.AddDef("xszz")
                builder.Groups.AddDef("xszzStaffId")
            End If
            If columns.Contains("协调代表") Then
                builder.Groups.AddDef("xtdb")
                builder.Groups.AddDef("xtdbStaffId")
            End If
            ' The five quantity columns and the money total are always summed, whatever the
            ' grouping.
            builder.Totals.AddDef("cd1Num", False)
            builder.Totals.AddDef("cd2Num", False)
            builder.Totals.AddDef("cd3Num", False)
            builder.Totals.AddDef("cd4Num", False)
            builder.Totals.AddDef("cd5Num", False)
            builder.Totals.AddDef("moneyTotal", False)
            builder.Build()
            Forms("销量模块_销量统计_统计表").Open()
        End If
    End Sub

    Public Sub AhkaSfg239WL8baLO(e As Foxtable.ControlEventArgs)
        Dim token As String
        Dim groupId As Integer
        Dim http As HttpClient
        Dim body, tokenJson As JObject
        Dim result As String
        ' A helper function returns the token response as JSON text, and its access_token and
        ' token_type make up the Authorization header.
        Dim tokenResponse As String = Functions.Execute("获取新琅琊阁token")
        tokenJson = JObject.Parse(tokenResponse)
        token = CStr(tokenJson("access_token"))
        Dim tokenType As String = CStr(tokenJson("token_type"))
        groupId = 1
        body = New JObject()
        body("groupId") = groupId
        body("name") = "测试部门10"
        body("parentId") = 1
        Dim url As String = "http://10.1.101.117:3000/department/{0}/create"
        ' CExp fills the {0} placeholder in the URL with the group id.
        url = CExp(url, groupId.ToString())
        Output.Show(url)
        http = New HttpClient(url)
        http.Content = body.ToString()
        Output.Show(body.ToString())
        http.ContentType = "application/json"
        http.Headers.Add("Authorization", tokenType & " " & token)
        http.Timeout = 10
        ' The URL, request body and server reply are all written to the output window; the request
        ' times out after 10 seconds.
        result = http.GetData().ToString()
        Output.Show(result)
    End Sub

    Public Sub AZeIYkueoyiclEIw7(e As Foxtable.ControlEventArgs)
        ' The resignation reason list depends on the resignation category; any category other than
        ' the two named values, empty included, gets the third list.
        If e.Form.Controls("离职类别").text = "主动" Then
            Dim cb As WinForm.ComboBox = e.Form.Controls("离职原因")
            cb.ComboList = "招聘|管理|薪资/发展|其他"
        ElseIf e.Form.Controls("离职类别").text = "被动" Then
            Dim cb As WinForm.ComboBox = e.Form.Controls("离职原因")
            cb.ComboList = "纪律|业绩|其他"
        Else
            Dim cb As WinForm.ComboBox = e.Form.Controls("离职原因")
            cb.ComboList = "连续旷工|其他"
        End If
    End Sub

    Public Sub AzO5IO0w4x8NmI5e7(e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "销售模块_库存管理_上传初始库存", 1)
    End Sub

    Public Sub AwuSs6NsCcbLBlRVG(e As Foxtable.ControlEventArgs)
        ' Labour contracts and internship agreements carry no insurance, so the change type is set
        ' to that case and both contribution bases are zeroed.
        If e.Sender.text = "劳务合同" Or e.Sender.text = "实习协议" Then
            e.Form.Controls("changeTypeSS").text = "不参保录入"
            e.Form.Controls("SS_basic").value = 0
            e.Form.Controls("AF_basic").value = 0
        End If
    End Sub

    Public Sub AW31F6g6dhCRrXyML(e As FormEventArgs)
        ' Registers a style named after annual leave, which the grid's drawing code can apply to
        ' rows.
        DataTables(e.Form.Name & "_Table1").AddUserStyle("年假", Color.Orange, Color.Black)
        e.Form.Controls("年度").text = Now.Year
        e.Form.Controls("月份").text = Now.Month
        ' The defaults must be set before the click below, because button4's handler reads these
        ' controls.
        e.Form.Controls("startDate").value = Now.AddMonths(-12)
        e.Form.Controls("button4").performCLick()
    End Sub

    Public Sub AsCJgckiLEkTlIqs5(e As FormEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' Newest records come first, then a helper gives the column headers Chinese captions.
        t.Sort = "createTime desc"
        Functions.Execute("表头中文化函数", t.Name)
    End Sub

    Public Sub AYEMM29hkYDPncEnD(e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' Loads only rows whose beDel flag is 0.
        t.DataTable.LoadFilter = "beDel = 0"
        t.DataTable.Load()
        t.AutoSizeRows(2)
    End Sub

    Public Sub A8Pu8UQ4oeNuvccGk(e As Foxtable.ControlEventArgs)
        ' Passes form name, target field and current device id as one pipe-separated text, which
        ' the device picker window splits.
        Vars("窗口传递参数文本") = e.Form.Name & "|device_id|" & e.Form.Controls("device_id").text
        Functions.Execute("打开窗口通用方法", "生产_电力监控_报表_选择设备", 1)
    End Sub

    Public Sub AfcQ3dhnRJNRfLo0V(e As FormEventArgs)
        ' Refreshes staff on the region window only when it is open, so closing it does not break
        ' this event.
        If Forms("生产_PLC监控_区域管理").Opened Then
            Forms("生产_PLC监控_区域管理").Controls("刷新人员").performClick()
        End If
    End Sub

    Public Sub AAHeCW5mCYzN7IjTJ(e As Foxtable.ControlEventArgs)
        ' Delegates to button12 so both controls share one handler.
        e.Form.Controls("button12").performClick()
    End Sub

    Public Sub AQKnKGVQvhOGUjXhv(e As Foxtable.ControlEventArgs)
        Dim keyword As String = e.Sender.text
        ' Single quotes are doubled so the keyword cannot end the quoted literal in the filter.
        keyword = Replace(keyword, "'", "''")
        Dim filter As String
        Dim cols() As String
        Dim col As String
        cols = New String() {"staffId", "staffName", "withholdingType"}
        For Each col In cols
            filter = filter & " or " & col & " like '%" & keyword & "%'"
        Next
        ' The loop leaves a leading " or "; Trim removes the spaces, then the o and r, leaving
        ' three like clauses joined by or.
        filter = filter.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub AM37eUUALur0Z8QFf(e As Foxtable.ControlEventArgs)
        Forms("办事处_房租计算_历史房租").Show()
    End Sub

    Public Sub AjEmldRe8eEaipque(e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        ' The default name carries a timestamp down to the second, so repeat exports do not clash.
        dlg.FileName = "账号密码管理" & Format(Now, "yyyyMMddHHmmss")
        If dlg.ShowDialog() = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            ' Saves only visible rows and columns, with row numbers and cell styles, and then
            ' opens the saved file in its default application.
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", flags)
            Dim proc As New Foxtable.Process
            proc.File = dlg.FileName
            proc.Start()
        End If
    End Sub

    Public Sub AxjhuCkUf9Ldw2fx2(e As Foxtable.ControlEventArgs)
        ' The name is normalized by a helper first; an empty result is allowed, and a name that
        ' fails the rule check is shown a message and cleared.
        e.Sender.value = Functions.Execute("姓名预处理", e.Sender.value)
        If e.Sender.value = "" Then
        ElseIf Not CBool(Functions.Execute("姓名合规性校验", e.Sender.value)) Then
            MsgBox("姓名不符合姓名规范,中文姓名需全中文,部分可包含·(键盘数字1左侧符号),全英文则每个单词首字母大写")
            e.Sender.value = ""
        End If
    End Sub

    Public Sub ALwqjGosy3s418WJ9(e As Foxtable.ControlEventArgs)
        ' Shows the year of the first labour contract signing date.
        MessageBox.Show(CStr(Year(e.Form.Controls("劳动合同初签日期").value)))
    End Sub

    Public Sub Ah6O62dujSz5pV3b9(e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "医易网_医生列表", 1)
    End Sub

    Public Sub AmJFMkl7qnJQWcyQk(e As FormEventArgs)
        ' Clears the values used to pass a window name, a source field, a target field and initial
        ' staff data between windows, so later windows do not pick up stale values.
        Vars("通用模块_传递窗口名称") = ""
        Vars("通用模块_传递数据来源字段") = ""
        Vars("通用模块_传递控件接收字段") = ""
        Vars("窗口传递人员初始数据") = ""
    End Sub

End Module
