' Option Compare Text makes string comparisons in this module ignore case. Its handlers back
' Foxtable forms, and each one reaches its grid as the form name plus "_Table1" (or "_Table4").
' They filter and reload those grids, add and save rows, export to Excel, import CSV and show
' forms. Values go to other forms through Vars entries, and all of them are written before Show()
' or Functions.Execute is called.
Option Compare Text

Imports Foxtable
Imports Foxtable.XLS

Partial Public Module UserCode


    Public Sub AUvWnogChrn62qf6O(ByVal e As Foxtable.ControlEventArgs)

        ' Each non-empty search box adds one parenthesised OR group over its column set. The
        ' groups are joined with AND, so a row must match both boxes when both are filled.
        Dim content As New List(Of String)
        Dim textA As String = e.Form.Controls("a").text
        Dim fields As String
        If textA <> "" Then
            Dim fieldArrayA = {"sDeviceNum", "newDeviceNum", "sStyleRemarks", "sAssetName", "sStyle"}
            For Each field In fieldArrayA
                ' Single quotes in the typed text are doubled so the text stays inside the like
                ' pattern literal. Every term starts with " or ", and the first one is stripped
                ' afterwards.
                fields &= " or " & field & " like '%" & textA.Replace("'", "''") & "%'"
            Next
            ' For text x the string starts " or sDeviceNum like '%x%'". Trim() removes the leading
            ' space, Trim("o") removes the leading o and Trim("r") the r. The trailing quote stops
            ' both from cutting the end.
            fields = fields.Trim().Trim("o").Trim("r")
            content.Add("(" & fields & ")")
        End If

        Dim textB As String = e.Form.Controls("b").text
        If textB <> "" Then
            fields = ""
            Dim fieldArrayA = {"keepStaffId", "keepStaffName", "sFirstDutyName", "sFirstDutyStaffId"}
            For Each field In fieldArrayA
                fields &= " or " & field & " Like '%" & textB.Replace("'", "''") & "%'"
            Next
            fields = fields.Trim().Trim("o").Trim("r")
            content.Add("(" & fields & ")")
        End If
        If content.Count = 0 Then
            ' When both boxes are empty, the filter "1=1" clears any earlier filter and shows all
            ' rows.
            Foxtable.Tables(e.Form.Name & "_Table1").Filter = "1=1"
            Exit Sub
        Else
            Foxtable.Tables(e.Form.Name & "_Table1").Filter = String.Join(" and ", content.ToArray())
        End If
    End Sub


    Public Sub A1AlLVK1MEx9m3EQj(ByVal e As Foxtable.ControlEventArgs)
        ' AddNew makes the new row current, so Current.Save() on the next line saves that blank
        ' row at once.
        Foxtable.Tables(e.Form.Name & "_Table1").AddNew()
        Foxtable.Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub


    Public Sub AjaXLaFiBMYvj2JA7(ByVal e As Foxtable.ControlEventArgs)
        ' A value of 0 clears the links on the first topic page and hides splitContainer2. Any
        ' other value shows the panel and clicks button2.
        If e.Sender.value = 0 Then
            Dim pagex As Foxtable.WinForm.TopicPage = e.Form.Controls("TopicBar1").Pages(0)
            pagex.Links.Clear()

            e.Form.Controls("button3").text = "重新评分"
            e.Form.Controls("splitContainer2").Visible = False
            Exit Sub
        End If

        e.Form.Controls("button3").text = "我跟他/她的工作没有交集,并不了解他/她的工作情况"
        e.Form.Controls("splitContainer2").Visible = True

        '展示题目
        '重新开始按钮
        e.Form.Controls("button2").PerformClick()
    End Sub


    Public Sub AlyoSAuEImyRzDdgj(ByVal e As Foxtable.ControlEventArgs)

        Dim textFilter = e.Sender.text
        Dim fields As String
        Dim fieldArrayA = {"fullname"}
        For Each field In fieldArrayA
            ' There is only one column, so the trimmed string is a single like term. Empty text
            ' gives like '%%', which keeps every non-null fullname.
            fields &= " or " & field & " like '%" & CStr(textFilter).Replace("'", "''") & "%'"
        Next
        fields = fields.Trim().Trim("o").Trim("r")

        Foxtable.Tables(e.Form.Name & "_Table1").Filter = fields
    End Sub


    Public Sub AQnhZkrzr7iVj5pll(ByVal e As Foxtable.ControlEventArgs)

        Dim t As Table = Tables(e.Form.Name & "_Table1")

        ' The three arrays line up by index: the source column, its Excel header and its column
        ' width.
        Dim MzTableFidlds = {"省份", "城市", "员工姓名", "员工编号", "入职日期", "负责内勤"}
        Dim titleFields = {"省份", "城市", "姓名", "工号", "入职时间", "协调专员"}
        Dim width = {80, 80, 120, 80, 100, 80}

        Dim book As Book = New Book
        Dim sheet As Sheet = book.Sheets(0)
        '表头
        '日期单元格格式
        Dim stl2 As XLS.Style = book.NewStyle()
        stl2.Format = "yyyy-MM-dd"

        For i As Integer = 0 To MzTableFidlds.Length - 1
            sheet(0, i).Value = titleFields(i)
            sheet.Cols(i).Width = width(i)
            '设置日期类型
            If t.Cols(MzTableFidlds(i)).IsDate() = True Then
                sheet.Cols(i).Style = stl2
            End If
        Next

        '写入数据部分
        Dim j As Integer
        Dim k As Integer

        ' Sheet row 0 holds the headers, so table row j is written to sheet row j + 1.
        For j = 0 To t.Rows.Count - 1
            For k = 0 To MzTableFidlds.Length - 1
                sheet(j + 1, k).Value = t.Rows(j)(MzTableFidlds(k))
            Next
        Next

        '弹窗存储位置
        Dim sfd As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        ' The workbook is saved, and then opened with its default program, only when the dialog
        ' returns OK.
        If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim filewhere As String = sfd.FileName

            '保存
            book.Save(sfd.FileName)
            '打开
            Dim pro As Foxtable.Process = New Foxtable.Process
            pro.File = filewhere
            pro.Start()
        End If
    End Sub
    Public Sub AclUjhkFSKUo130yH(ByVal e As Foxtable.ControlEventArgs)
        ' Load(True) reloads the grid's data table.
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub


    Public Sub A4VNLtHwesojyh6JB(ByVal e As Foxtable.ControlEventArgs)
        '传递窗口名称
        Vars.Var("通用模块_传递窗口名称") = e.Form.Name
        '传递数据来源字段
        Vars.Var("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        '将选中的人员信息总窗口传到单个选择窗口
        Vars.Var("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份"
        '将选中的人员信息总窗口传到单个选择窗口的展示字段
        Vars.Var("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80"
        '将选中的人员信息总窗口传到单个选择窗口的条件
        Vars.Var("窗口传递人员字段条件") = "(职位 in ('总经理','副总经理')  or 授权 like '%【招聘_人才中心_招聘管理_需求提出权限】%' or 员工编号 in (select salesLeaderStaffId from lyg_sales_leader GROUP BY salesLeaderStaffId)) and 雇佣状态  = '在职'"

        ' These Vars values are written before Show(), the only link shown here between this
        ' handler and the picker form.
        Vars.Var("通用模块_传递控件接收字段") = "requestStaffName|requestStaffId"
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub
    Public Sub AXiG7aUEURlGgt75f(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button9").PerformClick
    End Sub


    Public Sub AolGcR4tmYof91T8Y(ByVal e As Foxtable.ControlEventArgs)
        ' The table is loaded only when it is not already among DataTables, so a second click does
        ' not load it again.
        If DataTables.Contains("内勤模块_纯销明细") = False Then
            '加载纯销明细数据表
            DataTables.Load("内勤模块_纯销明细")
        End If
        '打开窗口显示
        Foxtable.Forms("内勤模块_进出存管理_纯销明细").Show()
    End Sub
    Public Sub AUaN3DF8yl63tKQ2a(ByVal e As Foxtable.ControlEventArgs)

        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("没有数据")
            Exit Sub
        End If

        Dim t As Row = Tables(e.Form.Name & "_Table1").Current
        Dim imageA As String
        Dim imageB As String
        ' An empty path ends the handler with a message. Otherwise the local path is
        ' ProjectPath\RemoteFiles\ plus the stored value with its URL prefix replaced by
        ' salesSign.
        If t("inImgPath") <> "" Then
            imageA = CType(t("inImgPath"), String)
            imageB = ProjectPath & "RemoteFiles\" & t("inImgPath").replace("https://files.clientsite.example", "salesSign")
            Vars.Var("窗口传递参数文本") = imageB
        Else
            MsgBox("没有图片")
            Exit Sub
        End If
        '打开窗口显示
        Foxtable.Forms("代表管理_考勤签到管理_查看大图").Show()

    End Sub


    Public Sub AsLmRgW39rFuKNfr5(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        If t.Current Is Nothing Then
            MsgBox("请先在左侧选择要查看的仓库")
            Exit Sub
        End If

        ' The selected warehouse's wId is put in Vars before the shared window-opening function
        ' runs.
        Vars.Var("窗口传递参数数字") = t.Current("wId")
        Functions.Execute("打开窗口通用方法", "物料管理_查看单据列表", 4)
    End Sub


    Public Sub AlgEcIt4vBAr6ZN3l(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")

        ' Every row's Checked flag is set to match the checkbox.
        If e.Sender.Checked Then
            For Each i As Row In t.Rows
                i.Checked = True
            Next
        Else
            For Each i As Row In t.Rows
                i.Checked = False
            Next
        End If
    End Sub


    Public Sub AWjtslU0aGH8yRPXQ(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button3").PerformClick
    End Sub


    Public Sub AgZUKJRO2W5tIOnG6(ByVal e As Foxtable.FormEventArgs)
        ' The Vars text has the form "operation|id". The id part is read and converted to Integer
        ' only when the operation is 编辑.
        Dim operationText As String = Vars.Var("窗口传递参数文本").split("|")(0)
        e.Form.Controls("操作").text = operationText
        If operationText = "编辑" Then
            Dim editId As Integer = Vars.Var("窗口传递参数文本").split("|")(1)
            e.Form.Controls("id").value = editId
        End If
    End Sub

    Public Sub ASAA6PAz99SMXz389(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Forms("维护费_月度维护费使用情况").Show()
    End Sub
    Public Sub AzlIl7LCeHwjrexgD(ByVal e As Foxtable.ControlEventArgs)
        ' The current row of _Table4 gets its 分配状态 value and is saved at once.
        Tables(e.Form.Name & "_Table4").Current("分配状态") = "临时代管"
        Tables(e.Form.Name & "_Table4").Current.Save()
    End Sub

    Public Sub ArzhIkCwDnHdw7kqQ(ByVal e As Foxtable.ControlEventArgs)
        '按名称筛选
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        Dim textFilter As String = e.Form.Controls("a").text.trim()
        If textFilter = "" Then
            MsgBox("请输入筛选内容")
            Exit Sub
        End If
        Dim fields As String
        Dim fieldArrayA = {"cInvCode", "cInvName"}
        For Each field In fieldArrayA
            fields &= " or " & field & " like '%" & textFilter.Replace("'", "''") & "%'"
        Next
        fields = fields.Trim().Trim("o").Trim("r")

        ' LoadFilter limits which rows are loaded, and Load(True) reloads with it. Filter in the
        ' other handlers only narrows rows already loaded.
        t.DataTable.LoadFilter = fields
        t.DataTable.Load(True)
    End Sub

    Public Sub A9Rwmux8C34p7fYZc(ByVal e As Foxtable.ControlEventArgs)
        ' Editing is allowed and a row is added before the form opens.
        Tables("V招聘模块_人事管理_岗位管理").AllowEdit = True
        Tables("V招聘模块_人事管理_岗位管理").AddNew()
        Forms("V招聘模块_简历库_岗位新增").Open()
    End Sub


    Public Sub AYpqiB0W0hPipDGAf(ByVal e As Foxtable.ControlEventArgs)
        '劳资生成考评
        If Functions.Execute("ZMQX", "劳资_评估_考评管理_劳资生成考评") Or Functions.Execute("ZMQX", "【劳资_评估_考评管理_BP】") Then

        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        Forms.Item("生成半年度考评").Show()
    End Sub


    Public Sub AYoZ6YYk999WsmQLu(ByVal e As Foxtable.ControlEventArgs)

        Dim textActiveStatus As String = e.Sender.text
        ' Only the 已确认 status makes the inputs read-only and disables button1 to button3. Nothing
        ' shown here turns them back on for other values.
        If textActiveStatus = "已确认" Then
            '禁用输入与下拉待办
            Dim HTMLElementIds As String() = {"tName", "description", "valueNum", "descriptionNum", "detailDescription", "title"}
            For Each id In HTMLElementIds
                e.Form.Controls(id).readonly = Foxtable.BooleanEnum.True
            Next
            '禁用按钮
            For i As Integer = 1 To 3  '表示这些按钮的ID从 "button1" 到 "button3"。
                '禁用 ID 从 "button1" 到 "button3" 的按钮
                e.Form.Controls(("button" & CStr(i))).enabled = False
            Next

        End If
    End Sub


    Public Sub AvfYas4VySnWybbtd(ByVal e As Foxtable.ControlEventArgs)
        Dim tv As Foxtable.WinForm.TreeView = CType(e.Form.Controls("TreeView1"), Foxtable.WinForm.TreeView)
        ' The tree gets focus first, and then BeginEdit starts label editing.
        tv.Select()
        tv.BeginEdit()
    End Sub

    Public Sub AK0WX2JkcTHFLRE4J(ByVal e As Foxtable.FormEventArgs)
        '	 给数据源文本赋值
        e.Form.Controls("数据源").text = "示例单位"
        '	 添加 已导入 列
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' A string column is added to the data table every time this load event runs.
        t.DataTable.DataCols.Add("是否已导入", GetType(String))
        ' The start is day 1 of the previous month, and the end is the last day of the current
        ' month. In January, AddMonths(-1) rolls back to December of the year before.
        e.Form.Controls("startDate").value = New DateTime(Now.Year, Now.Month, 1).AddMonths(-1)
        e.Form.Controls("endDate").value = New DateTime(Now.Year, Now.Month, DateTime.DaysInMonth(Now.Year, Now.Month))
        '清空原来的数据
        t.DataTable.DataRows.Clear(True)
        '添加 已导入 列的样式
        t.DataTable.AddUserStyle("已导入", Color.Lime, Color.Black)
    End Sub


    Public Sub A6CZzUUx5Wvpi0LXN(ByVal e As Foxtable.ControlEventArgs)

        ' button6 is clicked before the file dialog, so it runs even when the dialog is cancelled.
        e.Form.Controls("button6").PerformClick

        '导入订单明细
        Dim t As Table = Tables(e.Form.Name & "_Table1")

        Dim csvFilePath As String

        Dim ofd As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        ofd.Filter = "csv文件|*.csv"

        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            csvFilePath = ofd.FileName
        Else
            Exit Sub
        End If
        '文本文件内容
        Dim contentResult As String = FileSys.ReadAllText(csvFilePath, System.Text.Encoding.Default).Replace("=", "").Trim()
        'csv文件字段
        '文本
        Dim content = contentResult.Split(vbLf)

        Dim dic As New Dictionary(Of Integer, String)
        Dim fieldName As String
        Dim fieldArray As String()
        Dim i As Integer = 0

        '生成字段头
        t.DataTable.DataCols.Add("导入结果", GetType(String), 50)

        ' Each header field becomes a 200-wide string column, and dic maps its position to its
        ' name.
        For Each m As String In CsvLineFields(content(0))
            fieldName = m
            t.DataTable.DataCols.Add(fieldName.Trim(), GetType(String), 200)
            dic.Add(i, fieldName.Trim())
            i = i + 1
        Next

        '判断是否存在需要的字段,不存在弹窗
        If Not dic.ContainsValue("买家付款时间") Then
            MsgBox("所导入的表非有赞明细表,请检查")
            Exit Sub
        End If

        ' One row is added per data line, and rows are read from index 0. The table is expected to
        ' hold no earlier rows, or values land in the wrong rows.
        t.AddNew(content.Length - 1)

        Dim j As Integer
        For j = 1 To content.Length - 1
            Dim m As Row = t.Rows(j - 1)
            ' Splits on the commas outside quotes. Each line needs at least as many fields as the
            ' header, or fieldArray(n) throws.
            fieldArray = CsvLineFields(content(j).Trim())

            ' Only the header positions are copied, so any extra fields on a line are ignored.
            For Each n In dic.Keys
                m(dic(n)) = fieldArray(n)
            Next
        Next

        ' The label is set only after a complete import. It stays unchanged when the handler exits
        ' early.
        e.Form.Controls("当前数据").text = "明细表"
    End Sub


    Public Sub ApKVGv0UOMywElqGo(ByVal e As Foxtable.ControlEventArgs)
        ' The handler simply clicks the 归零 button, so its logic lives in that button's handler.
        e.Form.Controls("归零").PerformClick
    End Sub
End Module
