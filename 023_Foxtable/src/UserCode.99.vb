' Event handlers for Foxtable forms and controls, each reached through the form's own event and
' working on that form's controls, its "_Table1" grid, global Vars or other named forms. Some
' handlers load or filter grid data, some write or delete rows, one builds a printable report with
' two pie charts, and one exports the grid to Excel. Option Compare Text makes the string
' comparisons below, including Select Case on control text, ignore case.
Option Compare Text

Imports Foxtable
Imports C1.C1Preview

Partial Public Module UserCode

    ''' <summary>
    ''' Stock-out: the quantity must be positive and no larger than the maximum for the selected
    ''' unit (second unit if checked, otherwise main unit). For example, quantity 5 with a maximum
    ''' of 3 shows the message and leaves the form open. Only when both checks pass does it add a
    ''' row to 物料管理子表 and close the form.
    ''' </summary>
    Public Sub AYDgPFMmIysUikT6A(ByVal e As Foxtable.ControlEventArgs) '出库

        If e.Form.Controls("数量").value <= 0 Then
            MsgBox("请填写要出库的数量")
            Exit Sub
        End If

        If e.Form.Controls("选择第二单位").checked Then
            If e.Form.Controls("数量").value > e.Form.Controls("第二单位最大值").value Then
                MsgBox("出库数量超过库存数量,无法出库")
                Exit Sub
            End If
        Else
            If e.Form.Controls("数量").value > e.Form.Controls("主单位最大值").value Then
                MsgBox("出库数量超过库存数量,无法出库")
                Exit Sub
            End If
        End If

        Dim dtB As Foxtable.DataTable = DataTables("物料管理子表")
        ' Each name is both a form control and a column of the new row, so every one of these
        ' twelve must exist on both sides.
        Dim ss() As String = {"物料编号", "名称", "规格型号", "CAS", "批号", "是否批次相关", "单位类别", "单位", "数量",
                              "生产厂家", "存放位置", "质检状态"}
        Dim dr As Foxtable.DataRow = dtB.AddNew()
        For Each col As String In ss
            dr(col) = e.Form.Controls(col).value
        Next


        e.Form.Close()


    End Sub

    Public Sub Avc9AOX3oZIjBRqxh(ByVal e As Foxtable.FormEventArgs) '窗体_加载-前

        ' The header function runs before the grid is styled, and button1's click handler then
        ' runs as part of loading.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        Dim dtBig As Table = Tables(e.Form.Name & "_Table1")
        dtBig.DataTable.AddUserStyle("锁定", Color.Lime, Color.Black)
        e.Form.Controls("button1").performClick

    End Sub

    Public Sub APOUsDdh9GgiVS26l(ByVal e As Foxtable.ControlEventArgs) '单击-考核

        Forms("费控_纯销").Show(Integer.MaxValue, Int32.MaxValue)

    End Sub

    Public Sub ArgLOq29VzONY9Uqb(ByVal e As Foxtable.ControlEventArgs) '考核

        Functions.Execute("打开窗口通用方法", "医易网_科室销量", 1)

    End Sub

    Public Sub APjhOjVbMp6nRdXF7(ByVal e As Foxtable.ControlEventArgs) '获取焦点

        e.Sender.ShowToolTip("例:XX银行XX市分行XX支行")

    End Sub

    Public Sub AB6Aa4jrsNl38AJEP(ByVal e As Foxtable.ControlEventArgs) '失去焦点

        e.Sender.HideToolTip()

    End Sub

    ''' <summary>
    ''' Replaces the guidance text with one block per category, using the placeholder "填写要求" for any
    ''' other value; Label15 is shown only for 人员基本素质.
    ''' </summary>
    Public Sub AwzRxqg1DrJ5EYIoS(ByVal e As Foxtable.ControlEventArgs) '值已修改

        Select Case e.Sender.text

            Case "考勤纪律"
                e.Form.Controls("填写要求").text = "(1) 一个月/几个月内,忘记签到,被警告通报的次数(提醒自动生成)." & vbCrLf &
                                        "(2) 每天正常签到的时间范围(协调专员填写)"

            Case "费用态度"
                e.Form.Controls("填写要求").text = "(1) 数据:每个月/连续多月,维护费总额占销量的比例.(根据入职时间可以选择统计每个月,每个季度,每半年的平均数值)" & vbCrLf &
                               "书写格式:2018年5月/2018年第一季度/2018年上半年/:比例:0.16(保留两位小数)" & vbCrLf &
                               "(2) 对于维护费比例超过/低于(低于一半)省份统一占比的人,要分析费用花费的情况和规律."

            Case "行为习惯"
                e.Form.Controls("填写要求").text = "和人日常接触时,所表现出来的习惯性语言和动作.(案例)"

            Case "人员基本素质"
                e.Form.Controls("填写要求").text = "抗压能力:在特定的时间内,面对一件或者多件突发的事情时,能够情绪不失控,不惊慌失措,不悲观,能及时调整心态,从容面对.还可以解释为耐挫能力,在面对挫折时,能够以乐观的心态面对并解决.(案例)" & vbCrLf & vbCrLf &
                                         "沟通能力:沟通能力包含着表达能力,倾听能力和设计能力(形象设计,动作设计,环境设计).沟通能力看起来是外在的东西,而实际上是个人素质的重要体现,它关系着一个人的知识,能力和品德.在特定的环境下,能够控制情绪,积极倾听,有效沟通,主动促进问题的解决.(案例)" & vbCrLf & vbCrLf &
                                         "解决问题的能力:能够主动寻求各种资源,积极促进问题的解决.(案例)" & vbCrLf & vbCrLf &
                                         "学习能力:善于发现别人的优点?或者做的好的地方,并及时学习实践;学习一件新的内容时的快慢能力.具有主动学习的能力.(案例)" & vbCrLf & vbCrLf &
                                         "执行力:对于公司或者上级安排的事情,可以快速反应,不拖泥带水,别人提出的建议可以快速实践.(案例)"

            Case Else
                e.Form.Controls("填写要求").text = "填写要求"

        End Select

        If e.Sender.text = "人员基本素质" Then
            e.Form.Controls("Label15").visible = True
        Else
            e.Form.Controls("Label15").visible = False
        End If

    End Sub

    Public Sub AuuYrWzAs5HzLfRQg(ByVal e As Foxtable.ControlEventArgs) '查看备注

        Dim dtBig As Table = Tables(e.Form.Name & "_Table1")

        ' Without a selected row there is no resourceId to look up, so it stops with a message.
        If dtBig.Current Is Nothing Then
            MsgBox("未选中要查看的考勤主管")
            Exit Sub
        End If

        MsgBox(Functions.Execute("查询记录", dtBig.Current("resourceId")))
    End Sub

    Public Sub AjssKLULynNdmW1Kx(ByVal e As Foxtable.ControlEventArgs) '取消

        e.Form.Close()

    End Sub

    Public Sub A2r2MvPJKwi5Fphte(ByVal e As Foxtable.FormEventArgs) '窗体_加载-前

        Dim sql As SQLCommand = New SQLCommand
        sql.ConnectionName = "测评结果数据源" '设置连接名称
        ' Rows come back newest 提交日期 first and replace the grid's data source on each load.
        sql.CommandText = "select  * from  cms_jobbook order by 提交日期 desc  "
        '查询并返回记录集
        Dim dt As Foxtable.DataTable = sql.ExecuteReader(True) '注意这个参数
        '添加到表格
        Tables(e.Form.Name & "_Table1").DataSource = dt

    End Sub

    Public Sub AyoUqftxSEImoKmLZ(ByVal e As Foxtable.ControlEventArgs) '删除

        Dim dtbig As Table = Tables(e.Form.Name & "_table1")
        ' The deletion is saved straight away, so the row is removed from the data source and not
        ' just from the grid.
        If dtbig.Current Is Nothing = False Then
            dtbig.Current.Delete()
            dtbig.Save()
        Else
            System.Windows.Forms.MessageBox.Show("没有可供删除的数据行!")
        End If

    End Sub

    Public Sub AmonRmRYeluywaQSg(ByVal e As Foxtable.ControlEventArgs) '新增宿舍

        Forms("行政_德清宿舍管理_新增宿舍").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    ''' <summary>
    ''' Builds a "yyyy-MM" period from the year control and the sender's month, e.g. year 2000 and
    ''' month 3 give "2000-03"; a month outside 1–12 makes the DateTime constructor throw.
    ''' </summary>
    Public Sub AAUyz74KZYXsBmGtC(ByVal e As Foxtable.ControlEventArgs) '月份

        Dim year As Integer = e.Form.Controls("billingYear").Value
        Dim tmpDate As System.DateTime = New System.DateTime(year, e.Sender.Value, 1)

        e.Form.Controls("billingDate").Value = tmpDate.ToString("yyyy-MM")

    End Sub

    Public Sub AeqZcfTDLrZiiItk7(ByVal e As Foxtable.ControlEventArgs) '导出excel表

        ' The export-settings form is opened and then shown with the same arguments.
        Forms("代表管理_导出设置").Open(Integer.MaxValue, Int32.MaxValue)
        Forms("代表管理_导出设置").Show(Integer.MaxValue, Int32.MaxValue)

    End Sub

    Public Sub Ac2OqQr1cPDwJEWpb(ByVal e As Foxtable.ControlEventArgs) '置空-警务

        e.Form.Controls("使用者").TEXT = ""
        e.Form.Controls("省份").TEXT = ""
        e.Form.Controls("工号").TEXT = ""

    End Sub

    ''' <summary>
    ''' Measures the time since the previous button click through a Static timestamp that keeps its
    ''' value between calls and is reset on every click.
    ''' </summary>
    Public Sub AnXY3IqZKMF82GZ9U(ByVal e As Foxtable.ControlEventArgs) '单击-冰冻

        Dim ctl As Foxtable.WinForm.Control = e.Sender
        If TypeOf ctl Is Foxtable.WinForm.Button Then
            ' Nothing is Date.MinValue, so the first click always sees a very large gap.
            Static dtLast As Date = Nothing
            Dim ts As TimeSpan = Now - dtLast
            dtLast = Now
            ' Clicks at 0 ms and 600 ms: the second sees 600 ms and exits early; its own time
            ' becomes the new reference.
            If ts.TotalMilliseconds < 1000 Then
                Exit Sub
            End If
        End If

    End Sub

    Public Sub A5qFQegVzaaA0JwNM(ByVal e As Foxtable.FormEventArgs) '窗体_加载-后

        ' The id control is set after loading from a value another handler put into Vars before
        ' opening this form.
        e.Form.Controls("id").value = Vars("窗口传递参数数字")

    End Sub

    ''' <summary>
    ''' Reloads the grid for one period. Year 2000 and month 5 give the filter "belongedYear = 2000
    ''' and belongedMonth = 5", and Load(True) fetches the rows that match.
    ''' </summary>
    Public Sub AzMtPMb1S05Vv7ROc(ByVal e As Foxtable.ControlEventArgs) '月份

        Dim year As Integer = e.Form.Controls("belongedYear").value
        Dim month As Integer = e.Form.Controls("belongedMonth").value

        Dim dtBig As Table = Tables(e.Form.Name & "_Table1")

        dtBig.DataTable.LoadFilter = "belongedYear = " & year & " and belongedMonth = " & month

        dtBig.DataTable.Load(True)

    End Sub

    ''' <summary>
    ''' Builds a print preview with today's date in the page header, a title, and a 2×2 layout
    ''' table. The left cell holds the combined-staff pie chart with a count/percentage table, and
    ''' the right cell holds the branch-only pie chart. Each slice counts rows of the four 部门大类
    ''' values within a contract filter.
    ''' </summary>
    Public Sub A7CV2dJofWwvD51qy(ByVal e As Foxtable.ControlEventArgs)

        Dim chart As ChartBuilder
        Dim doc As New PrintDoc()
        doc.PageSetting.LeftMargin = 10
        doc.PageSetting.RightMargin = 10
        doc.PageSetting.TopMargin = 20
        doc.PageSetting.BottomMargin = 20

        '页眉
        Dim HeadText As New RenderText()
        HeadText.Text = Now.Date
        HeadText.Style.TextAlignHorz = AlignHorzEnum.Right
        HeadText.Style.Borders.Bottom = New LineDef(0.3, Color.Black)
        HeadText.Style.Padding.Bottom = 2.5
        HeadText.Style.FontSize = 8
        doc.PageHeader = HeadText


        Dim sectionFont As New Font("黑体", 16)


        '饼状图的table单元格
        Dim chartTable As New RenderTable()
        chartTable = New RenderTable()
        chartTable.Rows.Count = 2
        chartTable.Cols.Count = 2
        ' The fixed height gives the 2×2 table room for both charts and the summary table.
        chartTable.Height = "22cm"
        chartTable.Style.Spacing.Top = 4
        chartTable.Style.Spacing.Bottom = 10


        '副标题
        Dim rtDataName As New RenderText
        rtDataName.Text = "我武生物总公司与上分人员统计"
        rtDataName.Style.Font = New Font("宋体", 24, FontStyle.Bold)
        rtDataName.Style.TextAlignHorz = AlignHorzEnum.Center
        rtDataName.Style.Padding.Top = 10
        rtDataName.Style.Padding.Bottom = 10
        doc.Body.Children.Add(rtDataName)


        '饼状图表1

        chart = New ChartBuilder
        Dim dtBig As Table = Tables(e.Form.Name & "_Table1")
        chart.VisualEffect = True
        chart.ChartType = ChartTypeEnum.Pie
        chart.HeaderText = "员工专业结构"
        chart.HeaderFont = sectionFont


        Dim s() As String = {"行政管理", "研发", "销售", "生产"}
        Dim str As String = "人员类别= '劳动合同' and (劳动合同类型 ='浙江我武生物科技股份有限公司' or 劳动合同类型 = '浙江我武生物科技股份有限公司上海分公司')"

        ' The total covers every category under the filter, so rows outside the four listed
        ' categories count in the denominator and the slice percentages can add up to less than
        ' 100.
        Dim all As Integer = dtBig.Compute("count(部门大类)", str)
        Dim num As Integer


        ' Row 0 is the header; rows 1 to 4 follow the order of s, which is why num starts at 1.
        Dim sTable As New RenderTable
        sTable.Style.GridLines.All = New LineDef
        sTable.Height = "auto"
        sTable.Style.TextAlignHorz = AlignHorzEnum.Center
        sTable.Cells(0, 0).Text = "专业"
        sTable.Cells(0, 1).Text = "人数(人)"
        sTable.Cells(0, 2).Text = "占总人数的比例(%)"

        '///////////////////////////////饼状图 1 //////////////////////////
        num = 1
        For Each one As String In s
            Dim s1 As WinForm.ChartSeries = chart.SeriesList.Add()
            s1.Length = 1
            s1.Y(0) = dtBig.Compute("count(部门大类)", str & " and 部门大类= '" & one & "'")
            s1.Text = one & "(" & s1.Y(0) & ")"
            ' Percentage is count × 100 / total, rounded to two places, e.g. 12 of 48 gives 25.
            ' "/" divides as Double, so a total of 0 gives NaN or Infinity and not an exception.
            s1.DataLabelText = Math.Round(s1.Y(0) * 100 / all, 2) & "%"
            s1.DataLabelCompass = LabelCompassEnum.Radial

            sTable.Cells(num, 0).Text = one
            ' This repeats the Compute used for the slice, so the table and the chart show the
            ' same count.
            sTable.Cells(num, 1).Text = dtBig.Compute("count(部门大类)", str & " and 部门大类= '" & one & "'")
            sTable.Cells(num, 2).Text = Math.Round(s1.Y(0) * 100 / all, 2)

            num = num + 1

        Next

        chart.LegendVisible = True
        chart.LegendCompass = CompassEnum.South
        chart.PrintWidth = 90
        chart.PrintHeight = 60

        Dim p1 As New RenderImage()
        ' The chart is turned into an image only after all series and the legend are set, so later
        ' changes to the builder do not reach the document.
        p1.Image = chart.Image
        p1.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
        ' The chart image and the summary table stack vertically in the left cell, with spacing
        ' that keeps them apart from the right-hand chart.
        With chartTable.Cells(0, 0).Area
            .Children.Add(p1)
            .Children.Add(sTable)
            .Style.Spacing.Right = 10
        End With


        '/////////////////饼状图 2 ///////////////

        chart = New ChartBuilder
        chart.VisualEffect = True
        chart.ChartType = ChartTypeEnum.Pie
        chart.HeaderText = "上海分公司员工专业结构"
        chart.HeaderFont = sectionFont

        ' This uses the branch filter with the same categories as chart 1, so the two pies can be
        ' compared.
        Dim str2 As String = "人员类别= '劳动合同' and 劳动合同类型 = '浙江我武生物科技股份有限公司上海分公司'"
        ' The branch-only total is the denominator for the second chart's percentages.
        Dim all2 As Integer = dtBig.Compute("count(部门大类)", str2)
        For Each one As String In s
            Dim s2 As WinForm.ChartSeries = chart.SeriesList.Add()
            s2.Length = 1
            s2.Y(0) = dtBig.Compute("count(部门大类)", str2 & " and 部门大类= '" & one & "'")
            s2.Text = one & "(" & s2.Y(0) & ")"
            s2.DataLabelText = Math.Round(s2.Y(0) * 100 / all2, 2) & "%"
            s2.DataLabelCompass = LabelCompassEnum.Radial

        Next

        chart.LegendVisible = True
        chart.LegendCompass = CompassEnum.South
        chart.PrintWidth = 90
        chart.PrintHeight = 60

        Dim p2 As New RenderImage()
        p2.Image = chart.Image
        p2.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
        p2.Style.Borders.All = New LineDef(0.5, Color.Gray)


        ' Only the second chart sits alone in its cell, with a grey border.
        chartTable.Cells(0, 1).RenderObject = p2
        doc.Body.Children.Add(chartTable)


        doc.Preview()
    End Sub

    Public Sub AQriq6buhhNHYu5EA(ByVal e As Foxtable.ControlEventArgs)

        ' All three Vars are set before Open so they are already in place when the assignment form
        ' loads.
        Vars("通用模块_传递窗口名称") = "内勤模块_销售通讯录管理_编辑通讯录"
        Vars("通用模块_传递数据来源字段") = "地区"
        Vars("通用模块_传递控件接收字段") = "内勤_办事处名称"

        Forms("内勤模块_销售通讯录管理_分配办事处").Open(Integer.MaxValue, Int32.MaxValue)


    End Sub

    Public Sub AMbqsAczmMA7wEDc3(ByVal e As Foxtable.ControlEventArgs) '新建权限

        Forms("系统_运维管理_动态数据权限管理_新增").Show(Integer.MaxValue, Int32.MaxValue)

    End Sub

    Public Sub AlGnFeu9aZB1L33q6(ByVal e As Foxtable.ControlEventArgs) '单击-授权卡管理

        Forms("销售模块_授权卡管理").Show(Int32.MaxValue, Int32.MaxValue)

    End Sub

    Public Sub ACS78Fg8qI8Pn6xsL(ByVal e As Foxtable.ControlEventArgs) '单击-导出

        Dim s As New System.Windows.Forms.SaveFileDialog
        ' Only the .xls extension is offered.
        s.Filter = "Excel文件|*.xls"

        If s.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim f As New SaveExcelFlags
            f.RowNumber = True
            f.CellStyle = True
            f.VisibleOnly = True
            ' The flags add row numbers, keep cell styles and write only visible rows and columns.
            Tables(e.Form.Name & "_Table1").SaveExcel(s.FileName, "Sheet1", f)
            ' The saved file is then opened with the program the system associates with it.
            Dim p As New Foxtable.Process
            p.File = s.FileName
            p.Start()
        End If

    End Sub

End Module
