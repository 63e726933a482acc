' Event handlers for controls on Foxtable forms: each Sub reads values from controls on the
' sender's form and acts on tables named after that form (form name plus "_Table1", "_Table2",
' "_Table5") or on fixed tables and forms. Several handlers follow one pattern: build a LoadFilter
' string, reload the table with Load(True), then set a view Filter or fill computed columns on the
' loaded rows. The only shared state is the static click time in the repeat-click guard and the
' global Vars used to pass settings to another form. Option Compare Text makes the = and <> string
' tests below case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

#Region "A"
    Public Sub A71UYCsScRs3yQN8g(ByVal e As Foxtable.ControlEventArgs) '抽取按钮
        '取得表对象
        Dim insuranceTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        '数据过滤
        Dim upLimit As Integer = e.Form.Controls("probability").value

        ' A probability of zero would make the final filter keep almost nothing, so the draw stops
        ' here.
        If upLimit = 0 Then
            MsgBox("抽查概率不能为0")
            Return
        End If
        ' The empty branch means a keeper is required only when CheckBox1 is unchecked; when it is
        ' checked, all keepers are included.
        If e.Form.Controls("CheckBox1").checked = True Then

        Else
            If e.Form.Controls("sKeeper").text = "" Then
                MsgBox("请选择保管人")
                Return
            End If
        End If

        Dim filters As New List(Of String)
        filters.Add("sState = '正常' and sType = '固定资产'")
        Dim miniMoney As Integer = e.Form.Controls("miniMoney").value
        filters.Add("dblValueAndTax >=" & miniMoney)

        If e.Form.Controls("CheckBox1").checked = True Then

        Else
            Dim s保管人 As String = e.Form.Controls("sKeeper").text
            ' Doubling quotes escapes them, and turning commas into "','" splits a comma list into
            ' an IN list. For example, "a,b" becomes sKeeper in ('a','b').
            filters.Add("sKeeper in ('" & s保管人.Replace("'", "''").Replace(",", "','") & "')")
        End If


        Dim filterStr As String = String.Join(" and ", filters.ToArray)
        ' The filters apply at load time, so only active fixed assets at or above miniMoney reach
        ' the table.
        insuranceTable.DataTable.LoadFilter = filterStr
        insuranceTable.DataTable.Load(True)

        Dim button1 As Foxtable.WinForm.Button = e.Form.Controls("button1")
        ' The click comes after the reload, so button1's handler works on the freshly loaded rows.
        button1.PerformClick()

        ' The view keeps only rows whose 随机种子 is at most the probability value. Rows above it stay
        ' loaded but hidden.
        insuranceTable.Filter = " 随机种子 <=" & upLimit

    End Sub

    Public Sub Aqaty4FR2Mx4U4RJc(ByVal e As Foxtable.ControlEventArgs)
        Tables("劳资人事_劳动合同").Current.Save()
        e.Form.Close()
    End Sub

    Public Sub ALZnGFQA5ObiO31kR(ByVal e As Foxtable.ControlEventArgs)
        ' The second form opens only when this check returns True. The data source function runs
        ' first, so it is done before the form shows.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            Functions.Execute("连接精武门最高数据源")
            Forms("薪资模块_基础数据维护").Show()
        Else
            MsgBox("你没有权限")
        End If
    End Sub

    Public Sub AU1ywNCo1stXDlQn4(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text <> "" Then
            Tables(e.Form.Name & "_Table1").Filter = "activity like '%" & e.Sender.Text.Replace("'", "''") & "%'"
        Else
            ' "1=1" matches every row, which clears the text filter when the box is empty.
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If
    End Sub

    Public Sub Atfqg78sQVzCTvChZ(ByVal e As Foxtable.ControlEventArgs)
        ' These Vars are set before Show, so they are in place when the generic lookup form opens:
        ' the columns, header widths, row condition, caller form name and target control.
        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递人员字段条件") = "雇佣状态='在职' and 职员身份='销售' "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号"
        Vars("通用模块_传递控件接收字段") = "staffId"
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub

    Public Sub APv6vlQlqAG3fQJEX(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AwGy0v2Tyh8tiR8JI(ByVal e As Foxtable.ControlEventArgs)
        ' Fields are checked in order, and only the first missing one is reported. 计算模式备注 is
        ' required only when 计算模式 is 人工计算. The row is saved and the form closed only after every
        ' check passes.
        If Tables("内勤模块_费用管理_计算设定_Table1").Current("终端医院名称") Is Nothing Or Tables("内勤模块_费用管理_计算设定_Table1").Current("终端医院名称") = "" Then
            System.Windows.Forms.MessageBox.Show("终端医院名称不可为空!")
        ElseIf Tables("内勤模块_费用管理_计算设定_Table1").Current("是否按渠道区分库存") Is Nothing Or Tables("内勤模块_费用管理_计算设定_Table1").Current("是否按渠道区分库存") = "" Then
            System.Windows.Forms.MessageBox.Show("是否按渠道计算库存不可为空!")
        ElseIf Tables("内勤模块_费用管理_计算设定_Table1").Current("计算模式") Is Nothing Or Tables("内勤模块_费用管理_计算设定_Table1").Current("计算模式") = "" Then
            System.Windows.Forms.MessageBox.Show("计算模式不可为空!")
        ElseIf Tables("内勤模块_费用管理_计算设定_Table1").Current("计算模式") = "人工计算" AndAlso (Tables("内勤模块_费用管理_计算设定_Table1").Current("计算模式备注") Is Nothing Or Tables("内勤模块_费用管理_计算设定_Table1").Current("计算模式备注") = "") Then
            System.Windows.Forms.MessageBox.Show("计算模式备注不可为空!")
        Else
            Tables("内勤模块_费用管理_计算设定_Table1").Current.Save()
            e.Form.Close()
        End If
    End Sub

    Public Sub AU7aaQbZYewz8OgTO(ByVal e As Foxtable.ControlEventArgs)
        Forms("组织架构管理新").Open()
    End Sub

    Public Sub ARgrWhMRDva0IChgk(ByVal e As Foxtable.ControlEventArgs)
        ' Editing is enabled before the form opens, so the new-post form can write to this table.
        Tables("V招聘模块_人事管理_岗位管理").AllowEdit = True
        Forms("V招聘模块_简历库_岗位新增").Open()
    End Sub

    Public Sub AcEDOkNGy1zBwrBmj(ByVal e As Foxtable.ControlEventArgs)
        Tables("基础档案_组织架构").Current.Save()
        Dim tree As Foxtable.WinForm.TreeView = Forms("基础档案_组织架构").Controls("TreeView1")
        Dim node As Foxtable.WinForm.TreeNode = tree.SelectedNode
        ' The node label is the last two characters of 部门代码 plus the name. For example, code
        ' "0102" gives "02 " & name. Substring throws if the code is shorter than two characters.
        node.Text = Tables("基础档案_组织架构").Current("部门代码").Substring(Tables("基础档案_组织架构").Current("部门代码").length - 2, 2) & " " & Tables("基础档案_组织架构").Current("部门名称")
        ' After saving, the buttons switch back to browse mode: the edit buttons are enabled, save
        ' and discard are disabled, and the input fields are locked.
        e.Form.Controls("增加").Enabled = True
        e.Form.Controls("修改").Enabled = True
        e.Form.Controls("删除").Enabled = True
        e.Form.Controls("撤销").Enabled = True
        e.Form.Controls("反撤").Enabled = True
        e.Form.Controls("放弃").Enabled = False
        e.Form.Controls("保存").Enabled = False
        e.Form.Controls("选择").enabled = False
        e.Form.Controls("部门代码").enabled = False
        e.Form.Controls("部门名称").enabled = False
        e.Form.Controls("使用").enabled = False
        e.Form.Controls("TreeView1").enabled = True
    End Sub

    Public Sub AHQIh18EdovzKlBdo(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub APpVIr6wlcZ6C6XCP(ByVal e As Foxtable.ControlMouseEventArgs)
        ' An empty ContextMenu replaces the default right-click menu, and the next line turns off
        ' keyboard shortcuts. Together they block copy and paste on the control.
        e.Sender.Basecontrol.ContextMenu = New System.Windows.Forms.ContextMenu
        e.Sender.BaseControl.ShortcutsEnabled = False
    End Sub

    Public Sub AsyO7gwT3c4eIiX3D(ByVal e As Foxtable.ControlEventArgs)
        Dim staffTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        Dim status As String = e.Form.Controls("雇佣状态").text
        Dim staffFilter As String
        ' An empty status or 全部 adds no status condition. Other values are quote-escaped.
        If status = "全部" Or status = "" Then
            staffFilter = "a._Identify is not null"
        Else
            staffFilter = "a._Identify is not null and a.雇佣状态 = '" & status.Replace("'", "''") & "'"
        End If
        Dim staffType As String = e.Form.Controls("职员身份").text
        ' Only the two fixed values are appended, so any other text adds no type condition.
        If staffType = "销售" Or staffType = "非销售" Then
            staffFilter = staffFilter & " and a.职员身份 ='" & staffType & "'"
        End If
        staffTable.DataTable.LoadFilter = staffFilter
        staffTable.DataTable.Load(True)

        Dim leaveTable As Foxtable.Table = Tables(e.Form.Name & "_Table2")
        ' Only confirmed, non-deleted 陪护父母假 records are loaded. Compute below sums over these
        ' loaded rows.
        Dim leaveFilter As String = "type = '陪护父母假' and beDel = 0 and ensured= 1"
        If staffType = "销售" Or staffType = "非销售" Then
            leaveFilter = leaveFilter & " and staffType ='" & staffType & "'"
        End If
        leaveTable.DataTable.LoadFilter = leaveFilter
        leaveTable.DataTable.Load(True)
        leaveTable.Sort = "id desc"
        Dim leaveData As Foxtable.DataTable = leaveTable.DataTable

        Dim minDate As New Date(1900, 1, 1)
        Dim birthDate As Date
        Dim cycleStart As Date
        For Each r As Foxtable.Row In staffTable.Rows
            birthDate = r("pDate")
            ' A row qualifies only if every condition holds: 非上海, a birth date after minDate that
            ' is at least 60 years ago, 劳动合同 status, and beSingleChild = 1.
            If r("area") = "非上海" And birthDate > minDate And birthDate.AddYears(60) <= Now And r("人员类别") = "劳动合同" And r("beSingleChild") = 1 Then
                r("当前周期_是否有陪护假") = "是"
                ' The cycle runs from the most recent birthday anniversary. If this year's
                ' anniversary is still ahead, the cycle began on last year's anniversary. It ends
                ' the day before the next anniversary.
                If birthDate.AddYears(Now.Year - birthDate.Year) > Now Then
                    cycleStart = birthDate.AddYears(Now.Year - birthDate.Year - 1)
                Else
                    cycleStart = birthDate.AddYears(Now.Year - birthDate.Year)
                End If
                r("当前周期_开始日期") = cycleStart
                r("当前周期_结束日期") = cycleStart.AddYears(1).AddDays(-1)
                ' Each qualifying cycle grants 5 days. 已请天数 sums totalDays for leave starting
                ' inside the cycle.
                r("当前周期_总天数") = 5
                r("当前周期_已请天数") = leaveData.Compute("sum(totalDays)", "staffId = '" & r("员工编号") & "' and startDate >= '" & cycleStart & "' and startDate < '" & r("当前周期_结束日期") & "'")
            Else
                ' Rows that do not qualify still get days taken over the past year up to now, but
                ' they are marked 否.
                cycleStart = Now.AddYears(-1)
                r("当前周期_已请天数") = leaveData.Compute("sum(totalDays)", "staffId = '" & r("员工编号") & "' and startDate >= '" & cycleStart & "' and startDate < '" & Now & "'")
                r("当前周期_是否有陪护假") = "否"
            End If
        Next
    End Sub

    Public Sub ABf5dOPVu1GNxeqM9(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New System.Windows.Forms.SaveFileDialog
        dlg.FileName = Tables("销售模块_学术资料_table1").Current("文件名")
        If Tables(e.Form.Name & "_Table1").Current("链接").contains(".jpg") Then
            dlg.Filter = "图片文件|*.jpg"
        End If
        ' This check runs after the jpg one, so a link containing both extensions gets the PDF
        ' filter. A link with neither leaves the dialog without a filter.
        If Tables(e.Form.Name & "_Table1").Current("链接").contains(".pdf") Then
            dlg.Filter = "PDF文件|*.pdf"
        End If
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ShareLibriay.Network.DownloadFile(Tables(e.Form.Name & "_Table1").Current("链接"), dlg.FileName)
        End If
    End Sub

    Public Sub AkTo72Ut8uqdfQU2T(ByVal e As Foxtable.ControlEventArgs)
        ' Static keeps the previous click time between calls. It starts as Date.MinValue, so the
        ' first click always opens the form.
        Static lastClick As Date = Nothing
        Dim span As TimeSpan = Date.Now - lastClick
        lastClick = Date.Now
        ' A second click within 1000 ms is ignored. Every click still resets lastClick.
        If span.TotalMilliseconds < 1000 Then
        Else
            Forms("仓库管理_物料档案").Show()
        End If
    End Sub

    Public Sub AQ2l9n5arvdZOMw92(ByVal e As Foxtable.ControlEventArgs)
        ' The value is concatenated without quotes, so _Identify must hold a numeric id.
        Tables(e.Form.Name & "_Table5").DataTable.LoadFilter = "dormId=" & e.Form.Controls("_Identify").Value
        Tables(e.Form.Name & "_Table5").DataTable.Load(True)
    End Sub

    Public Sub AJG1pARI83k9a4j6F(ByVal e As Foxtable.ControlEventArgs)
        Dim url As String = "https://api.66mz8.com/api/rand.tbimg.php?format=json"
        Dim client As New Foxtable.HttpClient(url)
        Dim result As String = client.GetData()
        Dim json As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(result)
        Dim browser As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        ' The JSON reply's pic_url field becomes the browser's address, so the control shows the
        ' returned image.
        browser.Address = CStr(json("pic_url"))
    End Sub

#End Region

#Region "B"

#End Region

#Region "C"

#End Region

#Region "D"

#End Region

#Region "E"

#End Region

#Region "F"

#End Region

#Region "G"

#End Region

#Region "H"

#End Region

#Region "I"

#End Region

#Region "J"

#End Region

#Region "K"

#End Region

#Region "L"

#End Region

#Region "M"

#End Region

#Region "N"

#End Region

#Region "O"

#End Region

#Region "P"

#End Region

#Region "Q"

#End Region

#Region "R"

#End Region

#Region "S"

#End Region

#Region "T"

#End Region

#Region "U"

#End Region

#Region "V"

#End Region

#Region "W"

#End Region

#Region "X"

#End Region

#Region "Y"

#End Region

#Region "Z"

#End Region

End Module
