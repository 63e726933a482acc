' Event handlers for Foxtable forms, grouped in one region per form. Most handlers find their
' table by joining the form name with a suffix such as "_Table1", then set a Filter or LoadFilter
' and reload it, or open another form. Some hand values to other forms through the shared Vars
' collection, which the caller must fill before the target form opens. Others reuse existing
' handlers by calling PerformClick on named buttons, or call named Functions.Execute routines.
' Option Compare Text makes the string comparisons in this module, such as the status checks,
' case-insensitive.
Option Compare Text
Imports Foxtable
Imports System.IO
Imports System.Data.OleDb
Imports System.Net.Mail
Imports system.Net
Imports C1.Win.C1Command
Imports C1.Win
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Microsoft.Office.Interop.Excel

Partial Public Module UserCode

#Region "商务模块_流向管理新_流向数据模块的代码"

    ''' <summary>
    ''' Builds a tree of sum subtotals over the same eight quantity and money columns at four levels
    ''' plus a grand total. The sort set before Subtotal puts drugType first and secondSalor last,
    ''' so each group's rows sit together and the groups nest in that order. Finally it shows
    ''' label4.
    ''' </summary>
    Public Sub ACw77wGWcfh5IoMwx(ByVal e As Foxtable.ControlEventArgs)
        '函数作用设置小计、树状表、选中合并单元格

        With Tables.Find(e.Form.Name & "_Table1")
            ' Clearing first stops repeated clicks from stacking duplicate subtotal groups on the
            ' table.
            .SubtotalGroups.Clear()
            .GroupAboveData = True
            .TreeVisible = True
            .SpillNode = True
            Dim sg1 As New SubtotalGroup
            sg1.Aggregate = AggregateEnum.Sum
            sg1.GroupOn = "secondSalor"

            sg1.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            sg1.Caption = "{0} 小计"
            .SubtotalGroups.Add(sg1)

            Dim sg2 As New SubtotalGroup

            sg2.Aggregate = AggregateEnum.Sum
            sg2.GroupOn = "firstSalor"

            sg2.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            sg2.Caption = "{0} 小计"
            .SubtotalGroups.Add(sg2)

            Dim sg3 As New SubtotalGroup

            sg3.Aggregate = AggregateEnum.Sum
            sg3.GroupOn = "province"

            sg3.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            sg3.Caption = "{0} 小计"
            .SubtotalGroups.Add(sg3)

            Dim sg4 As New SubtotalGroup
            sg4.Aggregate = AggregateEnum.Sum
            sg4.GroupOn = "drugType"

            sg4.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            sg4.Caption = "{0} 小计"
            .SubtotalGroups.Add(sg4)


            ' GroupOn "*" treats all rows as one group, which gives the single grand-total row
            ' captioned 总计.
            Dim sg As New SubtotalGroup
            sg.Aggregate = AggregateEnum.Sum
            sg.GroupOn = "*"
            sg.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            sg.Caption = "总计"
            .SubtotalGroups.Add(sg)

            ' The sort must follow the group hierarchy, or rows of one group would be split and
            ' get several partial subtotals.
            .Sort = "drugType,province,firstSalor,secondSalor,moneyTotal asc"
            ' Subtotal runs last, after every group and the sort are in place.
            .Subtotal()

            e.Form.Controls("label4").visible = True
        End With
    End Sub
#End Region

#Region "劳资模块_特殊销售再离职模块的代码"

    ''' <summary>
    ''' Passes the selected row's employee number and its _Identify key through Vars, then shows the
    ''' upload form, which reads them.
    ''' </summary>
    Public Sub AfUkmbTMMeHCcfOOl(ByVal e As Foxtable.ControlEventArgs)
        '函数作用上传文件按钮事件
        Vars("窗口传递参数文本") = Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("工号")
        Vars("窗口传递参数数字") = Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("_Identify")
        Forms("G劳资模块_特殊销售再离职流程表_文件上传").Show()
    End Sub

#End Region

#Region "劳资模块_上传客户信息的代码"


    ''' <summary>
    ''' Matches the query text anywhere in name, mailbox or employee number. Single quotes are
    ''' doubled, so typing O'Neil becomes Like '%O''Neil%' and does not end the string literal
    ''' early.
    ''' </summary>
    Public Sub AbS6sWMEYD4wvXiBy(ByVal e As Foxtable.ControlEventArgs)
        '函数作用根据文本框的值进行筛选
        Tables.Item(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  公司邮箱  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%' or  员工编号  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'    "
    End Sub

#End Region

#Region "客户及销售员信息的代码"

    ''' <summary>
    ''' Exports only the visible rows of the form's table to an .xls file, with row numbers and cell
    ''' styles, then opens that file with the program the system associates with it. Cancelling the
    ''' dialog does nothing.
    ''' </summary>
    Public Sub Aa5jVwjpVDrb5Z6QJ(ByVal e As Foxtable.ControlEventArgs)
        '函数作用打印功能，用于打印当前表
        Dim ff As New Windows.Forms.SaveFileDialog
        ff.Filter = "Excel文件|*.xls"
        If ff.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim fx As New Foxtable.SaveExcelFlags
            fx.RowNumber = True
            fx.CellStyle = True
            fx.VisibleOnly = True
            tables.item(e.Form.Name & "_Table1").SaveExcel(ff.FileName, "Sheet1", fx)
            Dim fp As New Foxtable.Process
            fp.File = ff.FileName
            fp.Start()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the table from its data source with whatever LoadFilter it already has.
    ''' </summary>
    Public Sub AA04y7jKFj1IW71Yy(ByVal e As Foxtable.ControlEventArgs)
        '函数作用刷新本页面销售员信息表
        Tables.Item(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

#End Region

#Region "商务模块_客户管理_新增客户的代码"

    ''' <summary>
    ''' Deletes the selected row of the new-customer table and does nothing when no row is selected.
    ''' </summary>
    Public Sub AzQBNTMvwq3XIx3PU(ByVal e As Foxtable.ControlEventArgs)
        '函数作用删除信息的函数
        If tables.item("商务模块_客户管理_新增客户_Table1").Current IsNot Nothing Then
            tables.item("商务模块_客户管理_新增客户_Table1").Current.Delete()
        End If
    End Sub

#End Region

#Region "事件：员工花名册框架的代码"


    ''' <summary>
    ''' Copies the control's typed text into its Value, so text not picked from the list is still
    ''' stored.
    ''' </summary>
    Public Sub ANeeOyOILHVDWYH6l(ByVal e As Foxtable.ControlEventArgs)
        '函数作用将部门简称的文本写入其值
        e.Form.Controls("部门简称").value = e.Form.Controls("部门简称").text
    End Sub

#End Region

#Region "商务模块_库存盘点_库存总体情况模块的代码"

    ''' <summary>
    ''' Clears LoadFilter before Load, so every record is fetched again and no earlier filter still
    ''' applies.
    ''' </summary>
    Public Sub AJmM7ca4ZNxMCmu1l(ByVal e As Foxtable.ControlEventArgs)
        '函数作用刷新数据源
        Tables.item(e.Form.Name & "_Table1").DataTable.LoadFilter = ""
        Tables.item(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

#End Region

#Region "商务模块_发票处理_邮寄发票模块的代码"

    ''' <summary>
    ''' Parses the JSON array typed into the 测试 box and fills seven numbered groups of controls from
    ''' it.
    ''' </summary>
    Public Sub AU2FXcBpcEfjEwEZ0(ByVal e As Foxtable.ControlEventArgs)
        '函数作用循环批复行
        Dim sTextbox As String
        sTextbox = e.Form.Controls("测试").text

        Dim stockItems As JArray = JArray.Parse(sTextbox)

        ' The loop runs for i = 0 to 6. The array must hold at least seven objects, and each needs
        ' the name, 查库存日期 and 1号 to 5号 keys.
        Dim i As Integer = 0
        Do
            ' Addition binds tighter than &, so when i = 0 the control name is "医院名称" & 1, which
            ' is 医院名称1.
            e.Form.Controls("医院名称" & i + 1).value = stockItems(i)("name")
            e.Form.Controls("查库存日期" & i + 1).value = stockItems(i)("查库存日期")
            e.Form.Controls("1号" & i + 1).value = stockItems(i)("1号")
            e.Form.Controls("2号" & i + 1).value = stockItems(i)("2号")
            e.Form.Controls("3号" & i + 1).value = stockItems(i)("3号")
            e.Form.Controls("4号" & i + 1).value = stockItems(i)("4号")
            e.Form.Controls("5号" & i + 1).value = stockItems(i)("5号")
            i = i + 1
        Loop While i <= 6


    End Sub

#End Region

#Region "劳资模块_日常工作_考勤管理_考勤结果模块的代码"

    ''' <summary>
    ''' Leaves the control editable when the permission check for 协调主管 returns True, and otherwise
    ''' makes it read-only.
    ''' </summary>
    Public Sub AbDjpTu0OZ0HcLq0x(ByVal e As Foxtable.ControlEventArgs)
        '函数作用员工不是协调主管，不可修改删除
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调主管") Then
            '有权限不设置
        Else
            e.Sender.ReadOnly = BooleanEnum.True
        End If

    End Sub

#End Region

#Region "商务模块_销售助理_市场人员排班模块的代码"

    ''' <summary>
    ''' Validates the end week. It must be between 1 and 52, not before weekReportStart, and at most
    ''' 5 weeks after it. With a start of 10, an end of 15 passes and 16 is rejected. Setting
    ''' e.Cancel rejects the entered value.
    ''' </summary>
    Public Sub ArLgUWdquUmhqfreM(ByVal e As Foxtable.ControlEventArgs)
        '函数作用过滤限制在1-52周以内
        If e.Sender.value < 1 Or e.Sender.value > 52 Then
            MsgBox("周数要在1到52之间")
            e.cancel = True
        Else
            Dim start As Integer
            Dim last As Integer
            start = e.form.controls("weekReportStart").value
            last = e.Sender.value
            If last < start Then
                MsgBox("结束周不能小于开始周")
                e.cancel = True
            ElseIf last - start > 5 Then
                MsgBox("统计的周数不能超过5周")
                e.cancel = True
            End If
        End If


    End Sub

#End Region

#Region "商务模块_问卷星导入信息模块_问卷星数据表1模块的代码"

    ''' <summary>
    ''' Enables the province, hospital and Button1 controls and disables Button3.
    ''' </summary>
    Public Sub ARC4ugnJpWnVsan2S(ByVal e As Foxtable.ControlEventArgs)
        '函数作用启用各个选择框
        e.Form.Controls("省").enabled = True
        e.Form.Controls("终端医院名称").enabled = True
        e.Form.Controls("Button1").enabled = True
        e.Form.Controls("Button3").enabled = False


    End Sub

#End Region

#Region "劳资模块_销售人员薪资核算_差旅费_差旅费表1模块的代码"

    ''' <summary>
    ''' When the checkbox is ticked, only rows with 雇佣状态 equal to 在职 are shown. A blank filter shows
    ''' every row again.
    ''' </summary>
    Public Sub AD4nWCSA12Yo6uWOG(ByVal e As Foxtable.ControlEventArgs)
        '函数作用筛选
        If e.Form.Controls("屏蔽离职销售员").checked = True Then
            '只显示在职人员
            Tables.Item(e.Form.Name & "_Table33").Filter = " 雇佣状态= '在职'"
        Else
            '显示全部人员
            Tables.Item(e.Form.Name & "_Table33").Filter = " "

        End If
    End Sub

#End Region

#Region "个人模块_绩效考核评分_Table1模块的代码"

    ''' <summary>
    ''' Loads only the selected year and type, then sorts the result.
    ''' </summary>
    Public Sub AAoLBjnHA0OiCQcgB(ByVal e As Foxtable.ControlEventArgs)
        '函数作用根据年份筛选事件

        Dim year As Integer
        Dim 类型exception As String

        year = e.Form.Controls("年份").value
        类型exception = e.Form.Controls("类型").text
        With Tables.Item(e.Form.Name & "_Table1")
            ' The year is numeric and goes in without quotes. The type text is quoted, with its
            ' quotes doubled.
            .DataTable.LoadFilter = "a.年份 =" & year & " And a.类型  ='" & Replace(类型exception, "'", "''") & "'"
            .DataTable.load()
            .Sort = "部门,归属部门名称"
        End With

    End Sub

#End Region

#Region "劳资模块_员工基础信息模块的代码"

    ''' <summary>
    ''' Turns on the pre-job exam for the selected employee. It stops if no row is selected or the
    ''' status is already 开启. Otherwise it calls the account routine with the username and parses
    ''' the JSON reply.
    ''' </summary>
    Public Sub ArajqNCNkcBRCJdeF(ByVal e As Foxtable.ControlEventArgs)
        '函数作用开启预上岗考试功能
        Dim replyText As String
        Dim examJObject As JObject

        Dim rowCur As Row = Tables.Item(e.Form.Name & "_Table1").Current
        If rowCur Is Nothing Then
            MsgBox("未选中行")
            Exit Sub
        End If

        If rowCur.Item("exam_status") = "开启" Then
            MsgBox("已开启,无需重复开启")
            Exit Sub
        End If

        replyText = Functions.Execute("开通预上岗考试账号", rowCur.item("username"))
        examJObject = jObject.Parse(replyText)
        ' Only code 200 marks the row as 开启 and then clicks button3 to reuse its handler. Any
        ' other reply is shown raw and the row is left unchanged.
        If examJObject("code") = "200" Then
            rowCur.item("exam_status") = "开启"
            e.Form.Controls("button3").performClick
        Else
            MsgBox(replyText)
            Exit Sub
        End If

    End Sub

#End Region

#Region "发布功能_医耳通模块模块的代码"

    Public Sub A2WGes1VtpT1YL0zX(ByVal e As Foxtable.ControlEventArgs)
        '函数作用这不要出现尺寸进行的方法，全部打开的是新窗口，老窗口都已删除，见2021-11-26

    End Sub

#End Region

#Region "Form1_video窗体的代码"

    ''' <summary>
    ''' On load, points the browser at the address the caller stored in Vars("浏览器链接") before opening
    ''' this form.
    ''' </summary>
    Public Sub AhWEDYkv43PvcLTyw(ByVal e As Foxtable.FormEventArgs)
        Dim wb As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        wb.Address = Vars("浏览器链接")
    End Sub

#End Region

#Region "劳资模块_招聘培训_岗位信息模块的代码"

    ''' <summary>
    ''' Fills the combo list from the shared list routine, keyed by this control's name.
    ''' </summary>
    Public Sub A3mMcJvA6f5QPC6ge(ByVal e As Foxtable.ControlEventArgs)
        '函数作用配置员工选择
        e.Sender.combolist = Functions.Execute("查询公共列表数据值", e.Sender.name)
    End Sub

#End Region

#Region "劳资模块_招聘培训_储存岗位信息模块的代码"


    Public Sub AyRlnArDFxfgVgTGs(ByVal e As Foxtable.ControlEventArgs)
        '函数作用关闭窗体
        e.Form.Close()
    End Sub

#End Region

#Region "薪资模块_导入第三方社保模块_社保_未匹配模块的代码"

    ''' <summary>
    ''' Opens the third-party social-security import form through the common window routine, with
    ''' argument 1.
    ''' </summary>
    Public Sub AqsPKK2sODXi6lt6O(ByVal e As Foxtable.ControlEventArgs)
        '函数作用导入第三方社保的未匹配明细
        Functions.Execute("打开窗口通用方法", "薪资模块_导入第三方社保", 1)
    End Sub

#End Region

#Region "劳资模块_员工基础信息模块的代码"

    ''' <summary>
    ''' Builds an OR filter that matches the text in staffId, staffName or dormName.
    ''' </summary>
    Public Sub ANVxwkVl15K0PF9qN(ByVal e As Foxtable.ControlEventArgs)
        '函数作用按住ctrl+f，按格式输入关键字点搜索进行筛选,目前可实现id，姓名，所属公寓
        Dim sTextbox As String = e.Sender.Text
        Dim sCriteria As String
        Dim strKey As String() = {"staffId", "staffName", "dormName"}
        For Each sKey In strKey
            sCriteria = sCriteria & " or " & sKey & " like '%" & Replace(sTextbox, "'", "''") & "%'"
        Next
        ' Every clause starts with " or ", so the string begins "or staffId…". Trim removes the
        ' spaces, and then Trim("o") and Trim("r") strip the leading "o" and "r". Typing 李 gives
        ' staffId like '%李%' or staffName like '%李%' or dormName like '%李%'. The string's end is
        ' "'", so those trims leave the end untouched.
        sCriteria = sCriteria.trim().trim("o"c).trim("r"c)
        Tables.Item(e.Form.Name & "_Table1").Filter = sCriteria
    End Sub

#End Region

#Region "劳资模块_考勤管理模块的代码"

    Public Sub AoqHuKgYuKZWmLYnS(ByVal e As Foxtable.ControlEventArgs)
        '函数作用：加载在职销售人员

        With Tables.Item(e.Form.Name & "_Table1")
            ' Fetches only salespeople whose 雇佣状态 is 在职, not the whole table.
            .DataTable.LoadFilter = "职员身份='销售' and 雇佣状态 ='在职'"
            .DataTable.Load()
        End With
    End Sub


#End Region

#Region "销售模块_工作台_我的市场模块的代码"

    Public Sub AezOlZBcnV8VgsvyJ(ByVal e As Foxtable.ControlEventArgs)
        '函数作用点击跳转到确认销售结清人员
        Forms("考勤管理_确认销售结清人员").Show()
    End Sub


#End Region

#Region "员工年终总结_我要写总结模块模块的代码"

    ''' <summary>
    ''' Reject throws away unsaved edits on the current summary row before the form closes.
    ''' </summary>
    Public Sub AtC6vmhR9rQq9KTb1(ByVal e As Foxtable.ControlEventArgs)
        '函数作用编辑中关闭按钮
        Tables.Item("个人模块_年终总结表编辑_table2").Current.Reject()
        e.Form.Close()

    End Sub

    ''' <summary>
    ''' Sets the contract end date to the start date plus the term in months. It runs only when both
    ''' boxes have text. A term of 12 gives the same day one year later. If that day does not exist
    ''' in the target month, AddMonths uses the month's last day.
    ''' </summary>
    Public Sub A76CXpoGUIR9JRv3E(ByVal e As Foxtable.ControlEventArgs)
        '函数作用合同期限改变
        If e.form.controls("合同开始日期").text <> "" And e.form.controls("合同期限").text <> "" Then
            Dim from_date As Date = e.form.controls("合同开始日期").text
            e.form.controls("合同到期日期").Text = from_date.AddMonths(e.form.controls("合同期限").text)
        End If
    End Sub

#End Region

#Region "表格：销售日报的代码"

    ''' <summary>
    ''' The selected market row must have both a hospital and a department before the add-customer
    ''' form opens.
    ''' </summary>
    Public Sub AbwZMV26Dmb4FZzDL(ByVal e As Foxtable.ControlEventArgs)
        '函数作用添加客户信息功能
        If Tables.Item("销售模块_工作台_我的市场").Current Is Nothing OrElse (Tables.Item("销售模块_工作台_我的市场").Current.Item("终端医院名称") = "" Or Tables.Item("销售模块_工作台_我的市场").Current.Item("科室名称") = "") Then
            MessageBox.Show("添加客户信息必须先选择对应的科室!")
            Exit Sub
        Else
            Forms("销售模块_工作台_新增客户信息").Open()
        End If
    End Sub

#End Region

#Region "招聘模块的代码"

    Public Sub AIdBJDuylhrPbqqkF(ByVal e As Foxtable.ControlEventArgs)
        '函数作用点击按钮跳转到岗前表格权限
        Forms("管理模块_市场安排总览_岗前人员").Open()
    End Sub

#End Region

#Region "管理_新建干扰因素_品牌模块的代码"

    ''' <summary>
    ''' Strips leading and trailing spaces from the entered value.
    ''' </summary>
    Public Sub A8lQdTCOYr5cSJtYT(ByVal e As Foxtable.ControlEventArgs)
        '函数作用：去除首尾空格
        e.Sender.value = e.Sender.value.trim()
    End Sub

#End Region

#Region "销售模块_销售人员管理_销售周报汇总表模块的代码"

    Public Sub ABvgA4T11GriuJXWS(ByVal e As Foxtable.ControlEventArgs)
        '函数作用：筛选直接或间接下属的员工数据
        With Tables.Item(e.Form.Name & "_Table2")
            ' Vars("直接下属工号数组") must already hold a comma-separated list that fits inside SQL In
            ' (...). Only 待审 reports are loaded, newest week first.
            .DataTable.LoadFilter = " [代表工号] In (" & Vars("直接下属工号数组") & ")  and  审核状态 ='待审'    "
            .DataTable.LoadOrder = "工作周 desc "
            .DataTable.Load()
        End With
    End Sub

#End Region

#Region "表格:网销管家-首页模块的代码"

    Public Sub AxeaK8DGZCt08uluT(ByVal e As Foxtable.ControlEventArgs)

        ' Sets the valuechange control to 1.
        e.Form.Controls("valuechange").Value = 1

    End Sub

#End Region

#Region "窗体:RPAresult模块的代码"

    ''' <summary>
    ''' On load, it translates the table's column headers and selects the current year and month. It
    ''' then clicks button6 to load that month, and registers the lime, red and cyan row styles.
    ''' </summary>
    Public Sub AmJSMpXjZR0mEejIO(ByVal e As Foxtable.FormEventArgs)
        '函数作用:窗体载入时中文化表头和加载当月的数据
        Dim curTable As Table = Tables.Item(e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", curTable.Name)
        '自动选择年月
        e.Form.Controls("belongedYear").value = now.year
        e.Form.Controls("belongedMonth").value = now.Month

        '加载当月的数据
        e.Form.Controls("button6").performClick

        curTable.DataTable.AddUserStyle("lime", Color.Lime, Color.Black)
        curTable.DataTable.AddUserStyle("red", Color.Red, Color.Black)
        curTable.DataTable.AddUserStyle("cyan", Color.Cyan, Color.Black)
    End Sub

#End Region

#Region "招聘培训表_岗位信息 "

    ''' <summary>
    ''' Loads the position-name table only when it is not already in memory, so it is not loaded
    ''' twice.
    ''' </summary>
    Public Sub AQJSpDAShaUadXLhQ(ByVal e As Foxtable.ControlEventArgs)
        '函数作用加载岗位名称信息表到内存中
        If Not DataTables.Contains("招聘培训_岗位名称") Then
            '加载基础维度信息
            DataTables.Load("招聘培训_岗位名称")
        End If
    End Sub


#End Region

End Module
