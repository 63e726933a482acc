' Event handlers for several Foxtable forms: they toggle control states, build filters and
' database load conditions from typed text and date pickers, export tables to Excel, and open
' other forms. Handlers pass values to one another through the shared Vars collection, for example
' a caller stores a number or a pipe-separated text in Vars and then opens a form whose load
' handler reads it back. Most handlers find their grid as the form name plus "_Table1" or
' "_Table2", so they only work on forms whose tables follow that naming.
Option Compare Text
Imports Foxtable
Imports Foxtable.Font
Imports Foxtable.Web
Imports System.Math
Imports System.Web
Imports C1.C1Excel
Imports Newtonsoft.Json
Imports System.Net.Mail
Imports System.IO
Imports Foxtable.Web.Server
Imports Foxtable.Web.Server.Controls
Imports Foxtable.ControlEnums

Partial Public Module UserCode
    '点击取消按钮
    Public Sub ABqNuldhzCedSB16K(ByVal e As Foxtable.ControlEventArgs)
        ' Reject drops the current row's unsaved edits. The control changes below put the form
        ' back into browse mode: record actions and the tree are on, the save and cancel buttons
        ' are off, and the fields are read-only.
        Tables("基础档案_组织架构").Current.Reject()
        '设置窗口控件的状态
        e.Form.Controls("增加").Enabled = True
        e.Form.Controls("修改").Enabled = True
        e.Form.Controls("删除").Enabled = True
        e.Form.Controls("撤销").Enabled = True
        e.Form.Controls("反撤").Enabled = True

        e.Form.Controls("放弃").Enabled = False
        e.Form.Controls("保存").Enabled = False

        e.Form.Controls("部门代码").enabled = False
        e.Form.Controls("部门名称").enabled = False
        e.Form.Controls("使用").enabled = False

        e.Form.Controls("选择").enabled = False
        e.Form.Controls("TreeView1").enabled = True
    End Sub

    '数据库中员工姓名、员工编号或公司邮箱对应的员工信息中任一字段包含窗体中对应的“员工姓名”、“员工编号”或“公司邮箱”控件中的内容时
    Public Sub AQ8HVGx4dWrVWb5kU(ByVal e As Foxtable.ControlEventArgs)
        ' Builds one OR condition over three fields from the typed text and applies it as a local
        ' filter on Table2.
        Dim str As String = e.Sender.text
        Dim whereSql As String
        For Each item In New String() {"员工姓名", "员工编号", "公司邮箱"}
            ' Single quotes are doubled and [ ] * % are bracketed, so the typed text matches literally.
            whereSql &= " or " & item & " like '%" & EscapeLikeFilterText(str) & "%'"
        Next
        ' whereSql starts as " or 员工姓名 like …", so after Trim the string begins with "or".
        ' Trim("o") and then Trim("r") remove those two letters, and the result begins at the
        ' first field name. The end is always "%'", so trimming does not touch it.
        whereSql = whereSql.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table2").Filter = whereSql
    End Sub

    Public Sub A0sPVNDDOW5gII9qy(ByVal e As Foxtable.ControlEventArgs)
        Dim yjfl As Integer = e.Form.Controls("wId").value
        Dim table As Table = Tables.Item(e.Form.Name & "_Table1")
        Dim s As DateTime = e.Form.Controls("startDate").value
        ' Only 出库单 records for the chosen wId are loaded. The date bounds below are added only
        ' when their picker holds a value.
        Dim sql = "a.fType = '出库单' and b.wId =" & yjfl
        If e.Form.Controls("startDate").value IsNot Nothing Then
            ' The date is joined into the SQL as text, so it uses the current culture's date
            ' format.
            sql &= " and b.createTime >='" & s & "'"
        End If

        If e.Form.Controls("endDate").value IsNot Nothing Then
            ' The end bound is moved forward one day and compared with <, so records made at any time
            ' on the chosen end date D are included, but not those from D+1 at midnight.
            Dim en As DateTime = e.Form.Controls("endDate").value.adddays(1)
            sql &= " and b.createTime <'" & en & "'"
        End If
        ' LoadFilter plus Load reloads Table1 from the database with this condition and replaces
        ' the rows already loaded.
        table.DataTable.LoadFilter = sql
        table.DataTable.Load()
    End Sub

    Public Sub AXH2blm2H0Pyby81C(ByVal e As Foxtable.ControlEventArgs)
        Forms("医易网_分组表").Show()
    End Sub

    Public Sub AoHXoYpn2WxPWvUer(ByVal e As Foxtable.FormEventArgs)
        ' The passed text must contain a "|": the year is before it and the month after it.
        ' Without it, index 1 is out of range.
        e.Form.Controls("saleYear").value = Vars("窗口传递参数文本").split("|")(0)
        e.Form.Controls("saleMonth").value = Vars("窗口传递参数文本").split("|")(1)

        Functions.Execute("表头中文化函数", Tables(e.Form.Name & "_Table1").Name)
        Dim table As Table = Tables(e.Form.Name & "_Table2")
        ' Both tables are emptied so the form opens with no leftover rows. Table1 then gets a red
        ' 匹配失败 style that rows can be given.
        table.DataTable.DataRows.Clear()
        Dim table1 = Tables(e.Form.Name & "_Table1")
        table1.DataTable.DataRows.Clear()
        table1.DataTable.AddUserStyle("匹配失败", Color.Red, Color.Black)
    End Sub

    Public Sub ATtxE5c1VC4PiTHHi(ByVal e As Foxtable.ControlEventArgs)
        ' Old is Static, so it keeps the previous click time across calls. A button click within
        ' 1000 ms of the previous one returns early. Old is updated before the check, so a run of
        ' quick clicks keeps restarting the window.
        Static Old As Date
        If TypeOf e.Sender Is Foxtable.WinForm.Button Then
            Dim span As TimeSpan = Date.Now - Old
            Old = Date.Now
            If span.TotalMilliseconds < 1000 Then
                Exit Sub
            End If
        End If
    End Sub

    Public Sub ANpKZYDXsw1BLO2a2(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub AvwFSczfTkVA2DEfG(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables.Item(e.Form.Name & "_Table1")

        ' Ticks the check box of each row in Table1.
        For Each row As Row In table.Rows
            row.Checked = True
        Next
    End Sub

    Public Sub AdLE10Beod3W8Kp8A(ByVal e As Foxtable.ControlEventArgs)
        Static Old As Date
        If TypeOf e.Sender Is Foxtable.WinForm.Button Then
            Dim span As TimeSpan = Date.Now - Old
            Old = Date.Now
            If span.TotalMilliseconds < 1000 Then
                Exit Sub
            End If
        End If
    End Sub

    Public Sub A6yZ2AM3l9irzEqKI(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the customer code and a zero number to the warning form through Vars before
        ' showing it.
        Vars("窗口传递参数文本") = e.Form.Controls("cCusCode").text
        Vars("窗口传递参数数字") = 0
        Forms("商务模块_流向管理新_设置预警").Show()
    End Sub

    Public Sub Ah0iKYceShjrA9ZHr(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_数据导入_表名") = "内部表_内勤计算_一级流向"
        Forms("通用模块_数据导入").Open()

    End Sub

    Public Sub AUo5hEH5tspJj6UFt(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        ' Refresh is clicked before the user styles are added, so the load runs first. The
        ' createTime column is then shown with date and time.
        e.Form.Controls("刷新").PerformClick()
        Dim col = Tables(e.Form.Name & "_table1").Cols("createTime")
        col.DataCol.SetDateTimeFormat(DateTimeFormatEnum.LongDateTime)
        Dim table As Table = Tables(e.Form.Name & "_Table1")

        table.DataTable.AddUserStyle("已通过", Color.Lime, Color.Black)
        table.DataTable.AddUserStyle("已拒绝", Color.Red, Color.Black)
        table.DataTable.AddUserStyle("待审核", Color.White, Color.Black)
    End Sub

    Public Sub AstwTFU2NWWnhOV59(ByVal e As Foxtable.FormEventArgs)
        ' Reads the number that the opening form left in Vars.
        e.Form.Controls("_Identify").text = Vars("窗口传递参数数字")
    End Sub

    Public Sub A8lbtr4bMPvnrvMXw(ByVal e As Foxtable.FormEventArgs)
        '初始化校验
        Vars("编辑器校验") = 0
    End Sub

    '把网页html给到弹窗或控件
    Public Sub A1A4FAuSlXi2v1Zpq(ByVal e As Foxtable.FormEventArgs)
        ' Copies the body HTML of the first frame of the browser's page. The page needs at least
        ' one loaded frame, or indexing Frames(0) fails.
        e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
    End Sub

    Public Sub A669ZzcpD0vIkoRWJ(ByVal e As Foxtable.ControlEventArgs)
        ' Shows only rows whose staff_id is empty or null.
        Tables(e.Form.Name & "_Table1").Filter = "staff_id = '' Or staff_id Is null"
    End Sub

    Public Sub AeMjXCiVmXaf2NrqH(ByVal e As Foxtable.FormEventArgs)
        ' The plan year comes from the opening form through Vars. Clicking button1 after the style
        ' is added loads the data for that year.
        Dim planYear As Integer = Vars("窗口传递参数数字")
        e.Form.Controls("planYear").text = planYear
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已选择区域", Color.Lime, Color.Black)
        e.Form.Controls("button1").performClick
    End Sub

    Public Sub AaeNOUWInGfRSSPwC(ByVal e As Foxtable.FormEventArgs)
    End Sub
    '查询工号或姓名
    Public Sub AZuslhT82TMN84UCY(ByVal e As Foxtable.ControlEventArgs)
        ' Empty text sets an always-true filter, which shows every row again. Otherwise single
        ' quotes are doubled so the text can't end the LIKE string early.
        If e.Sender.Text = "" Then
            Tables(e.Form.Name & "_Table2").Filter = "1=1"
        Else
            Tables(e.Form.Name & "_Table2").Filter = "工号 like '%" & Replace(e.Sender.Text, "'", "''") & "%' or 姓名 like '%" & Replace(e.Sender.Text, "'", "''") & "%'"
        End If
    End Sub

    Public Sub Ac41usmNsDtEKYrOT(ByVal e As Foxtable.ControlEventArgs)
        Dim sfDlg As New System.Windows.Forms.SaveFileDialog

        sfDlg.Filter = "Excel文件|*.xls"
        If sfDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim Flags As New SaveExcelFlags
            Flags.RowNumber = True
            Flags.CellStyle = True
            ' Only visible columns and rows are exported, along with row numbers, cell styles and
            ' merged ranges. The saved file is then opened with its associated program.
            Flags.VisibleOnly = True
            Flags.MergedRanges = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfDlg.FileName, "Sheet1", Flags)
            Dim pro As New Foxtable.Process
            pro.File = sfDlg.FileName
            pro.Start()
        End If

    End Sub

    Public Sub Ag4wuECzdcukFQP1J(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数数字") = e.Form.Controls("_Identify").value
        Functions.Execute("打开窗口通用方法", "V招聘模块_修改四型测试结果", 1)
    End Sub

    Public Sub Aznjdyp9PEt9NPSRL(ByVal e As Foxtable.ControlEventArgs)
        ' For the 校招 option, the resume source field and its label are hidden.
        If e.Sender.text = "校招" Then
            e.Form.Controls("Label3").Visible = False
            e.Form.Controls("简历来源").Visible = False
        Else
            e.Form.Controls("Label3").Visible = True
            e.Form.Controls("简历来源").Visible = True
        End If

    End Sub

    Public Sub AWejt5dwBipEOScC5(ByVal e As Foxtable.ControlEventArgs)
        ' Everything below runs only when ZMQX returns true for this upload key. Otherwise a
        ' no-permission message is shown.
        If Functions.Execute("ZMQX", "销售专用_文档_入职必读_上传") Then
            Dim t As Table = Tables("表A")
            ' 表A becomes the main table before the FTP manager opens.
            MainTable = t
            Dim ftp As New Foxtable.FTPClient
            ftp.Host = "203.0.113.10"
            ftp.Account = "ftpuser"
            ftp.Password = "<FTP_PASSWORD>"
            ftp.Port = 22
            ' The manager allows uploads only: rename, download, delete, make-directory and
            ' open-file are all turned off.
            ftp.RenameEnabled = False
            ftp.UploadEnabled = True
            ftp.DownloadEnabled = False
            ftp.DeleteEnabled = False
            ftp.MakerDirEnabled = False
            ftp.OpenFileEnabled = False
            ftp.RootDir = "/ftphost.example/xiezuo/download/"
            If Not ftp.Connected Then
                If ftp.Connect() Then
                    ftp.OpenManager()
                Else
                    MessageBox.Show("连接FTP失败!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Else
            MessageBox.Show("您好,您没有上传协调资料的权限,请联系管理员!")
        End If

    End Sub


    Public Sub ACKJ3P10bgHGMQJ9V(ByVal e As Foxtable.ControlEventArgs)
        ' The picker form reads which form to fill, the source field and the receiving control
        ' from Vars, so these must be set before it opens.
        Vars("通用模块_传递窗口名称") = "劳资模块_人员档案_编辑员工"
        Vars("通用模块_传递数据来源字段") = "部门代码"
        Vars("通用模块_传递控件接收字段") = "所属部门代码"
        Forms("通用模块_组织架构_选择").Open()
    End Sub

    Public Sub AZX2vkwdUHZQ6vJPS(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递窗口名称") = "内勤模块_手机及卡号管理_新增手机"
        ' Both lists are split on "|" and paired by position: 员工编号→工号, 员工姓名→使用者, 部门分组→省份.
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|部门分组"
        Vars("通用模块_传递控件接收字段") = "工号|使用者|省份"
        Forms("通用模块_人员信息_查询").Open
    End Sub

    Public Sub AdqFIJaKHiTn5lrw4(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables.Item(e.Form.Name & "_Table1")

        For Each row As Row In table.Rows
            row.Checked = True
        Next
    End Sub

    Public Sub ASaUXGrRNIA5VHVfl(ByVal e As Foxtable.FormEventArgs)
        Dim comm As New Foxtable.SQLCommand

        comm.ConnectionName = "测评结果数据源"

        ' Loads items with smallid 16 to 18, newest first, with the columns renamed for display,
        ' and binds the result directly as Table1's data source.
        comm.CommandText = "select  _Identify as 编号,smallid as 分类编号,smallName as 分类名称,title as 公告标题,about as 链接地址,addtime as 发布日期 from  cms_news where smallid>15 and smallid<19 order by addtime desc  "

        Dim dt As Foxtable.DataTable = comm.ExecuteReader
        Tables(e.Form.Name & "_Table1").DataSource = dt
    End Sub

    Public Sub AzmprGUZixvMG5JKj(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_查看主科室数量").Show()
    End Sub

    Public Sub ApdYtkl1ZyuJCQtiY(ByVal e As Foxtable.ControlEventArgs)
        Dim d As DateTime = e.Sender.value
        ' Any date earlier than the first day of 2000 clears the picker.
        Select Case d
            Case < New DateTime(2000, 1, 1)
                e.Sender.value = Nothing
        End Select
    End Sub

    Public Sub AsNvxzxd8WAsvZil4(ByVal e As Foxtable.ControlEventArgs)
        Dim d As DateTime = e.Sender.value
        Select Case d
            ' Any date after the first day of 2000 moves to the last day of its month. A February
            ' day in a leap year becomes the 29th. The boundary day itself is left unchanged.
            Case > New DateTime(2000, 1, 1)
                e.Sender.value = New DateTime(d.Year, d.Month, DateTime.DaysInMonth(d.Year, d.Month))
        End Select
    End Sub

    Public Sub AmNm6wpcfGQH1tgX9(ByVal e As Foxtable.ControlEventArgs)
        ' Unlocks the resignation text fields for editing.
        e.Form.Controls("本人离职原因陈述").Enabled = True
        e.Form.Controls("直接主管意见陈述").Enabled = True
        e.Form.Controls("其他情况记录").Enabled = True
        e.Form.Controls("本人离职原因陈述").Enabled = True
    End Sub
End Module
