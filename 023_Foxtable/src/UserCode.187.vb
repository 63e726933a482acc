' Holds the event handlers behind a set of Foxtable forms and controls. They open windows through
' the shared function 打开窗口通用方法, reload or filter grids, build grouped subtotal views, and save
' grids to Excel. Most handlers find their grid by the form name plus "_Table1" or "_Table2", so a
' form and its grid must follow that naming. Values are handed to forms that open next through the
' global Vars collection, under the keys 窗口传递参数文本, r and 编辑权限. Option Compare Text makes string
' comparisons such as row1("personType") = "" and staffName = "" ignore case.
Option Compare Text

Imports System.Math
Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Script
Imports Foxtable.Printing
Imports Foxtable.Web.HTtyper

Public Module UserCode

    Public Sub ACoGQnjrJEedNjxo6(ByVal e As Foxtable.ControlEventArgs)
        ' The mode text is stored before the window is opened, so it is already in place when that
        ' window's code runs.
        Vars("窗口传递参数文本") = "新增"
        '--------------------------
        Functions.Execute("打开窗口通用方法", "招聘模块_招聘需求_详情", 1)
    End Sub

    Public Sub AMCZfwPa9bCmjQRe3(ByVal e As Foxtable.ControlEventArgs)
        ' Both main windows are closed first, so the Open call that follows loads 主窗口 again
        ' instead of reusing the copy that is already open.
        Forms("主窗口newadd").Close()
        Forms("主窗口").Close()

        Forms("主窗口").Open()
        Forms("主窗口").Show()
    End Sub

    Public Sub AqeeNR5oGs7KVz4z7(e As Foxtable.ControlEventArgs)
        ' When the 连击 guard function returns True, the handler stops before opening the statistics
        ' window.
        If Functions.Execute("ZM禁止连击") Then
            Return
        End If
        Functions.Execute("打开窗口通用方法", "非销调休时长统计列表", 2)
    End Sub

    Public Sub AnTAUGDbNTHDAwBLO(e As Foxtable.ControlEventArgs)
        Dim ws As String, qPerson As String, gs As String, tempStr As String, cRow As Row
        Dim Table1 As Table = Tables("薪资模块_薪资变更管理_Table1")
        ' If any row has an empty personType, buttons 9 and 6 are clicked once and the scan stops
        ' at that row.
        For Each row1 As Row In Table1.Rows
            If row1("personType") = "" Then
                e.Form.Controls("button9").performClick
                e.Form.Controls("button6").performClick
                Exit For
            End If
        Next
        ' Old groups are cleared before the three groups are added, so a repeat click does not
        ' stack extra subtotal levels.
        Table1.SubtotalGroups.Clear()
        Table1.GroupAboveData = True
        Table1.TreeVisible = True
        Table1.SpillNode = True
        Dim SubtotalGroup1 As New SubtotalGroup
        SubtotalGroup1.Aggregate = AggregateEnum.Count
        SubtotalGroup1.GroupOn = "changeType"
        SubtotalGroup1.Caption = "{0}"
        Table1.SubtotalGroups.Add(SubtotalGroup1)
        Dim SubtotalGroup2 As New SubtotalGroup
        SubtotalGroup2.Aggregate = AggregateEnum.Count
        SubtotalGroup2.GroupOn = "company"
        SubtotalGroup2.Caption = "{0}"
        Table1.SubtotalGroups.Add(SubtotalGroup2)
        Dim SubtotalGroup3 As New SubtotalGroup
        SubtotalGroup3.Aggregate = AggregateEnum.Count
        SubtotalGroup3.GroupOn = "personType"
        SubtotalGroup3.Caption = "{0}"
        Table1.SubtotalGroups.Add(SubtotalGroup3)
        '使用分组方案
        Table1.Subtotal()
        ' Count(True) and Rows(r, True) include the generated group rows, so the loop sees headers
        ' as well as data rows.
        For r As Integer = 0 To Table1.Rows.Count(True) - 1 Step 1
            cRow = Table1.Rows(r, True)
            If cRow.IsGroup = True Then
                ' The code reads each group header's key from the status column and treats level 0
                ' as personType, level 1 as company and level 2 as changeType. tempStr and gs keep
                ' the last level 0 and level 1 keys. This works because a child header follows its
                ' parent in tree order.
                If cRow.Level = 0 Then
                    tempStr = cRow("status")
                    ' For example, personType 正式 with 5 matching rows and a paymentBasicChange
                    ' total of 1200 becomes "【正式】人数合计:5人;" followed by "      调整金额合计为:1200元".
                    cRow("status") = "【" & tempStr & "】" & "人数合计:" & Table1.Compute("count(personType)", "personType ='" & tempStr & "'") & "人;"
                    cRow("status") = cRow("status") & "      调整金额合计为:" & Table1.Compute("sum(paymentBasicChange)", "personType ='" & tempStr & "'") & "元"
                ElseIf cRow.Level = 1 Then
                    gs = cRow("status")
                    ' Counts and sums are limited to rows that match both the current company and
                    ' the personType carried over from the level 0 header.
                    cRow("status") = "【" & gs & "】" & "中【" & tempStr & "】" & "人数合计:" & Table1.Compute("count(personType)", "company = '" & gs & "' And personType ='" & tempStr & "'") & "人"
                    cRow("status") = cRow("status") & "      调整金额合计为:" & Table1.Compute("sum(paymentBasicChange)", "company = '" & gs & "' And personType ='" & tempStr & "'") & "元"
                ElseIf cRow.Level = 2 Then
                    ws = cRow("status")
                    ' A level 2 header is filtered on all three keys, so its figures are a subset
                    ' of its parent's figures.
                    cRow("status") = "【" & gs & "】" & "中【" & tempStr & "】" & "变更类型为【" & ws & "】" & "人数合计:" & Table1.Compute("count(personType)", "changeType = '" & ws & "' and company = '" & gs & "' And personType ='" & tempStr & "'") & "人"
                    cRow("status") = cRow("status") & "      调整金额合计为:" & Table1.Compute("sum(paymentBasicChange)", "changeType = '" & ws & "' and company = '" & gs & "' And personType ='" & tempStr & "'") & "元"
                End If
            End If
        Next
    End Sub

    Public Sub A9EbQp55tfQTYEC1D(ByVal e As Foxtable.ControlEventArgs)
        ' Joins the four code fields with hyphens. For example, A, 01, 3 and 12 give A-01-3-12,
        ' and an empty part still leaves its hyphen, as in A--3-12.
        e.Form.Controls("档案编号").text = e.Form.Controls("一类编号").text & "-" & e.Form.Controls("二类编号").text & "-" & e.Form.Controls("三类编号").text & "-" & e.Form.Controls("卷内序号").text
    End Sub

    Public Sub Aq7zf6ltAJQ7V0TZA(ByVal e As Foxtable.ControlEventArgs)
        Dim Table1 As Table = Tables(e.Form.Name & "_Table1")
        ' Shows only rows whose storageRowType is one of the two listed values and hides all other
        ' rows.
        Table1.Filter = "storageRowType in ('月初值','当月数据不变')"
    End Sub

    Public Sub AGVmW7b9Jp2iJQuBd(ByVal e As Foxtable.ControlEventArgs)
        ' Reads the grid's current row, so this handler needs a row to be selected before the next
        ' step.
        If Tables("内勤模块_进出存管理_Table1").Current IsNot Nothing Then
            MessageBox.Show("您已选择医院:" & Tables("内勤模块_进出存管理_Table1").Current.Item("终端医院名称"))
        Else
            MessageBox.Show("您当前没有选择任何一家医院!无法进行下一步操作")
        End If
    End Sub

    Public Sub AQNBoJdY2QB3Er3OX(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        ' Column headers are set first, then button1 is clicked so the form fills its grid as it
        ' loads.
        e.Form.Controls("button1").performClick
    End Sub

    Public Sub A8wvT5elcYCoZNDfp(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("连接精武门最高数据源")
    End Sub

    Public Sub AXxBztbLLJ1xrSdkI(ByVal e As Foxtable.ControlEventArgs)
        Dim sd As New SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        Dim sheetName As String = "网络招聘报表" & CStr(e.Form.Controls("startDate").value) & "-" & CStr(e.Form.Controls("endDate").value)
        ' Slashes that a date value turns into text are replaced with dots for the sheet name, so
        ' a/b/c becomes a.b.c.
        sheetName = sheetName.Replace("/", ".").Replace("\", ".")
        If sd.ShowDialog = DialogResult.OK Then
            Dim flag As New SaveExcelFlags
            flag.RowNumber = True  '保存行号
            flag.CellStyle = True  '保存单元格样式
            ' VisibleOnly saves just the rows the current filter shows, not the whole table.
            flag.VisibleOnly = True '只保存显示的内容
            Tables(e.Form.Name & "_Table1").SaveExcel(sd.FileName, sheetName, flag) '将表格保存到Excel
            Dim p As New Process  '新建一个进程
            p.File = sd.FileName   '指定文件
            ' Opens the saved file with its associated program right after it is written.
            p.Start()              '打开该文件
        End If
    End Sub

    Public Sub AP0baPB2Ff8S4SzCL(ByVal e As Foxtable.ControlEventArgs)
        ' Sets the valuechange marker to 1 whenever this control raises its event.
        e.Form.Controls("valuechange").Value = 1
    End Sub

    Public Sub ArTYFrP2vAXdkSQk7(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    ''' <summary>
    ''' 【窗体】加载后执行，通常用来加载数据
    ''' </summary>
    ''' <param name="e">包含事件数据</param>
    ''' <remarks></remarks>
    Public Sub AQrErBQ7m2SxsHw1B(ByVal e As Foxtable.FormEventArgs)
        Dim tableName As String = Vars("窗口传递参数文本")
        e.Form.Controls("table_name").text = tableName

        ' The table name is put into table_name before 引入表格 is clicked, because that button's
        ' handler runs against the form's current controls.
        e.Form.Controls("引入表格").performClick(True)

        e.Form.Text = "导入" & tableName & "数据"
        ' DoEvents lets the form repaint with its new title before the handler returns.
        Application.DoEvents()
    End Sub

    Public Sub AfZR1pRxaGyISf7Tt(ByVal e As Foxtable.ControlEventArgs)
        Dim pdfSection As New PDFView.ConvertPDF.PDFConvert
        Dim pictureBox As Foxtable.WinForm.PictureBox = e.Form.Controls("PictureBox1")
        ' Renders the page whose number is in num from the PDF file named in TextBox1 and shows it
        ' as an image.
        pictureBox.Image = PDFView.ConvertPDF.PDFConvert.GetPageFromPDF(e.Form.Controls("TextBox1").Value, e.Form.Controls("num").Value, 200)
    End Sub

    Public Sub AvEWk8kD1PlnXpaZn(ByVal e As Foxtable.ControlEventArgs)
        Dim str As String
        Dim a As Integer
        a = Now.Year
        str = ""
        Dim b As Integer
        ' Builds the list from the current year down to 2023. For example, the year 2025 gives
        ' "|2025|2024|2023". If the current year were before 2023, the loop would not run.
        For b = Now.Year To 2023 Step -1
            str = str & "|" & b
        Next

        e.Sender.ComboList = str
    End Sub

    Public Sub AKmnukheZSfn5ZFEK(ByVal e As Foxtable.ControlEventArgs)
        ' The SQL filter excludes staff IDs listed in the special-resign table and keeps only
        ' in-service sales staff. It is set before Load so that the reload uses it.
        Tables("" & e.Form.Name & "_Table1").DataTable.LoadFilter = "a.员工编号 not in  (select staffId from lyg_hr_sales_special_resign) and a.雇佣状态='在职' and a.职员身份 ='销售' "
        Tables("" & e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

    ''' <summary>
    ''' 【控件】单击按钮时执行
    ''' </summary>
    ''' <param name="e">包含事件数据</param>
    ''' <remarks></remarks>
    Public Sub Ab5Y9EJSYGYS3ypbw(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("查询").PerformClick
    End Sub

    Public Sub AdZPyNRsnWvxWrajv(ByVal e As Foxtable.ControlEventArgs)
        Dim sd As New SaveFileDialog
        sd.Filter = "Excel文件|*.xls"

        If sd.ShowDialog = DialogResult.OK Then
            Dim flag As New SaveExcelFlags
            flag.RowNumber = True  '保存行号
            flag.CellStyle = True  '保存单元格样式
            flag.VisibleOnly = True '只保存显示的内容
            ' Saves the second grid of the form to a sheet named 变更记录, with the same flags as the
            ' other export.
            Tables("" & e.Form.Name & "_Table2").SaveExcel(sd.FileName, "变更记录", flag) '将表格保存到Excel
            Dim p As New Process  '新建一个进程
            p.File = sd.FileName   '指定文件
            p.Start()              '打开该文件
        End If
    End Sub

    Public Sub ANKB5JBCBLKa4g0Zf(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub AVFqNmVUAS7QLIGep(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_从三级分销创建库存").show
    End Sub

    Public Sub A0t6A59gV0PTVZ0De(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("valuechange").Value = 1
    End Sub

    Public Sub Ad96iQjY5xlA1TLKs(ByVal e As Foxtable.ControlEventArgs)
        ' Unchecking the box disables the second-unit fields and also clears them, so no old unit
        ' or quantity stays behind.
        If e.Sender.Checked = True Then
            e.Form.Controls("cInvUnit2").Enabled = True
            e.Form.Controls("cInvUnit2Num").Enabled = True
        Else
            e.Form.Controls("cInvUnit2").Enabled = False
            e.Form.Controls("cInvUnit2").text = ""
            e.Form.Controls("cInvUnit2Num").Enabled = False
            e.Form.Controls("cInvUnit2Num").value = Nothing
        End If
    End Sub

    Public Sub ABYDCimjUfFoIJJJk(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_进销存_库存试算").show
    End Sub

    Public Sub APpJVTINDrgrsVpmS(ByVal e As Foxtable.ControlEventArgs)
        Dim cTable As Table = Tables("" & e.Form.Name & "_Table1")
        Dim nums As Integer = 0
        Forms("进度条").Open()
        Dim pro As Foxtable.WinForm.ProgressBar
        pro = Forms("进度条").Controls("ProgressBar1")
        ' Maximum equals the row count, so the bar is full once the last row has been handled.
        pro.Maximum = cTable.Rows.Count
        pro.Minimum = 0
        pro.Value = 0
        For Each r As Row In cTable.Rows
            ' Keeps only the text before the first "@". For example, 123@x becomes 123, and a
            ' value without "@" stays the same. Each row is saved as soon as it changes.
            r("联系电话") = r("联系电话").split("@")(0)
            r.Save()
            pro.Value = pro.Value + 1
        Next
        Forms("进度条").Close()
    End Sub

    Public Sub AwtEAE05hTjtLVnpW(ByVal e As Foxtable.ControlEventArgs)
        Dim staffName As String = e.Form.Controls("staff").text.trim
        If staffName = "" Then
            MsgBox("左侧不能为空")
            Return
        End If
        ' Doubling each quote keeps a name like O'Neil a single SQL literal, O''Neil.
        Dim safeName As String = staffName.Replace("'", "''")
        ' Loads rows whose beDel is 0 and whose staffName contains the input or whose staffId
        ' equals it exactly.
        Tables("" & e.Form.Name & "_Table1").DataTable.LoadFilter = "a.beDel = 0 and (a.staffName like '%" & safeName & "%' or a.staffId = '" & safeName & "')"
        Tables("" & e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

    ''' <summary>
    ''' 【控件】单击按钮时执行
    ''' </summary>
    ''' <param name="e">包含事件数据</param>
    ''' <remarks></remarks>
    Public Sub Aqd2G3EjMV0DzHtp1(ByVal e As Foxtable.ControlEventArgs)
        ' Entering edit mode makes the grid editable and disables every other action button. Only
        ' 退出编辑模式 stays enabled, so the user has to leave edit mode before using them.
        Tables("" & e.Form.Name & "_Table1").AllowEdit = True
        e.Form.Controls("清除未归档数据").Enabled = False
        e.Form.Controls("导入数据").Enabled = False
        e.Form.Controls("导出数据").Enabled = False
        e.Form.Controls("归档").Enabled = False
        e.Form.Controls("撤销归档").Enabled = False
        e.Form.Controls("增加").Enabled = False
        e.Form.Controls("删除").Enabled = False
        e.Form.Controls("进入编辑模式").Enabled = False
        e.Form.Controls("退出编辑模式").Enabled = True
    End Sub

    Public Sub A9sqBe2OuCBWnhYN4(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text <> "" Then
            Dim searchText As String = e.Sender.Text.Replace("'", "''")
            ' Matches rows where either activity or staff_info contains the typed text. An empty
            ' box sets the filter to 1=1, which shows every row.
            Tables("" & e.Form.Name & "_Table1").Filter = "activity like '%" & searchText & "%' or staff_info like '%" & searchText & "%' "
        Else
            Tables("" & e.Form.Name & "_Table1").Filter = "1=1"
        End If
    End Sub

    Public Sub AshWao3OIu5x3ypEK(ByVal e As Foxtable.ControlEventArgs)
        ' The template table is loaded only when it is not already present, so repeat clicks do
        ' not reload it.
        If Not DataTables.Contains("ZM_基础档案_邮件模版") Then
            DataTables.Load("ZM_基础档案_邮件模版")
        End If
        Dim Table As Foxtable.Table = Tables("ZM_基础档案_邮件模版")
        ' Looks for the 专利提醒模板 value in the 分类 column starting from row 0. The cursor moves only
        ' when a match is found.
        Dim iRow As Integer = Table.Find("专利提醒模板", 0, "分类", False, True, False)
        If iRow > -1 Then
            Table.Position = iRow
        End If
        ' The index is stored even when it is -1, and 编辑权限 is set as well, so both are in place
        ' before 通用邮件模板 opens.
        Vars("r") = iRow
        Table = Nothing
        Vars("编辑权限") = "是"
        Forms("通用邮件模板").Open()
    End Sub

    Public Sub AjC8Bj4HoUnuGpAO8(ByVal e As Foxtable.ControlEventArgs)
        Dim sd As New SaveFileDialog
        sd.Filter = "Excel|*.xls"
        If sd.ShowDialog = DialogResult.OK Then
            Dim exporter As New Exporter
            exporter.SourceTableName = "基础档案_组织架构"
            exporter.Format = "Excel"
            ' Only these three columns of 基础档案_组织架构 are written to the chosen Excel file.
            exporter.Fields = "部门代码,部门名称,使用"
            exporter.Filter = "" '导出到Excel
            exporter.FilePath = sd.FileName
            exporter.Export()
        End If
    End Sub

End Module
