' Event handlers for a set of Foxtable forms. They open other forms, load, filter and sort each
' form's "_Table1" grid, export to Excel or Word and open the result, and fill controls. Several
' handlers hand values to the form they open through the shared Vars collection, which that form
' is expected to read when it opens. Text searches build filter strings by doubling single quotes
' and joining "like '%…%'" clauses. Some buttons click other controls so they can reuse those
' controls' handlers.
Option Compare Text
Imports System
Imports System.Data
Imports Foxtable
Imports Foxtable.Controls
Imports Foxtable.Entity
Imports Foxtable.Lib
Imports Foxtable.WinForm
Imports System.Data.OleDb
Imports System.IO
Imports C1.C1Excel
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports belrilin.Public
Imports System.Web
Imports System.Security.Cryptography

Partial Public Module UserCode

#Region "录单表单"
    Sub ALLJtogxM5eO7R5ey(ByVal e As Foxtable.ControlEventArgs) '打开抽查窗口

        Forms("考勤抽查_新增抽查人员").Show()

    End Sub


    Sub AdT4ywe7GLrnePIZ4(ByVal e As Foxtable.ControlEventArgs) '进出存上传模板

        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        dlg.FileName = "进出存上传模板"

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Overwrites any existing file at the chosen path with the bundled template, then
            ' opens the copy with the program registered for .xls.
            FileSys.CopyFile(ProjectPath & "Attachments\进出存上传模板.xls", dlg.FileName, True)
            Dim p As New Process
            p.File = dlg.FileName
            p.Start()
        End If

    End Sub
    Sub Ab0sFYaHw5KLAkvbe(ByVal e As Foxtable.ControlEventArgs) '协调专员保存点击

        e.Form.Controls("协调专员保存2").performClick()

    End Sub
    Sub A6tmBisEHzL7vHgtf(ByVal e As Foxtable.ControlEventArgs) '装载事件

        Dim tbl As Table = Tables(e.Form.Name & "_Table1")

        ' Aliases a and b refer to joined sources in the table's load query; only pending records
        ' of employed staff are fetched, then sorted newest first.
        tbl.DataTable.LoadFilter = " b.雇佣状态 = '在职' and a.status = '待审核'"

        tbl.DataTable.Load()


        tbl.Sort = "createTime desc"

    End Sub
    Sub AOkeFpKuVMOVShzjA(ByVal e As Foxtable.ControlEventArgs) '放弃按钮点击

        ' Discards unsaved edits on the current row before closing, so cancelling leaves no
        ' half-entered record behind.
        Tables("直销系统_快递管理").Current.Reject()

        e.Form.Close()

    End Sub
    Sub A4kSNgqNSSpCgNJIT(ByVal e As Foxtable.ControlEventArgs) '聚焦

        e.Sender.ShowToolTip("例:XX银行XX省XX市分行XX支行")

    End Sub


    Sub AqEZDYm5cd1VbOjz5(ByVal e As Foxtable.ControlEventArgs) '失焦

        e.Sender.hideToolTip()

    End Sub
    Sub AgUBhzLMhH5NpqJeR(ByVal e As Foxtable.ControlEventArgs) '选择人员按钮

        Vars("G通用模块_窗口名称") = "G销售协调_W费用管理_新增"
        ' Source and receive field lists pair up by position, so both must keep the same order and
        ' count; the source's 省份 lands in the receiver's 区域.
        Vars("G通用模块_来源字段") = "劳动合同初签日期|员工编号|员工姓名|上级编号|上级姓名|省份|城市|入职日期|劳动合同类型|雇佣状态|人员类别|是否加入黑名单|是否签订租车协议|内勤特殊费用说明"
        Vars("G通用模块_接收字段") = "劳动合同初签日期|员工编号|员工姓名|上级编号|上级姓名|区域|城市|入职日期|劳动合同类型|雇佣状态|人员类别|是否加入黑名单|是否签订租车协议|内勤特殊费用说明"
        Forms("G通用模块_人员选择").Open()


    End Sub


#End Region

    Sub AaV8276fdAnTnywuz(ByVal e As Foxtable.FormEventArgs) '弹窗打开赋值

        ' Copies the number another handler left in Vars before this form opened.
        e.Form.Controls("id").value = Vars("窗口传递参数数字")
    End Sub

#Region "流程方面"
    Sub AQFub5PkEgYogmq5K(ByVal e As Foxtable.ControlEventArgs) '生成在职证明
        Dim filePath, destinationFile As String
        filePath = ProjectPath & "Attachments\在职证明模板.doc"
        ' The output name comes from the grid's current row, so a row must be selected before this
        ' runs.
        destinationFile = ProjectPath & "Reports\在职证明_" & Tables("劳资模块_人员档案_员工管理_Table1").Current("员工姓名") & ".doc"
        Dim r As New WordReport(Tables("劳资模块_人员档案_员工管理_Table1"), filePath, destinationFile)
        ' Build fills the Word template from the table first; the date placeholder is replaced
        ' afterwards on the built document.
        r.Build()
        '替换今日日期
        r.Replace("*今日日期*", Format(Date.Today, "yyyy年MM月dd日"))

        r.Show()
    End Sub


#End Region


#Region "隐藏档案库"
    Sub AObQFL67w86ADUpla(ByVal e As Foxtable.ControlEventArgs) '文本值改变

        Dim t As Table = Tables(e.Form.Controls("tableName").text)
        Dim s As String = e.Sender.text
        Dim fieldCondition As WinForm.ComboBox = e.Form.Controls("fieldCondition")
        ' Numeric and date columns get comparison operators, and string columns get
        ' equals/contains. Other column types keep the previous list.
        If t.Cols(s).IsNumeric Or t.Cols(s).IsDate Then
            fieldCondition.ComboList = "大于|大于等于|等于|小于等于|小于"

        ElseIf t.Cols(s).IsString Then
            fieldCondition.ComboList = "等于|包含"

        End If
        ' Clears the chosen operator so one picked for the previous column is not kept.
        fieldCondition.text = ""
    End Sub

#End Region    '设置筛选条件修改值
#Region "考勤表单开发"
    Sub Ax9kygeAbuVgqCOEv(ByVal e As Foxtable.FormEventArgs) '装入

        Dim sysyear, sysmonth As Integer
        '获取当前考勤上个月年、月
        sysyear = (Now.AddDays(-17)).Year
        sysmonth = (Now.AddDays(-17)).Month
        '获取表单名称赋值及根据条件对table1装载筛选条件，装载table1
        e.Form.Text = CStr(sysyear) & "年" & CStr(sysmonth) & "月薪资"
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.belongedYear = '" & sysyear & "' and a.belongedMonth = '" & sysmonth & "'"
        Tables(e.Form.Name & "_Table1").DataTable.Load()



        '设置表头高度 
        Tables(e.Form.Name & "_Table1").SetHeaderRowHeight(60)

        '排序
        Tables(e.Form.Name & "_Table1").Sort = "员工编号"
        '显示应到勤天数
        e.Form.Controls("应出勤天数").value = Functions.Execute("工作日天数计算", New DateTime(sysyear, sysmonth, 1), New DateTime(sysyear, sysmonth, DateTime.DaysInMonth(sysyear, sysmonth)))
        '显示年月
        e.Form.Controls("Label1").text = CStr(sysyear) & "年" & CStr(sysmonth) & "月共" & e.Form.Controls("应出勤天数").value & "个工作日"
        '添加用户自定义样式

        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("新入职", System.Drawing.Color.Lime, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("离职", System.Drawing.Color.Red, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("离职结算", System.Drawing.Color.Red, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("入离职", System.Drawing.Color.Red, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("假期", System.Drawing.Color.Orange, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("产假", System.Drawing.Color.Yellow, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("暂缓", System.Drawing.Color.Red, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("不满勤", System.Drawing.Color.Orange, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("超勤", System.Drawing.Color.Yellow, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("可双击", System.Drawing.Color.Orange, System.Drawing.Color.Black)

    End Sub
    Sub A4EOxiSGsCY0XCNQb(ByVal e As Foxtable.ControlEventArgs) '全选按钮单击

        ' Reloads the grid with only the employee numbers listed in Vars, then disables Button9 so
        ' the load is not repeated.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " [员工编号] In (" & Vars("直接下属工号数组") & ")       "
        Tables(e.Form.Name & "_table1").DataTable.Load()
        e.Form.Controls("Button9").Enabled = False

    End Sub
    Sub A7YLyoPtO0zZ48vGy(ByVal e As Foxtable.FormEventArgs) '打开赋值

        e.Form.Controls("窗口传递参数").value = Vars("窗口传递参数")

    End Sub
#End Region

#Region "全局搜索"
    Sub Alu0go1HOrfV8WkT0(ByVal e As Foxtable.ControlEventArgs) '全局搜索按钮

        If e.Sender.Text <> "" Then

            ' Doubling single quotes keeps a name such as O'Neil inside the SQL literal.
            Dim searchKey As String = Replace(e.Sender.Text, "'", "''")
            Tables(e.Form.Name & "_Table1").Filter = "staffId like '%" & searchKey & "%'" & _
                                " or staffName like '%" & searchKey & "%'" & _
                                " or function like '%" & searchKey & "%'" & _
                                " or permission like '%" & searchKey & "%'" & _
                                " or createStaffId like '%" & searchKey & "%'"
            Exit Sub

        End If


        ' An empty search box resets the filter to a condition true for every row.
        Tables(e.Form.Name & "_Table1").Filter = "1=1"

    End Sub
    Sub Aboz52wQEtWkcxVXm(ByVal e As Foxtable.ControlEventArgs) '全局搜索文本改变

        Dim searchKeys As String = e.Sender.text
        searchKeys = Replace(searchKeys, "'", "''")
        Dim filterSql As String
        For Each item In {"thirdSalor"}
            filterSql += " or " & item & " like '%" & searchKeys & "%'"


        Next

        ' Strips the leading " or " through successive trims: "or x like…" loses its 'o', then its
        ' 'r', which leaves " x like…". The first column name must not start with o or r.
        filterSql = filterSql.Trim().Trim("o"c).Trim("r"c)

        Tables(e.Form.Name & "_Table1").Filter = filterSql
    End Sub

#End Region

    Sub Ab2MgMk9IQsJM6hRk(ByVal e As Foxtable.ControlEventArgs) '简历筛选

        Forms("V招聘模块_简历筛选").Open()
    End Sub

    Sub Ac9bYCeLxS4Jxj1Nj(ByVal e As Foxtable.FormEventArgs) '装载事件

        With Tables(e.Form.Name & "_Table2")
            ' The certification date is compared against a literal date string.
            .Filter = "position = '科室助理' and certification_time > '2017-01-01'"
            .Sort = "id desc"
        End With

    End Sub

    Sub AiCzY8f4PQg78wNG3(ByVal e As Foxtable.ControlEventArgs) '上一个图片

        e.Form.Controls("page").Value = e.Form.Controls("page").Value - 1


    End Sub

    Sub AFN3WIHfosRlDvX8x(ByVal e As Foxtable.TreeViewEventArgs) '单击checkbox事件

        Dim onenode As WinForm.TreeNode = e.Node

        ' Every descendant, and each descendant's parent, takes the clicked node's checked state,
        ' so a whole branch toggles together.
        For Each node In onenode.AllNodes
            node.Checked = onenode.Checked
            node.ParentNode.Checked = onenode.checked

        Next


    End Sub

    Sub ADyNLWmHxgClODbZd(ByVal e As Foxtable.TreeViewEventArgs) '获取checkbox选中节点信息


        Dim str As String
        For Each node In e.Node.AllNodes

            ' Propagates the clicked node's state to its subtree before the checked names are
            ' gathered.
            node.Checked = e.Node.Checked

        Next

        Dim treeview1 As WinForm.TreeView = e.Form.Controls("TreeView1")
        For Each node2 In treeview1.AllNodes
            If node2.Checked = True Then
                ' str starts as Nothing, so the text begins with a line break. With A and C
                ' checked it becomes vbCrLf & "A" & vbCrLf & "C".
                str = str & vbCrLf & node2.Name
            End If
        Next

        e.Form.Controls("权限").text = str

    End Sub
    Sub APnQqeomRbGlRRu3f(ByVal e As Foxtable.ControlEventArgs) '新增

        Forms("薪资模块_补贴管理_新增").Show()

    End Sub

    Sub AQJKwmL9xFGObd0qT(ByVal e As Foxtable.ControlEventArgs) '显示所有


        ' A blank filter string places no condition on the loaded rows.
        Tables(e.Form.Name & "_Table1").Filter = " "


    End Sub
    Sub Aacu546HEFm3OzKIg(ByVal e As Foxtable.ControlEventArgs) '同步个人信息按钮

        ' Syncs personal info for the current pay year and month, then clicks button03 so its
        ' handler runs after the sync.
        Dim ThisYearMonth As Date = Functions.Execute("返回当前薪资年月")
        Functions.Execute("同步个人信息", ThisYearMonth.Year, ThisYearMonth.Month)

        e.Form.Controls("button03").performClick()
    End Sub

    Sub A0ewxIP3TY1Xbja4h(ByVal e As Foxtable.ControlEventArgs) '选择框

        Vars("通用模块_传递窗口名称") = "劳资模块_人员档案_编辑员工"
        Vars("通用模块_传递数据来源字段") = "工资部门"
        Vars("通用模块_传递控件接收字段") = "工资部门"
        Forms("通用模块_工资组织架构_选择").Open()

    End Sub

    Sub AAEcvVJZToekmWlWa(ByVal e As Foxtable.ControlEventArgs) '全局搜索改变

        Dim searchKeys As String = e.Sender.text
        searchKeys = Replace(searchKeys, "'", "''")
        Dim filterSql As String
        For Each item In {"counterBankNum", "counterName", "remarks"}
            filterSql += " or " & item & " like '%" & searchKeys & "%'"


        Next

        filterSql = filterSql.Trim().Trim("o"c).Trim("r"c)

        Tables(e.Form.Name & "_Table1").Filter = filterSql
    End Sub

    Sub AqtTjYnLk7HeffazJ(ByVal e As Foxtable.ControlEventArgs) '导入收件人信息
        Forms("丝铠订单_导入收件人信息").Show()
    End Sub

    Sub A1PHq9xYjLskp1iBW(ByVal e As Foxtable.ControlEventArgs) '取消

        e.Form.Close()

    End Sub

    Sub AEHArqBVPm6CObP0k(ByVal e As Foxtable.ControlEventArgs) '获取二维网址

        ' Opens a fixed share-preview address in the system's default handler.
        Dim qrurl As String = "https://erp.company.example/portal-pc-pro/nologin/ShareFilePreview?id=5225&shareToken=YOUR_SHARE_TOKEN"
        Dim p As New Process
        p.File = qrurl
        p.Start()
    End Sub

    Sub AtE8PKHcpuV4wi2vp(ByVal e As Foxtable.ControlEventArgs) '新增返利按钮

        ' Passing any one of the three permission checks is enough; otherwise the user is told and
        ' nothing opens.
        If Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") _
            Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") _
            Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_协调主管") _
            Then

        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        ' When this function returns True, the form is not opened.
        If Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If
        Forms("商务模块_流向管理新_返利管理").Show()

    End Sub
    Sub AGYjYPBvfuBU4nU6b(ByVal e As Foxtable.ControlEventArgs) '放大查看

        e.Form.Controls("归零").performClick()

    End Sub

    Sub ArcJHzWaVd6FnFD0y(ByVal e As Foxtable.FormEventArgs) '装载
        e.Form.Controls("receiveDate").value = Now().Date
    End Sub

    Sub ApCkpleRcYIXP8YfY(ByVal e As Foxtable.ControlEventArgs) '取消按钮

        e.Form.Close()

    End Sub

    Sub ApcbCnvk8SvBQ7vrp(ByVal e As Foxtable.ControlEventArgs) '数据列权限
        ' Passes the form name and its table name to the next window as "form|table".
        Vars("窗口传递参数") = e.Form.Name & "|" & e.Form.Name & "_Table1"
        Dim old_str As String = ""
        Dim not_allow_cols As String = "权限|密码"
        For Each col As DataCol In Tables(e.Form.Name & "_Table1").DataTable.DataCols
            ' Contains tests for a substring of "权限|密码", so a column named 权限 or 密码 is left out of
            ' the list.
            If not_allow_cols.Contains(col.Name) Then
                Continue For
            End If
            ' Each kept name ends with "|", so the list has a trailing separator.
            old_str = old_str & col.Name & "|"
        Next
        Vars("数据列") = old_str
        Forms("通用窗口显示").Open()
    End Sub
    Sub AOc7Ym4iPsRPZCPsG(ByVal e As Foxtable.ControlEventArgs) '滑块值改变

        If Not DataTables.Contains("ZM_基础档案_邮件模版") Then
            DataTables.Load("ZM_基础档案_邮件模版")
        End If
        With Tables("ZM_基础档案_邮件模版")
            ' Find returns the row index of the first match in column 分类, or -1. The cursor moves
            ' only on a match, and Vars("r") carries -1 when nothing is found.
            Dim r As Int32 = .Find("协作系统密码重置", 0, "分类")
            If r > -1 Then
                .Position = r
            End If
            Vars("r") = r
        End With
        Vars("编辑权限") = "是"
        Forms("通用邮件模板").Open()

    End Sub
    Sub AK6UlVghppunI9bte(ByVal e As Foxtable.ControlEventArgs) '导出按钮单击

        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            ' Rows are numbered, cell styles kept and hidden columns skipped, then the saved file
            ' is opened with its associated program.
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "官网简历导出", flags)

            Dim p As New Process
            p.File = dlg.FileName
            p.Start()
        End If

    End Sub

    Sub AJDpRSPkXghjtu2Cn(ByVal e As Foxtable.ControlEventArgs) '取消按钮
        e.Form.Close()
    End Sub

    Sub AYgNVaawX45lJUPje(ByVal e As Foxtable.ControlEventArgs) '放大查看

        e.Form.Controls("归零").performClick()

    End Sub

End Module
