' Event handlers for Foxtable forms: a printable campus-recruitment summary built from two SQL
' queries, filtering, sorting, selecting and reloading form tables, Excel export, and setup of
' control values, captions and styles when a form opens. Most handlers find their grid by the form
' name plus a suffix such as "_Table1", so each form needs tables named that way. Under Option
' Compare Text, the string tests such as status = "" and Text = "0" compare without regard to
' case.
Option Compare Text
Imports Foxtable
Imports C1.C1Preview

Partial Public Module UserCode
	#Region "面试排期分享"
    ''' <summary>
    ''' Reads the date range from two pickers and builds a print document with a title and a table.
    ''' It adds one row per communicator from the grouped query. Every count comes from dt.Select on
    ''' the second query's rows in memory, so the database is queried only twice.
    ''' </summary>
    Sub AM8kbnPKsXPr4gTud(ByVal e As ControlEventArgs)
        Dim DtStart As DateTime = e.Form.Controls("DateTimePicker1").value
        Dim DtEnd As DateTime = e.Form.Controls("DateTimePicker2").value
        ' 新建打印对象
        Dim PD As New PrintDoc
        ' 设置页边距
        PD.PageSetting.TopMargin = 5
        PD.PageSetting.LeftMargin = 5
        PD.PageSetting.RightMargin = 5
        PD.PageSetting.BottomMargin = 5

        ' 添加标题
        Dim T As New RenderText()
        ' The dates are joined using default DateTime-to-string conversion, so the title follows
        ' the machine's date format.
        T.Text = "校园招聘报表 " & DtStart & " - " & DtEnd
        T.Width = 100
        T.Height = 15
        T.Style.Spacing.All = 2
        T.Style.TextAlignHorz = AlignHorzEnum.Center
        T.Style.TextAlignVert = AlignVertEnum.Center
        PD.Body.Children.Add(T)
        ' 添加一个表格
        Dim Tb As New RenderTable()
        PD.Body.Children.Add(Tb)


        ' 设置一个网格线
        Tb.Style.GridLines.All = New LineDef(0.01, Color.Gray)
        ' 为表格单元格添加少量内补丁
        Tb.CellStyle.Spacing.All = 1
        ' 设置表格字体大小
        Tb.Style.FontSize = 7
        ' 为表格添加少量的内补丁
        Tb.Style.Padding.All = 1
        Tb.Cells(0, 0).Text = "招聘者"
        Tb.Cells(0, 1).Text = "录用人数"
        Tb.Cells(0, 2).Text = "学校数量"
        Tb.Cells(0, 3).Text = "脱落人数"
        Tb.Cells(0, 4).Text = "参加培训人数"
        Tb.Cells(0, 5).Text = "入职满三个月人数"
        Tb.Cells(0, 6).Text = "培训中淘汰人数"
        Tb.Cells(0, 7).Text = "脱落比率"
        Tb.Cells(0, 8).Text = "培训人数占录用比例"
        Tb.Cells(0, 9).Text = "入职3月占录用比例"
        Tb.Cells(0, 10).Text = "培训淘汰人数占录用比例"
        ' Row group 0 with one row marks the heading row as the table header, styled as a unit by
        ' the following lines.
        Tb.RowGroups(0, 1).Header = TableHeaderEnum.All '表头
        Tb.RowGroups(0, 1).Style.BackColor = Color.FromArgb(255, 248, 248, 248) '背景色
        Tb.RowGroups(0, 1).Style.TextAlignHorz = AlignHorzEnum.Center '水平位置
        Tb.RowGroups(0, 1).Style.TextAlignVert = AlignVertEnum.Center '垂直位置
        ' 使用命令对象获取完整的报表数据源
        Dim Cmd As New SQLCommand
        Cmd.ConnectionName = "hrnew"
        Dim dtpeople As DataTable, dt As DataTable
        Dim num As Integer
        ' Grouping by 电话沟通人 and ordering by c descending sets the report's row order: people with
        ' the most contacts come first.
        Cmd.CommandText = "SELECT DISTINCT 电话沟通人, count(*) as c From [V招聘模块_招聘人才库] where 沟通日期 between '" & DtStart & "' And '" & DtEnd & "' group by 电话沟通人 order by c desc"
        dtpeople = Cmd.ExecuteReader
        ' Loads every matching row once; all per-person counts below filter this table instead of
        ' querying again.
        Cmd.CommandText = "Select * From [V招聘模块_招聘人才库] where (职位 = '医药代表' or 职位 = '营销管培生') and 沟通日期 between '" & DtStart & "' And '" & DtEnd & "'"
        dt = Cmd.ExecuteReader

        Dim i As Integer, Row As DataRow, Row2 As DataRow
        ' The column exists only in this in-memory table, so the filter at the fifth count can
        ' compare against it.
        dt.DataCols.Add("上岗考核后三个月", GetType(DateTime))
        For Each Row In dt.DataRows
            ' Adds three calendar months to the onboarding-review date; rows without that date
            ' keep the new column null.
            If Not Row.IsNull("节点统计_上岗考核中") Then Row("上岗考核后三个月") = Row("节点统计_上岗考核中").AddMonths(3) '计算入职后三个月
        Next
        If dtpeople.DataRows.Count > 0 Then
            ' Data rows start at 1 because row 0 holds the headings.
            i = 1
            For Each Row2 In dtpeople.DataRows
                Tb.Cells(i, 0).Text = Row2("电话沟通人")
                ' A row counts for a person if they are either the phone or the video contact, so
                ' one candidate can count for two people.
                Tb.Cells(i, 1).Text = dt.Select("([电话沟通人]='" & Row2("电话沟通人") & "' or [视频负责人]='" & Row2("电话沟通人") & "') And [简历来源] = '校园招聘' and [状态] >=10 ").Count
                ' The school count is always written as "0".
                Tb.Cells(i, 2).Text = "0"
                ' Drop-outs: status 20 with none of the three training-node dates filled.
                Tb.Cells(i, 3).Text = dt.Select("([电话沟通人]='" & Row2("电话沟通人") & "' or [视频负责人]='" & Row2("电话沟通人") & "') And [简历来源] = '校园招聘' and [状态] = 20 and ([节点统计_已通知预上岗] is null and 节点统计_德清培训中 is null and [节点统计_在上海学习] is null)").Count
                Tb.Cells(i, 4).Text = dt.Select("([电话沟通人]='" & Row2("电话沟通人") & "' or [视频负责人]='" & Row2("电话沟通人") & "') And [简历来源] = '校园招聘' and  ([节点统计_预上岗] is not null or 节点统计_德清培训中 is not null or [节点统计_在上海学习] is not null) ").Count
                ' Counts hires whose three-month mark is before today and who either never left or
                ' left after that mark.
                Tb.Cells(i, 5).Text = dt.Select("([电话沟通人]='" & Row2("电话沟通人") & "' or [视频负责人]='" & Row2("电话沟通人") & "') and [简历来源] = '校园招聘' and [节点统计_上岗考核中] is not null and [上岗考核后三个月] < '" & DateTime.Today & "' and  ( [节点统计_离职] Is null  Or [节点统计_离职] > [上岗考核后三个月] )").Count
                Tb.Cells(i, 6).Text = dt.Select("([电话沟通人]='" & Row2("电话沟通人") & "' or [视频负责人]='" & Row2("电话沟通人") & "') And [简历来源] = '校园招聘' and [状态] = 20 and ([节点统计_已通知预上岗] is not null or 节点统计_德清培训中 is not null or [节点统计_在上海学习] is not null)").Count
                ' Count results are stored as text, so zero hires is caught by comparing with "0"
                ' before dividing.
                If Tb.Cells(i, 1).Text = "0" Then
                    Tb.Cells(i, 7).Text = "0"
                    Tb.Cells(i, 8).Text = "0"
                    Tb.Cells(i, 9).Text = "0"
                    Tb.Cells(i, 10).Text = "0"
                Else
                    ' The text cells convert to numbers for the division; for example 3 / 12 =
                    ' 0.25, which "Percent" shows as 25.00%.
                    Tb.Cells(i, 7).Text = Format(Tb.Cells(i, 3).Text / Tb.Cells(i, 1).Text, "Percent")
                    Tb.Cells(i, 8).Text = Format(Tb.Cells(i, 4).Text / Tb.Cells(i, 1).Text, "Percent")
                    Tb.Cells(i, 9).Text = Format(Tb.Cells(i, 5).Text / Tb.Cells(i, 1).Text, "Percent")
                    Tb.Cells(i, 10).Text = Format(Tb.Cells(i, 6).Text / Tb.Cells(i, 1).Text, "Percent")
                End If
                i = i + 1
            Next
        End If

        ' 预览打印
        PD.Preview()
    End Sub
	''自动分类
	Sub A2tDwV9lugunZuTJ4(ByVal e As ControlEventArgs)
        ' An empty status shows all rows. Otherwise a list such as A,B becomes the filter status
        ' in ('A','B'). Both branches sort newest first.
        Dim status As String = e.Form.Controls("sStatus").text
        Dim tbl As Table = Tables(e.Form.Name & "_Table1")
        If status = "" Then
            tbl.Filter = "1=1"
            tbl.Sort = "createTime desc"
        Else
            tbl.Filter = "status in ('" & status.Replace(",", "','") & "')"
            tbl.Sort = "createTime desc"
        End If
    End Sub
	''全选
	Sub A3SbBujt5xH8hth3F(ByVal e As ControlEventArgs)
        Dim tbl As Table = Tables(e.Form.Name & "_Table1")
        Dim rw As Row
        ' Ticks every row in the table's Rows collection.
        For Each rw In tbl.Rows
            rw.Checked = True
        Next
    End Sub
	''重新加载数据
	Sub AdP7ArUmPwyq2nAfR(ByVal e As ControlEventArgs)
        ' The 1=1 filter matches every row, so the reload brings back the whole table.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "1=1"
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub
	''打印-导出当页数据
    Sub AbvirUtmiTAdWSIgm(ByVal e As ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        ' The title comes from the start and end period numbers; 3 and 5 give 培训报表3-5期.
        Dim currentTitle As String = "培训报表" & e.Form.Controls("startNum").value & "-" & e.Form.Controls("endNum").value & "期"
        ' Cancelling the dialog skips both the export and the file opening.
        If (dlg.ShowDialog() = DialogResult.OK) Then
            Dim SaveFlags As New SaveExcelFlags()
            ' 不保存序号 
            SaveFlags.RowNumber = False
            ' 单元格样式导出
            SaveFlags.CellStyle = True
            ' 只保存显示的行和列
            SaveFlags.VisibleOnly = True
            ' 导出设置
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, currentTitle, SaveFlags)
            ' 导出完成后，打开文件
            Dim Proc As New Process
            ' Opens the saved file with the program associated with its type.
            Proc.File = dlg.FileName
            Proc.Start()
        End If
    End Sub
	''导出考核工资
	Sub AdxmhZeK61B3VEdHR(ByVal e As ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xlsx"
        If (dlg.ShowDialog() = DialogResult.OK) Then
            ' Copies the fixed template and overwrites any existing file; no table data is written
            ' into it.
            FileSys.CopyFile(ProjectPath & "Attachments\销售导入考核工资模板.xlsx", dlg.FileName, True)
            Dim Proc As New Process
            Proc.File = dlg.FileName
            Proc.Start()
        End If
    End Sub
    Sub Ak3dRBaMXA04kQU9Y(ByVal e As ControlEventArgs)
        Tables(e.Form.Name & "_Table4").Filter = " 分配状态 = '已分配'"
    End Sub
    Sub A6bhMOeNnn3Zktd45(ByVal e As FormEventArgs)
        ' Copies the classification fields from the current row of that fixed table, so that table
        ' needs a current row when this form opens.
        e.Form.Controls("一类编号").text = Tables("行政模块_档案管理_table4").Current("一类编号")
        e.Form.Controls("一类名称").text = Tables("行政模块_档案管理_table4").Current("一类名称")
        e.Form.Controls("二类编号").text = Tables("行政模块_档案管理_table4").Current("二类编号")
        e.Form.Controls("二类名称").text = Tables("行政模块_档案管理_table4").Current("二类名称")
        e.Form.Controls("三类编号").text = Tables("行政模块_档案管理_table4").Current("三类编号")
        e.Form.Controls("三类名称").text = Tables("行政模块_档案管理_table4").Current("三类名称")
        e.Form.Controls("类名").text = Tables("行政模块_档案管理_table4").Current("类名")
        ' The new entry always starts as 未审核.
        e.Form.Controls("审核").text = "未审核"
    End Sub


    Sub A5dVNqiGiQKQVve4e(ByVal e As FormEventArgs)
        Dim nowday As DateTime = Now
        ' Going back seven days means that in the first week of a month the previous month is
        ' shown. In January this also rolls back the year.
        Dim targetDate As DateTime = nowday.AddDays(-7)  ' 减去7天
        Dim year As Integer = targetDate.Year
        Dim month As Integer = targetDate.Month
        e.Form.Controls("y").text = year
        e.Form.Controls("m").text = month
        e.Form.Controls("Label1").text = year & "年" & month & "月非销售考勤数据"
        e.Form.Text = year & "年" & month & "月非销售考勤"
        ' Registers named colour styles so rows and cells of these tables can use them by name.
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("待考勤专员确认", Color.White, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("考勤专员已确认", Color.YellowGreen, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("考勤主管已确认", Color.Pink, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("考勤专员已复核", Color.Lime, Color.Black)


        Tables(e.Form.Name & "_Table2").SetHeaderRowHeight(60)
        Tables(e.Form.Name & "_Table2").DataTable.AddUserStyle("计薪天数", Color.Lime, Color.Black)
        Tables(e.Form.Name & "_Table2").DataTable.AddUserStyle("新入职", Color.Lime, Color.Black)
        Tables(e.Form.Name & "_Table2").DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        Tables(e.Form.Name & "_Table2").DataTable.AddUserStyle("入离职", Color.Red, Color.Black)
        Tables(e.Form.Name & "_Table2").DataTable.AddUserStyle("假期", Color.Orange, Color.Black)
        Tables(e.Form.Name & "_Table2").DataTable.AddUserStyle("产假", Color.Yellow, Color.Black)
        Tables(e.Form.Name & "_Table2").DataTable.AddUserStyle("专员可编辑", Color.LightYellow, Color.Black)

        ' The status column accepts only the five listed values, chosen from the drop-down.
        Tables(e.Form.Name & "_Table2").Cols("在职状态").AllowDirectType = False '不允许直接键入
        Tables(e.Form.Name & "_Table2").Cols("在职状态").ComboList = "在职|新入职|入离职|离职|产假"


        ' Runs Button4's click handler only after the styles and column settings above are in
        ' place.
        e.Form.Controls("Button4").performClick
    End Sub


	''客通虚拟挂载模式点击事件,只能call出窗体来弹窗 
	''给表单中的控件进行赋值
	Sub ATmdQdXkWqahHhBLA(ByVal e As FormEventArgs) 
		' The value comes from the global Vars entry. When it is empty the form closes, and Exit
		' Sub stops the assignment below from running.
		If Vars("窗口传递参数文本") = "" Then
			MessageBox.Show("参数错误！")
			e.Form.Close()
			Exit Sub
		End If
		e.Form.Controls("staffId").Value = Vars("窗口传递参数文本")
	End Sub


    ''新建省份视图
    Sub An0yXW21710fD89pB(ByVal e As FormEventArgs)
        ' Captions are set first and BuildHeader is then called on each DataTable, so each grid's
        ' header is rebuilt after its captions change.
        Tables(e.Form.Name & "_Table1").Cols("province").Caption = "省份"
        '加上下面这一句试试
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()

        Tables(e.Form.Name & "_Table3").Cols("province").Caption = "省份"
        Tables(e.Form.Name & "_Table3").Cols("cCusName").Caption = "客户"
        Tables(e.Form.Name & "_Table3").DataTable.BuildHeader()

        Tables(e.Form.Name & "_Table2").Cols("cCusCode").Caption = "客户编码"
        Tables(e.Form.Name & "_Table2").Cols("cCusName").Caption = "客户"
        Tables(e.Form.Name & "_Table2").DataTable.BuildHeader()
    End Sub

    Sub ASPczrO742szp29Ji(ByVal e As ControlEventArgs)
        ' Copies the text of whichever control raised the event, so one handler can serve several
        ' controls.
        e.Form.Controls("label1").text = e.Sender.text
    End Sub


#End Region

End Module
