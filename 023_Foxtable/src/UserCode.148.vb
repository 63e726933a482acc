' Event handlers for Foxtable forms, all in one shared module. Most handlers find their grid by
' adding a suffix such as "_Table1" to the form name. Text filters double single quotes before
' building a filter or LoadFilter expression. Values are passed to the next form through Vars
' entries, which are set before that form is opened. Option Compare Text makes string comparisons
' here, such as the checks against "", ignore case.
Option Compare Text
Imports System.CodeDom
Imports System.ComponentModel.Design
Imports System.Data.OleDb
Imports PDFView
Imports System.Data.SqlClient
Imports C1.C1Excel
Imports Foxtable
Imports Foxtable.Web
Imports Newtonsoft.Json
Imports System.Drawing
Imports C1.C1Zip
Imports Foxtable.Web.Access
Imports Microsoft.Office.Interop
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices

Partial Public Module UserCode

    Public Sub BankBranchTip_Show(e As ControlEventArgs)
        e.Sender.ShowToolTip("例:XX银行XX市分行XX支行")
    End Sub

    Public Sub BankBranchTip_Hide(e As ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Public Sub ClearTextBox2_Click(e As ControlEventArgs)
        e.Form.Controls("TextBox2").text = ""
    End Sub

    Public Sub BuildSalesSummary_Click(e As ControlEventArgs)
        Dim g As New GroupTableBuilder("销量统计表", DataTables("销售纯销表"))
        g.Groups.AddDef("终端医院")
        g.Groups.AddDef("终端科室")
        g.Groups.AddDef("库存点名称")
        g.Groups.AddDef("年")
        g.Groups.AddDef("月")
        g.Groups.AddDef("报销人")
        g.Groups.AddDef("报销人工号")
        g.Groups.AddDef("hospitalId")
        g.Groups.AddDef("officeId")
        g.Groups.AddDef("storageId")
        g.Totals.AddDef("纯销1号", False)
        g.Totals.AddDef("纯销2号", False)
        g.Totals.AddDef("纯销3号", False)
        g.Totals.AddDef("纯销4号", False)
        g.Totals.AddDef("纯销5号", False)
        g.Filter = "匹配结果 = '匹配成功'"
        g.Build()
        Tables(e.Form.Name & "_Table2").DataSource = DataTables("销量统计表")
    End Sub

    Public Sub FilterStaffByKeyword_TextChanged(e As ControlEventArgs)
        ' The same escaped keyword is matched against four columns, joined with or. Doubling
        ' quotes keeps an apostrophe from closing the literal early. Empty text gives like '%%',
        ' which matches every non-null value.
        Tables(e.Form.Name & "_table1").Filter = " 员工姓名  like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%' or  省份  like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%' or  城市 Like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%' or  公司邮箱 Like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%' "
    End Sub

    Public Sub DateRangeForm_AfterLoad(e As FormEventArgs)
        ' Both range pickers start on today, so the default range covers one day.
        e.Form.Controls("startDate").value = Now.Date
        e.Form.Controls("endDate").value = Now.Date
    End Sub

    Public Sub CloseForm_Click(e As ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub OpenRecruitDemand_Click(e As ControlEventArgs)
        If Functions.Execute("ZMQX", "招聘_人才中心_招聘管理_非销招聘责任人】") Or Functions.Execute("ZMQX", "招聘_人才中心_招聘管理_需求提出权限】") Then
            Functions.Execute("打开窗口通用方法", "招聘模块_招聘需求管理", 1)
        Else
            MsgBox("您没有权限")
        End If
    End Sub

    Public Sub FilterDistributor_TextChanged(e As ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Filter = " 一级配送商名称 Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'   "
    End Sub

    Public Sub DisableContextMenu_MouseDown(e As ControlMouseEventArgs)
        ' This runs on every mouse press. It swaps in an empty context menu and turns off keyboard
        ' shortcuts, which blocks right-click and shortcut copy and paste in the control.
        e.Sender.Basecontrol.ContextMenu = New System.Windows.Forms.ContextMenu()
        e.Sender.BaseControl.ShortcutsEnabled = False
    End Sub

    Public Sub OpenRepExportSettings_Click(e As ControlEventArgs)
        Forms("代表管理_导出设置").Open()
        Forms("代表管理_导出设置").Show()
    End Sub

    ''' <summary>
    ''' The LoadFilter always keeps beDel=0 and adds only the conditions whose box is non-empty.
    ''' Name is a partial match and company is exact. For example, name O'Neil adds "and name like
    ''' '%O''Neil%'". Load then fetches from the backend, not just the rows already in memory.
    ''' </summary>
    Public Sub SearchByNameCompany_Click(e As ControlEventArgs)
        Dim company As String
        Dim name As String = e.Form.Controls("name").Value
        company = e.Form.Controls("company").Value
        Dim filter As String = "beDel=0 "
        If name <> "" Then
            filter = filter & "and name like '%" & name.Replace("'", "''") & "%' "
        End If
        If company <> "" Then
            filter = filter & "and company='" & company.Replace("'", "''") & "' "
        End If
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub LoadAllRecords_Click(e As ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' "id is not null" loads every row that has an id. They are then shown newest first by
        ' createTime.
        t.DataTable.LoadFilter = "id is not null"
        t.DataTable.Load()
        t.Sort = "createTime desc"
    End Sub

    Public Sub NewTransferForm_Click(e As ControlEventArgs)
        ' The mode text is set before Show so the opened form can read it.
        Vars("窗口传递参数文本") = "新增"
        Forms("固定资产管理_调拨单").Show()
    End Sub

    ''' <summary>
    ''' The loop adds a leading " or " before each column. Filter starts as Nothing, which
    ''' concatenates as empty. The trims turn " or 员工编号 like…" into " 员工编号 like…". The leading space
    ''' left over is harmless, and the trailing quote stops any trimming at the other end.
    ''' </summary>
    Public Sub FilterStaff_TextChanged(e As ControlEventArgs)
        Dim txt As String = e.Sender.text
        Dim filter As String
        Dim cols() As String
        Dim col As String
        cols = New String() {"员工编号", "员工姓名", "部门分组", "公司邮箱"}
        For Each col In cols
            filter = filter & " or " & col & " like '%" & txt.Replace("'", "''") & "%'"
        Next
        filter = filter.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub CopyEmployeeNumber_AfterLoad(e As FormEventArgs)
        e.Form.Controls("员工编号").text = Forms("劳资模块_人员档案_编辑员工").Controls("员工编号").text
    End Sub

    ''' <summary>
    ''' Balances run upward from the last displayed row, so the result follows the current sort
    ''' order. For changes 5, -2, 10 from top to bottom, the rows become 13, 8, 10. The column is
    ''' added even when there are no rows.
    ''' </summary>
    Public Sub ComputeBalance_Click(e As ControlEventArgs)
        Dim lastRow As Row
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        If t.Cols.Contains("余额") = False Then
            t.DataTable.DataCols.Add("余额", GetType(Decimal))
        End If
        If t.Rows.Count = 0 Then
            Exit Sub
        End If
        lastRow = t.Rows(t.Rows.Count - 1)
        lastRow("余额") = lastRow("change_value")
        For i As Integer = t.Rows.Count - 2 To 0 Step -1
            t.Rows(i)("余额") = t.Rows(i + 1)("余额") + t.Rows(i)("change_value")
        Next
    End Sub

    Public Sub ClearGroups_Click(e As ControlEventArgs)
        e.Form.Controls("工资分组").text = ""
        e.Form.Controls("考勤分组").text = ""
    End Sub

    ''' <summary>
    ''' Loads one month of data: the SQL template in the sql control has its placeholder text
    ''' replaced with year and month conditions for the current date. The y and m controls are set
    ''' to match the loaded period.
    ''' </summary>
    Public Sub PriceDifferenceForm_AfterLoad(e As FormEventArgs)
        Dim curMonth As Integer
        Dim captions(), cols() As String
        Dim sql As String
        Dim t As Table
        Dim curYear, i As Integer
        curYear = Now.Year
        curMonth = Now.Month
        t = Tables(e.Form.Name & "_Table1")
        ' The month is inserted without padding. For month 3 the text ends with
        ' "month(DispatchList.dDate) =3".
        sql = e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & curYear & " and month(DispatchList.dDate) =" & curMonth)
        t.Fill(sql, "用友数据源", True)
        cols = New String() {"cCusCode", "cCusName", "dDate", "cInvCode", "cInvName", "iTaxUnitPrice", "iinvnowcost", "priceDifference"}
        captions = New String() {"客户编码", "客户名称", "发货日期", "存货编码", "存货名称", "发货单价格", "客户调价单价格", "差价"}
        ' cols and captions are parallel arrays, so entry i of one names entry i of the other.
        ' Both must keep the same length and order.
        For i = 0 To cols.Length - 1
            t.Cols(cols(i)).Caption = captions(i)
        Next
        t.DataTable.BuildHeader()
        ' The argument alternates column name and width, separated by pipes.
        t.SetColVisibleWidth("cCusCode|71|cCusName|236|dDate|84|cInvCode|84|cInvName|100|iTaxUnitPrice|84|iinvnowcost|100|priceDifference|84")
        t.DataTable.DataCols("priceDifference").SetFormat("0.00")
        ' Rows with no difference value are kept, and only an exact zero difference is hidden.
        t.Filter = "priceDifference is null or priceDifference <> 0"
        t.Sort = "cCusCode,dDate"
        e.Form.Controls("y").value = curYear
        e.Form.Controls("m").value = curMonth
    End Sub

    ''' <summary>
    ''' The checks run in order. A confirmed status blocks any change, then a missing current row,
    ''' then an empty path. Clearing the path also resets the upload cell's label. Nothing is saved
    ''' here, hence the message.
    ''' </summary>
    Public Sub DeleteAttachment_Click(e As ControlEventArgs)
        If e.Form.Controls("status").text = "已确认" Then
            MsgBox("当前状态已确认,无法进行修改")
        ElseIf Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("请选择要删除附件的行")
        ElseIf Tables(e.Form.Name & "_Table1").Current("pdfPath") = "" Then
            MsgBox("当前行没有附件,无需删除")
        Else
            Tables(e.Form.Name & "_Table1").Current("pdfPath") = ""
            Tables(e.Form.Name & "_Table1").Current("上传附件") = "上传附件"
            MsgBox("点击下方保存后生效")
        End If
    End Sub

    Public Sub ImportPayslips_Click(e As ControlEventArgs)
        ' The import form reads the target table name from this Vars entry, so it has to be set
        ' first.
        Vars("通用模块_数据导入_表名") = "劳资人事_工资条"
        Forms("通用模块_数据导入").Open()
    End Sub

    Public Sub OpenAdminRegion_Click(e As ControlEventArgs)
        Forms("V招聘模块_行政区域").Open()
    End Sub

    Public Sub OpenSettledStaff_Click(e As ControlEventArgs)
        ' The result of Functions.Execute with ZMQX decides access. Either of the two names is
        ' enough.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资主管") Or Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            Forms("薪资模块_查看非销费用结清人员").Show()
        Else
            MsgBox("你没有权限")
        End If
    End Sub

    Public Sub ReloadPatientFiles_Click(e As ControlEventArgs)
        Tables("销售模块_患者档案").DataTable.Load()
        e.Form.Close()
    End Sub

    Public Sub OpenStaffLookup_Click(e As ControlEventArgs)
        ' The two pipe lists are paired by position. The 1st source field fills the 1st receiving
        ' control, and so on through all five.
        Vars("通用模块_传递窗口名称") = "权限管理中心"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|角色|权限|授权"
        Vars("通用模块_传递控件接收字段") = "员工编号来源|员工姓名来源|角色来源|权限来源|授权来源"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub EditPreOnboardTemplate_Click(e As ControlEventArgs)
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            Vars("窗口传递参数文本") = "非销预上岗通知个人模板"
            Forms("通用邮件模板新").Show()
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub

    Public Sub TaskForm_AfterLoad(e As FormEventArgs)
        ' Clicking button5 runs its handler before the captions and the style are applied.
        e.Form.Controls("button5").performClick()
        Dim captions(), cols() As String
        Dim i As Integer
        cols = New String() {"beFinished", "beFinishedTime"}
        captions = New String() {"状态", "完成日期"}
        For i = 0 To cols.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(cols(i)).Caption = captions(i)
        Next
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
        ' Registers a named style with two colors for the grid to use.
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("离职", Color.Red, Color.Black)
    End Sub

    Public Sub AddRow_Click(e As ControlEventArgs)
        Tables(e.Form.Name & "_Table1").AddNew()
    End Sub

    Public Sub FilterMobile_TextChanged(e As ControlEventArgs)
        ' Quotes are doubled once up front, before the loop reuses txt.
        Dim txt As String = Replace(e.Sender.text, "'", "''")
        Dim filter As String
        Dim cols() As String
        Dim col As String
        cols = New String() {"mobile"}
        For Each col In cols
            filter = filter & " or " & col & " like '%" & txt & "%'"
        Next
        filter = filter.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    ''' <summary>
    ''' Same trimming method as the staff filter, over three columns.
    ''' </summary>
    Public Sub FilterCompany_TextChanged(e As ControlEventArgs)
        Dim txt As String = Replace(e.Sender.text, "'", "''")
        Dim filter As String
        Dim cols() As String
        Dim col As String
        cols = New String() {"companyShortName", "companyName", "formNum"}
        For Each col In cols
            filter = filter & " or " & col & " like '%" & txt & "%'"
        Next
        filter = filter.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub HospitalForm_AfterLoad(e As FormEventArgs)
        e.Form.Controls("终端医院名称").text = Tables("劳资模块_市场划分_table2").Current("终端医院名称")
        e.Form.Controls("省份").text = Tables("劳资模块_市场划分_table2").Current("省")
    End Sub

    Public Sub AllowEditForm_AfterLoad(e As FormEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        t.DataTable.AllowEdit = True
    End Sub

    ''' <summary>
    ''' Any value before the first day of 2000 is cleared. This includes very old placeholder dates.
    ''' </summary>
    Public Sub ClearEarlyDate_ValueChanged(e As ControlEventArgs)
        Dim d As Date = e.Sender.value
        If d < New Date(2000, 1, 1) Then
            e.Sender.value = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Snaps the date to day 1 of its month; for example, day 17 becomes day 1 of the same month.
    ''' Setting the value can raise this event again, but day 1 maps to itself, so it settles.
    ''' </summary>
    Public Sub FirstOfMonth_ValueChanged(e As ControlEventArgs)
        Dim d As Date = e.Sender.value
        If d > New Date(2000, 1, 1) Then
            e.Sender.value = New Date(d.Year, d.Month, 1)
        End If
    End Sub

End Module
