' Event handlers for several Foxtable forms covering attendance marking, Excel imports, a
' resignation mail preview, unlocking and deleting rows, and load filters. Two pairs of handlers
' share state. The Table3 edit handler writes "id|stateN" to the variable 窗口传递参数文本 and opens the
' marking form, and that form's Load handler splits the same variable. The mail form's Load fills
' TextBox1 and starts a timer, and each tick syncs TextBox1 with the web editor. Option Compare
' Text makes the "=" string tests here case-insensitive, while .NET Contains and Replace stay
' case-sensitive.
Option Compare Text

Imports Foxtable

Public Module UserCode

    '表单 [考勤管理_非销考勤历史] 的事件 Table1.Cols.AfterColEdit
    Public Sub AVWD6rqf66ngmfgla(e As Foxtable.ControlEventArgs)
        Dim col As Col = OO_00oOO.Tables(e.Form.Name & "_Table3").Cols(OO_00oOO.Tables(e.Form.Name & "_Table3").ColSel) '主表
        ' Only columns whose names contain "day" or "img" open the marking form. Contains ignores
        ' Option Compare Text, so "Day5" would exit.
        If (col.Name.Contains("day") = False And col.Name.Contains("img") = False) Then
            Exit Sub
        End If
        Dim drRow As Row
        Dim state As String
        Dim id As Integer
        drRow = OO_00oOO.Tables(e.Form.Name & "_Table3").Current
        id = drRow("id1")
        ' Strips the markers to leave the day number. For example, "day12A" becomes "12", which
        ' gives state "state12".
        Dim num = col.Name.Replace("day", "").Replace("A", "").Replace("B", "").Replace("img", "")
        state = "state" & num

        ' The receiving Load handler splits this text on "|" and reads parts 0 and 1, so the id
        ' must come first and the state second.
        OO_00oOO.Vars.Var("窗口传递参数文本") = id & "|" & state
        OO_00oOO.Forms("考勤管理_非销考勤特殊状态标记").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    '按钮 [考勤管理_销售提点工资导入] 的事件 Click
    Public Sub ApMMPoJ5Yl9zUz57q(e As Foxtable.ControlEventArgs)
        ' This runs before the dialog, so the delete, the reload and the final Save all happen
        ' even when the user cancels.
        OO_00oOO.DataTables("销售考核工资导入内部表").DeleteFor("  ")
        OO_00oOO.DataTables("销售考核工资导入内部表").Load(True)

        Dim fd As OpenFileDialog = New OpenFileDialog()
        fd.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        fd.Multiselect = True
        If fd.ShowDialog() = DialogResult.OK Then
            Dim filelist As String() = fd.FileNames
            For Each files As String In filelist
                Dim merge As New Merger
                merge.SourcePath = files
                ' Lower-casing first means "a.XLSX" is read as Excel2007, and any other file is
                ' read as legacy Excel.
                If files.ToLower().Contains(".xlsx") Then
                    merge.Format = "Excel2007"
                Else
                    merge.Format = "Excel"
                End If
                ' Only the sheet named Sheet1 is merged from each selected workbook.
                merge.SourceTableName = "Sheet1$"
                merge.DataTableName = "销售考核工资导入内部表"
                merge.Merge()
            Next
        End If
        OO_00oOO.DataTables("销售考核工资导入内部表").Save()
    End Sub


    ''' <summary>
    ''' Takes the path from the "fl" control or asks for a file, then imports three known columns
    ''' into this form's Table1.
    ''' </summary>
    Public Sub A561imdIwk8kMh1F1(e As Foxtable.ControlEventArgs)
        Dim path As String = e.Form.Controls("fl").text
        Dim defRowId As Integer
        If path = "" Then
            Dim ofd As OpenFileDialog = New OpenFileDialog()
            ofd.Filter = "Excel文件|*.xls;*.xlsx"
            If ofd.ShowDialog() = DialogResult.OK Then
                path = ofd.FileName
            Else
                Exit Sub
            End If
        End If

        Dim Excel = New XLS.Book(path)
        Dim sheet As XLS.Sheet = Excel.Sheets(0)
        Dim map As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        ' Scans header cells 0 to 50 of row 0 and maps each column index to its header text. That
        ' text is also used as the target column name. defRowId stays 0 if no 员工编号 header is
        ' found.
        For i As Integer = 0 To 50
            Dim sheetCol = sheet(0, i).Text
            If sheetCol = "员工编号" Then
                defRowId = i
            ElseIf sheetCol = "员工姓名" Then
            ElseIf sheetCol = "总分" Then
            Else
                Continue For
            End If
            map.Add(i, sheetCol)
        Next
        ' Fewer than three matched headers aborts before the table is touched.
        If map.Count < 3 Then
            MsgBox("数据不足,请检查,需要表头有 员工编号,员工姓名,总分 三列")
            Exit Sub
        End If
        Dim dtTable As Table = OO_00oOO.Tables(e.Form.Name & "_Table1") '主表
        dtTable.DataTable.DeleteFor("")
        ' Data starts at row 1 and stops at the first empty employee-number cell, or after row
        ' 10000.
        For r As Integer = 1 To 10000
            If sheet(r, defRowId).Text = "" Then
                Exit For
            End If
            Dim row = dtTable.AddNew()
            For Each col As Integer In map.Keys
                ' Every value is copied as cell text into the column named by its header.
                row(map(col)) = sheet(r, col).Text
            Next
        Next
    End Sub

    '窗体 [考勤管理_非销考勤特殊状态标记] 的事件 Load
    Public Sub AmjmE2826IgPkKJfl(e As Foxtable.FormEventArgs)
        ' Expects the "id|state" text set before the form opened. Part 0 goes to saleYear and part
        ' 1 to saleMonth. A value without "|" makes index 1 throw.
        e.Form.Controls("saleYear").value = OO_00oOO.Vars.Var("窗口传递参数文本").split("|")(0)
        e.Form.Controls("saleMonth").value = OO_00oOO.Vars.Var("窗口传递参数文本").split("|")(1)
        OO_00oOO.Functions.Execute("表头中文化函数", OO_00oOO.Tables(e.Form.Name & "_Table1").Name)
        Dim t2 = OO_00oOO.Tables(e.Form.Name & "_Table2")
        t2.DataTable.DataRows.Clear(True)
        Dim t1 = OO_00oOO.Tables(e.Form.Name & "_Table1") '主表
        t1.DataTable.DataRows.Clear(True)
        ' Registers the user style 匹配失败 with Color.Red and Color.Black.
        t1.DataTable.AddUserStyle("匹配失败", Color.Red, Color.Black)
    End Sub

    '按钮 [邮件查看_打开查看模式] 的事件 Click
    Public Sub AHoFZ5y5QuQLNOm50(e As Foxtable.ControlEventArgs)
        Dim Sender As WinForm.Control = CType(e.Sender, WinForm.Control)
        If TypeOf Sender Is WinForm.Button Then
            ' Static keeps the last click time across calls. On the first click it is the DateTime
            ' default, so elapsed is very large.
            Static lastEnter As DateTime = Nothing
            Dim elapsed As TimeSpan = DateTime.Now - lastEnter
            lastEnter = DateTime.Now
            If elapsed.TotalMilliseconds < 1000 Then

            End If

        End If
    End Sub

    '窗体 [人员_离职结算] 的事件 Click
    Public Sub A0tbVbmG3NT939S2G(e As Foxtable.ControlEventArgs)
        Dim year As Integer = 2019
        Dim yearList As String
        Dim now2 = Now.AddMonths(2)
        ' Lists years from 2019 through the year two months ahead, so in the last two months of a
        ' year the next year is already offered. The string starts with "|".
        For y As Integer = year To now2.Year
            yearList &= "|" & y
        Next
        e.Sender.ComboList = yearList

    End Sub

    '窗体 [邮件查看_打开查看模式] 的事件 Load
    Public Sub A3MZrrE4TBa3UlMuv(e As Foxtable.FormEventArgs)
        '编辑器输出设置
        Dim browser As WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        browser.Address = "http://www.company.example/WEB2015/sysfile/editor/examples/default.html"
        ' The subject and the template placeholders below come from the current row of the
        ' employee-management Table1. With no current row, these lines fail.
        e.Form.Controls("邮件标题").text = "【协作系统】【离职通知】" & OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Current("省份") & " " & OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Current("城市") & " 销售 " & OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Current("员工姓名") & "离职通知!"

        e.Form.Controls("离职邮件模版").text = e.Form.Controls("离职邮件模版").text.replace("[姓名]", OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Current("员工姓名"))
        e.Form.Controls("离职邮件模版").text = e.Form.Controls("离职邮件模版").text.replace("[省份]", OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Current("省份"))
        e.Form.Controls("离职邮件模版").text = e.Form.Controls("离职邮件模版").text.replace("[城市]", OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Current("城市"))
        e.Form.Controls("离职邮件模版").text = e.Form.Controls("离职邮件模版").text.replace("[工号]", OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Current("员工编号"))
        e.Form.Controls("离职邮件模版").text = e.Form.Controls("离职邮件模版").text.replace("[开始办理离职日期]", OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Current("提出离职时间"))

        ' TextBox1 holds the HTML that the timer pushes into the editor and later reads back.
        e.Form.Controls("TextBox1").text = e.Form.Controls("离职邮件模版").text
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 500
    End Sub

    '窗体 [邮件查看_打开查看模式] 的事件 TimerTick
    Public Sub AfxCkjY7EGVpMs3W1(e As Foxtable.FormEventArgs)
        If e.Form.ExistControl("WebBrowser1") Then
            ' The editor lives in the page's first frame, so nothing happens until that frame
            ' exists.
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                ' 编辑器校验 = 0 means the editor has not been filled yet. After the single push it is
                ' set to 1, and from then on every tick copies the editor's HTML back into
                ' TextBox1.
                If OO_00oOO.Vars.Var("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("TextBox1").text
                    OO_00oOO.Vars.Var("编辑器校验") = 1
                End If
                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub

    '按钮 [招聘_人才中心_简历库_解锁按钮] 的事件 Click
    Public Sub ARxsMjifOQchjUffu(e As Foxtable.ControlEventArgs)
        ' ZMQX decides the permission. On a falsy result the user is told and nothing is unlocked.
        If OO_00oOO.Functions.Execute("ZMQX", "招聘_人才中心_简历库_修改职位") Then
        Else
            MsgBox("你没有这个权限,请找人事主管开通该权限")
            Exit Sub
        End If
        e.Form.Controls("DropBox1").ReadOnly = Foxtable.BooleanEnum.False
        MsgBox("已解锁")
        ' Hiding the button makes the unlock a one-time action while the form is shown.
        e.Sender.Visible = False
    End Sub

    '按钮 [模式选择_关闭] 的事件 Click
    Public Sub ADGpNBNuWJsKQJp2Q(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    '按钮 [主管_上个月业绩信息取消] 的事件 Click
    Public Sub AGxStMyEBOhpsCbAC(e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("代表管理_随机抽查").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    '按钮 [按钮1] 的事件 Click
    Public Sub AsjJNGMdPmHFknEUW(e As Foxtable.ControlEventArgs)
        Dim i As Integer = 0
        Dim r As Row
        ' Any archived row among the rows Table1 currently shows blocks the whole clear.
        For Each r In OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Rows
            If r("状态") = "已归档" Then
                i += 1
            End If
        Next

        If i > 0 Then
            MessageBox.Show("当前存在已归档数据,无法执行清除操作!")
            Exit Sub
        End If

        Dim dr As DialogResult = MessageBox.Show("确认删除吗?点击是将删除当前显示的所有数据!", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dr = DialogResult.Yes Then
            ' Deletes with the table's current Filter, so the deleted rows match what the user
            ' sees. The change is then saved.
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.DeleteFor(OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Filter)
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Save()
            MessageBox.Show("已删除")
        Else
            MessageBox.Show("已取消")
        End If
    End Sub

    '按钮 [筛选按钮] 的事件 Click
    Public Sub AGsQCqBbA4VJw1whV(e As Foxtable.ControlEventArgs)
        Dim belongedYear As Integer = e.Form.Controls("year").value
        Dim belongedMonth As Integer = e.Form.Controls("month").value
        ' Builds the load filter from the two integer controls. For example, 2023 and 5 give
        ' "a.belongedYear = 2023 and a.belongedMonth = 5". Load(True) then reloads Table1 with
        ' that filter.
        OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.belongedYear = " & belongedYear & " and a.belongedMonth = " & belongedMonth
        OO_00oOO.Tables.Item(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

End Module
