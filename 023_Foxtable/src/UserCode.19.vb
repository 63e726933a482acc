' Event handlers for Foxtable forms that work on the current rows and on grids named after their
' form plus "_Table1". One handler builds a nested FTP folder from the current archive record and
' opens the FTP manager there. Another syncs recent personality-test results into matching
' talent-pool rows. Others build filters, toggle batch review, export a grid to Excel, or set
' shared Vars before opening another form. Under Option Compare Text, the string comparisons with
' =, <> and Select Case below are text comparisons, not binary ones.
Option Compare Text

Imports System.Math
Imports System.Data.OleDb
Imports System.Web.HttpUtility
Imports System.Security.Cryptography
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net.Mail
Imports System.Net.Sockets
Imports Newtonsoft.Json
Imports System.Reflection

Imports Foxtable
Imports Foxtable.Web
Imports Foxtable.Scripting
Imports Foxtable.Data

Imports C1.Win.C1Command
Imports C1.C1Excel
Imports C1.C1Report
Imports JWM.Public.CommFun
Imports AesForJwm

Partial Public Module UserCode

    ''' <summary>
    ''' 档案室统一上传点击事件执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub Am8RlHQBM2JPq69At(ByVal e As Foxtable.ControlEventArgs)
        Dim lei As String
        Dim yi As String
        Dim er As String
        Dim san As String
        Dim pa As String
        Dim ftp As New Foxtable.FTPClient()
        ftp.Host = "192.168.2.9"
        ftp.Account = "ftpuser"
        ftp.Password = "<FTP_PASSWORD>"
        ftp.Port = 21
        ftp.RenameEnabled = False
        ' Five paths are built, each one level deeper than the last, from the current row's 类名,
        ' 一类名称, 二类名称, 三类名称 and 文件名称. For example, 类名 A and 一类名称 B give \档案室\A for lei and \档案室\A\B
        ' for yi.
        lei = "\档案室\" & Tables("档案模块_常规档案").Current("类名")
        yi = "\档案室\" & Tables("档案模块_常规档案").Current("类名") & "\" & Tables("档案模块_常规档案").Current("一类名称")
        er = "\档案室\" & Tables("档案模块_常规档案").Current("类名") & "\" & Tables("档案模块_常规档案").Current("一类名称") & "\" & Tables("档案模块_常规档案").Current("二类名称")
        san = "\档案室\" & Tables("档案模块_常规档案").Current("类名") & "\" & Tables("档案模块_常规档案").Current("一类名称") & "\" & Tables("档案模块_常规档案").Current("二类名称") & "\" & Tables("档案模块_常规档案").Current("三类名称")
        pa = "\档案室\" & Tables("档案模块_常规档案").Current("类名") & "\" & Tables("档案模块_常规档案").Current("一类名称") & "\" & Tables("档案模块_常规档案").Current("二类名称") & "\" & Tables("档案模块_常规档案").Current("三类名称") & "\" & Tables("档案模块_常规档案").Current("文件名称")
        ' The deepest path is stored in 电子文件 and the row is saved before any FTP call, so the
        ' record holds the path whether or not the later folder steps succeed.
        Tables("档案模块_常规档案").Current("电子文件") = pa
        Tables("档案模块_常规档案").Current.Save()
        ' The checks run from the top level down, so each parent is checked or created before its
        ' child.
        If Not ftp.DirExists(lei) Then
            ftp.MakeDir(lei)
        End If
        If Not ftp.DirExists(yi) Then
            ftp.MakeDir(yi)
        End If
        If Not ftp.DirExists(er) Then
            ftp.MakeDir(er)
        End If
        If Not ftp.DirExists(san) Then
            ftp.MakeDir(san)
        End If
        ' The file name itself becomes the last folder level, and the manager opens inside it.
        If Not ftp.DirExists(pa) Then
            ftp.MakeDir(pa)
        End If
        ' The stored path uses backslashes, but the FTP root needs forward slashes, so \档案室\A
        ' becomes /档案室/A.
        ftp.RootDir = pa.Replace("\", "/")
        ftp.OpenManager()
    End Sub


    ''' <summary>
    ''' 商务模块_畅迪领料_领料单新增按钮点击事件执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub AkJvV8f2L8XEnKeMB(ByVal e As Foxtable.ControlEventArgs)
        Forms("商务模块_畅迪领料_新增领料").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub


    ''' <summary>
    ''' 行政_月度显示窗口的年度字段下拉时加载执行的代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub AtlR71U0T6rKKu0oW(ByVal e As Foxtable.ControlEventArgs)
        ' The string returned by the shared function 获取下拉有效年, called with 2024, becomes the
        ' combo's item list. It is rebuilt each time this event fires.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)
    End Sub


    ''' <summary>
    ''' 同步九型测评结果事件执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub AITmBYoxPxAudAW1A(ByVal e As Foxtable.ControlEventArgs)

        Dim sqlCommand As Foxtable.SQLCommand
        Dim tableDt As Foxtable.DataTable

        Dim animal As String

        Dim today = Date.Today
        ' The window covers seven days back, so day D reads only results whose 开始时间 is on or after
        ' D minus 7.
        Dim preDay = today.AddDays(-7)
        sqlCommand = New Foxtable.SQLCommand
        sqlCommand.ConnectionName = "测评结果数据源"
        sqlCommand.CommandText = "select * From {九型测试结果} Where 开始时间 >= " & "'" & preDay & "'"
        ' The source rows are read in full first. The same command object is then reused for each
        ' lookup against the hrnew connection.
        tableDt = sqlCommand.ExecuteReader(True)
        For Each row As Foxtable.DataRow In tableDt.DataRows
            ' Rows with an empty 结果 are skipped, and nothing is looked up for them.
            If row("结果") <> "" And Not row("结果") Is Nothing Then
                sqlCommand.ConnectionName = "hrnew"
                ' A match needs the exact 姓名 and a 联系电话 containing the test's 手机 value. Single
                ' quotes are doubled so the values stay inside the SQL literals.
                sqlCommand.CommandText = "select * From {V招聘模块_招聘人才库} Where [姓名] = '" & (row("姓名") & "").Replace("'", "''") & "' and 联系电话 like '%" & (row("手机") & "").Replace("'", "''") & "%'"
                Dim resultTable As Foxtable.DataTable = sqlCommand.ExecuteReader(True)
                ' Only the first matching talent-pool row is updated, even when several match.
                If resultTable Is Nothing = False And resultTable.DataRows.Count > 0 Then
                    Dim s As String = row("结果")
                    animal = Nothing

                    If s.Length >= 36 Then
                        ' Each count comes from the first 36 characters. Splitting on a character
                        ' yields one more piece than it has occurrences, so "我和我" splits into
                        ' three pieces and gives 2.
                        resultTable.DataRows(0)("我9") = ((s.Substring(0, 36)).Split("我"c).Length) - 1
                        resultTable.DataRows(0)("和") = ((s.Substring(0, 36)).Split("和"c).Length) - 1
                        resultTable.DataRows(0)("公") = ((s.Substring(0, 36)).Split("公"c).Length) - 1
                        resultTable.DataRows(0)("司") = ((s.Substring(0, 36)).Split("司"c).Length) - 1
                        resultTable.DataRows(0)("共") = ((s.Substring(0, 36)).Split("共"c).Length) - 1
                        resultTable.DataRows(0)("同") = ((s.Substring(0, 36)).Split("同"c).Length) - 1
                        resultTable.DataRows(0)("来") = ((s.Substring(0, 36)).Split("来"c).Length) - 1
                        resultTable.DataRows(0)("成") = ((s.Substring(0, 36)).Split("成"c).Length) - 1
                        resultTable.DataRows(0)("长") = ((s.Substring(0, 36)).Split("长"c).Length) - 1
                        ' The nine counts are joined with colons in the fixed order
                        ' 长,成,来,同,共,司,公,和,我9, giving a string such as 3:5:2:4:6:3:5:4:4.
                        resultTable.DataRows(0)("九型结果") = resultTable.DataRows(0)("长") & ":" & resultTable.DataRows(0)("成") & ":" & resultTable.DataRows(0)("来") & ":" & resultTable.DataRows(0)("同") & ":" & resultTable.DataRows(0)("共") & ":" & resultTable.DataRows(0)("司") & ":" & resultTable.DataRows(0)("公") & ":" & resultTable.DataRows(0)("和") & ":" & resultTable.DataRows(0)("我9")
                    End If

                    If s.Length >= 4 Then
                        ' The last four characters pick the animal. The positions take 公/成, 同/来,
                        ' 我/和 and 共/公, and the sixteen cases cover every combination of these. For
                        ' example, a result ending 成来我共 gives 狮子.
                        Dim res As String = Right(s, 4)
                        Select Case res
                            Case "公同我共"
                                animal = "猫头鹰"
                            Case "公来和共"
                                animal = "狐狸"
                            Case "公同和公"
                                animal = "树懒"
                            Case "成来我共"
                                animal = "狮子"
                            Case "成同和公"
                                animal = "鹿"
                            Case "成同我共"
                                animal = "章鱼"
                            Case "公同和共"
                                animal = "猫"
                            Case "公来和公"
                                animal = "水獭"
                            Case "成同我公"
                                animal = "狼"
                            Case "公来我公"
                                animal = "海豚"
                            Case "成来和共"
                                animal = "蜜蜂"
                            Case "成同和共"
                                animal = "海狸"
                            Case "成来我公"
                                animal = "狗"
                            Case "公同我公"
                                animal = "猫鼬"
                            Case "公来我共"
                                animal = "鹦鹉"
                            Case "成来和公"
                                animal = "大象"
                        End Select
                    End If

                    ' animal is reset for each row. If the result is shorter than 4
                    ' characters or its ending matches no case, 动物 is left as it was.
                    If animal IsNot Nothing Then
                        resultTable.DataRows(0)("动物") = animal
                    End If
                    ' Each matched row is saved as soon as it is processed, so rows already
                    ' handled stay written if a later iteration fails.
                    resultTable.Save()
                End If

            End If
        Next
        ' The message appears after the loop whatever number of rows matched.
        MsgBox("九型结果同步完成")
    End Sub

    ''' <summary>
    ''' 招聘_关键字查询文本改变事件执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub AYPIorGER4USom8kK(ByVal e As Foxtable.ControlEventArgs)
        ' Any text filters the grid on four columns with a contains match, with single quotes
        ' doubled. Empty text sets the filter to 1=1, which shows every row.
        If e.Sender.Text <> "" Then
            Dim key As String = (e.Sender.Text & "").Replace("'", "''")
            Tables(e.Form.Name + "_Table1").Filter = "bankNum like '%" & key & "%' or beneficiaryName like '%" & key & "%' or bankType like '%" & key & "%' or companyName like '%" & key & "%' "
        Else
            Tables(e.Form.Name + "_Table1").Filter = "1=1"
        End If
    End Sub

    ''' <summary>
    ''' 修改简历表取消修改点击事件执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub A3aq8mJmPYxY9daOm(ByVal e As Foxtable.ControlEventArgs)
        ' Reject drops the current row's unsaved edits before the form closes, so nothing typed in
        ' the form is kept.
        Tables("招聘培训_简历库").Current.Reject()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' 招聘人才库单据卡片点击开启关闭批量审核按钮执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub AHgelGZpxD06u2mtb(ByVal e As Foxtable.ControlEventArgs)
        ' The button's own caption serves as the on/off state. Turning batch review on shows the
        ' grid's check boxes and 批量拒绝, and hides Button2 and Button5. Turning it off reverses all
        ' four changes.
        If e.Form.Controls("开启批量审核").Text = "开启批量审核" Then
            Tables(e.Form.Name + "_Table1").ShowCheckBox = True
            e.Form.Controls("开启批量审核").Text = "关闭批量审核"
            e.Form.Controls("批量拒绝").Visible = True
            e.Form.Controls("Button2").Visible = False
            e.Form.Controls("Button5").Visible = False
        Else
            Tables(e.Form.Name + "_Table1").ShowCheckBox = False
            e.Form.Controls("开启批量审核").Text = "开启批量审核"
            e.Form.Controls("批量拒绝").Visible = False
            e.Form.Controls("Button2").Visible = True
            e.Form.Controls("Button5").Visible = True
        End If
    End Sub

    ''' <summary>
    ''' 人员信息_离职合同使用单跳转鸟_离职员工列表记录加载执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub AZX6vflDecCsrz1ju(ByVal e As Foxtable.ControlEventArgs)
        ' The load filter is set before Load, which reads it. It keeps rows with ydd.beDel = 0 and
        ' leaves out the one h.id value given. Sorting happens after the rows are loaded.
        Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = "ydd.beDel=0 and h.id <> 2364"
        Tables(e.Form.Name + "_Table1").DataTable.Load()
        Tables(e.Form.Name + "_Table1").Sort = "fullname asc"
    End Sub

    ''' <summary>
    ''' 工作台_新增患者档案加载执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub AJBL9PCOA4GvanZ9J(ByVal e As Foxtable.ControlEventArgs)
        ' Opening is refused when either the hospital or the department of the current market row
        ' is blank.
        If Tables("销售模块_工作台_我的市场").Current("终端医院名称") = "" Or Tables("销售模块_工作台_我的市场").Current("科室名称") = "" Then
            MessageBox.Show("添加患者档案必须先选择对应的科室!")
        Else
            Forms("销售模块_工作台_新增患者档案").Open(Int32.MaxValue, Int32.MaxValue)
        End If
    End Sub

    ''' <summary>
    ''' 工作台设置导出列按钮点击事件执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub AJtHID54q2B03AgIa(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog() = DialogResult.OK Then
            Dim flag As New Foxtable.SaveExcelFlags
            ' The export includes row numbers and cell styles, and VisibleOnly limits it to what
            ' the grid currently shows.
            flag.RowNumber = True
            flag.CellStyle = True
            flag.VisibleOnly = True
            Tables(e.Form.Name + "_Table1").SaveExcel(sfd.FileName, "Sheet1", flag)

            ' After saving, the file is started as a process, which opens it with the program that
            ' handles .xls files.
            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            p.Start()
        End If
    End Sub

    ''' <summary>
    ''' 招聘培训_人才库_查询选定日期点击事件执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub A64caPLjyB0A08ycK(ByVal e As Foxtable.ControlEventArgs)
        ' Order is checked only when both dates are set. With one date missing, no comparison is
        ' made.
        If e.Form.Controls("开始日期").value IsNot Nothing And e.Form.Controls("结束日期").value IsNot Nothing Then
            If e.Form.Controls("开始日期").value > e.Form.Controls("结束日期").value Then
                MsgBox("开始日期不能大于结束日期")
                Exit Sub
            End If
        End If


        ' Each control name is also the column it filters, so a new entry here needs a control and
        ' a column with that name.
        Dim ctrlNameArray() As String = {
            "姓名", "手机", "招聘地点"
        }
        Dim filters As New List(Of String)
        Dim filter As String = ""
        Dim c As String
        For Each c In ctrlNameArray
            If e.Form.Controls(c).text = "" Then
                Continue For
            End If

            filters.Add(c & " Like '%" & (e.Form.Controls(c).text & "").Replace("'", "''") & "%'")
        Next

        If e.Form.Controls("开始日期").value IsNot Nothing Then
            ' Only the date part of the start value is used, so the bound begins at midnight of
            ' that day.
            filters.Add("开始时间 >= '" & e.Form.Controls("开始日期").value.Date & "'")
        End If
        If e.Form.Controls("结束日期").value IsNot Nothing Then
            ' Adding one day makes the whole end day count. An end date of D gives the bound D+1
            ' at midnight, and because the test is <, that exact instant is excluded.
            filters.Add("开始时间 < '" & e.Form.Controls("结束日期").value.adddays(1).Date & "'")
        End If

        ' Conditions are joined with " and ". With nothing filled in, the load filter is an empty
        ' string.
        filter = String.Join(" and ", filters.ToArray)

        With Tables(e.Form.Name + "_Table1")
            .DataTable.LoadFilter = filter
            .DataTable.Load()
            ' Newest 开始时间 first, applied after loading.
            .Sort = "开始时间 desc"
        End With
    End Sub

    ''' <summary>
    ''' 行政_查询窗口的年和月
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub Ah8CEYj0TEyWeFedK(ByVal e As Foxtable.FormEventArgs)
        ' Both fields come from one month back, so a run in January fills December of the previous
        ' year.
        e.Form.Controls("年").Value = Now.AddMonths(-1).Year
        e.Form.Controls("月").Value = Now.AddMonths(-1).Month
    End Sub

    ''' <summary>
    ''' 重新提交ERP上班签到单控件按钮点击事件执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub AR84sciwtl6D4PsFX(ByVal e As Foxtable.ControlEventArgs)
        '记录打开窗口的窗口名称
        Vars("通用模块_传递窗口名称") = e.Form.Name
        '记录需要传递哪2个字段，如"员工姓名|员工编号"
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        '记录指定窗口传递人员的数据
        Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份"
        '记录指定窗口传递人员显示的表头
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80"
        '设置默认过滤
        Vars("窗口传递人员字段条件") = "雇佣状态  = '在职' and  架构 like '%张三%' "
        '记录接收控件的列表
        Vars("通用模块_传递控件接收字段") = "requestChiefHr|requestChiefHrStaffId"

        ' All six Vars entries are written before the query form is shown, so they hold this
        ' form's settings when it opens.
        Forms("通用模块_人员信息_全自定义查询").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    ''' <summary>
    ''' 行政模块_采购_用友入库单筛选窗口打开执行代码
    ''' </summary>
    ''' <param name="e"></param>
    Public Sub Aga57mhBPQ6zNqmtB(ByVal e As Foxtable.ControlEventArgs)
        Forms("行政模块_采购_用友入库单_筛选").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

End Module
