' Event handlers for Foxtable forms: loading and filtering grid tables, exporting them to Excel,
' clearing rows, filling form controls and opening other forms. Most handlers find their grid by
' the naming rule form name plus "_Table1" or "_table2", so they work on any form whose tables
' follow that rule. Data moves between forms through Vars entries that are set before the target
' form is shown or opened. Option Compare Text makes every string comparison here, such as the
' "全部" and "已归档" checks, ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Entity
Imports System
Imports System.IO
Imports System.Data
Imports System.Windows.Forms
Imports Foxtable.Web
Imports Foxtable.Web.Server

Partial Public Module UserCode

    Public Sub AK4j2MRVe8d2LkOC5(ByVal e As Foxtable.FormEventArgs) '窗体_Load

        ' Copies the current row of the fixed table into same-named controls; if that table has no
        ' current row, this load has nothing to copy.
        e.Form.Controls("类名").text = Tables("行政模块_档案管理_table3").Current("类名")
        e.Form.Controls("一类名称").text = Tables("行政模块_档案管理_table3").Current("一类名称")
        e.Form.Controls("一类编号").text = Tables("行政模块_档案管理_table3").Current("一类编号")
        e.Form.Controls("二类名称").text = Tables("行政模块_档案管理_table3").Current("二类名称")
        e.Form.Controls("二类编号").text = Tables("行政模块_档案管理_table3").Current("二类编号")

    End Sub


    Public Sub AUHk5S6XC1PPajWZh(ByVal e As Foxtable.ControlEventArgs) '导出不能修改集合
        Dim dlg As New SaveFileDialog()
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The flags add row numbers, keep cell styles and write only visible rows and columns,
            ' so the export matches what the user sees.
            Dim fs As New Foxtable.SaveExcelFlags()
            fs.RowNumber = True
            fs.CellStyle = True
            fs.VisibleOnly = True
            Foxtable.Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "医院编码", fs)
            ' Starting a process on the saved path opens the file in the program Windows links to
            ' .xls files.
            Dim p As New Foxtable.Process()
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub

    Public Sub A0zKwduCF3OYktlxT(ByVal e As Foxtable.ControlEventArgs) '清除

        Dim tnum As Integer = 0
        ' Any row marked "已归档" blocks the whole clear, so archived data is never deleted alongside
        ' the rest.
        For Each row As Foxtable.Row In Tables(e.Form.Name & "_Table1").Rows
            If row("状态") = "已归档" Then
                tnum = tnum + 1
            End If
        Next
        If tnum > 0 Then
            MessageBox.Show("当前存在已归档数据,无法执行清除操作!")
        Else
            Dim result As DialogResult = MessageBox.Show("确认删除吗?点击是将删除当前显示的所有数据!", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                ' DeleteFor uses the grid's current Filter, so only the rows on screen are
                ' removed; with an empty filter that is every loaded row. Save then writes the
                ' deletions back.
                Tables(e.Form.Name & "_Table1").DataTable.DeleteFor(Tables(e.Form.Name & "_Table1").Filter)
                Tables(e.Form.Name & "_Table1").Save()
                MessageBox.Show("已删除")

            Else
                MessageBox.Show("已取消")

            End If
        End If

    End Sub

    Public Sub Aow93le6CJE90FtXh(ByVal e As Foxtable.ControlEventArgs) '搜索_TextChanged
        ' Single quotes are doubled so typed text stays inside the literal; an empty box gives
        ' like '%%', which matches every province.
        Tables("劳资人事_市场分配_Table1").Filter = " 省份 like '%" & Replace(e.Sender.text, "'", "''") & "%' "
    End Sub

    Public Sub AE91AQyb55CxeybcS(ByVal e As Foxtable.ControlEventArgs) '清空按钮
        '设置清空事件
        e.Form.Controls("工号").text = ""
        e.Form.Controls("姓名").text = ""
        e.Form.Controls("医院").text = ""
    End Sub

    Public Sub ADFyNXWFOJ7cNgGYs(ByVal e As Foxtable.ControlEventArgs) '返回_Click

        e.Form.Close()

    End Sub

    Public Sub AqQPeZseO18Nzcb2g(ByVal e As Foxtable.ControlEventArgs) '重复点击控制_Click
        Dim btn As Foxtable.WinForm.Control = e.Sender
        If TypeOf btn Is Foxtable.WinForm.Button Then
            ' Static keeps lastClickTime between calls, so each click is measured against the
            ' previous click on any button using this handler.
            Static lastClickTime As DateTime
            Dim elapsed As TimeSpan = DateTime.Now - lastClickTime
            lastClickTime = DateTime.Now
            ' A second click within 1000 ms of the first leaves the handler early.
            If elapsed.TotalMilliseconds < 1000 Then
                Exit Sub
            End If
        End If
    End Sub

    Public Sub A1TUhPIkFx2OQgQx3(ByVal e As Foxtable.ControlEventArgs) '导出不能修改集合
        Dim dlg As New SaveFileDialog()
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim fs As New Foxtable.SaveExcelFlags()
            fs.RowNumber = True
            fs.CellStyle = True
            fs.VisibleOnly = True
            ' Same export as the handler above, except the worksheet is named "Sheet1".
            Foxtable.Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", fs)
            Dim p As New Foxtable.Process()
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub

    Public Sub AKVvISlKiWoYhnyRU(ByVal e As Foxtable.ControlEventArgs) '新增公司社保公积金基数
        Functions.Execute("打开窗口通用方法", "薪资模块_公司社保公积金基数管理", 1)
    End Sub

    Public Sub AlzIfZrvzo5LSdcR7(ByVal e As Foxtable.ControlEventArgs) '任务分配
        ' The target selector reads these entries when it opens, so all of them must be set before
        ' Show.
        Vars.Var("窗口传递人员字段") = "员工编号,员工姓名"
        Vars.Var("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars.Var("窗口传递人员字段条件") = " 职员身份='非销售' and 雇佣状态='在职' and 部门分组='销售协调部' "
        Vars.Var("通用模块_传递窗口名称") = e.Form.Name
        Vars.Var("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        ' Source fields and receiving controls pair by position: 员工编号 goes to xtStaffId and 员工姓名
        ' to xtStaffName.
        Vars.Var("通用模块_传递控件接收字段") = "xtStaffId|xtStaffName"
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub

    Public Sub AL33FUr086pPyvQAr(ByVal e As Foxtable.ControlEventArgs) '专利提醒
        Forms("证券模块_专利数据_提醒列表").Show()
    End Sub

    Public Sub AxCdeCrXWQs5TcBcr(ByVal e As Foxtable.ControlEventArgs) '返回_Click

        e.Form.Close()

    End Sub

    Public Sub AS28QzuS8GMBJZ3bz(ByVal e As Foxtable.ControlEventArgs) '搜索_TextChanged
        Dim searchText As String = Replace(e.Form.Controls("a").text, "'", "''")
        Dim fiterString As String
        Dim containFields As String() = {"no", "remarks"}
        Dim filters As New List(Of String)()
        ' An empty box sets an empty filter, which shows all rows.
        If (searchText = "") Then
            fiterString = ""

        Else


            For Each field As String In containFields

                filters.Add(field & " Like '%" & searchText & "%'")
            Next
            ' Typing ab gives "no Like '%ab%' OR remarks Like '%ab%'", so a match in either column
            ' keeps the row.
            fiterString = String.Join(" OR ", filters.ToArray())


        End If


        Tables(e.Form.Name & "_Table1").Filter = fiterString

    End Sub

    Public Sub AMoDN9aOci88ioORh(ByVal e As Foxtable.ControlEventArgs) '甲方类别_TextChanged

        If e.Form.Controls("甲方类别").text = "上海分公司" Then
            e.Form.Controls("单位名称").text = "示例实业集团上海分部"
            e.Form.Controls("法定代表人").text = "李明"
            ' The numeric postal code becomes the control's text through implicit conversion.
            e.Form.Controls("单位邮政编码").text = 100001
            e.Form.Controls("单位地址").text = "示例市示例区示例路1号"
        Else
            e.Form.Controls("单位名称").text = "示例实业集团"
            e.Form.Controls("法定代表人").text = "李明"
            e.Form.Controls("单位邮政编码").text = 100000
            e.Form.Controls("单位地址").text = "示例省示例市示例路2号"
        End If

    End Sub

    Public Sub Ai42aY2U2UalPQacH(ByVal e As Foxtable.ControlEventArgs) '统计
        Forms("统计图").Open()


    End Sub

    Public Sub A9dgI1UkzA6dY7Jjw(ByVal e As Foxtable.ControlEventArgs) '搜索_Click
        Dim keyword As String = Replace(CStr(e.Form.Controls("textbox1").text), "'", "''")
        ' LoadFilter limits what Load fetches from the data source, so the search matches all
        ' stored rows, not only the ones already loaded, in any of three columns.
        Tables(e.Form.Name & "_table2").DataTable.LoadFilter = "  省份  like '%" & keyword & "%'  or 城市  like '%" & keyword & "%' or 终端医院名称  like '%" & keyword & "%'    "
        Tables(e.Form.Name & "_table2").DataTable.LoadOrder = "终端医院名称 Desc"
        Tables(e.Form.Name & "_table2").DataTable.Load()
    End Sub

    Public Sub AkS4SPzLOGKseu1VM(ByVal e As Foxtable.FormEventArgs) '窗体_Load
        ' The current row gets white text on black so it stands out in list mode.
        Tables("内勤模块_费用管理_table1").DataTable.SysStyles("CurrentRow").BackColor = Color.Black
        Tables("内勤模块_费用管理_table1").DataTable.SysStyles("CurrentRow").ForeColor = Color.White
        Tables("内勤模块_费用管理_table1").ListMode = True
    End Sub

    Public Sub AZOXR72CWiGSJ3Tsq(ByVal e As Foxtable.FormEventArgs) '窗体_AfterLoad
        '修改表头
        Dim cols As String() = New String(28) {"sEdit", "sAssetName", "sAssetNum", "sCardNum", "sDeptNames", "sDeptNum", "sStyle", "sSite", "sKeeper", "dblValueAndTax", "dStartdate", "sUnit", "sNum", "cMakerName", "cVenName", "sRemark", "sCompanyName", "sDeviceNum", "sFirstDutyName", "createTime", "sState", "sSiteId", "sProductNum", "sProduceDate", "sPower", "isIdle", "isUseful", "lastConfirmTime", "isLabeled"}
        Dim caps As String() = New String(28) {"操作", "固定资产名称", "固定资产编号", "卡片编号", "用友归属部门", "部门编号", "型号", "存放位置详情", "保管人", "原值", "开始日期", "单位", "数量", "制造商", "供应商", "备注", "归属公司", "设备编号", "使用责任人", "录入日期", "状态", "存放位置", "出厂编号", "生产日期", "功率", "状态_是否闲置", "状态_使用状态", "状态_确认时间", "状态_标签情况"}

        For i As Integer = 0 To cols.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(cols(i)).Caption = caps(i)

        Next

        ' Called once after all captions are set so the header is rebuilt from the new captions.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()

    End Sub

    Public Sub AmRCHK8QXvzI7IWvw(ByVal e As Foxtable.ControlEventArgs) '新增申请
        Forms("G销售协调_W费用管理_模板新增").Open() '打开窗体()
    End Sub

    Public Sub ANyXCZh8eq4C5Smst(ByVal e As Foxtable.ControlEventArgs) '编辑办事处
        ' The current row's _identify is put in Vars before Open so the edit form has it when it
        ' opens.
        Vars.Var("通用模块_传递主数据编号") = Tables("内勤模块_办事处管理_table1").Current("_identify")
        Forms("内勤模块_办事处管理_编辑办事处").Open() '打开窗体()
    End Sub

    Public Sub AG9LDujlEx3LDP6Yw(ByVal e As Foxtable.ControlEventArgs) '返回_Click

        e.Form.Close()

    End Sub

    Public Sub AiVsLG5NEYKPs1QQx(ByVal e As Foxtable.ControlEventArgs) '查询_Click

        ' Clicking button5 from code reuses that button's query handler instead of repeating its
        ' logic.
        e.Form.Controls("button5").performClick '查询

    End Sub

    Public Sub Aa8MMi24KFxpR5a3F(ByVal e As Foxtable.FormEventArgs) '窗体_Load


        ' The passed text has the form operation|id; "编辑|12" gives operation 编辑 and id 12. Only
        ' the edit case reads the id, so other operations need no bar.
        Dim operation As String = Vars.Var("窗口传递参数文本").split("|")(0)


        e.Form.Controls("操作").text = operation

        If operation = "编辑" Then
            Dim id As Integer = Vars.Var("窗口传递参数文本").split("|")(1)
            e.Form.Controls("id").value = id


        End If


    End Sub

    Public Sub AIJw4EM3ZgPwiSFVE(ByVal e As Foxtable.ControlEventArgs) '导入入口暂时关闭
        MessageBox.Show("首次导入由管理员导入")
    End Sub

    Public Sub AAZvbQymuwjS53RFZ(ByVal e As Foxtable.ControlEventArgs) '新增员工
        ' The form opens only when this function returns True; otherwise the user gets a
        ' no-permission message.
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_人员信息编辑") Then
            Forms("劳资模块_人员档案_新增员工new").Show()
        Else
            MessageBox.Show("您好,您没有权限")

        End If
    End Sub

    Public Sub Av2dJrnZ0sunI9jjo(ByVal e As Foxtable.ControlEventArgs) '试用期限_TextChanged
        ' Both the start date and the term must be filled before the end date can be worked out.
        If e.Form.Controls("合同开始日期").text <> "" And e.Form.Controls("试用期限").text <> "" Then
            Dim dhtksrq As DateTime = e.Form.Controls("合同开始日期").text

            ' The term text becomes a whole number of months: a start date D with term 3 gives
            ' D.AddMonths(3).
            e.Form.Controls("试用到期日期").Text = dhtksrq.AddMonths(e.Form.Controls("试用期限").text)
        End If
    End Sub

    Public Sub AjPJfUSVrMymyRqf8(ByVal e As Foxtable.ControlEventArgs) '导入_Click
        MsgBox("导入入口暂时关闭")
    End Sub

    Public Sub Ay5wlUCdAmSLMwgJm(ByVal e As Foxtable.ControlEventArgs) '查询_Click

        Tables(e.Form.Name & "_Table1").DataTable.Load()


    End Sub

    Public Sub AN5eW1hvK4occp7f6(ByVal e As Foxtable.ControlEventArgs) '年份_Locating
        Dim year As Integer = Now.Year '获取当前年份
        Dim s As String = year
        ' Four steps after the current year give five choices; for a year Y the list reads
        ' Y|Y-1|Y-2|Y-3|Y-4.
        For i As Integer = 1 To 4 '循环5-1次
            s = s & "|" & (year - i) '前4年
        Next

        e.Sender.ComboList = s
    End Sub

    Public Sub AHZU6ukLZkfnN6Jyz(ByVal e As Foxtable.ControlEventArgs) '返回_Click

        e.Form.Close()

    End Sub

    Public Sub ArrbGBzZ8C4yIviW3(ByVal e As Foxtable.ControlEventArgs) '查询_Click
        Dim searchText As String = e.Form.Controls("TextBox1").text
        ' Quotes are doubled and [ ] * % are bracketed, so they match literally, not as wildcards.
        searchText = EscapeLikeFilterText(searchText)
        Dim fiterString As String
        Dim containFields As String() = {"cInvName", "cInvStd", "alias", "CAS"}
        Dim filters As String

        For Each field As String In containFields

            ' Every term starts with " or ", so the joined string begins with an extra "or".
            filters = filters & " or " & field & " like '%" & searchText & "%'"
        Next

        ' Trim drops the outer spaces, Trim("o") and Trim("r") then strip the leading "or",
        ' leaving " cInvName like ... or CAS like '%x%'". The end is a quote, so nothing is cut
        ' there.
        fiterString = filters.Trim().Trim("o"c).Trim("r"c)

        Dim shopName As String = e.Form.Controls("wName").text
        Dim shopFilter As String

        ' For "全部" shopFilter stays Nothing, which & treats as an empty string, so only the text
        ' condition applies.
        If (shopName = "全部") Then

        Else
            shopFilter = " and wName = '" & shopName & "'"
        End If

        ' The brackets keep the OR terms together so the shop condition applies to all of them.
        Tables(e.Form.Name & "_Table1").Filter = "(" & fiterString & ")" & shopFilter

    End Sub

    Public Sub ApeV9RbAy2eFL9ESP(ByVal e As Foxtable.ControlEventArgs) '查询_Click

        ' Captions are set before the combo lists are built from the table.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")


        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' "全部" is put first so users can pick no company or warehouse limit; the other entries are
        ' the distinct values in the loaded data.
        e.Form.Controls("CompanyName").combolist = "全部|" & t.DataTable.GetComboListString("companyName", "", "")
        e.Form.Controls("cWhName").combolist = "全部|" & t.DataTable.GetComboListString("cWhName", "", "")  '控件绑定数据集

    End Sub

    Public Sub Awe9d16SCFiu0fDG9(ByVal e As Foxtable.ControlEventArgs) '小计行
        Dim t As Table = Tables("医易网销量_Table1")
        '判断列名 只有管理员可以使用小计行按钮
        If t.Cols.Contains("drug_shop") Then '有列，执行后续代码

        Else '没列，给出提示，阻止后续代码的执行


            MsgBox("请选择管理员视图") '给出提示
            Exit Sub '阻止后续代码的执行

        End If
        '清除现有的分组选项,必需先取出对象清空，重新赋值
        t.SubtotalGroups.Clear()

        '设置选项
        t.GroupAboveData = True
        t.TreeVisible = True
        t.SpillNode = True


        '添加分组
        Dim g2 As SubtotalGroup = New SubtotalGroup()
        ' Each drug_shop group gets a row counting the listed columns; {0} in the caption is
        ' replaced by the group's value.
        g2.Aggregate = Foxtable.AggregateEnum.Count
        g2.GroupOn = "drug_shop"
        g2.TotalOn = "changdi_1,changdi_2,changdi_3,changdi_4,changdi_5,sum_money"
        g2.Caption = "{0} 小计"
        t.SubtotalGroups.Add(g2)
        '生成
        t.Subtotal()


    End Sub
End Module
