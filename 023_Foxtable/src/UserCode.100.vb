' Event handlers for several Foxtable forms, each reaching the form through its event argument and
' its tables by the form name plus a suffix such as _Table1. Some handlers load or filter those
' tables, some narrowing rows after a permission check through Functions.Execute("ZMQX", ...),
' others building LIKE filters from typed text. Several export a table to an .xls file and open
' it, while others pass values to another form through Vars or by writing that form's controls
' before closing. With Option Compare Text, string comparisons such as = "" and <> "|" ignore
' case.
Option Compare Text

Imports Foxtable
Imports Foxtable.Web
Imports System.Data.OleDb
Imports System.IO
Imports System.Security.Cryptography
Imports C1.C1Excel
Imports Newtonsoft.Json
Imports System.IO.Path
Imports Microsoft.Office.Interop

Partial Public Module UserCode


    Public Sub AWfJtQrIEUgkejM7p(e As Foxtable.FormEventArgs) '窗口打开时



        ' The Shanghai permission is checked first, so a user holding both gets the Shanghai area.
        ' With neither, condition stays Nothing, which concatenates as empty, and the load filter
        ' becomes just " a.beDel = 0".
        Dim condition As String
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤专员上海") = True Then
            condition = "(a.belongedArea = '上海') and "
        ElseIf Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤专员德清") = True Then
            condition = "(a.belongedArea = '德清') and "
        End If
        '解决循环引用加载不出数据的问题
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = condition & " a.beDel = 0"
        Tables(e.Form.Name & "_Table1").DataTable.Load()

        ' This loads non-sales staff who are either not yet cleared or listed in
        ' lyg_hr_sales_special_resign.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "职员身份  = '非销售' and (moneyBeClear = 0 or 员工编号 in (select staffId from lyg_hr_sales_special_resign) )"
        Tables(e.Form.Name & "_Table2").DataTable.Load()
        ' Load fetches rows from the database by LoadFilter. Filter then hides, in memory only,
        ' the loaded rows whose _Identify has a value.
        Tables(e.Form.Name & "_Table2").Filter = "_Identify is null"

        Tables(e.Form.Name & "_Table3").Sort = "部门分组"

        ' The two controls show who currently holds each attendance-clerk permission.
        e.Form.Controls("考勤专员德清").text = Functions.Execute("查询全部授权人员", "【劳资_日常工作_考勤管理_考勤专员德清】")
        e.Form.Controls("考勤专员上海").text = Functions.Execute("查询全部授权人员", "【劳资_日常工作_考勤管理_考勤专员上海】")

    End Sub

    Public Sub AYUDDOUy7194tzfHI(e As Foxtable.ControlEventArgs) '离开控件时

        Dim table2 As Foxtable.Table = Tables(e.Form.Name & "_Table2")
        Dim connectCondition As String = e.Form.Controls("connectCondition").text
        Dim ThisCondition As String
        ' A single row needs no connector. Two or more rows need one, so with no connector, or
        ' with no rows, conditionTotal is left as it was.
        If table2.Rows.Count = 1 Or (table2.Rows.Count > 1 And connectCondition <> "") Then
            Dim Condition As List(Of String) = New List(Of String)
            For Each myRow In table2.Rows
                Condition.Add(myRow("condition"))
            Next
            ' For example, rows "A>1" and "B<2" with connector "and" give "A>1 and B<2".
            ThisCondition = Join(Condition.ToArray, " " & connectCondition & " ")
            e.Form.Controls("conditionTotal").text = ThisCondition
        Else
            ThisCondition = ""
        End If

    End Sub

    Public Sub AnlkYw6bNNEQ8xV9E(e As Foxtable.ControlEventArgs) '按钮点击()
        ' The empty Then branch means a user with the salary permission simply carries on to the
        ' export.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") = True Then
        Else
            MsgBox("你没有权限")
            Return
        End If
        Dim Dialog As New SaveFileDialog()
        Dialog.Filter = "Excel文件|*.xls"
        If Dialog.ShowDialog() = DialogResult.OK Then
            ' The export keeps row numbers and cell styles and writes only visible rows and
            ' columns, so the current filter shapes the file.
            Dim Flags As SaveExcelFlags = New SaveExcelFlags()
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(Dialog.FileName, "薪资数据", Flags)

            ' Starting a process on the saved path opens the workbook in whatever program handles
            ' .xls files.
            Dim P As Foxtable.Process = New Foxtable.Process()
            P.File = Dialog.FileName
            P.Start()
        End If
    End Sub

    Public Sub AoI5ipupOi4jD99Xo(e As Foxtable.ControlEventArgs) '按钮点击()
        Dim wgc() = {"浙江我武生物科技股份有限公司",
                     "浙江我武商务咨询有限公司",
                     "上海我武干细胞科技有限公司",
                     "浙江我武干细胞科技有限公司",
                     "上海示例医药科技有限公司",
                     "浙江示例医药科技有限公司"}

        Dim B销受托方 As Foxtable.WinForm.Button = e.Form.Controls("button3")
        Dim B委托方 As Foxtable.WinForm.Button = e.Form.Controls("button1")
        Dim B删除 As Foxtable.WinForm.Button = e.Form.Controls("button5")
        ' The start date is set once, before the loop, and applies to every name in the list.
        e.Form.Controls("dDatestart").value = New Date(2020, 1, 1)

        ' For each name, the source control is set first and the three buttons then run in a fixed
        ' order: fetch one side's data, clear existing data, fetch the other side's data. Each
        ' click's handler reads the source text that was just set.
        For Each wgcn In wgc
            e.Form.Controls("数据源").text = wgcn
            B销受托方.PerformClick() '销受托方数据
            B删除.PerformClick() '清除已有数据
            B委托方.PerformClick() '委托方数据
        Next

    End Sub

    Public Sub Aq02xUWCy962IoTC9(e As Foxtable.FormEventArgs) '窗口打开时
        ' Copies the number that the opening code left in Vars into this form's id control.
        e.Form.Controls("id").value = Vars("窗口传递参数数字")
    End Sub

    Public Sub AFg8F5XZfA6vgVnG6(e As Foxtable.ControlEventArgs) '按钮点击()

        Dim Dialog As New SaveFileDialog()
        Dialog.Filter = "Excel文件|*.xls"
        If Dialog.ShowDialog() = DialogResult.OK Then
            Dim Flags As SaveExcelFlags = New SaveExcelFlags()
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            ' The sheet name joins the y and m control values with 年 and 月 before 销量数据.
            Tables(e.Form.Name & "_Table1").SaveExcel(Dialog.FileName, e.Form.Controls("y").value & "年" & e.Form.Controls("m").value & "月销量数据", Flags)

            Dim P As Foxtable.Process = New Foxtable.Process()
            P.File = Dialog.FileName
            P.Start()
        End If
    End Sub

    Public Sub Av1LMQ6Za6fk2QDzb(e As Foxtable.ControlEventArgs) '控件内容改变后
        Dim Value As String = e.Sender.text

        Dim filt0 As String
        Dim str As String() = {"收件单位", "收件地址", "寄件人"}
        Dim s As String '循环变量使用的是str内的字段名称
        For Each s In str
            ' filt0 starts as Nothing and concatenates as empty. Each field adds " or field like
            ' '%text%'", with single quotes doubled.
            filt0 += " or " + s + " like '%" + Value.Replace("'", "''") + "%'"
        Next

        ' Trim drops the leading space, and Trim("o") then Trim("r") strip the first "or". For
        ' example, " or 收件单位 like '%x%' or ..." becomes " 收件单位 like '%x%' or ...". The tail ends
        ' in a quote, so the trims leave it alone.
        Dim filt As String = filt0.Trim.Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = filt

    End Sub

    Public Sub APr9ffFXHZWqwrdqu(e As Foxtable.ControlEventArgs) '窗体关闭时
        e.Form.Controls("cVenName").text = "未知供应商"
    End Sub

    Public Sub Apu1qRr6JJPcV3euT(e As Foxtable.ControlEventArgs) '标签点击()
        ' Static keeps the last click time between calls. A second click within 500 ms returns
        ' early, so a fast double click opens the form only once.
        Static LastClickTime As Date
        Dim Span As TimeSpan = System.DateTime.Now - LastClickTime
        LastClickTime = System.DateTime.Now
        If Span.TotalMilliseconds < 500 Then Return

        Forms("系统_账号密码管理_配置模块密码").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub ABaAbnDLtrgLMpq3L(e As Foxtable.ControlEventArgs) '单击去掉筛选
        ' Empty text clears the filter. Otherwise the escaped text is matched against eight
        ' contact columns, and any match keeps the row.
        If e.Form.Controls("TextBox1").text = "" Then

            Tables(e.Form.Name & "_Table33").Filter = "  "
        Else
            Tables(e.Form.Name & "_Table33").Filter = "  通讯电话  like '%" & EscapeLikeFilterText(e.Form.Controls("TextBox1").text) & "%' or  公司电话  like '%" & EscapeLikeFilterText(e.Form.Controls("TextBox1").text) & "%' or  城市  like '%" & EscapeLikeFilterText(e.Form.Controls("TextBox1").text) & "%' or 省份  like '%" & EscapeLikeFilterText(e.Form.Controls("TextBox1").text) & "%' or  员工编号  like '%" & EscapeLikeFilterText(e.Form.Controls("TextBox1").text) & "%' or 员工姓名  like '%" & EscapeLikeFilterText(e.Form.Controls("TextBox1").text) & "%' or 公司邮箱 like '%" & EscapeLikeFilterText(e.Form.Controls("TextBox1").text) & "%'  or 协调人员 like '%" & EscapeLikeFilterText(e.Form.Controls("TextBox1").text) & "%'   "

        End If

    End Sub

    Public Sub AkwUpX6QvHk9N5Qq4(e As Foxtable.ControlEventArgs) '控件内容改变后
        ' An open-ended contract clears the expiry date and hides it with its label. Any other
        ' choice shows both again but does not restore a date.
        If e.Sender.text = "无固定期限" Then
            e.Form.Controls("到期日期").value = Nothing
            e.Form.Controls("到期日期").visible = False
            e.Form.Controls("Label4").visible = False
        Else
            e.Form.Controls("到期日期").visible = True
            e.Form.Controls("Label4").visible = True
        End If
    End Sub

    Public Sub AKMjyZrltTIro7LpA(e As Foxtable.ControlEventArgs) '按钮点击()
        ' The clicked button's name becomes the status on the resume form.
        Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
        e.Form.Close()
    End Sub

    Public Sub AnreiURFAbziKj21b(e As Foxtable.ControlEventArgs) '按钮点击()
        ' This status can be set only after a phone record has been written on the resume form.
        If Forms("V招聘模块_简历查看new").Controls("电话沟通记录").text = "" Then
            MsgBox("请先添加电话沟通记录")
            Return
        End If
        Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
        e.Form.Close()
    End Sub

    Public Sub AJ7iTD0ezNjsCrj0p(e As Foxtable.ControlEventArgs) '控件内容改变后
        ' The reload ignores the changed value and always fetches employed non-sales staff who
        ' have no role.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "职员身份='非销售' and 雇佣状态 ='在职' and 角色 is null"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub AJQMnV15Dw84cVyEy(e As Foxtable.ControlEventArgs) '控件内容改变后
        ' Same OR-of-LIKE pattern as above, with the text escaped by EscapeLikeFilterText across
        ' four inventory columns.
        Dim Value As String = EscapeLikeFilterText(e.Sender.text)

        Dim filt0 As String
        Dim str As String() = {"cInvName", "cInvStd", "alias", "CAS"}
        Dim s As String '循环变量使用的是str内的字段名称
        For Each s In str
            filt0 += " or " + s + " like '%" + Value + "%'"
        Next

        Dim filt As String = filt0.Trim.Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = filt

    End Sub

    Public Sub AVPvP3YnLYeOizdDF(e As Foxtable.ControlEventArgs) '控件内容改变后
        Dim myTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        Dim tableValue As String = e.Form.Controls("窗口传递参数文本").text

        Dim filt0 As String = ""
        ' The parameter text is split on "|". Only when it has exactly five parts is the fifth
        ' taken as a company name, e.g. "a|b|c|d|X" adds sCompanyName ='X' and.
        If tableValue.Split("|").Length = 5 Then
            filt0 = "sCompanyName ='" & tableValue.Split("|")(4).Replace("'", "''") & "' and "
        End If

        ' The sender text is read as name|id. A bare "|" means no keeper was chosen, which loads
        ' records whose keeper id is empty or null. Otherwise the part after "|" is the keeper id.
        If e.Sender.text <> "|" Then
            Dim keeper As String = e.Sender.text.split("|")(1)
            myTable.DataTable.LoadFilter = filt0 & "sState = '正常' and sKeeperStaffId ='" & keeper.Replace("'", "''") & "' and beDel = 0"
            myTable.DataTable.Load()
        Else
            myTable.DataTable.LoadFilter = filt0 & "beDel = 0 and sState = '正常' and (sKeeperStaffId = '' or sKeeperStaffId is null)"
            myTable.DataTable.Load()
        End If
    End Sub

    Public Sub AiyppT9RCEtr9JCY5(e As Foxtable.ControlEventArgs) '控件内容改变后
        ' Quotes are doubled, and the text is matched against staff number or name in Table3.
        Dim Value As String = Replace(e.Sender.text, "'", "''")

        Dim filt0 As String
        Dim str As String() = {"员工编号", "员工姓名"}
        Dim s As String '循环变量使用的是str内的字段名称
        For Each s In str
            filt0 += " or " + s + " like '%" + Value + "%'"
        Next

        Dim filt As String = filt0.Trim.Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table3").Filter = filt

    End Sub

    Public Sub Adiyqbsgrz7YOXAIO(e As Foxtable.ControlEventArgs) '按钮点击()
        Vars("窗口传递参数文本") = "新增"
        Forms("销售模块_特殊单据费用管理_模板管理").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub A5eQ3FdOhKpVwX2vf(e As Foxtable.ControlEventArgs) '按钮点击()
        '清除流向表当前显示数据
        Dim archivedCount As Integer = 0
        ' Table.Rows holds only the rows currently shown, so archived rows hidden by the filter
        ' are not counted.
        For Each myRow In Tables("流向_原始数据_Table1").Rows
            If myRow("状态") = "已归档" Then archivedCount += 1
        Next

        If archivedCount > 0 Then
            MessageBox.Show("当前存在已归档数据,无法执行清除操作!")
        Else
            Dim message As DialogResult = MessageBox.Show("确认删除吗?点击是将删除当前显示的所有数据!", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If message = DialogResult.Yes Then
                ' Deleting by the table's own Filter expression removes the rows that match what
                ' is displayed, and Save writes those deletions to the database.
                Tables("流向_原始数据_Table1").DataTable.DeleteFor(Tables("流向_原始数据_Table1").Filter)
                Tables("流向_原始数据_Table1").Save()
                MessageBox.Show("已删除")
            Else
                MessageBox.Show("已取消")
            End If

        End If

    End Sub

    Public Sub AsGSEzStddqU71oEJ(e As Foxtable.ControlEventArgs) '按钮点击()
        ' The generic display form receives "formName|tableName" through Vars.
        Vars("窗口传递参数") = e.Form.Name & "|" & e.Form.Name & "_Table2"
        Dim 数据列 As String = ""
        ' Every column name is followed by "|", e.g. columns A and B give "A|B|".
        For Each 列 In Tables(e.Form.Name & "_Table2").DataTable.DataCols

            数据列 = 数据列 & 列.Name & "|"

        Next

        Vars("数据列") = 数据列
        Forms("通用窗口显示").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub AJogfuMMfYB3lW051(e As Foxtable.ControlEventArgs) '按钮点击()
        ' Only holders of the market edit permission may open the hospital form in add mode.
        If Functions.Execute("ZMQX", "销售协调_市场_市场管理_编辑") = True Then
        Else
            MsgBox("对不起,您没有新增医院的权限")
            Return
        End If
        Vars("窗口传递参数") = "新增"
        Forms("市场管理_新增编辑医院").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

End Module
