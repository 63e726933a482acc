' Event handlers for Foxtable forms that load, filter, sort and edit the grids each form owns,
' found by the form name plus a suffix such as "_Table1". Forms pass values to one another through
' shared Vars keys, such as the source fields, receiving controls and numeric parameter, so a
' handler must set those keys before it shows the target form. The key "窗口传递参数数字" is one example:
' AV0LKPm4zo26wvvMU writes it and AP8001vcW1PDcL0Ui reads it. Option Compare Text makes the string
' equality tests and Select Case matches in this module case-insensitive.
Option Compare Text
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports Foxtable
Imports Foxtable.Util
Imports System.Windows.Forms.Control


Partial Public Module UserCode


    ''' <summary>
    ''' Loads this month's staff snapshot into the form's first grid. It builds SQL from a base
    ''' query held in the sqlBasic control, then sets column widths and sorts the grid by staff
    ''' number.
    ''' </summary>
    Public Sub Ag8gNRqhbZWKQp6RK(ByVal e As Foxtable.ControlEventArgs)
        '设置列宽，列顺序，可用并默认一列，在指定的空格里每个列名后面添上分割符|（注意是英文格式下的竖线，可用shift+\组合键打出来）,再加上显示宽度值就行，如列1|60（显示宽度）|列2|70|将所有列都设置了可有大小，不用的列宽可设为20，读出来的效果就是一行显示所有，再拉出滚动条
        Dim strDataColName, sqlBase, strPub_sqlEx As String
        Dim lastDate As DateTime

        Dim nowYear, nowMonth As Integer
        nowYear = Now.Year

        nowMonth = Now.Month
        ' The cutoff is the last day of the current month at midnight. For a 30-day month,
        ' DaysInMonth returns 30. The date is concatenated through its default string form, so the
        ' text that goes into the SQL depends on the current culture.
        lastDate = New DateTime(nowYear, nowMonth, DateTime.DaysInMonth(nowYear, nowMonth))

        '拼接员工信息语句
        sqlBase = e.Form.Controls("sqlBasic").text.replace("*截止日期*", "'" & lastDate & "'")
        ' The filter is appended after the base text, so the sqlBasic text must end where a WHERE
        ' clause can follow. Only rows for the current year and month and for two fixed company
        ' values are kept.
        strPub_sqlEx = sqlBase & " where a.belongedYear = " & nowYear & " And a.belongedMonth = " & nowMonth & " And (a.belongedCompany = 'Contoso医药集团' or a.belongedCompany = 'Contoso医药集团华东分部') "

        strDataColName = "部门大类|60|员工编号|70|员工姓名|60|性别|60|出生日期|70|学历|60|专业|80|毕业院校|180|年龄|60|SJ|60|工资部门|60|状态|60|合同类型|60|社保类型|60|公积金类型|80|入职日期|70|我武工龄|60|离职日期|70|"

        Tables(e.Form.Name & "_table1").Fill(strPub_sqlEx, "精武门最高数据源", True)
        Tables(e.Form.Name & "_table1").SetColVisibleWidth(strDataColName)
        Tables(e.Form.Name & "_table1").Sort = "员工编号 asc"
    End Sub

    Public Sub A31ADfhA4exCVIXWZ(ByVal e As Foxtable.ControlEventArgs)
        Forms("个人模块_用人申请_增加").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub Aisqjwq2JV7AARCj4(ByVal e As Foxtable.ControlEventArgs)
        Dim filePath As String
        Dim proc As Foxtable.Process
        Dim rmb As Row = Tables("市场安排总览_查看岗前人员_Table1").Current
        If rmb Is Nothing Then
            MsgBox("没有数据")
            Return
        End If
        Dim position As String = rmb.Item("职位")
        ' A user function classifies the position. Only positions not classed as "非销售" may open
        ' the resume.
        If Functions.Execute("简历库判断销售非销售", position) = "非销售" Then
            MsgBox("你没有权限")
        ElseIf rmb.Item("pdfPath") = "" Then
            MsgBox("当前尚未上传电子简历")
        Else
            filePath = rmb.Item("pdfPath")
            ' The empty Then branch means the file exists. The Else branch stops before a Process
            ' is started on a missing path.
            If FileSys.FileExists(filePath) Then
            Else
                MsgBox("附件提取失败,可能并不存在附件!或者您没有共享盘人事简历库的访问权限")
                Return
            End If
            ' Starting a Process on the file path opens the PDF with whatever program the system
            ' associates with it.
            proc = New Foxtable.Process
            proc.File = filePath
            proc.Start()
        End If
    End Sub

    Public Sub Ah1iAAGy4DwMfKTgD(ByVal e As Foxtable.ControlEventArgs)
        ' The province and customer-name inputs are usable only for the "医药公司" type, and Button4
        ' is usable only for the other types.
        If e.Form.Controls("客户类型").text = "医药公司" Then
            e.Form.Controls("省份").enabled = True
            e.Form.Controls("客户名称").enabled = True
            e.Form.Controls("Button4").enabled = False
        Else
            e.Form.Controls("省份").enabled = False
            e.Form.Controls("客户名称").enabled = False
            e.Form.Controls("Button4").enabled = True
        End If
    End Sub

    Public Sub AM9cyKL2IJCIaDYDE(ByVal e As Foxtable.ControlEventArgs)
        ' Clearing LoadFilter before Load makes the table fetch all of its rows rather than a
        ' filtered subset.
        DataTables("商务模块_终端流向").LoadFilter = ""
        DataTables("商务模块_终端流向").Load
    End Sub

    Public Sub ASOxcWSrK2CdYyxa4(ByVal e As Foxtable.ControlEventArgs)
        If tables(e.Form.Name & "_Table1").Current Is Nothing Then
            msgbox("没有数据")
        Else
            Dim rmb As Row = Tables(e.Form.Name & "_Table1").Current
            ' The URL is trimmed, so a value of only spaces counts as no picture.
            If rmb.item("pictureUrl").trim <> "" Then

                ' Both Vars are set before Show, so they are in place when the viewer form opens.
                Vars("通用模块_传递数据来源字段") = "url"
                Vars("窗口传递参数文本") = rmb.item("pictureUrl").trim
            Else
                MsgBox("没有图片")
                Return
            End If
            Forms("通用窗口_图片查看").Show()
        End If




    End Sub

    Public Sub AZUWwcYG8CE0CbYbi(ByVal e As Foxtable.ControlEventArgs)
        Dim rmb As Foxtable.DataRow
        ' This assumes a node is selected and that its DataRow has a DepartmentCode column.
        rmb = e.Form.Controls("TreeView1").SelectedNode.DataRow
        Tables(e.Form.Name & "_Table1").Filter = "  所属部门代码  = '" & rmb.Item("DepartmentCode") & "' "
        Tables(e.Form.Name & "_Table1").Sort = "职级排序  DESC"

    End Sub

    Public Sub AJzDQZJbW8Ty9Spss(ByVal e As Foxtable.TreeViewEventArgs)
        Dim tr As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim val As String = ""
        ' Two named nodes select staff with no department, either an empty code or null, or staff
        ' with one. Any other node filters by code prefix.
        If (tr.SelectedNode.Name = "未分配部门人员") Then
            val = "部门代码 ='' or 部门代码 is null"
            Tables("基础档案_工作单_table2").Filter = val
        ElseIf (tr.SelectedNode.Name = "已分配部门人员") Then
            val = "部门代码 <>'' and 部门代码 is not null"
            Tables("基础档案_工作单_table2").Filter = val
        Else
            ' A prefix match includes sub-departments: node "01" matches codes "01", "0103" and so
            ' on.
            val = "部门代码 like '" & e.Node.Name & "%'"
            Tables("基础档案_工作单_table2").Filter = val
        End If

    End Sub

    Public Sub AjDgbUZXU1QOTV3Ae(ByVal e As Foxtable.FormEventArgs)

        Functions.Execute("ZMQX", "招聘_人才中心_简历库_岗位管理")
    End Sub

    Public Sub AYr5UL0ffrXMUYUMA(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Vars("通用模块_传递控件接收字段") = "办事处负责人|负责人工号"
        ' The two |-separated lists give the fields the query form takes from a chosen person and
        ' the controls on this form that receive them.
        Forms("通用模块_人员信息_查询").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AGTMNi4xlPGIFi2Dj(ByVal e As Foxtable.ControlEventArgs)
        ' A Static variable keeps the last click time between calls. It starts as
        ' DateTime.MinValue, so the first click always passes the 1000 ms check.
        Static lastTimeKeepAccount As DateTime = Nothing
        Dim ts As TimeSpan = System.DateTime.Now - lastTimeKeepAccount
        ' The time is updated even when the click is ignored, so a burst of quick clicks stays
        ' ignored until a one-second pause.
        lastTimeKeepAccount = System.DateTime.Now
        If ts.TotalMilliseconds < 1000 Then


        Else
            Dim tb As Table = Tables(e.Form.Name & "_Table1")

            If tb.GetCheckedRows.Count = 0 Then
                MsgBox("请选择要确认的数据")
                Return
            End If
            Dim n As Integer = tb.GetCheckedRows.Count

            Dim answer As DialogResult = MessageBox.Show("是否确认选中的【" & n & "】条账密数据?", "确认", MessageBoxButtons.OKCancel)


            If (answer = DialogResult.OK) Then
            Else
                Return
            End If
            Dim customerId As Integer

            Forms("进度条").Open

            Dim pro As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
            ' The maximum equals the checked-row count and Value is raised before each row is
            ' processed, so the bar reaches full on the last row.
            pro.Maximum = tb.GetCheckedRows.Count
            pro.Minimum = 0
            pro.Value = 0
            For Each r As Row In tb.GetCheckedRows
                pro.Value += 1
                customerId = r.Item("id")
                ' Each checked row's id goes to the "确认用户名密码" function. Then the row's checkTime
                ' is stamped with the current time.
                Call Functions.Execute("确认用户名密码", customerId)
                r.item("checkTime") = Now

            Next
            Forms("进度条").Close
        End If


    End Sub

    Public Sub AxvzGFvK2Sqdpsmow(ByVal e As Foxtable.ControlEventArgs)
        ' This requires a current row in Table4. The status change is saved at once instead of
        ' waiting for a batch save.
        Tables(e.Form.Name & "_Table4").Current.Item("开发状态") = "待开发"
        Tables(e.Form.Name & "_Table4").Current.Save()

    End Sub

    Public Sub AmyyGLsGa7Oehs0CH(ByVal e As Foxtable.ControlEventArgs)

        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' The like pattern on the value's text keeps rows whose remaining leave starts with a
        ' minus sign, meaning negative balances.
        t.Filter = "年假剩余天数 like '-%'"
    End Sub

    Public Sub AUN5bh06kJDlq9Ym0(ByVal e As Foxtable.ControlEventArgs)
        ' A fixed name is passed through the shared parameter for the review form to read.
        Vars("窗口传递参数文本") = "李明"
        Forms("销售模块_销量上报审核").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub


    Public Sub AGnFbtbQ0gpm5Hezy(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("公告分类").text = "" Then
            MessageBox.Show("分类不可为空")
            Exit Sub
        End If
        If e.Form.Controls("公告标题").text = "" Then
            MessageBox.Show("标题不可为空")
            Exit Sub
        End If
        If e.Form.Controls("公告链接").text = "" Then
            MessageBox.Show("链接不可为空")
            Exit Sub
        End If
        ' The four checks run in order, and the first empty field stops publishing.
        If e.Form.Controls("发布日期").value Is Nothing Then
            MessageBox.Show("发布时间不可为空")
            Exit Sub
        End If
        Dim cmd As Foxtable.SQLCommand = New Foxtable.SQLCommand
        cmd.ConnectionName = "测评结果数据源"
        ' Only rows with smallid 16 to 18 are read. That is enough for AddNew to get the table's
        ' schema and for the new row to be saved to it.
        cmd.CommandText = "select  * from  cms_news where smallid>15 and smallid<19 order by addtime desc  "
        Dim dt As Foxtable.DataTable = cmd.ExecuteReader(True)
        ' The category text chooses the SMALLID: 定期公告 gives 16, 临时公告 gives 17, 调研纪要 gives 18. The
        ' other fields are identical in all three cases.
        Select Case e.Form.Controls("公告分类").text
            Case "定期公告"
                Dim row As Foxtable.DataRow = dt.AddNew()
                row.Item("bigname") = "投资者关系"
                row.Item("bigid") = 6
                row.Item("sortname") = "Contoso医药"
                row.Item("sortid") = 1
                row.Item("SMALLID") = 16
                row.Item("SMALLNAME") = e.Form.Controls("公告分类").text
                row.Item("title") = e.Form.Controls("公告标题").text
                row.Item("about") = e.Form.Controls("公告链接").text
                row.Item("addtime") = e.Form.Controls("发布日期").value
                row.Save()
            Case "临时公告"
                Dim row As Foxtable.DataRow = dt.AddNew()
                row.Item("bigname") = "投资者关系"
                row.Item("bigid") = 6
                row.Item("sortname") = "Contoso医药"
                row.Item("sortid") = 1
                row.Item("SMALLID") = 17
                row.Item("SMALLNAME") = e.Form.Controls("公告分类").text
                row.Item("title") = e.Form.Controls("公告标题").text
                row.Item("about") = e.Form.Controls("公告链接").text
                row.Item("addtime") = e.Form.Controls("发布日期").value
                row.Save()
            Case "调研纪要"
                Dim row As Foxtable.DataRow = dt.AddNew()
                row.Item("bigname") = "投资者关系"
                row.Item("bigid") = 6
                row.Item("sortname") = "Contoso医药"
                row.Item("sortid") = 1
                row.Item("SMALLID") = 18
                row.Item("SMALLNAME") = e.Form.Controls("公告分类").text
                row.Item("title") = e.Form.Controls("公告标题").text
                row.Item("about") = e.Form.Controls("公告链接").text
                row.Item("addtime") = e.Form.Controls("发布日期").value
                row.Save()
            Case Else
                MessageBox.Show("非指定的分类")
                ' An unknown category exits before the list refresh and before the form closes.
                Exit Sub
        End Select
        Dim cmd1 As Foxtable.SQLCommand = New Foxtable.SQLCommand
        cmd1.ConnectionName = "测评结果数据源"
        ' The same smallid range is queried again with Chinese aliases and bound to the
        ' investor-relations grid, so the new notice shows there newest first.
        cmd1.CommandText = "select  _Identify as 编号,smallid as 分类编号,smallName as 分类名称,title as 公告标题,about as 链接地址,addtime as 发布日期 from  cms_news where smallid>15 and smallid<19 order by addtime desc  "
        Dim dt1 As Foxtable.DataTable = cmd1.ExecuteReader(False)
        Tables("投资者关系_Table1").DataSource = dt1
        MessageBox.Show("公告已发布!")
        e.Form.Close()
    End Sub

    Public Sub AV0LKPm4zo26wvvMU(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数数字") = e.Form.Controls("id").value
        Forms("销售模块_库存卡片_添加三级分销关联").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub A2I6tuaX04I9HfdRr(ByVal e As Foxtable.ControlEventArgs)
        ' Reject discards unsaved edits to the current customer row before the form closes.
        Tables("销售模块_客户信息_Table2").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub AKnwZTJWlsQTDBdxy(ByVal e As Foxtable.ControlEventArgs)
        Dim ctr As Foxtable.WinForm.Control = e.Sender
        If TypeOf ctr Is Foxtable.WinForm.Button Then
            Static t As DateTime = Nothing
            Dim ts As TimeSpan = System.DateTime.Now - t
            t = System.DateTime.Now
            If ts.TotalMilliseconds < 1000 Then
            End If

        End If

    End Sub

    Public Sub AywN244jUs5tsfU0S(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("panel1").visible = False
    End Sub

    Public Sub AztIf6ZJnDU9thgmK(ByVal e As Foxtable.ControlEventArgs)

        ' This reloads the DataTable behind the first grid, replacing what it showed before.
        Tables(e.Form.Name & "_Table1").DataTable.Load



    End Sub

    Public Sub A7KNE3WFy4UIgOPoG(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        ' The header spec uses the same name|width| layout as the column settings in
        ' Ag8gNRqhbZWKQp6RK.
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        ' The condition limits the query form to active staff who are not sales.
        Vars("窗口传递人员字段条件") = "雇佣状态='在职' and 职员身份!='销售' "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号"
        Vars("通用模块_传递控件接收字段") = "staffId"
        Forms("通用模块_人员信息_全自定义查询").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub A7SfFzEHXsVt0sfM5(ByVal e As Foxtable.ControlEventArgs)
        Dim keyword As String = e.Sender.text
        Dim val As String
        ' Single quotes are doubled so the keyword stays inside the like literals; for example,
        ' O'Neil becomes O''Neil.
        keyword = keyword.Replace("'", "''")
        For Each kk As String In New String() {"storageName", _
            "hName", "staffName", "staffId"}
            ' val starts as Nothing, so the first pass gives " or storageName like '%kw%'", and
            ' each later pass appends another " or ..." clause.
            val = val & " or " & kk & " like '%" & keyword & "%'"
        Next
        ' Trimming the space, then "o", then "r" removes only the leading "or". The string ends in
        ' a quote, so its end is untouched. An empty keyword gives '%%', which matches every
        ' non-null value.
        val = val.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = val
    End Sub

    Public Sub AP8001vcW1PDcL0Ui(ByVal e As Foxtable.FormEventArgs)
        ' A parameter of 0 is treated as missing and the form closes. Otherwise the id is put into
        ' storageId.
        If Vars("窗口传递参数数字") = 0 Then
            MessageBox.Show("无效参数！")
            e.Form.Close()
        Else
            e.Form.Controls("storageId").Value = Vars("窗口传递参数数字")
        End If
    End Sub

    Public Sub A248Glh00C2YEKEK1(ByVal e As Foxtable.ControlEventArgs)
        Dim keyword As String = e.Sender.text
        Dim val As String
        keyword = keyword.Replace("'", "''")
        For Each kk As String In New String() {"员工姓名", _
            "员工编号"}
            val = val & " or " & kk & " like '%" & keyword & "%'"
        Next
        ' The trim stops at the first field name, because that name begins with a Chinese
        ' character rather than "o" or "r".
        val = val.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table2").Filter = val
    End Sub



End Module
