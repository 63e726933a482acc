' Event handlers for Foxtable forms: each handler reads control values or the current row, then
' sets table filters, reloads data from the database, opens forms or exports to Excel. Most
' handlers find their grid as the form name plus "_Table1", so the same handler works on any form
' that follows that naming. Several handlers build filter text by doubling single quotes in the
' user's input so that a typed apostrophe does not end the string literal early. A few handlers
' only press another button or set a flag control, so their real work happens in that button's
' handler.
Option Compare Text
Imports Foxtable
Imports Foxtable.Events
Imports System.Data.Odbc
Imports System.Net.Mail
Imports System.IO
Imports System.Security.Cryptography
Imports System.Web
Imports System.Collections.Generic
Imports Foxtable.Sample
Imports Foxtable.WinForm
Imports Foxtable.Database
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports belrilin.Public

Partial Public Module UserCode

    Public Sub AKa9fAQmispGWUV1U(ByVal e As Foxtable.ControlEventArgs)
        ' Asks the "ZMQX" function to check the user's right for this business courier entry; a
        ' false result shows the no-permission message and stops before any data is loaded.
        If Not Functions.Execute("ZMQX", "常用工具_基础档案_快递管理_商务") Then
            MessageBox.Show("您没有新增的权限,如需要请联系管理员开通!")
            Exit Sub
        End If

        ' Loads the business customer view only when it is not already in DataTables, so the
        ' recipient selection form has rows to pick from without reloading every time.
        If Not DataTables.Contains("V基础档案_商务客户") Then DataTables.Load("V基础档案_商务客户")

        Forms("基础工具快递选择商务收件人").Open()
    End Sub

    Public Sub AH3oLvcqiL6GJs0lP(ByVal e As Foxtable.ControlEventArgs)
        ' Matches the search text against name, company email or staff number, so one box covers
        ' all three columns.
        Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%'  or  公司邮箱  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%' or  员工编号  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%'    "
    End Sub

    Public Sub ANRTO0p472BHS7Os2(ByVal e As Foxtable.ControlEventArgs)
        ' Runs the social insurance calculation first and the housing fund calculation second.
        Functions.Execute("计算社保基础数据")
        Functions.Execute("计算公积金基础数据")


    End Sub

    Public Sub AUWk60Hiz0Tzz1qRO(ByVal e As Foxtable.ControlEventArgs)

        ' Builds the load condition from the current row of Table3, matching both hospital and
        ' department, so only that customer's records are fetched.
        Dim Flt As String = " 终端医院名称 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("终端医院名称")).Replace("'", "''") & "' and 科室名称 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("科室名称")).Replace("'", "''") & "'  "
        ' LoadFilter must be set before Load, because Load fetches from the database using
        ' whatever condition is set at that moment.
        DataTables("销售模块_客户信息_编辑客户_Table1").LoadFilter = Flt
        DataTables("销售模块_客户信息_编辑客户_Table1").Load()

    End Sub

    Public Sub AeDfmUzJjiEdV41CP(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table
        Dim y, m As Integer
        Dim Flt As String '过滤
        Dim name As String

        tb = Tables(e.Form.Name & "_Table1")
        Flt = ""

        y = e.Form.Controls("belongedYear").Value
        m = e.Form.Controls("belongedMonth").Value
        name = e.Form.Controls("name").Text
        ' A zero year or month falls back to the current year or month, so an empty picker still
        ' gives a one-month filter.
        If y = 0 Then y = Now.Year
        If m = 0 Then m = Now.Month
        Flt = Flt & "belongedYear=" & y & " and belongedMonth=" & m
        If name <> "" Then
            Flt = Flt & "and (staffName like '%" & name.Replace("'", "''") & "%' or staffId like '%" & name.Replace("'", "''") & "%')"
        End If
        tb.Filter = Flt

    End Sub

    Public Sub A7YCtlhRAMvmI2bDU(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        t.SetSubtotalMode(True)
    End Sub

    Public Sub AfDuYzbRMfr4WNHJF(ByVal e As Foxtable.ControlEventArgs)
        Forms("个人工具_人员架构").Open()
        Forms("个人工具_人员架构").Show()


    End Sub

    Public Sub ABdFDBMgnw5tuzWb8(ByVal e As Foxtable.FormEventArgs)
        ' Queries the test results source directly and binds the result to the grid, newest start
        ' time first, without going through a loaded DataTable.
        Dim Com As New SQLCommand
        Com.ConnectionName = "测评结果数据源"
        Com.CommandText = "select  * from  九型测试结果 order by 开始时间 desc  "
        Dim dt As DataTable = Com.ExecuteReader(True)
        Tables(e.Form.Name & "_Table1").DataSource = dt


    End Sub

    Public Sub AJ5NfB7MG94kgTvUd(ByVal e As Foxtable.ControlEventArgs)
        Dim d As New SaveFileDialog
        d.Filter = "Excel文件|*.xls"
        If d.ShowDialog = DialogResult.OK Then
            ' Exports only visible rows, keeps cell styles and adds row numbers, then opens the
            ' saved file at once.
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(d.FileName, "Sheet1", sf)

            Dim p As New Process
            p.File = d.FileName
            p.Start()

        End If

    End Sub

    Public Sub AbmWvYKqUGbYupa3W(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("valuechange").Value = 1

    End Sub

    Public Sub AMaA3DBDD1P3rV4Xo(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "销售模块_特殊离职人员_打款列表", 1)

    End Sub

    Public Sub A5nQoX2ip5vq1B4eE(ByVal e As Foxtable.ControlEventArgs)
        Forms("琅琊阁_维护状态").Show()

    End Sub

    Public Sub A0fknNJ4N5M0aox28(ByVal e As Foxtable.ControlEventArgs)
        ' Queries the log record only on the log page and only for a positive resource id, so a
        ' new record with id zero runs no query.
        If e.Sender.SelectedPage.Text = "日志" Then
            Dim resourceId As Integer = e.Form.Controls("resourceId").value
            If resourceId > 0 Then
                e.Form.Controls("record").text = Functions.Execute("查询记录", resourceId)
            End If
        ElseIf e.Sender.SelectedPage.Text = "关联候选人" Then


        End If

    End Sub

    Public Sub Avw9z6EF6csxpGdQ5(ByVal e As Foxtable.ControlEventArgs)
        ' Loads the table if absent, then reloads it with a condition that keeps every row that
        ' has an identity value.
        If Not DataTables.Contains("外部_商务流向_假流向匹配") Then
            DataTables.Load("外部_商务流向_假流向匹配")
        End If

        DataTables("外部_商务流向_假流向匹配").LoadFilter = " _Identify is not null"
        DataTables("外部_商务流向_假流向匹配").Load

    Dim SF As New SaveFileDialog
    SF.Filter = "Excel|*.xls"

    If SF.ShowDialog = DialogResult.OK Then
    ' Exports only the three level columns, and the empty Filter leaves every loaded row in the
    ' export.
    Dim EP As New Exporter
    EP.SourceTableName = "外部_商务流向_假流向匹配"

    EP.Format = "Excel"

    EP.Fields = "一级,二级,三级"

    EP.Filter = ""

    EP.FilePath = SF.FileName

    EP.Export
    MessageBox.Show("导出成功")
    End If

    End Sub

    Public Sub AYcJ6zp9y74lcdLYz(ByVal e As Foxtable.FormEventArgs)
        Dim tabIndex As String = Vars("窗口传递参数文本")
        ' The tab index arrives as text in a shared variable and is converted on assignment. On
        ' the third tab, the selected node text is copied from the tree view of the form named in
        ' another shared variable, so a node must already be selected there.
        e.Form.Controls("TabControl1").SelectedIndex = tabIndex
        If e.Form.Controls("TabControl1").SelectedIndex = 2 Then
            Dim tv1 As Foxtable.WinForm.TreeView = Forms(Vars("传递窗口名称")).Controls("treeview1")
            e.Form.Controls("fullname4").text = tv1.SelectedNode.Text
        End If

    End Sub

    Public Sub ACCxBSlgBhx5YSuuf(ByVal e As Foxtable.FormEventArgs)

        ' Presses the form's refresh button so that loading uses the same code path as a manual
        ' refresh.
        e.Form.Controls("刷新").PerformClick()

    End Sub

    Public Sub AnlXwxCxSXBy3DGJi(ByVal e As Foxtable.ControlEventArgs)
        Tables("内勤模块_手机及卡号管理_Table2").Filter = "  手机号码  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  "


    End Sub

    Public Sub AULR1gn1t7OjRK9do(ByVal e As Foxtable.ControlEventArgs)
        ' Moves the selection down one row, then saves whichever row is current after the move.
        Syscmd.Row.MoveDown
        CurrentTable.Current.Save

    End Sub

    Public Sub Ad66AVOHeYqJQBdgq(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("更新招聘hr").performClick()

    End Sub

    Public Sub AP2rK44Fq783y9Gcf(ByVal e As Foxtable.ControlEventArgs)
        ' An empty box sets the always-true filter "1=1", which shows every row again.
        If e.Sender.Text = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else
            Tables(e.Form.Name & "_Table1").Filter = "storageName like '%" & e.Sender.Text.Replace("'", "''") & "%' "
        End If

    End Sub

    Public Sub AIQCd2TsShvUBNjaL(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("连接官网数据库")
        Forms("官网招聘模块").Show()

    End Sub

    Public Sub AZLA2fJTh9l9Fe9LW(ByVal e As Foxtable.ControlEventArgs)
        ' Each non-empty criterion adds one condition to this list, and the list is joined with
        ' AND at the end.
        Dim Filter As New List(Of String)
        Dim sStatus As String = e.Form.Controls("sStatus").text
        If sStatus = "" Then

        Else
            ' A comma-separated status list becomes an IN list, for example "a,b" gives "status In
            ' ('a','b')".
            Dim fl = "status In ('" & sStatus.Replace(",", "','") & "')"
            Filter.Add(fl)
        End If

        Dim Str As String = e.Form.Controls("keyWord").text.trim
        Dim key() As String = {"storageName", "hName", "staffName", "staffId"}

        Dim filterText As String = ""
        For Each k As String In key
            filterText = filterText & " or " & k & " like '%" & Str.Replace("'", "''") & "%'"
        Next


        ' The loop leaves a leading " or ". Trim removes the space, Trim("o") and Trim("r") remove
        ' the word, and the text then starts with the first column's like condition. The string
        ' ends in a quote, so the trailing side is untouched.
        filterText = filterText.Trim.Trim("o").Trim("r")
        If Str = "" Then
        Else
            Filter.Add("(" & filterText & ")")
        End If

        Dim Pro As String = e.Form.Controls("province").text.trim
        If Pro <> "" Then
            Filter.Add("province like '%" & Pro.Replace("'", "''") & "%'")
        End If

        ' If no criterion was given, Join returns an empty string and the filter is cleared.
        Tables(e.Form.Name & "_Table1").Filter = String.Join(" AND ", Filter.ToArray)
        Tables(e.Form.Name & "_Table1").Sort = "createTime desc"

    End Sub

    Public Sub AbQTJ0Lbzl4gC8CO6(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("同步微信打卡时间", Now.Year, Now.Month)

    End Sub

    Public Sub Ae6svQASivdyG6FQn(ByVal e As Foxtable.ControlEventArgs)

        Dim y As Integer = Now.Year()

        Dim tp As String = ""

        ' Lists years from the current one down to 2023. The text starts with a pipe, and for a
        ' current year two past the cutoff the loop runs three times, newest first.
        Dim n As Integer = Now.Year
        While n >= 2023

            tp = tp & "|" & n

            n = n - 1
        End While
        e.Sender.ComboList = tp

    End Sub

    Public Sub AnmPkhHvuviONNeBs(ByVal e As Foxtable.ControlEventArgs)
        ' Marks the current demand row as short of staff and saves it immediately, so the change
        ' reaches the database without a separate save.
        Tables(e.Form.Name & "_Table4").Current("人员需求") = "缺人"
        Tables(e.Form.Name & "_Table4").Current.Save()

    End Sub

    Public Sub AqvVAAPpztm4LmD89(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "生产_电力监控_基础数据", 1)
    End Sub

    Public Sub ABWpujG3zcUMJXhvh(ByVal e As Foxtable.ControlEventArgs)

        ' The archived state hides the button, the label and the responsible staff field, and any
        ' other state shows all three again.
        If e.Sender.text = "归档" Then
            e.Form.Controls("button1").visible = False
            e.Form.Controls("label4").visible = False
            e.Form.Controls("responsibleStaffName").visible = False
        Else
            e.Form.Controls("button1").visible = True
            e.Form.Controls("label4").visible = True
            e.Form.Controls("responsibleStaffName").visible = True
        End If

    End Sub

    Public Sub A7H8wmUJARPcGdOMu(ByVal e As Foxtable.ControlEventArgs)
        Dim i As Integer = e.Form.Controls("id").value
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' Reloads only the rows whose accountId equals the id control's value.
        t.DataTable.LoadFilter = "a.accountId =" & i
        t.DataTable.Load()


    End Sub

    Public Sub AjMxSDcvDLsqEzRdZ(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        t.DataTable.LoadFilter = "id is not null"
        t.DataTable.Load()
        t.Sort = "formNum desc"

    End Sub

    Public Sub AbOpFfPZuhcnuXWiw(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("result").value = 0

    End Sub

    Public Sub AjBNQfvYVBMjcXW8B(ByVal e As Foxtable.ControlEventArgs)
        ' Any of the five asset fields containing the typed text keeps the row, because the
        ' conditions are joined with OR.
        Dim Text As String, Fields() As String = {"sAssetName", "sAssetNum", "sDeviceNum", "sRemark", "newDeviceNum"}, Flt As New List(Of String), Fld As String
        Text = e.Sender.text
        For Each Fld In Fields
            Flt.Add(Fld & " like '%" & Text.Replace("'", "''") & "%'")
        Next
        Tables(e.Form.Name & "_Table1").Filter = String.Join(" or ", Flt.ToArray)


    End Sub

    Public Sub ANYLoVYja3M15dddt(ByVal e As Foxtable.ControlEventArgs)

        Dim y As Integer = Now.Year()

        Dim tp As String = ""

        ' Same year list as the other year picker: current year down to 2023, with a leading pipe.
        Dim n As Integer = Now.Year
        While n >= 2023

            tp = tp & "|" & n

            n = n - 1
        End While
        e.Sender.ComboList = tp

    End Sub

    Public Sub AJx9K0OVpKEBMZFNu(ByVal e As Foxtable.ControlEventArgs)
        Dim v As Double = e.Sender.value
        ' Rounds the entered number to two decimals and writes it back, for example 3.456 becomes
        ' "3.46".
        e.Sender.value = Format(v, "0.00")
    End Sub

    Public Sub A9t4SlgJhu1JhntEX(ByVal e As Foxtable.ControlEventArgs)
        ' Reads the hospital search text from the AssignMarketing form, not from the sender, so
        ' the handler depends on that form being open.
        Dim txt As Foxtable.WinForm.TextBox = DirectCast(Forms("AssignMarketing").Controls("txtH"), Foxtable.WinForm.TextBox)
        Dim strHospitalName As String = txt.Value
        If strHospitalName Is Nothing Then
            Exit Sub
        End If

        Dim cmd As New SQLCommand
        cmd.ConnectionName = "hrnew"
        ' Looks up hospitals whose name contains the text, on the "hrnew" connection, and returns
        ' only the id and name.
        cmd.CommandText = $"select _Identify as ID, 终端医院名称 as 医院名称 from 基础档案_终端医院 where 终端医院名称 like '%{strHospitalName.Replace("'", "''")}%'"

        Dim dt = cmd.ExecuteReader
        Tables("AssignMarketing_tbH").DataSource = dt
        ' Shows the id column narrow and the name column wide, 20 and 200.
        Tables("AssignMarketing_tbH").SetColVisibleWidth("ID|20|医院名称|200")

    End Sub

    Public Sub ADDtvnzSi7HDFnCQl(ByVal e As Foxtable.ControlEventArgs)
        If Tables("V招聘模块_招聘人才库").Current("四型结果") <> "" And Tables("V招聘模块_招聘人才库").Current("四型结果") IsNot Nothing Then
            Dim test As String = Tables("V招聘模块_招聘人才库").Current("四型结果")
            ' The result is expected as four colon-separated parts, for example "1:2:3:4", one for
            ' each of the four type columns in order. Any other count shows the format message and
            ' changes no column.
            Dim tests() As String = test.Split(":")
            If tests.Length = 4 Then
                Tables("V招聘模块_招聘人才库").Current("我") = tests(0)
                Tables("V招聘模块_招聘人才库").Current("武") = tests(1)
                Tables("V招聘模块_招聘人才库").Current("生") = tests(2)
                Tables("V招聘模块_招聘人才库").Current("物") = tests(3)
            Else
                MsgBox("四型测试结果格式不正确")
            End If
        End If


    End Sub

End Module
