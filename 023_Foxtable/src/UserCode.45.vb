Option Compare Text
Imports Foxtable
Imports Foxtable.Command
Imports System.Drawing.Printing
Imports System.IO
Imports System.Net.Mail
Imports System.Web
Imports C1.C1Excel
Imports Foxtable.Themes
Imports System.Data.OleDb
Imports belrilin.Public
Imports System.Reflection
Imports Newtonsoft.Json

Partial Public Module UserCode

    ''' <summary>
    ''' Copies the text of each named control into the column of the same name on the current row of
    ''' 个人模块_用人申请_table1, then saves that row and closes the form. A row must already be current,
    ''' and every control name listed must exist on the form, since the lookups are not checked.
    ''' Every value is written as the control's text, including the date and count fields.
    ''' </summary>
    Public Sub AWxBr3xvdYOfUeIwi(ByVal e As Foxtable.ControlEventArgs)
        Tables("个人模块_用人申请_table1").Current("岗位职责") = e.Form.Controls("岗位职责").text
        Tables("个人模块_用人申请_table1").Current("人事部经理意见") = e.Form.Controls("人事部经理意见").text
        Tables("个人模块_用人申请_table1").Current("期望到岗日期") = e.Form.Controls("期望到岗日期").text
        Tables("个人模块_用人申请_table1").Current("任职要求_工作地点") = e.Form.Controls("任职要求_工作地点").text
        Tables("个人模块_用人申请_table1").Current("任职要求_工作经验及年限") = e.Form.Controls("任职要求_工作经验及年限").text
        Tables("个人模块_用人申请_table1").Current("任职要求_户籍要求") = e.Form.Controls("任职要求_户籍要求").text
        Tables("个人模块_用人申请_table1").Current("任职要求_年龄范围") = e.Form.Controls("任职要求_年龄范围").text
        Tables("个人模块_用人申请_table1").Current("任职要求_其他") = e.Form.Controls("任职要求_其他").text
        Tables("个人模块_用人申请_table1").Current("任职要求_全职or兼职") = e.Form.Controls("任职要求_全职or兼职").text
        Tables("个人模块_用人申请_table1").Current("任职要求_性别") = e.Form.Controls("任职要求_性别").text
        Tables("个人模块_用人申请_table1").Current("任职要求_学历") = e.Form.Controls("任职要求_学历").text
        Tables("个人模块_用人申请_table1").Current("任职要求_专业") = e.Form.Controls("任职要求_专业").text
        Tables("个人模块_用人申请_table1").Current("任职要求_专业资格") = e.Form.Controls("任职要求_专业资格").text
        Tables("个人模块_用人申请_table1").Current("申请人") = e.Form.Controls("申请人").text
        Tables("个人模块_用人申请_table1").Current("申请时间") = e.Form.Controls("申请时间").text
        Tables("个人模块_用人申请_table1").Current("用人部门") = e.Form.Controls("用人部门").text
        Tables("个人模块_用人申请_table1").Current("用人部门总监or副总意见") = e.Form.Controls("用人部门总监or副总意见").text
        Tables("个人模块_用人申请_table1").Current("招聘人数") = e.Form.Controls("招聘人数").text
        Tables("个人模块_用人申请_table1").Current("招聘岗位") = e.Form.Controls("招聘岗位").text
        Tables("个人模块_用人申请_table1").Current("招聘原因") = e.Form.Controls("招聘原因").text
        Tables("个人模块_用人申请_table1").Current("总经理意见") = e.Form.Controls("总经理意见").text
        ' The row is saved before the message box and close, so closing the form cannot drop the
        ' edits made above.
        Tables("个人模块_用人申请_table1").Current.Save()
        MessageBox.Show("保存成功")
        e.Form.Close()

    End Sub

    ''' <summary>
    ''' Setting Filter replaces whatever filter the table had, so only rows whose status is 提交 stay
    ''' visible.
    ''' </summary>
    Public Sub AkVH2SxfQWVtWqt8n(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.Table
        dt = Tables(e.Form.Name & "_Table1")

        dt.Filter = "status = '提交'"

    End Sub

    ''' <summary>
    ''' Takes the SQL typed into the "sql" control, puts the last two digits of the chosen year in
    ''' place of the *开头* marker, runs the query through DataTableSQLSelect against 电子监管码 and binds
    ''' the result to Table2. For example, year 2024 gives CStr = "2024", and Substring(2, 2) =
    ''' "24". A year with fewer than four digits makes Substring throw.
    ''' </summary>
    Public Sub AdohQ6ZSrtEZXkMiz(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.DataTable
        Dim tm As Table
        Dim sql As String
        Dim year As Integer
        sql = e.Form.Controls("sql").text
        year = e.Form.Controls("jgmYear").value
        sql = sql.Replace("*开头*", CStr(year).Substring(2, 2))
        tm = Tables(e.Form.Name & "_Table2")
        dt = Functions.Execute("DataTableSQLSelect", "电子监管码", sql, False)
        tm.DataSource = dt
    End Sub

    ''' <summary>
    ''' Reads the id left in Vars("窗口传递参数数字"). AbuVGF8udgdVW5Aqn in this module sets that variable
    ''' before it opens a window, so the variable has to be set before this form loads. With id 15
    ''' the load filter becomes "a.salesId =15", and Load then fetches only those rows before the
    ''' column headers are translated.
    ''' </summary>
    Public Sub AyIlqnux30vpAYCcL(ByVal e As Foxtable.FormEventArgs)
        Dim salesId As Integer
        Dim tm As Table
        salesId = Vars("窗口传递参数数字")
        tm = Tables(e.Form.Name & "_Table1")
        tm.DataTable.LoadFilter = "a.salesId =" & salesId
        tm.DataTable.Load()
        Functions.Execute("表头中文化函数", tm.Name)
    End Sub
    ''' <summary>
    ''' Exports Table3 to an .xls file, but only if every row already has 总经理意见 filled in. The first
    ''' row with an empty value stops the export before any workbook is built.
    ''' </summary>
    Public Sub AEIcxgQVe0hXMX3Ax(ByVal e As Foxtable.ControlEventArgs)
        Dim rw As Row
        For Each rw In Tables(e.Form.Name & "_Table3").Rows
            If rw("总经理意见") = "" Then
                MsgBox("总经理尚未完成评估,无法导出")
                Exit Sub
            End If
        Next

        Dim headers(), cols() As String

        Dim widths() As Integer

        Dim tm As Table = Tables(e.Form.Name & "_Table3")
        headers = New String() {"工号", "员工姓名", "省份", "入职日期", "总经理意见"}
        cols = New String() {"工号", "员工姓名", "省份", "入职日期", "总经理意见"}


        widths = New Integer() {100, 100, 100, 100, 100}

        Dim book As New Foxtable.XLS.Book
        '填写表头
        Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
        Dim DateStyle As Foxtable.XLS.Style = book.NewStyle
        DateStyle.Format = "yyyy-MM-dd"

        Dim i, r, c As Integer
        For i = 0 To headers.Length - 1
            ' Row 0 holds the titles taken from cols, while the data loop reads table columns by
            ' headers. The two arrays are identical now, so any change must keep them the same
            ' length and aligned.
            sheet(0, i).Value = cols(i)
            sheet.Cols(i).Width = widths(i)
            If tm.Cols(headers(i)).IsDate Then
                sheet.Cols(i).Style = DateStyle
            End If
        Next

        '填写数据
        For r = 0 To tm.Rows.Count - 1
            For c = 0 To headers.Length - 1
                ' Table row r goes to sheet row r + 1 because sheet row 0 is the title row. For
                ' example, table row 0 lands on sheet row 1.
                sheet(r + 1, c).Value = tm.Rows(r)(headers(c))
            Next
        Next

        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        '选择要保存的文件名
        If dlg.ShowDialog = DialogResult.OK Then
            ' The file is saved first and only then opened with its default program, so the
            ' program opens the finished file.
            book.Save(dlg.FileName)
            ' 创建一个Process对象
            Dim proc As Foxtable.Process = New Foxtable.Process

            ' 指定要打开的文件
            proc.File = dlg.FileName

            ' 执行文件
            proc.Start()
        End If
    End Sub

    ''' <summary>
    ''' Moves the current row up one place by swapping its qChoice with the row above, then
    ''' re-sorting on qChoice and selecting the new position. For example, a row at index 3 with
    ''' qChoice 4 gets 3, and the row at index 2 gets 4. After sorting, the row sits at index 2.
    ''' This is a true swap only when the rows are already ordered by qChoice with consecutive
    ''' values.
    ''' </summary>
    Public Sub AzxnPAz29qVHmDiRw(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.Table
        Dim index, i As Integer
        dt = Tables(e.Form.Name & "_Table1")
        If dt.Current Is Nothing Then

            MsgBox("未选中行")
        Else
            If dt.Current.Index = 0 Then
                MsgBox("改行已经是最上层了")

            Else
                index = dt.Current.Index
                i = dt.Current.Item("qChoice")

                dt.Current.Item("qChoice") = i - 1
                dt.Rows(index - 1).Item("qChoice") = i

                dt.Sort = "qChoice"
                dt.Select(index - 1)

            End If

        End If

    End Sub

    Public Sub ALU35KsEtWbNh3CSf(ByVal e As Foxtable.TreeViewEventArgs)

    End Sub

    Public Sub AbPhfYnKgtzw6avxU(ByVal e As Foxtable.TreeNodeEditEventArgs)

    End Sub

    ''' <summary>
    ''' Builds a filter that matches the search text in any column of Table1, doubling single quotes
    ''' so the text stays inside the literal.
    ''' </summary>
    Public Sub A8psst2TYucnwUWtT(ByVal e As Foxtable.ControlEventArgs)
        Dim colNames(Tables(e.Form.Name & "_Table1").Cols.Count - 1) As String
        Dim i As Integer
        For i = 0 To Tables(e.Form.Name & "_Table1").Cols.Count - 1
            colNames(i) = Tables(e.Form.Name & "_Table1").Cols(i).Name
        Next
        Dim strfilter As String
        Dim searchText As String = e.Sender.text
        Dim colName As String
        Dim s As String
        For Each colName In colNames

            s = s & " or " & colName & " like '%" & Replace(searchText, "'", "''") & "%'"


        Next

        ' s starts empty, so it begins with " or ". For columns A and B and text x, " or A like
        ' '%x%' or B like '%x%'" is trimmed to "or A…", then Trim("o") and Trim("r") strip the
        ' leading "or". The string ends with a quote, so these trims leave its end untouched.
        strfilter = s.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = strfilter

    End Sub

    ''' <summary>
    ''' Moves the cursor to the first row of Table1 where the keyword appears in any of the eight
    ''' listed columns. dt and dt2 refer to the same table.
    ''' </summary>
    Public Sub AFh9PsvvAOVKLcaTb(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.Table
        Dim dt2 As Foxtable.Table
        dt = Tables(e.Form.Name & "_Table1")
        dt2 = Tables(e.Form.Name & "_Table1")
        Dim keyword As String = Replace(e.Form.Controls("TextBox1").text, "'", "''")
        dt.Position = dt2.FindRow(" 省份  Like '%" & keyword & "%'  or 区域  Like '%" & keyword & "%'  or 经理  Like '%" & keyword & "%'  or  人员  Like '%" & keyword & "%' or 促销市场  Like '%" & keyword & "%' or 兼管市场  Like '%" & keyword & "%' or 开发市场  Like '%" & keyword & "%'  or 待开发市场  Like '%" & keyword & "%'    ")
    End Sub

    ''' <summary>
    ''' On load, sorts Table1 by newest employee number first and shows only this year's rows in
    ''' Table2. 年度 is compared as text, for example '2024'.
    ''' </summary>
    Public Sub AeRy1LsTa7wzvrytU(ByVal e As Foxtable.FormEventArgs)
        Tables(e.Form.Name & "_Table1").Sort = "员工编号 desc"

        DataTables(e.Form.Name & "_table2").AddUserStyle("错误", Color.Red, Color.Black)

        Dim year As String
        year = Now.Year

        Tables(e.Form.Name & "_Table2").Filter = "年度 = '" & year & "'"

        With Tables(e.Form.Name & "_Table2")
            .Cols("开始工作日期").Caption = "工龄起算日期"
            ' BuildHeader is called after changing the caption so that the new caption is shown in
            ' the grid header.
            .BuildHeader()
        End With


    End Sub

    Public Sub AEraG2rFxXsY5PTDi(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("更新直管干部当日新增统计情况")
    End Sub

    ''' <summary>
    ''' Passes this record's id through the shared variable, which the opened window is expected to
    ''' read when it loads.
    ''' </summary>
    Public Sub AbuVGF8udgdVW5Aqn(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数数字") = e.Form.Controls("id").value
        Functions.Execute("打开窗口通用方法", "招聘模块_销售招聘需求_详情_关联候选人", 1)

    End Sub

    Public Sub ArQtSG97BB9vorbYf(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()

    End Sub

    Public Sub Aov3fwfsJWilmQhs2(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()

    End Sub

    Public Sub AJtdNyoeedOcms1ob(ByVal e As Foxtable.ControlEventArgs)
        ' Simulates a click on 筛选 so that its own click handler runs the filtering.
        e.Form.Controls("筛选").performClick

    End Sub

    Public Sub AzvviCG689OlHvcSi(ByVal e As Foxtable.ControlEventArgs)
        e.Form.close

    End Sub

    Public Sub AYKnhbF9h2L8Or4sH(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("fieldName").text = e.Sender.Current.Text

    End Sub


    Public Sub AlClsIsTjd4t3GCQJ(ByVal e As Foxtable.ControlEventArgs)
        ' Only a True result from ZMQX lets the whitelist form open; any other result shows the
        ' message and returns.
        If Functions.Execute("ZMQX", "销售协调_人员_代表管理_考勤打卡管理") = True Then
        Else
            MsgBox("你没有权限,请找协调主管开通该权限")
            Exit Sub
        End If

        Forms("代表管理_考勤签到管理_白名单").Show()
    End Sub

    ''' <summary>
    ''' Before switching to the detail named by the clicked link, checks the unsaved-change flag
    ''' 改动标记. If the user confirms, the flag is cleared and the switch goes ahead; if not, the
    ''' current detail stays and detailId is left unchanged.
    ''' </summary>
    Public Sub AjDQKZRQCiHpdjQfR(ByVal e As Foxtable.TopicLinkEventArgs)

        If e.Form.Controls("改动标记").value = 1 Then
            If Functions.Execute("按钮确定", "检测到有未保存的数据,点击确认未保存的数据可能丢失") = True Then
                e.Form.Controls("改动标记").value = 0
            Else
                Exit Sub
            End If
        End If

        e.Form.Controls("detailId").value = e.Link.Name

    End Sub

    Public Sub A8QAsGTwhvbwBShKa(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ComboList = Foxtable.Functions.Execute("获取下拉有效年", 2024)
    End Sub

    ''' <summary>
    ''' Hands three settings to 商务模块_终端客户查询 through shared variables: the window to fill, the source
    ''' fields and the receiving controls. Both lists hold three pipe-separated names in matching
    ''' order. They must be set before Open, because the query form reads them.
    ''' </summary>
    Public Sub AT5wgnfD7NDPq6IlE(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递窗口名称") = "商务模块_畅迪领料_编辑领料"
        Vars("通用模块_传递数据来源字段") = "终端医院名称|科室名称|医生名称"
        Vars("通用模块_传递控件接收字段") = "医院|科室|客户名称"
        Forms("商务模块_终端客户查询").Open()
    End Sub

    ''' <summary>
    ''' The year and month controls are set to today before 刷新 is clicked, so the refresh works on
    ''' the current period. The header translation and the 锁定 style are applied after that.
    ''' </summary>
    Public Sub AYOzL7ipqnJTFT0oa(ByVal e As Foxtable.FormEventArgs)
        Dim tm As Foxtable.Table
        e.Form.Controls("belongedYear").Value = System.DateTime.Now.Year
        e.Form.Controls("belongedMonth").Value = System.DateTime.Now.Month
        e.Form.Controls("刷新").PerformClick
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        tm = Tables(e.Form.Name & "_Table1")
        tm.DataTable.AddUserStyle("锁定", Color.Lime, Color.Black)
    End Sub

    Public Sub A6AqUcDDynt6aU8z7(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法","销售模块_个体工商户管理",1)
    End Sub

End Module
