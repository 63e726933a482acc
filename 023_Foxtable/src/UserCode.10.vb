' Event handlers for form buttons, form loads, tree views and menus, each acting on the form that
' raised it through e.Form. Most handlers reach that form's own grid by joining the form name with
' "_Table1" (or "_Table5"), then set a load filter and reload, filter or sort in memory, or add,
' edit or delete rows. Some handlers store field lists and target control names in OO_00oOO.Vars
' before opening a shared lookup form, which reads them back. The text-search handlers pass user
' input through EscapeLikeFilterText before building Like filters.
Option Compare Text

Imports Foxtable
Imports Foxtable.Events
Imports C1.C1Excel
Imports Foxtable.Printing
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports Foxtable.Serialization
Imports System.Web
Imports System.IO
Imports System.Windows.Forms

Partial Public Module UserCode

    '通用模块_人员信息_全自定义查询_销售择业_销售呼叫_点击事件
    Sub AP6NB8JZCmztfOd9E(ByVal e As Foxtable.ControlEventArgs)
        ' Header text is written as name|width pairs, so 员工编号 gets a 100-wide column, and so does
        ' 员工姓名.
        OO_00oOO.Vars("窗口传递人员字段") = "员工编号,员工姓名"
        OO_00oOO.Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        OO_00oOO.Vars("窗口传递人员字段条件") = " 职员身份='销售' "
        OO_00oOO.Vars("通用模块_传递窗口名称") = e.Form.Name
        ' Source fields and receiving controls pair up by position: 员工编号 goes to qyjlStaffId and
        ' 员工姓名 goes to qyjl.
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "qyjlStaffId|qyjl"
        OO_00oOO.Forms("通用模块_人员信息_全自定义查询").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    '增加语言及其他技能
    Sub A19KLIKaD9DrnpuZz(ByVal e As Foxtable.ControlEventArgs)
        ' AddNew makes the new row Current, so the assignments below fill that row, linking it to
        ' the employee shown on the form.
        OO_00oOO.Tables(e.Form.Name & "_Table5").AddNew
        OO_00oOO.Tables(e.Form.Name & "_Table5").Current.Item("员工编号") = e.Form.Controls("员工编号").text
        OO_00oOO.Tables(e.Form.Name & "_Table5").Current.Item("状态") = "正常"
        OO_00oOO.Tables(e.Form.Name & "_Table5").Current.Item("type") = "语言及其他技能"
    End Sub

    '专家库及其他技能关闭窗口
    Sub AT8qmF4BFBxm2pDfq(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub A9xwh744WPrtYhwgy(ByVal e As Foxtable.ControlEventArgs)
        ' A file is accepted only from .doc or .docx choices; on cancel the three controls keep
        ' their old values.
        Dim ofd As New OpenFileDialog
        ofd.Filter = "word文件|*.doc;*.docx"
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            e.Form.Controls("fileId").Value = ofd.FileName
            ' fileChange set to 1 marks that a new file was picked; fileId gets the full path and
            ' fileName gets only the name part.
            e.Form.Controls("fileChange").Value = 1
            Dim fi As New Foxtable.FileInfo(ofd.FileName)
            e.Form.Controls("fileName").Value = fi.Name
        End If
    End Sub

    Sub A5afFPhsXVQwxoF7r(ByVal e As Foxtable.ControlEventArgs)
        ' Switches the form into edit mode: it unlocks these controls, allows grid editing and
        ' attaches the mn1 context menu to the grid.
        For Each col As String In New String() {"totalPrice", "orderType", "status", "cRemarks", "shopRemarks", "postNum", "postCompany", "receiveName", "orderCreateTime", "orderPayTime", "button2", "button3"}
            e.Form.Controls(col).Enabled = True
        Next
        Dim tb1 As Table
        tb1 = OO_00oOO.Tables(e.Form.Name & "_Table1")
        tb1.AllowEdit = True
        e.Form.Controls("Table1").ContextStrip = e.Form.Strips("mn1")
    End Sub

    Sub ArXZmjBOi9G6HDaRD(ByVal e As Foxtable.ControlEventArgs)
        ' Only rows whose _Identify is filled are fetched on reload.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    '添加按钮
    Sub AlzFJReUDoW30X4cS(ByVal e As Foxtable.ControlEventArgs)
        MessageBox.Show("暂无权限添加,请在有问必答提交")
    End Sub

    Sub AtrJdE89UkJLxzoCI(ByVal e As Foxtable.ControlEventArgs)
        For Each col As String In New String() {"name", "mobile", "gender", "birthDate", "birthYear", "remarks", "button2"}
            e.Form.Controls(col).Enabled = True
        Next
    End Sub

    Sub AdTNZmgubdwqFE01I(ByVal e As Foxtable.FormEventArgs)
        ' Loads departed staff who are not sales and whose moneyBeClear is 0, then sorts the
        ' oldest departures first.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "职员身份<> '销售' and 雇佣状态 = '离职' and moneyBeClear = 0"
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
        OO_00oOO.Tables(e.Form.Name & "_Table1").Sort = "离职日期 asc"
    End Sub

    Sub Alauo3EkKFXbfrytr(ByVal e As Foxtable.ControlEventArgs)
        ' An empty LoadFilter fetches every row, ordered by 员工编号 with the highest first.
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 desc "
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Sub AEcAP8AXhI6jK9jt2(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table
        tb = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Filters only the rows already in memory; nothing is reloaded.
        tb.Filter = "status='未更新' "
    End Sub


    Sub AgTaoe4FXDs39Iu07(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("SSTypeAdd").text = "上海"
    End Sub


    Sub AZI30Cu5vhHepmc1i(ByVal e As Foxtable.ControlEventArgs)
        Dim browser As Foxtable.WinForm.WebBrowser
        browser = e.Form.Controls("WebBrowser1")
        browser.Address = "file:///D:/工作/belrilin/belrilin/Attachments/amap-jwm.html?lat=31.17323&lng=121.4003"

    End Sub

    Sub ASWOaIXNr9CRiDU2H(ByVal e As Foxtable.FormEventArgs)

        Dim tb1 As Table
        tb1 = OO_00oOO.Tables(e.Form.Name & "_Table1")

        ' Hides every existing grid column and empties the rows, then adds a fresh set of typed
        ' columns that starts with id, 年 and 月. 导入结果 is a string column with length 100.
        For Each col As Col In tb1.Cols
            col.Visible = False
        Next
        tb1.DataTable.DataRows.Clear()
        tb1.DataTable.DataCols.Add("id", GetType(System.Int32))
        tb1.DataTable.DataCols.Add("年", GetType(System.Int32))
        tb1.DataTable.DataCols.Add("月", GetType(System.Int32))

        tb1.DataTable.DataCols.Add("畅迪1号", GetType(System.Int32))
        tb1.DataTable.DataCols.Add("畅迪2号", GetType(System.Int32))
        tb1.DataTable.DataCols.Add("畅迪3号", GetType(System.Int32))
        tb1.DataTable.DataCols.Add("畅迪4号", GetType(System.Int32))
        tb1.DataTable.DataCols.Add("畅迪5号", GetType(System.Int32))
        tb1.DataTable.DataCols.Add("导入结果", GetType(System.String), 100)
    End Sub

    Sub AUANeHWA4GBa78yyn(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("基础工具快递选择收件人").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub AGxAzrk6IaMe0pghi(ByVal e As Foxtable.TreeViewEventArgs)
        ' The clicked node is cast to CustomTreeNodeProperty, and its Name becomes the drop-down
        ' value before the drop-down closes.
        e.Form.DropDownBox.Value = (CType(e.Node, CustomTreeNodeProperty)).Name
        e.Form.DropDownBox.CloseDropdown()
    End Sub

    Sub AVYoqn1YmUsmMQQYN(ByVal e As Foxtable.ControlEventArgs)
        Dim intYear As Integer = e.Form.Controls("年").value
        Dim intMonth As Integer = e.Form.Controls("月").value
        Dim BeginDate, EndDate As DateTime
        ' The range covers the whole chosen month: for month 2 of a leap year, DaysInMonth returns
        ' 29, so EndDate falls on day 29.
        BeginDate = New DateTime(intYear, intMonth, 1)
        EndDate = New DateTime(intYear, intMonth, DateTime.DaysInMonth(intYear, intMonth))

        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "b.trialEndDate >='" & BeginDate & "' and b.trialEndDate <= '" & EndDate & "'"
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load
    End Sub

    '数据统计按钮
    Sub Ac41rbKh0sGLieUiI(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("V招聘模块_统计分析_培训").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub ARXsJ5Fu0umiBFkV1(ByVal e As Foxtable.ControlEventArgs)
        ' The new row is saved at once, so it is stored while still holding only its defaults.
        OO_00oOO.Tables(e.Form.Name & "_Table1").AddNew
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Save
    End Sub

    '编辑行
    Sub ADbehtgIgw1lY6k6f(ByVal e As Foxtable.ControlEventArgs)
        ' Goes on only if the ZMQX function approves this named action. Otherwise the user sees a
        ' no-permission message.
        If OO_00oOO.Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            If OO_00oOO.Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
            ' Clears 人员类别 on the current row and saves it straight away.
            OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Item("人员类别") = ""
            OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Save
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub

    '简历新增_编辑行_右键菜单
    Sub AHRVnrHYaV6eqJpwa(ByVal e As Foxtable.ControlEventArgs)

        '添加电话沟通提示标签
        If OO_00oOO.Forms("V招聘模块_简历查看new").Controls("电话沟通记录").text = "" Then
            MsgBox("请先添加电话沟通记录")
        Else
            ' The clicked menu item's own name becomes the status value on the resume form, and
            ' this popup form closes only after a call record exists.
            OO_00oOO.Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
            e.Form.Close()
        End If
    End Sub


    Sub AM6OA1HywfdwMOORM(ByVal e As Foxtable.ControlEventArgs)
        ' A confirmed status blocks deletion before the row check, so a confirmed form never
        ' deletes even when a row is selected.
        If e.Form.Controls("status").text = "已确认" Then
            MsgBox("当前状态已确认,无法进行修改")
        ElseIf OO_00oOO.Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("请选择要删除的行")
        Else
            OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Delete
        End If
    End Sub

    Sub AHgLK5dyoePKQQyZ1(ByVal e As Foxtable.FormEventArgs)
        OO_00oOO.Tables(e.Form.Name & "_table1").Sort = "工号 asc"
    End Sub

    Sub AmDZdvWSDTZnr25xR(ByVal e As Foxtable.FormEventArgs)
        Dim tb As Table
        tb = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Keeps only records whose createTime falls in the last six months, newest 创建日期 first.
        tb.DataTable.LoadFilter = "createTime >'" & Now.AddMonths(-6) & "'"
        tb.DataTable.LoadOrder = "创建日期  desc"
        tb.DataTable.Load()
    End Sub


    Sub ABfV4aXhOZqlQ0FnP(ByVal e As Foxtable.ControlEventArgs)
        Dim meetingName As String
        Dim intYear As Integer
        Dim intMonth As Integer

        intYear = e.Form.Controls("belongedYear").value
        ' Years below 2000 and months outside 1 to 12 stop the handler before any name is
        ' generated.
        If intYear < 2000 Then
            MsgBox("归属年错误")
            Exit Sub
        End If
        intMonth = e.Form.Controls("belongedMonth").value
        If intMonth > 12 Or intMonth <= 0 Then
            MsgBox("归属月错误")
            Exit Sub
        End If

        Dim rand As Integer
        rand = Foxtable.Rand.Next(11)

        ' Cases 0 to 4 pick a city meeting, 5 to 9 an academic forum, and 10 a salon. For example,
        ' a rand of 7 fills meetingType with 学术论坛 and calls 生成学术论坛名称.
        Select Case rand

            Case 0 To 4
                e.Form.Controls("meetingType").text = "城市会"
                meetingName = OO_00oOO.Functions.Execute("生成城市会名称", intYear, intMonth)

            Case 5 To 9
                e.Form.Controls("meetingType").text = "学术论坛"
                meetingName = OO_00oOO.Functions.Execute("生成学术论坛名称", intYear, intMonth)

            Case 10
                e.Form.Controls("meetingType").text = "沙龙会"
                meetingName = OO_00oOO.Functions.Execute("生成沙龙会名称", intYear, intMonth)

        End Select

        ' The generator functions return "error" to signal failure, which leaves province, city
        ' and meetingName unchanged.
        If meetingName = "error" Then
            Exit Sub
        End If

        ' The returned string is name|province|city. For example, "A|B|C" puts B in province, C in
        ' city and A in meetingName.
        e.Form.Controls("province").text = meetingName.Split("|")(1)
        e.Form.Controls("city").text = meetingName.Split("|")(2)
        e.Form.Controls("meetingName").text = meetingName.Split("|")(0)

    End Sub

    Sub A0Sd958BNyQamAh60(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New System.Windows.Forms.SaveFileDialog
        sfd.Filter = "Excel|*.xls"
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Exports four columns of the named grid table as Excel to the chosen .xls path. With
            ' an empty Filter no rows are filtered out.
            Dim ep As New Exporter
            '要导出的表格名称
            ep.SourceTableName = "内勤模块_手机及卡号管理_未分配手机人员_Table1"
            '导出格式可以是Excel或者Csv
            ep.Format = "Excel"
            '要导出的列的标题
            ep.Fields = "姓名,省份,工号,入职时间"
            '导出过滤条件
            ep.Filter = ""
            ep.FilePath = sfd.FileName
            ep.Export()
        End If

    End Sub

    Sub AA4bktIgpK2nO6eUk(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Functions.Execute("打开窗口通用方法", "销售模块_个体工商户_银行账户管理", 1)
    End Sub

    '关闭按钮
    Sub AASsmyuEaGdyZqoX5(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub AUgGEFjTSn4WJqjr6(ByVal e As Foxtable.ControlEventArgs)
        Dim q As String = EscapeLikeFilterText(e.Form.Controls("查询").text)
        ' The same escaped text is matched anywhere inside name, email or staff number, and a row
        ' is kept if any one of them matches.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & q & "%'  or  公司邮箱  Like '%" & q & "%' or  员工编号  Like '%" & q & "%'    "
    End Sub

    Sub ArvmUrYrD14UTJjOY(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0"
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Sub A0UhBxYH9uuv3ywvv(ByVal e As Foxtable.ControlEventArgs)

        ' The region table is loaded only the first time, and later calls reuse it.
        If Not OO_00oOO.DataTables.Contains("基础档案_行政区域") Then
            OO_00oOO.DataTables.Load("基础档案_行政区域")
        End If

        Dim Province As String = e.Form.Controls("Province").Value
        Dim City As String = e.Form.Controls("City").Value

        ' The combo list gets the 县 values whose 省 and 市 match the current Province and City
        ' controls.
        e.Sender.ComboList = OO_00oOO.DataTables("基础档案_行政区域").GetComboListString("县", "省 = '" & Province & "' and 市 = '" & City & "'")
    End Sub

    '超牛部主管修改按钮
    Sub AHCfIfRXhceT2fMqU(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Vars("通用模块_传递窗口名称") = e.Form.Name
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        OO_00oOO.Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份,省份,城市"
        OO_00oOO.Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80|省份|100|城市|100"
        ' Source fields map by position: 员工姓名 goes to sFirstDutyName and 员工编号 goes to
        ' sFirstDutyStaffId.
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "sFirstDutyName|sFirstDutyStaffId"
        OO_00oOO.Forms("通用模块_人员信息_查询_自定义").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    'EXCEL导入
    Sub Ajx5vKrQWzqfxEBjO(ByVal e As Foxtable.ControlEventArgs)
        ' The import form reads this table name from Vars, so it must be set before the form
        ' opens.
        OO_00oOO.Vars("通用模块_数据导入_表名") = "内勤模块_费用计算_流向"
        OO_00oOO.Forms("通用模块_数据导入").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    '归零功能按钮
    Sub AxV3SqGzCxUmOZpST(ByVal e As Foxtable.ControlEventArgs)
        ' Runs the 归零 control's own click handler, so the reset logic lives in that control's
        ' handler.
        e.Form.Controls("归零").performClick()
    End Sub

    '新增计划_产品日计划量添加
    Sub Ah0jf4h8M9Lw3Mqm2(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Tables("销售模块_新增计划_Table2").AddNew()
    End Sub


    Sub AZ1mfYZdaeZy6e3TC(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close
    End Sub

    Sub ANgsc7IC2UNPKzPkW(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table
        tb = OO_00oOO.Tables(e.Form.Name & "_Table1")
        tb.DataTable.LoadFilter = "p.id is not null"
        tb.DataTable.Load()
        ' Fetches rows whose p.id is filled, then shows the highest id first.
        tb.Sort = "id desc"
    End Sub

    Sub AbRikV21m8jLWDssH(ByVal e As Foxtable.ControlEventArgs)
        Dim str As String = EscapeLikeFilterText(e.Sender.text)
        ' Matches the typed text anywhere in the inventory code or the name.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "存货编码 like '%" & str & "%' or 存货名称 like '%" & str & "%'"
    End Sub

    Sub AKl5xP2w0anV1xnzE(ByVal e As Foxtable.FormEventArgs)
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.status = '正常'"
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load
        ' The header-translation function runs after the load, once the table's columns are in
        ' place.
        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    ''' <summary>
    ''' Makes raw text safe inside a quoted Like pattern: a quote is doubled, and [, ], * and % are
    ''' wrapped in brackets so they match literally. For example, 50%'a becomes 50[%]''a. Nothing
    ''' gives an empty string.
    ''' </summary>
    Private Function EscapeLikeFilterText(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In s
            Select Case c
                Case "'"c
                    sb.Append("''")
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

End Module
