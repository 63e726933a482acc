' Option Compare Text makes string comparisons in this module case-insensitive. The module holds
' event handlers for several forms. The two form-open handlers fill a grid named after the form
' plus "_Table1", relabel its columns from paired key and caption arrays, and register row styles.
' The other handlers open forms, print an employee list, filter a grid by typed text, tick every
' list item, or discard the current row's edits and close. The sales handler also drives a
' progress form and runs extra queries for comparison totals, built from SQL text held in a form
' control.
Option Compare Text

Imports Foxtable

Partial Module UserCode

    Public Sub A9ceiqy1QJznsicJ8(ByVal e As Foxtable.FormEventArgs)

        ' Shifting back 15 days picks the month being reported. On 10 March the date becomes 24
        ' February, so the February rows load. From 16 March on, March is shown.
        Dim y As Integer = Now.AddDays(-15).Year
        Dim m As Integer = Now.AddDays(-15).Month

        e.Form.Controls("rentMonth").value = m
        e.Form.Controls("rentYear").value = y

        ' Year and month are numbers, so they are joined in without quotes. Status must equal the
        ' confirmed value.
        Dim filter As String = "status1= '已确认' and rentYear = " & y & " and rentMonth =" & m


        ' HeaderList and Header are paired by index. They must keep the same length and order, or
        ' the caption loop mislabels columns or runs past the end of Header.
        Dim HeaderList() As String = {"rentYear", "rentMonth", "staffId", "staffName", "dormName", "rent", "deposit", "moneyTotal", "department", "startTime", "endTime", "type", "days", "daysTotal", "rentTotal", "city", "company", "xtName", "dormChief", "workStatus", "remark"} '英语
        Dim Header() As String = {"年度", "月份", "员工编号", "员工姓名", "办事处名称", "租金", "押金", "总计", "归属部门", "入住日期", "搬离日期", "类型", "入住天数", "办事处总计天数", "办事处总租金", "城市", "所属公司", "协调人员", "办事处负责人", "雇佣状态", "备注"} '汉语

        ' When the named check returns true, rows flagged lzNotSee are left out. A null flag
        ' counts as visible.
        If Functions.Execute("ZMQX", "销售协调_人员_办事处_劳资不可见") Then
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter & " and (lzNotSee is null or lzNotSee = 0) "
        Else
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
        End If


        ' Load runs after LoadFilter is set, so only matching rows are fetched.
        Tables(e.Form.Name & "_Table1").DataTable.Load()

        With Tables(e.Form.Name & "_Table1")
            For i As Int32 = 0 To HeaderList.Length - 1
                .Cols(HeaderList(i)).Caption = Header(i)
            Next
            ' The header is rebuilt after the captions are assigned so that it shows them.
            .BuildHeader()

            .Cols("startTime").SetDateTimeFormat(DateTimeFormatEnum.General)
            .Cols("endTime").SetDateTimeFormat(DateTimeFormatEnum.YearMonth)

        End With
        ' The label repeats the 15-day shift instead of reusing y and m, so it names the same
        ' month that was loaded.
        e.Form.Controls("Label1").text = "当前显示的是" & Now.AddDays(-15).Year & "年" & Now.AddDays(-15).Month & "月销售员房租情况"

        ' These are named row styles with their colours. Rows pick a style up by its name.
        DataTables(e.Form.Name & "_Table1").AddUserStyle("当月入住", Color.Lime, Color.Black)
        DataTables(e.Form.Name & "_Table1").AddUserStyle("当月搬出", Color.Gainsboro, Color.Black)
        DataTables(e.Form.Name & "_Table1").AddUserStyle("当月入离", Color.Red, Color.Black)
        DataTables(e.Form.Name & "_Table1").AddUserStyle("劳资不可见", Color.Gray, Color.Black)
        DataTables(e.Form.Name & "_Table1").AddUserStyle("总计", Color.Orange, Color.Black)

    End Sub

    '功能：表格工具条 : ›导入
    Public Sub AQLAHx9W9Duvi2yAG(ByVal e As Foxtable.ControlEventArgs)
        Forms("考勤管理_导入OA非销请假流").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub


    '功能：按钮 : 打印
    Public Sub A1KXARf9CJyi5Kemw(ByVal e As Foxtable.ControlEventArgs)
        ' A preview table is built cell by cell. Row 0 holds the captions and each table row fills
        ' the render row below it.
        Dim Pd As New Foxtable.PrintDoc()
        Dim Rt As New C1.C1Preview.RenderTable
        Dim t As Foxtable.Table = Tables("基础档案_员工")

        Dim HeaderList() As String = {"员工编号", "员工姓名", "部门代码", "性别", "雇佣状态", "人员类别"} '汉语

        Rt.Width = "Auto"
        ' Always lets a table wider than the page continue on further pages horizontally.
        Rt.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.Always

        Rt.Style.Font = t.Font

        For i As Int32 = 0 To HeaderList.Length - 1
            Rt.Cells(0, i).Text = HeaderList(i)
            Rt.Cells(0, i).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
            ' Each printed column takes the grid column's print width, so the printout keeps the
            ' on-screen proportions.
            Rt.Cols(i).Width = t.Cols(HeaderList(i)).PrintWidth
            ' Numeric and date columns are right-aligned. Text columns keep the default alignment.
            If t.Cols(HeaderList(i)).IsNumeric OrElse t.Cols(HeaderList(i)).IsDate Then Rt.Cols(i).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right

            For j As Int32 = 0 To t.Rows.Count - 1
                ' The data row is offset by one: table row 0 lands in render row 1, below the
                ' headers.
                Rt.Cells(j + 1, i).Text = t.Rows(j).Item(HeaderList(i))
            Next

        Next
        Rt.Style.GridLines.All = New C1.C1Preview.LineDef(Color.Gray)
        Rt.CellStyle.Spacing.All = 0.5 '单元格间距
        Rt.Rows(0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center

        ' Marking the first row group as header repeats the caption row on every printed page.
        Rt.RowGroups(0, 1).Header = C1.C1Preview.TableHeaderEnum.All

        Pd.Body.Children.Add(Rt)
        Pd.Preview()


    End Sub

    '功能: 数字控件修改后
    Public Sub AE6c2pLfgFmodsOOJ(ByVal e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled so an apostrophe typed into the box stays literal text. Empty
        ' input gives '%%', which matches every non-null serial.
        Tables("内勤模块_手机及卡号管理_Table1").Filter = "  手机串号  like '%" & Replace(CStr(e.Form.Controls("TextBox3").text), "'", "''") & "%'  "
    End Sub

    '功能: 按钮单击
    Public Sub ABe6eYactBoufEtay(ByVal e As Foxtable.ControlEventArgs)
        Dim lst As WinForm.CheckedListBox = e.Form.Controls("CheckedListBox1")
        For i As Integer = 0 To lst.Items.Count - 1
            lst.SetItemChecked(i, True)
        Next
    End Sub


    '功能: 按钮单击
    Public Sub ANYMqVGSLAeZRhhQh(ByVal e As Foxtable.ControlEventArgs)
        Dim FormName = "个人模块_我的考评_年度考评编辑"
        ' Reject throws away the current row's unsaved edits before the form closes.
        Tables(FormName & "_table2").Current.Reject()
        e.Form.Close()
    End Sub


    '功能: 表格中图标按钮 : 取消
    Public Sub AotZe0vfT8l99Yhcj(ByVal e As Foxtable.ControlEventArgs)

        ' Unsaved edits to the current resume row are discarded, then the form is closed.
        Tables("招聘培训_简历库").Current.Reject()
        e.Form.Close()
    End Sub

    '功能：表格工具条 : 公司
    Public Sub A0pK5SYfm7YVa1O7w(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_业务员OA所属公司配置列表").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    '功能: 窗体事件 : 打开
    Public Sub AFyGVajMtUNeFZ6v4(ByVal e As Foxtable.FormEventArgs)
        ' The progress form opens first. Its bar moves from 0 to 4 as each query finishes.
        Forms("进度条").Open(Int32.MaxValue, Int32.MaxValue)

        Dim ProgressBar As WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
        ProgressBar.Maximum = 4
        ProgressBar.Minimum = 0
        ProgressBar.Value = 0

        ' The connection routine runs before any Fill or query uses the named data source.
        Functions.Execute("连接用友数据库")

        Dim year As Int32 = Now.Year
        Dim month As Int32 = Now.Month
        e.Form.Controls("y").value = year
        e.Form.Controls("m").value = month

        e.Form.Controls("y").combolist = "2019|2020|2021|2022"

        ' The "sql" control holds a query template with the placeholder 条件. For March 2021 the
        ' placeholder becomes year(DispatchList.dDate) = 2021 And month(DispatchList.dDate) = 3.
        Dim sql As String = e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & year & " And month(DispatchList.dDate) = " & month)

        With Tables(e.Form.Name & "_Table1")


            .Fill(sql, "用友数据源")


            Dim HeaderList() As String = {"dDate", "cCusName", "cSOCode", "cCusDefine1", "cDepName", "moneySum", "changdi1", "changdi2", "changdi3", "changdi4", "changdi5", "dianci", "bloodPrick", "discountSum", "cSTName", "customerType", "changhao1", "changhao2", "changhao3", "changhao4", "changhao5"} '英语
            Dim Header() As String = {"发货日期", "客户名称", "销售订单编号", "付款方式", "销售部门", "价税合计", "销售出库_畅迪_1号", "销售出库_畅迪_2号", "销售出库_畅迪_3号", "销售出库_畅迪_4号", "销售出库_畅迪_5号", "销售出库_点刺", "销售出库_采血针", "返利", "销售类型", "客户类型", "销售出库_畅皓_1号", "销售出库_畅皓_2号", "销售出库_畅皓_3号", "销售出库_畅皓_4号", "销售出库_畅皓_5号"} '汉语

            For i As Int32 = 0 To HeaderList.Length - 1
                .Cols(HeaderList(i)).Caption = Header(i)
            Next

            .DataTable.DataCols("moneySum").SetFormat("0.00")

            .DataTable.DataCols("changdi1").SetFormat("0")
            .DataTable.DataCols("changdi2").SetFormat("0")
            .DataTable.DataCols("changdi3").SetFormat("0")
            .DataTable.DataCols("changdi4").SetFormat("0")
            .DataTable.DataCols("changdi5").SetFormat("0")

            .DataTable.DataCols("changhao1").SetFormat("0")
            .DataTable.DataCols("changhao2").SetFormat("0")
            .DataTable.DataCols("changhao3").SetFormat("0")
            .DataTable.DataCols("changhao4").SetFormat("0")
            .DataTable.DataCols("changhao5").SetFormat("0")
            .DataTable.DataCols("dianci").SetFormat("0")
            .DataTable.DataCols("bloodPrick").SetFormat("0")

            .DataTable.DataCols("discountSum").SetFormat("0.00")

            .DataTable.BuildHeader()

            ' Column visibility and widths come from the text of the "header" control.
            .SetColVisibleWidth(e.Form.Controls("header").text)
            ' Each total sums moneySum for one sales type. An empty filter, as in the sales and
            ' rebate totals, sums every row.
            e.Form.Controls("畅迪合计").value = .Compute("Sum(moneySum)", "cSTName = '畅迪销售'")
            e.Form.Controls("畅皓合计").value = .Compute("Sum(moneySum)", "cSTName = '畅皓销售'")
            e.Form.Controls("点刺合计").value = .Compute("Sum(moneySum)", "cSTName = '畅点销售'")
            e.Form.Controls("采血针合计").value = .Compute("Sum(moneySum)", "cSTName = '采血针销售'")
            e.Form.Controls("销售合计").value = .Compute("Sum(moneySum)", "")
            e.Form.Controls("返利合计").value = .Compute("Sum(discountSum)", "")

            ' Existing groups are cleared so that reopening the form does not stack duplicate
            ' subtotal rows.
            .SubtotalGroups.Clear()
            .GroupAboveData = True
            .TreeVisible = True
            .SpillNode = True

            Dim Group1 As New Foxtable.SubtotalGroup
            Group1.Aggregate = AggregateEnum.Sum
            ' GroupOn "*" makes a single grand-total row. The department and sales-type groups
            ' then add nested subtotals, and "{0}" is replaced by each group's value.
            Group1.GroupOn = "*"
            Group1.TotalOn = "moneySum,changdi1,changdi2,changdi3,changdi4,changdi5,changhao1,changhao2,changhao3,changhao4,changhao5,dianci,bloodPrick,discountSum"
            Group1.Caption = "总计"
            .SubtotalGroups.Add(Group1)

            Dim Group2 As New Foxtable.SubtotalGroup
            Group2.Aggregate = AggregateEnum.Sum
            Group2.GroupOn = "cDepName"
            Group2.TotalOn = "moneySum,changdi1,changdi2,changdi3,changdi4,changdi5,changhao1,changhao2,changhao3,changhao4,changhao5,dianci,bloodPrick,discountSum"
            Group2.Caption = "{0} 小计"
            .SubtotalGroups.Add(Group2)

            Dim Group3 As New Foxtable.SubtotalGroup
            Group3.Aggregate = AggregateEnum.Sum
            Group3.GroupOn = "cSTName"
            Group3.TotalOn = "moneySum,changdi1,changdi2,changdi3,changdi4,changdi5,changhao1,changhao2,changhao3,changhao4,changhao5,dianci,bloodPrick,discountSum"
            Group3.Caption = "{0} 小计"
            .SubtotalGroups.Add(Group3)

            .Subtotal()


        End With


        ProgressBar.Value = 1
        '处理去年数据
        Dim LastYear As Foxtable.DataTable = Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & year - 1 & " And month(DispatchList.dDate) = " & month), False)
        e.Form.Controls("去年销量").value = LastYear.Compute("Sum(moneySum)", "") - LastYear.Compute("Sum(discountSum)", "")

        ProgressBar.Value = 2
        '处理今年数据
        Dim ThisYear As Foxtable.DataTable = Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & year), False)
        e.Form.Controls("今年合计").value = ThisYear.Compute("Sum(moneySum)", "") - ThisYear.Compute("Sum(discountSum)", "")

        ProgressBar.Value = 3
        '处理去年同月数据
        Dim LastYearMonth As Foxtable.DataTable = Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & year - 1 & " And month(DispatchList.dDate) <= " & month), False)
        e.Form.Controls("上年同期").value = LastYearMonth.Compute("Sum(moneySum)", "") - LastYearMonth.Compute("Sum(discountSum)", "")


        ProgressBar.Value = 4

        ' Months map to quarters in threes: May gives floor(4/3)+1 = 2, and December gives
        ' floor(11/3)+1 = 4.
        Dim quarter As Int32 = Math.Floor((month - 1) / 3) + 1
        e.Form.Controls("月度对比").text = "月度对比(" & month & "月)"
        e.Form.Controls("季度对比").text = quarter & "季度对比"

        '处理去年当前季度数据
        Dim LastYearquarter As Foxtable.DataTable = Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & year - 1 & " And datePart(quarter,DispatchList.dDate) = " & quarter), False)
        e.Form.Controls("去年当前季度销量").value = LastYearquarter.Compute("Sum(moneySum)", "") - LastYearquarter.Compute("Sum(discountSum)", "")

        '处理今年当前季度数据
        Dim Thisquarter As Foxtable.DataTable = Functions.Execute("DataTableSQLSelect", "用友数据源", e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & year & " And datePart(quarter,DispatchList.dDate) = " & quarter), False)
        e.Form.Controls("今年当前季度销量").value = Thisquarter.Compute("Sum(moneySum)", "") - Thisquarter.Compute("Sum(discountSum)", "")

        ' The style is registered after the fill, on the grid's data table.
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("直供", Color.Lime, Color.Black)

        ' The progress form is closed only after every query has finished.
        Forms("进度条").Close()

    End Sub


End Module
