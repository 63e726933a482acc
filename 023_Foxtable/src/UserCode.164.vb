Option Compare Text
Imports Foxtable
Imports Foxtable.Com
Imports Foxtable.Command
Imports Foxtable.Extension
Imports Foxtable.Event
Imports Foxtable.Web
Imports Foxtable.WinForm
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Web.HttpUtility
Imports System.Windows.Forms

Partial Public Module UserCode

    ''' <summary>
    ''' Reloads the form's Table1 from the data source so that only rows whose transTime falls in
    ''' the two picked dates are fetched, and shows the newest createTime first.
    ''' </summary>
    Public Sub A6lyldu9TNVWguUKp(e As Foxtable.ControlEventArgs)
        '页面上中2个查询时间控件
        Dim BeginDate As Date = e.Form.Controls("beginDate").Value '开始查询时间
        ' A Date variable cannot hold null, so the tests below compare with the default Date
        ' value; a picker left at that value adds no condition.
        Dim EndDate As Date = e.Form.Controls("endDate").Value '结束查询时间

        ' "1=1" lets each later condition be appended with a leading " and " whether or not the
        ' one before it was added; with both dates unset, every row is loaded.
        Dim strFilter As String = "1=1 "


        '设置表的过滤
        If Not BeginDate = Nothing Then
            strFilter = strFilter & " and transTime>='" & BeginDate & "' "
        End If

        '设置表的过滤
        If Not EndDate = Nothing Then
            ' The bound is the day after EndDate with a strict less-than, so records at any time
            ' on the end day itself are kept. For example, an end day D loads times before
            ' midnight at the start of D+1.
            strFilter = strFilter & " and transTime<'" & EndDate.AddDays(1) & "' "
        End If

        ' LoadFilter must be set before Load, because Load fetches rows using the current filter;
        ' Sort then orders only the loaded rows.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = strFilter
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
    End Sub

    Public Sub AIvwQpaIP6oNhzQg5(e As Foxtable.FormEventArgs)
        ' On form load, only rows whose beDel is 0 in the source aliased a are fetched.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.beDel=0"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub A6zEoj6ftNRy6cQfT(e As Foxtable.ControlEventArgs)
        Dim ob_tabControl As Foxtable.WinForm.TabControl = e.Form.Controls("tabControl1")
        ' Returns the tab control to its first page.
        ob_tabControl.SelectedIndex = 0
    End Sub

    Public Sub Anxz6CI63Vug5RMON(e As Foxtable.ControlEventArgs)

        ' Without a current row there is nothing to pass to Current.Item, so the user is warned
        ' and the handler stops.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("未选中要查看的考勤主管")
            Exit Sub
        End If

        MsgBox(Functions.Execute("查询记录", Tables(e.Form.Name & "_Table1").Current.Item("resourceId")))

    End Sub

    Public Sub AkKSThbOvOfW9mbxe(e As Foxtable.ControlEventArgs)
        ' This is a client-side filter matching the TextBox1 text anywhere in any of three
        ' columns. Single quotes are doubled so the text stays inside the quoted literal, and an
        ' empty box gives '%%', which matches every non-null value.
        Tables(e.Form.Name & "_table1").Filter = "  终端医院名称  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or 市场负责员工 like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  or 市场负责员工编号 like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'     "
    End Sub

    Public Sub ARWXA5eHaGu9oAjMW(e As Foxtable.ControlEventArgs)
        ' Runs Button2's click handler, so both controls share the same logic.
        e.Form.Controls("Button2").PerformClick
    End Sub

    Public Sub A7v9OFEcAM4NupxKd(e As Foxtable.ControlEventArgs)
        Forms("学校档案_校招联系管理").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AsNnOrrUBGBw2dndD(e As Foxtable.ControlEventArgs)
        ' Every row of the fixed 工作台 table is set to 已审 and saved one by one, so rows before a
        ' failing save are already stored. Button9 is then disabled on this form.
        For Each Row As Foxtable.Row In Tables("销售模块_工作台_table1").Rows
            Row.Item("状态") = "已审"
            Row.Save() '保存行
        Next
        MessageBox.Show("审核成功")
        e.Form.Controls("Button9").Enabled = False
    End Sub

    Public Sub AFaaM2keHg2I3gdI0(e As Foxtable.FormEventArgs)
        ' Defaults belongedYear to the current calendar year when the form opens.
        e.Form.Controls("belongedYear").value = Now().Year
    End Sub

    Public Sub ADPmD87CkQdQ9LGHi(e As Foxtable.ControlEventArgs)
        ' An empty date box is filled with today in yyyy-MM-dd form, the same text that is
        ' compared with [日期] below.
        If e.Form.Controls("thisTime").Value = "" Then e.Form.Controls("thisTime").Value = DateTime.Now.ToString("yyyy-MM-dd")
        ' This loads active sales staff with open_daily=1 who have no daily report for the chosen
        ' date and whose staffId has an office record with marketType other than 开发. The date text
        ' has its quotes doubled before it is embedded.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "u.员工编号 not in (select staffId from lyg_market_dailyReport_view where [日期] = '" & CStr(e.Form.Controls("thisTime").Value).Replace("'", "''") & "') and u.[雇佣状态]='在职' and u.[职员身份]='销售' and a.open_daily=1 and u.员工编号 in (select staffId from lyg_basic_office where marketType!='开发' and staffId is not null ) "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub AZZPloLWuOBFKAj62(e As Foxtable.ControlEventArgs)
        ' The shared 编辑器校验 variable is reset to 0 before the form closes, so code reading it
        ' afterwards sees the cleared value.
        Foxtable.Vars("编辑器校验") = 0
        e.Form.Close()
    End Sub

    Public Sub AcuTSkNer6maS97XW(e As Foxtable.ControlEventArgs)
        ' Once overall progress reads 确认完成, the move-in form is not opened.
        If e.Form.Controls("整体进度").text = "确认完成" Then
            MsgBox("已最终完成,无法修改")
            Exit Sub
        End If
        Forms("销量计划数_移入市场").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AM83J0iBrXlX5WkYg(e As Foxtable.ControlEventArgs)

        ' ZMQX with a permission key decides access. Only the denied branch has code, which shows
        ' a message and stops before any connection is made.
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_打开") Then
        Else
            MessageBox.Show("您好,您没有权限,请联系管理员!")
            Exit Sub
        End If

        ' The data source connection is set up before the contract window is opened through the
        ' shared window-opening function.
        Functions.Execute("连接精武门最高数据源")
        '打开合同管理
        Functions.Execute("打开窗口通用方法", "劳资模块_人员档案_合同管理", 1)
    End Sub

    Public Sub Ah9hGMBhqNa0C0gLU(e As Foxtable.FormEventArgs)
        '窗口加载时,页面默认打开指定的职责所属页面

        Dim StrType As String = Foxtable.Vars("窗口传递参数文本")

        ' The page index comes from the global 窗口传递参数文本 set by the caller, and the string is
        ' converted to an integer on assignment, so it must hold a valid page index.
        e.Form.Controls("TabControl1").SelectedIndex = StrType

        If e.Form.Controls("TabControl1").SelectedIndex = 2 Then
            ' On page 2 the name box is filled from the selected node of treeview1 in the form
            ' named by 传递窗口名称, so that form must be open with a node selected.
            Dim ob_Tree As Foxtable.WinForm.TreeView = Forms(Foxtable.Vars("传递窗口名称")).Controls("treeview1")
            e.Form.Controls("fullname4").text = ob_Tree.SelectedNode.Text
        End If
    End Sub

    Public Sub A7cm0oWR6wHNJp8fE(e As Foxtable.ControlEventArgs)
        ' The same search text goes through EscapeLikeFilterText once for each of three columns:
        ' name, company email and staff number.
        Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & EscapeLikeFilterText(e.Form.Controls("查询").text) & "%'  or  公司邮箱  Like '%" & EscapeLikeFilterText(e.Form.Controls("查询").text) & "%' or  员工编号  Like '%" & EscapeLikeFilterText(e.Form.Controls("查询").text) & "%'    "
    End Sub

    Public Sub A342vWBESavJ3Xj7N(e As Foxtable.ControlEventArgs)
        ' The editor table is reloaded with the record matching the hospital, department and
        ' doctor of Table3's current row. Convert.ToString turns a null cell into an empty string
        ' before quotes are doubled, and the source's 医生名称 is matched against 姓名.
        Dim filterStr As String = " 终端医院名称 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("终端医院名称")).Replace("'", "''") & "' and 科室名称 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("科室名称")).Replace("'", "''") & "' and  姓名 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("医生名称")).Replace("'", "''") & "' "
        DataTables("销售模块_客户信息_编辑客户_Table1").LoadFilter = filterStr
        DataTables("销售模块_客户信息_编辑客户_Table1").Load()

    End Sub
    '打开窗口自动执行
    Public Sub As4TQHV97l6o7JkfH(e As FormEventArgs)

        Dim table As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Captions are set before BuildHeader so that the rebuilt header uses them. Both staff-id
        ' columns then take values only through the drop-down person picker, because direct typing
        ' is turned off.
        table.Cols("CompanyName").Caption = "公司名称"
        table.Cols("SSsalesStaffId").Caption = "销售社保管理员工号"
        table.Cols("SSNonSalesStaffId").Caption = "非销售社保管理员工号"
        table.DataTable.BuildHeader()
        table.Cols("SSsalesStaffId").AllowDirectType = False
        table.Cols("SSNonSalesStaffId").AllowDirectType = False
        table.Cols("SSsalesStaffId").DropForm = "通用模块_人员选择_单文本"
        table.Cols("SSNonSalesStaffId").DropForm = "通用模块_人员选择_单文本"

    End Sub
    Public Sub ASJp7lFLNQlvtmwW7(e As Foxtable.ControlEventArgs)

        ' Each active criterion is collected as one condition, and they are joined with AND; 全部
        ' means no restriction. With nothing selected, the join yields an empty string and the
        ' filter is cleared.
        Dim strAryFilter As New List(Of String)
        Dim strFilterEx As String
        Dim strFilterAllEx As String
        With e.Form.Controls
            If .Item("staff").text.trim <> "" Then
                ' Parentheses keep this OR grouped once it is joined by AND. For example, staff
                ' "A" with company "X" gives "(staffId like '%A%' or staffName like '%A%') AND
                ' belongedCompany =  'X'".
                strFilterEx = "(staffId like '%" & Replace(.Item("staff").text.trim, "'", "''") & "%' or staffName like '%" & Replace(.Item("staff").text.trim, "'", "''") & "%')"
                strAryFilter.Add(strFilterEx)
            End If
            With .Item("belongedCompany")
                If Not .Value Is Nothing And .value <> "全部" Then
                    strFilterEx = "belongedCompany =  '" & .Value & "'"
                    strAryFilter.Add(strFilterEx)
                End If
            End With
            With .Item("changeType")
                If Not .Value Is Nothing And .value <> "全部" Then
                    strFilterEx = "changeType = '" & .Value & "'"
                    strAryFilter.Add(strFilterEx)
                End If
            End With
            With .Item("statusSS")
                If Not .Value Is Nothing And .value <> "全部" Then
                    strFilterEx = "statusSS = '" & .Value & "'"
                    strAryFilter.Add(strFilterEx)
                End If
            End With
            With .Item("statusAF")
                If Not .Value Is Nothing And .value <> "全部" Then
                    strFilterEx = "statusAF = '" & .Value & "'"
                    strAryFilter.Add(strFilterEx)
                End If
            End With
            '将过滤条件组合起来，并加到表的过滤中
            strFilterAllEx = String.Join(" AND ", strAryFilter.ToArray)
            Tables(e.Form.Name & "_Table1").Filter = strFilterAllEx
        End With
    End Sub

    Public Sub AMaMJmoMugpgXRqN8(e As Foxtable.FormEventArgs)
        ' Translates the headers, then registers two row styles: light gray for 非最新 and red on
        ' white for 异常. Two time columns are shown to the second, and clicking 搜索 loads the data.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("非最新", Color.LightGray, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("异常", Color.White, Color.Red)
        Tables(e.Form.Name & "_Table1").DataTable.DataCols("timeViewed").SetDateTimeFormat(DateTimeFormatEnum.YearMonthDayHourMinuteSecond)
        Tables(e.Form.Name & "_Table1").DataTable.DataCols("timeApprove").SetDateTimeFormat(DateTimeFormatEnum.YearMonthDayHourMinuteSecond)
        e.Form.Controls("搜索").PerformClick
    End Sub

    '点击按钮,更新官网招聘模块
    Public Sub AdEGg4oBVJjRQ7Slm(e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_修改官网招聘岗位") Then
        Else
            MsgBox("你没有权限,请找人事主管开通权限")
            Exit Sub
        End If

        Dim obj_cmd As New SQLCommand
        obj_cmd.ConnectionName = "官网数据源"
        obj_cmd.CommandText = "Select * from CMS_JOBS"
        ' The returned table is edited and saved back to CMS_JOBS below, so it is read in a form
        ' that accepts new rows.
        Dim tbl As DataTable = obj_cmd.ExecuteReader(True)

        Dim NewRow As DataRow '新行
        ' A row with only 分类 set is saved first so that it gets an _Identify. That value is handed
        ' to the editor form through Vars, and Table2 is reloaded afterwards.
        NewRow = tbl.AddNew(1) '添加新行
        NewRow("分类") = "社会招聘" '设置字段值
        tbl.Save()

        Dim objResult As DataRow
        objResult = NewRow

        Vars("官网招聘编辑传递ID") = objResult.Item("_Identify")
        Vars("官网招聘编辑传递表名") = "CMS_JOBS"
        Forms("官网招聘模块岗位编辑").Show(2147483647, 2147483647)

        Tables(e.Form.Name & "_Table2").DataTable.Load()
    End Sub

    Public Sub AcGkdImaEtJuoW3UF(e As Foxtable.ControlEventArgs)
        Dim row As Foxtable.Row
        ' The loop runs backwards because deleting a row shifts the indexes of the rows after it.
        ' Only rows added or modified since the last save are removed; unchanged rows stay.
        For i As Integer = Tables(e.Form.Name & "_table1").Rows.Count - 1 To 0 Step -1
            row = Tables(e.Form.Name & "_table1").Rows(i)
            If row.DataRow.RowState = DataRowState.Added OrElse row.DataRow.RowState = DataRowState.Modified Then
                row.Delete()
            End If
        Next
    End Sub

    Public Sub ApjlnjrY4BB0pkSjr(e As Foxtable.ControlEventArgs)
        ' The filter uses the sender's own text, so the same handler serves whichever control
        ' raises it.
        Dim StrName As String = Replace(e.Sender.text, "'", "''")
        Tables(e.Form.Name & "_Table1").Filter = "员工姓名 like '%" & StrName & "%' or 员工编号 like '%" & StrName & "%'"
    End Sub

    Public Sub AMu3ksicjgX9YODWq(e As Foxtable.FormEventArgs)
        ' Headers are translated before clicking 刷新 loads the rows.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        e.Form.Controls("刷新").PerformClick
    End Sub

    Public Sub Ay75XQSvTPCDypCzs(e As Foxtable.ControlEventArgs)
        ' Visible rows are exported with row numbers and cell styles to the chosen .xls file,
        ' which is then opened with its associated program; cancelling the dialog does nothing.
        Dim dlg As New System.Windows.Forms.SaveFileDialog()
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog() = DialogResult.OK Then
            Dim flags As Foxtable.SaveExcelFlags = New Foxtable.SaveExcelFlags()
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", flags)
            Dim myProcess As New Foxtable.Process()
            myProcess.File = dlg.FileName
            myProcess.Start()
        End If
    End Sub

    Public Sub AYNYXc4vDJ5GvEucH(e As Foxtable.FormEventArgs)

    End Sub
End Module
