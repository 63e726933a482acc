' Event handlers for Foxtable forms and controls. Most handlers find their grid by the form's name
' plus a suffix such as "_Table1", so one pattern serves several forms. Some handlers fill or
' reload that grid from SQL or from a LoadFilter built from form controls, then set captions,
' formats, sort order or filters. Others import or export Excel workbooks, send rows one by one to
' a function while a progress-bar form counts up, or open other forms. Text for another form goes
' in the shared Vars entry "窗口传递参数文本", which the caller sets before showing that form. Option
' Compare Text makes every = and <> string comparison here ignore case.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode
    Public Sub AEgEpGiyYk9RwgS6Q(ByVal e As Foxtable.ControlEventArgs)
        Dim belongedYear As Integer = e.Form.Controls("y").value
        Dim month As Integer = e.Form.Controls("m").value
        ' Single quotes in the customer code are doubled so the value stays inside the SQL
        ' literal; for example A'B becomes A''B.
        Dim filterStr As String = " customer.cCusCode = '" & Replace(CStr(e.Form.Controls("cCusCode").text), "'", "''") & "' "
        ' The query text comes from the form's sql control, and its placeholder 条件 is swapped for
        ' the customer condition, so the customer filter only applies if that control contains the
        ' placeholder.
        Dim sql As String = e.Form.Controls("sql").text.replace("条件", filterStr)

        '加载数据源
        Dim t2 As Table = Tables(e.Form.Name + "_Table1")
        ' Every column captioned or formatted below is then looked up by name, so the query must
        ' return all of them.
        t2.Fill(sql, "用友数据源", True)

        ' keys and namess are parallel arrays: the caption at index i goes to the column at index
        ' i, so both must keep the same length and order.
        Dim keys = {"cDLCode", "dDate", "cCusName", "cSOCode", "cCusDefine1", "cDepName", "moneySum", "changdi1", "changdi2", "changdi3", "changdi4", "changdi5", "dianci", "bloodPrick", "discountSum", "cSTName", "customerType"}
        Dim namess = {"发货单号", "发货日期", "客户名称", "销售订单编号", "付款方式", "销售部门", "价税合计", "销售出库_1号", "销售出库_2号", "销售出库_3号", "销售出库_4号", "销售出库_5号", "销售出库_点刺", "销售出库_采血针", "返利", "销售类型", "客户类型"}

        For i = 0 To keys.Length - 1
            t2.Cols(keys(i)).Caption = namess(i)
        Next
        ' Money columns show two decimals, and quantity columns show whole numbers.
        t2.DataTable.DataCols("moneySum").SetFormat("0.00")
        t2.DataTable.DataCols("changdi1").SetFormat("0")
        t2.DataTable.DataCols("changdi2").SetFormat("0")
        t2.DataTable.DataCols("changdi3").SetFormat("0")
        t2.DataTable.DataCols("changdi4").SetFormat("0")
        t2.DataTable.DataCols("changdi5").SetFormat("0")
        t2.DataTable.DataCols("dianci").SetFormat("0")
        t2.DataTable.DataCols("bloodPrick").SetFormat("0")
        t2.DataTable.DataCols("discountSum").SetFormat("0.00")
        ' Captions that share a prefix before an underscore, such as 销售出库_1号 and 销售出库_2号, are
        ' grouped under one upper header row when the header is built.
        t2.DataTable.BuildHeader()
        ' Column visibility and widths come from the text of the form's header control.
        t2.SetColVisibleWidth(e.Form.Controls("header").text)
    End Sub
    ''' <summary>
    ''' On form load, the year and month controls are set from the date returned by the function
    ''' before 刷新 is clicked, so the first refresh reads that period.
    ''' </summary>
    Public Sub ASJeQ0fekdH7HuloF(ByVal e As Foxtable.FormEventArgs)
        Dim payPeriod As Date = Functions.Execute("返回当前薪资年月")
        Dim year As Integer = payPeriod.Year
        Dim month As Integer = payPeriod.Month
        e.Form.Controls("belongedYear").value = year
        e.Form.Controls("belongedMonth").value = month
        e.Form.Controls("刷新").performClick
    End Sub
    Public Sub Ajds5tpqV51UwXAHo(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.DataTable = DataTables("医易网易积分")
        For Each item As Foxtable.Row In Tables("医易网易积分").Rows
            ' Every row must show 匹配成功; the first row that doesn't is selected so the user can see
            ' it, and nothing is sent.
            If item("匹配结果") <> "匹配成功" Then
                MsgBox("存在未匹配成功的数据,请先校验数据")
                Tables("医易网易积分").Select(item.Index, 0)
                Exit Sub
            End If
        Next

        Forms("进度条").Open(Int32.MaxValue, Int32.MaxValue)

        Dim progressBar1 As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
        ' The bar runs from 0 to the row count and moves one step per row sent.
        progressBar1.Maximum = Tables("医易网易积分").Rows.Count
        progressBar1.Minimum = 0
        progressBar1.Value = 0

        For Each item As Foxtable.Row In Tables("医易网易积分").Rows

            progressBar1.Value = progressBar1.Value + 1
            Dim data As Newtonsoft.Json.Linq.JObject = New Newtonsoft.Json.Linq.JObject
            data("doctorId") = item("医生id").ToString
            ' The month is the year padded to four digits followed by the month padded to two; for
            ' example 2024 and 3 give 202403.
            data("month") = Format(item("年度"), "0000") & Format(item("月份"), "00")
            data("moneyBeforeCerti") = item("易积分").ToString

            Dim str As String = Functions.Execute("医易网同步易积分", data)
            item("同步结果") = "成功"
        Next
        Forms("进度条").Close()
    End Sub
    ''' <summary>
    ''' Writes the visible content of the form's two grids into the chosen file under two different
    ''' sheet names, then opens the file with its associated program.
    ''' </summary>
    Public Sub AQcbmlntyq4eUiJZe(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            Dim flag As New Foxtable.SaveExcelFlags
            ' RowNumber keeps row numbers and CellStyle keeps cell styling in the export.
            flag.RowNumber = True
            flag.CellStyle = True
            flag.VisibleOnly = True
            Tables(e.Form.Name + "_Table1").SaveExcel(dlg.FileName, "各省份入离职情况模板", flag)
            Tables(e.Form.Name + "_Table2").SaveExcel(dlg.FileName, "直管干部入离职情况模板", flag)

            Dim process As New Foxtable.Process
            process.File = dlg.FileName
            process.Start()
        End If
    End Sub

    ''' <summary>
    ''' Maps the sender's value to a status filter on the grid. 已发送 covers both 发送成功 and 发送失败, and
    ''' any other value leaves the current filter unchanged.
    ''' </summary>
    Public Sub AQ0hgYR9SbkxIiU1i(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Value = "全部" Then
            Tables(e.Form.Name + "_Table1").Filter = "1=1"
        End If

        If e.Sender.Value = "未发送" Then
            Tables(e.Form.Name + "_Table1").Filter = "status ='未发送' "
        End If

        If e.Sender.Value = "已发送" Then
            Tables(e.Form.Name + "_Table1").Filter = "status in ('发送成功','发送失败') "
        End If

        If e.Sender.Value = "作废" Then
            Tables(e.Form.Name + "_Table1").Filter = "status ='作废' "
        End If

    End Sub
    Public Sub A7bhWd41T0pGnLFlw(ByVal e As Foxtable.ControlEventArgs)
        Forms("内勤模块_费用管理_X费计算").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub
    Public Sub Ao6mZKTRm0bLteyla(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New OpenFileDialog
        dlg.Filter = "EXCEL文件|*.xls|EXCEL文件|*.xlsx"
        If dlg.ShowDialog = DialogResult.OK Then
            Dim book As New Foxtable.XLS.Book(dlg.FileName)

            ' Only the first sheet of the workbook is read.
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)

            ' Redraw is paused for the row-by-row import and resumed once it ends.
            Tables(e.Form.Name + "_Table1").StopRedraw()

            ' Sheet columns map by position: column j of each row goes to keys(j), so the workbook
            ' needs these fourteen columns in this order.
            Dim keys = {"省", "一级", "二级", "三级", "医院", "人工流向_进货1号", "人工流向_进货2号", "人工流向_进货3号", "人工流向_进货4号", "人工流向_进货5号", "人工流向_进货总金额", "代码", "规格", "数量"}
            Forms("进度条").Show(Int32.MaxValue, Int32.MaxValue)

            Dim progressBar1 As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
            progressBar1.Maximum = sheet.Rows.Count
            progressBar1.Minimum = 1
            progressBar1.Value = 1
            ' Row 0 is treated as the header and skipped. A row whose column 1 is empty is not
            ' imported, but the bar still advances for it.
            For i = 1 To sheet.Rows.Count - 1
                If sheet(i, 1).Value <> "" Then
                    Dim row = Tables(e.Form.Name + "_Table1").AddNew
                    For j = 0 To keys.Length - 1
                        row(keys(j)) = Trim(sheet(i, j).Value)
                    Next
                    ' Each new row is saved as soon as its values are set.
                    row.Save()
                End If
                progressBar1.Value += 1
                ' DoEvents lets the progress form repaint while the loop runs.
                Application.DoEvents()
            Next
            Tables(e.Form.Name + "_Table1").ResumeRedraw()
            Forms("进度条").Close()
            MessageBox.Show("文件已导入")
        Else
            MessageBox.Show("已取消")
        End If
    End Sub

    Public Sub AkHyhJGoyMqfNNkzx(ByVal e As Foxtable.ControlEventArgs)
        Dim belongedYear As Integer = e.Form.Controls("y").value
        Dim month As Integer = e.Form.Controls("m").value
        Dim t3 As Table = Tables(e.Form.Name & "_Table1")
        ' Only rows with beDel = 0 for the chosen year and month are loaded; the year and month go
        ' into the filter as quoted text.
        t3.DataTable.LoadFilter = "a.beDel = 0 and a.belongedYear = '" & belongedYear & "' and a.belongedMonth = '" & month & "'"
        t3.DataTable.Load(True)
        Tables(e.Form.Name & "_Table1").Sort = "staffId asc"
        Tables(e.Form.Name & "_Table1").GrandTotal = True
    End Sub
    Public Sub A8X0gYBqhJxmGYICa(ByVal e As Foxtable.ControlEventArgs)
        ' The year list for the combo comes from the function, called with 2024.
        e.Sender.ComboList = CStr(Functions.Execute("获取下拉有效年", 2024))
    End Sub
    Public Sub AARZaWcL5pPkPseIh(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub ADzfoikEsuVFKZbeX(ByVal e As Foxtable.ControlEventArgs)
        Dim chk As Foxtable.WinForm.CheckedListBox = e.Form.Controls("CheckedListBox1")
        ' Ticks the seven named items and leaves the check state of every other item unchanged.
        For i = 0 To chk.Items.Count - 1
            If chk.Items(i) = "日期" Or chk.Items(i) = "快递单号" Or
                chk.Items(i) = "寄件人" Or chk.Items(i) = "收件人" Or
                chk.Items(i) = "重量" Or chk.Items(i) = "价格" Or chk.Items(i) = "区域" Then
                chk.SetItemChecked(i, True)

            End If
        Next

    End Sub
    Public Sub AigztFL0lEbO2ky5B(ByVal e As Foxtable.ControlEventArgs)
        ' Button1 is disabled, and any already-loaded tables of the target form are unloaded
        ' before it opens, so the form does not start with tables left from an earlier load.
        e.Form.Controls("Button1").Enabled = False
        If DataTables.Contains("V销售协调_办事处管理_办事处人员分配_Table1") Then
            DataTables.Unload("V销售协调_办事处管理_办事处人员分配_Table1")
        End If
        If DataTables.Contains("V销售协调_办事处管理_办事处人员分配_Table2") Then
            DataTables.Unload("V销售协调_办事处管理_办事处人员分配_Table2")
        End If
        Forms("V销售协调_办事处管理_办事处人员分配").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub Aw45d4SuDUa7Iyptb(ByVal e As Foxtable.ControlEventArgs)
        '全部清除过滤条件
        Tables(e.Form.Name + "_table1").DataTable.LoadFilter = ""
        ' Reloads every row, highest employee number first, and updates the hint text to match.
        Tables(e.Form.Name + "_table1").DataTable.LoadOrder = " 员工编号 desc "
        Tables(e.Form.Name + "_table1").DataTable.Load(True)
        e.Form.Controls("提示").text = "*当前检索列表为所有员工"
    End Sub

    Public Sub AdiBWT9BEQLfJwvlx(ByVal e As Foxtable.FormEventArgs)
        ' The search button is clicked first; the grid is then made editable and its headers are
        ' passed to the localisation function.
        e.Form.Controls("搜索").PerformClick()
        Tables(e.Form.Name + "_Table1").DataTable.AllowEdit = True
        Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")
    End Sub
    Public Sub ALVEAn2cyc2g6xNY0(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name + "_Table1")
        For Each r As Foxtable.Row In t.Rows
            r.Checked = True
        Next
    End Sub
    Public Sub Apm7IZJeBeNuI7ejA(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_费用计算_纯销填报").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub
    Public Sub AfHpR18i1A169Bbt7(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
    Public Sub AxBgiT0AQ92KO8lp4(ByVal e As Foxtable.FormEventArgs)
        ' On load, only rows whose 发送状态 is 已发 are fetched, newest import date first.
        Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = "发送状态 = '已发'"
        Tables(e.Form.Name + "_Table1").DataTable.Load(True)
        Tables(e.Form.Name + "_Table1").Sort = "导入日期 desc"
    End Sub

    Public Sub AnYWLoVaN9gN2ciwz(ByVal e As Foxtable.ControlEventArgs)
        Dim c As Foxtable.WinForm.Control = e.Sender
        If TypeOf c Is Foxtable.WinForm.Button Then
            ' Static t keeps the last click time across calls and is shared by every button routed
            ' here. A click within 1000 ms of the previous one returns early, and the first click
            ' always passes because t starts at the earliest Date.
            Static t As Date
            Dim tim As System.TimeSpan = Date.Now - t
            t = Date.Now
            If tim.TotalMilliseconds < 1000 Then Exit Sub
        End If
    End Sub
    Public Sub AOYCndBni8rQq5LIr(ByVal e As Foxtable.ControlEventArgs)
        ' An empty box clears the filter. Otherwise the keyword, with single quotes doubled, is
        ' matched anywhere in 部门分组, 员工编号 or 员工姓名.
        If e.Form.Controls("TextBox2").text = "" Then
            Tables(e.Form.Name + "_Table1").Filter = "  "
        Else
            Dim keyword As String = Replace(CStr(e.Form.Controls("TextBox2").text), "'", "''")
            Tables(e.Form.Name + "_Table1").Filter = "  部门分组 like '%" & _
                keyword & "%' or  员工编号  like '%" & _
                keyword & "%'    or  员工姓名  like '%" & _
                keyword & "%'       "
        End If
    End Sub
    Public Sub APZl7N9PBnUQwmxI2(ByVal e As Foxtable.ControlEventArgs)
        ' Joins the id values of the checked rows into a comma-separated string and hands it to
        ' the reason form through Vars; for example, ids 5 and 9 give "5,9".
        Dim Checkedrows As List(Of Row) = Tables(e.Form.Name & "_Table1").GetCheckedRows
        If Checkedrows.Count = 0 Then
            MessageBox.Show("请先选择需要批量拒绝的数据!")
            Exit Sub
        End If

        Dim checkedrowsid As String '记录修改的行
        For Each r As Row In Checkedrows
            ' checkedrowsid starts as Nothing, which VB treats as equal to "", so the first id
            ' gets no leading comma.
            If checkedrowsid = "" Then
                checkedrowsid += r("id")
            Else
                checkedrowsid += "," & r("id")
            End If
        Next
        If checkedrowsid <> "" Then
            Vars("窗口传递参数文本") = checkedrowsid
            Forms("公司活动_拒绝原因").Show(Int32.MaxValue, Int32.MaxValue)
        End If
    End Sub
    Public Sub AbVPj1TpUDX7oIVld(ByVal e As Foxtable.ControlEventArgs)
        ' The text 新增 is passed through the same Vars entry before the detail form is shown.
        Vars("窗口传递参数文本") = "新增"
        Forms("维护费_详情页面").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub
    Public Sub ADJp05bQq1xzHH5eR(ByVal e As Foxtable.ControlEventArgs)
        With e.Form
            Dim Dlg As New OpenFileDialog
            Dlg.Filter = "Excel 97-2003文件(*.xls)|*.xls|Excel 2007文件(*.xlsx)|*.xlsx"
            If Dlg.ShowDialog = DialogResult.OK Then
                ' Once a file is chosen, its path is stored, the sheet choice is cleared and
                ' Table1 is emptied, so rows from a previously chosen file are not left behind;
                ' focus then moves to ComboBox1.
                .Controls("TextBox1").value = Dlg.FileName

                .Controls("ComboBox1").Value = ""
                .Controls("Table1").Table.DataTable.DataRows.clear
                .Controls("ComboBox1").Select

            End If
        End With
    End Sub
    Public Sub AKyWOCqToYRCA4RE7(ByVal e As Foxtable.ControlEventArgs)
        Forms("销量计划数_市场检测").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

End Module
