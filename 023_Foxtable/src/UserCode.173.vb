' Form and control event handlers for several Foxtable forms, each finding its grid by the form's
' name plus a suffix such as "_Table1". The handlers fill grids from SQL or load filters, set
' column captions, number formats and grouped headers, or narrow rows with keyword filters. Others
' export a grid to Excel and open the saved file, or send a record id to a named server function
' and act on its JSON reply. Some write values into the shared Vars store before showing another
' form, so those values are in place when that form opens.
Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

Partial Public Module UserCode


    Public Sub AJUan1KfLW6w2AkoZ(ByVal e As Foxtable.ControlEventArgs)

        ' The year and month come from the "y" and "m" controls and become the date condition of
        ' the query below.
        Dim year As Integer = e.Form.Controls("y").value
        Dim month As Integer = e.Form.Controls("m").value
        ' The "sql" control holds a query template, and every "条件" placeholder in it is replaced
        ' by a date condition; for month 3 the condition ends with "And month(DispatchList.dDate)
        ' = 3".
        Dim sql As String = e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & year & " And month(DispatchList.dDate) = " & month)
        Dim dt As Table = Tables(e.Form.Name & "_Table1")
        ' The grid is refilled from the named external data source with the built query, so the
        ' columns listed below must come back from that query.
        dt.Fill(sql, "用友数据源", True)

        ' ColArr and ColArrM are parallel arrays of 41 entries each: entry i of ColArrM becomes
        ' the caption of column ColArr(i). An entry added to one array needs a matching entry at
        ' the same position in the other.
        Dim ColArr() As String = {
            "cDLCode",
            "dDate",
            "cCusCode",
            "cCusName",
            "cSOCode",
            "cCusDefine1",
            "cDCName",
            "moneySum",
            "changdi1",
            "changdi2",
            "changdi3",
            "changdi4",
            "changdi5",
            "changhao1",
            "changhao2",
            "changhao3",
            "changhao4",
            "changhao5",
            "dianci",
            "dianci2",
            "dianci3",
            "dianci4",
            "bloodPrick",
            "discountSum",
            "cSTName",
            "customerType",
            "cMemo",
            "pollen1",
            "pollen2",
            "pollen3",
            "pollen4",
            "changdiMoneySum",
            "changhaoMoneySum",
            "bloodPrickMoneySum",
            "dianciMoneySum",
            "pollenMoneySum",
            "indc_changdi",
            "indc_changhao",
            "indc_dianci",
            "indc_bloodPrick",
            "indc_pollen"
        }
        Dim ColArrM() As String = {
            "发货单号",
            "发货日期",
            "客户编号",
            "客户名称",
            "销售订单编号",
            "付款方式",
            "销售部门",
            "价税合计",
            "销售畅迪_1号",
            "销售畅迪_2号",
            "销售畅迪_3号",
            "销售畅迪_4号",
            "销售畅迪_5号",
            "销售畅皓_1号",
            "销售畅皓_2号",
            "销售畅皓_3号",
            "销售畅皓_4号",
            "销售畅皓_5号",
            "销售畅点_畅点",
            "销售畅点_畅点2",
            "销售畅点_畅点3",
            "销售畅点_畅点4",
            "销售出库_采血针",
            "返利",
            "销售类型",
            "客户类型",
            "发货备注",
            "花粉点刺_黄花蒿",
            "花粉点刺_白桦",
            "花粉点刺_葎草",
            "花粉点刺_悬铃木",
            "价税合计_畅迪",
            "价税合计_畅皓",
            "价税合计_点刺针",
            "价税合计_畅点",
            "价税合计_花粉",
            "返利_畅迪",
            "返利_畅皓",
            "返利_点刺",
            "返利_点刺针",
            "返利_花粉"
        }
        Dim Index As Integer

        ' The loop runs to ColArr's length, so a shorter ColArrM would fail at the missing index.
        For Index = 0 To ColArr.Length - 1
            dt.Cols(ColArr(Index)).Caption = ColArrM(Index)
        Next
        ' Money and rebate columns get two decimals, and count columns are shown as whole numbers.
        dt.DataTable.DataCols("moneySum").SetFormat("0.00")
        dt.DataTable.DataCols("changdi1").SetFormat("0")
        dt.DataTable.DataCols("changdi2").SetFormat("0")
        dt.DataTable.DataCols("changdi3").SetFormat("0")
        dt.DataTable.DataCols("changdi4").SetFormat("0")
        dt.DataTable.DataCols("changdi5").SetFormat("0")
        dt.DataTable.DataCols("dianci").SetFormat("0")
        dt.DataTable.DataCols("dianci2").SetFormat("0")
        dt.DataTable.DataCols("changhao1").SetFormat("0")
        dt.DataTable.DataCols("changhao2").SetFormat("0")
        dt.DataTable.DataCols("changhao3").SetFormat("0")
        dt.DataTable.DataCols("changhao4").SetFormat("0")
        dt.DataTable.DataCols("changhao5").SetFormat("0")
        dt.DataTable.DataCols("bloodPrick").SetFormat("0")
        dt.DataTable.DataCols("discountSum").SetFormat("0.00")
        dt.DataTable.DataCols("changdiMoneySum").SetFormat("0.00")
        dt.DataTable.DataCols("changhaoMoneySum").SetFormat("0.00")
        dt.DataTable.DataCols("bloodPrickMoneySum").SetFormat("0.00")
        dt.DataTable.DataCols("dianciMoneySum").SetFormat("0.00")
        dt.DataTable.DataCols("pollenMoneySum").SetFormat("0.00")
        dt.DataTable.DataCols("indc_changdi").SetFormat("0.00")
        dt.DataTable.DataCols("indc_changhao").SetFormat("0.00")
        dt.DataTable.DataCols("indc_dianci").SetFormat("0.00")
        dt.DataTable.DataCols("indc_bloodPrick").SetFormat("0.00")
        dt.DataTable.DataCols("indc_pollen").SetFormat("0.00")
        ' BuildHeader runs after the captions are set so the header reflects them; captions
        ' sharing a prefix before "_", such as "销售畅迪_1号", are grouped under one header.
        dt.DataTable.BuildHeader()
        ' Which columns show, and how wide they are, is taken from the text of the "header"
        ' control.
        dt.SetColVisibleWidth(e.Form.Controls("header").text)
    End Sub


    ''' <summary>
    ''' Asks for a target file, writes the visible part of grid 6 to it with row numbers and cell
    ''' styles, and then opens it; cancelling the dialog does nothing.
    ''' </summary>
    Public Sub AGCVfTOvbrOksxaZD(ByVal e As Foxtable.ControlEventArgs)
        Dim FD As New SaveFileDialog()
        FD.Filter = "Excel文件|*.xls"
        Dim R As DialogResult
        R = FD.ShowDialog()
        If R = DialogResult.OK Then
            Dim flgs As Foxtable.SaveExcelFlags
            flgs = New Foxtable.SaveExcelFlags()
            flgs.RowNumber = True
            flgs.CellStyle = True
            flgs.VisibleOnly = True

            Tables(e.Form.Name & "_Table6").SaveExcel(FD.FileName, "", flgs)

            ' Starting a process on the saved file opens it with the program associated with .xls.
            Dim Pro As New Foxtable.Process
            Pro.File = FD.FileName
            Pro.Start()
        End If
    End Sub

    ''' <summary>
    ''' Loads one set of records into two grids by the beSended flag: unsent rows (0) in Table1 and
    ''' sent rows (1) in Table2, with the sent ones sorted newest first by sendTime.
    ''' </summary>
    Public Sub ANPI1dIbiTuoBNuG9(ByVal e As Foxtable.FormEventArgs)
        Dim T0 As Table = Tables(e.Form.Name & "_Table1")
        T0.DataTable.LoadFilter = "beSended = 0"
        T0.DataTable.Load()

        ' The two caption sets differ only in the third column: unsent rows show createTime, while
        ' sent rows show sendTime.
        Dim ColArr0() As String = {"sendStaffId", "sendStaffName", "createTime", "email", "status"}
        Dim ColArrM0() As String = {"收件人工号", "收件人姓名", "创建日期", "收件邮箱", "发送状态"}

        Dim ColArr() As String = {"sendStaffId", "sendStaffName", "sendTime", "email", "status"}
        Dim ColArrM() As String = {"收件人工号", "收件人姓名", "发件日期", "收件邮箱", "发送状态"}

        For Index = 0 To ColArr0.Length - 1
            T0.Cols(ColArr0(Index)).Caption = ColArrM0(Index)
        Next
        T0.DataTable.BuildHeader()

        Dim T As Table = Tables(e.Form.Name & "_Table2")
        T.DataTable.LoadFilter = "beSended = 1"
        T.DataTable.Load()
        T.Sort = "sendTime desc"
        For Index = 0 To ColArr.Length - 1
            T.Cols(ColArr(Index)).Caption = ColArrM(Index)
        Next
        T.DataTable.BuildHeader()

    End Sub

    Public Sub AsprD3tBMZhVI9LgK(ByVal e As Foxtable.ControlEventArgs)
        Dim keyWord As String = e.Sender.text
        ' Single quotes are doubled so a quote typed in the keyword cannot end the string literal
        ' inside the filter.
        keyWord = Replace(keyWord, "'", "''")
        Dim endFilter As String
        For Each col In {"thirdSalor", "endName", "province", "city"}
            ' Each column adds " or col like '%kw%'", so endFilter starts with a stray " or ". An
            ' unassigned endFilter concatenates as an empty string.
            endFilter = endFilter & " or " & col & " like '%" & keyWord & "%'"
        Next
        ' For keyword ab, " or thirdSalor like '%ab%' or ... city like '%ab%'" becomes "thirdSalor
        ' like ...": Trim drops the leading space, then Trim("o"c) and Trim("r"c) strip the
        ' leading o and r. This works because the first column name does not start with o or r and
        ' the string ends with a quote. An empty keyword gives like '%%' on every column.
        endFilter = endFilter.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = endFilter
    End Sub

    Public Sub AXXTv2bAIxqFHG8J6(ByVal e As Foxtable.ControlEventArgs)
        ' The button caption is rebuilt from the selected year and month, so it always names the
        ' period that will be submitted.
        e.Form.Controls("button3").text = "提交" & e.Form.Controls("sYear").value & "年" & e.Form.Controls("sMonth").value & "月销量数据明细"
    End Sub

    Public Sub ApbeS8oG2R3vJnr4c(ByVal e As Foxtable.ControlEventArgs)
        ' These Vars configure the generic staff lookup form opened below: the fields to show,
        ' their header widths, and a condition limiting it to staff whose 职员身份 is '销售'.
        Vars.Var("窗口传递人员字段") = "员工编号,员工姓名"            '要显示的字段,以逗号进行分隔
        Vars.Var("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"     '要显示的字段对应表头和宽度,，以|分隔,eg:员工编号|200|员工姓名|100
        Vars.Var("窗口传递人员字段条件") = " 职员身份='销售' "
        Vars.Var("通用模块_传递窗口名称") = e.Form.Name
        ' The source fields and the receiving control names are each given as two pipe-separated
        ' entries in the same order.
        Vars.Var("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars.Var("通用模块_传递控件接收字段") = "xsjlStaffId|xsjl"
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub

    Public Sub AYFYb8Py8HegAmFVC(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub A0onpoavrkWN63Co1(ByVal e As Foxtable.ControlEventArgs)
        Forms("办事处_房租计算_历史房租").Show()
    End Sub

    ''' <summary>
    ''' Same export pattern as above, here for grid 1 and written to a sheet named "Sheet1".
    ''' </summary>
    Public Sub A2F2bXr3edeqiGaUw(ByVal e As Foxtable.ControlEventArgs)
        Dim FD As New SaveFileDialog()
        FD.Filter = "Excel文件|*.xls"
        Dim R As DialogResult
        R = FD.ShowDialog()
        If R = DialogResult.OK Then
            Dim flgs As Foxtable.SaveExcelFlags
            flgs = New Foxtable.SaveExcelFlags()
            flgs.RowNumber = True
            flgs.CellStyle = True
            flgs.VisibleOnly = True

            Tables(e.Form.Name & "_Table1").SaveExcel(FD.FileName, "Sheet1", flgs)

            Dim Pro As New Foxtable.Process
            Pro.File = FD.FileName
            Pro.Start()
        End If
    End Sub

    Public Sub AvlME0yG2zQD0H9cl(ByVal e As Foxtable.ControlEventArgs)
        Dim r As DialogResult = MessageBox.Show("是否确认?", "确认", MessageBoxButtons.OKCancel)
        ' Cancelling leaves the handler before any data is sent.
        If r = DialogResult.OK Then

        Else
            Exit Sub
        End If
        Dim socialSecurityCutStaffListId As Integer = e.Form.Controls("id").value

        ' The server function returns JSON text: a code of 0 means failure, and its "error" text
        ' is shown. Any other code triggers button3's own click handler.
        Dim result As Object = Functions.Execute("公积金减员", socialSecurityCutStaffListId, "已发送第三方")
        Dim jsonObj As JObject = JObject.Parse(result)
        If CInt(jsonObj("code")) = 0 Then
            MsgBox(jsonObj("error"))
        Else
            e.Form.Controls("button3").performClick()
        End If

    End Sub


    ''' <summary>
    ''' Re-reads the current row from the database, joined to the warehouse table for wName, and
    ''' copies every grid column from the first returned row into the current row.
    ''' </summary>
    Public Sub AHCrv70ZWaOsT2oJh(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        If Not t.Current Is Nothing Then
            Dim sql As String = "select app.*,warehouse.wName from lyg_inventory_apply app left join lyg_warehouse warehouse on app.wId = warehouse.wId where app.id ="
            Dim id As Integer = t.Current.Item("id")
            ' The id is an Integer, so it is appended to the query without quotes.
            sql &= id
            Dim dr As Foxtable.DataRow = Functions.Execute("SQLExecuteReader", sql).DataRows(0)
            For Each col As Col In t.Cols
                t.Current.Item(col.Name) = dr(col.Name)
            Next
        End If
        ' The sender is reset to 0 whether or not a row was current.
        e.Sender.value = 0
    End Sub

    Public Sub AVtUjLQHCO7JcnGp7(ByVal e As Foxtable.ControlEventArgs)
        ' The Vars text is set before Show so the opened form can read which kind of document it
        ' is handling.
        Vars.Var("窗口传递参数文本") = "退库单"
        Forms("物料管理_直接新增入库").Show()
    End Sub

    Public Sub ACcs9Eq5vJVeLnyav(ByVal e As Foxtable.FormEventArgs)
        Dim filter As String
        ' The default period is the month of the date seven days ago, so during the first week of
        ' a month the previous month is shown, and in early January that is December of the
        ' previous year.
        Dim year As Integer = Now.AddDays(-7).Year
        Dim month As Integer = Now.AddDays(-7).Month
        e.Form.Controls("y").text = year
        e.Form.Controls("m").text = month

        ' Working days are counted from the 1st to the month's last day; DaysInMonth gives 28 for
        ' month 2 in a non-leap year.
        e.Form.Controls("Label11").text = "共" & Functions.Execute("工作日天数计算", New DateTime(year, month, 1), New DateTime(year, month, DateTime.DaysInMonth(year, month))) & "个工作日"

        e.Form.Controls("Label1").text = year & "年" & month & "月销售考勤数据"
        e.Form.Text = year & "年" & month & "月销售考勤"

        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' belongedYear is compared as quoted text while belongedMonth is compared as a number, and
        ' only rows with staffType '销售' are loaded.
        t.DataTable.LoadFilter = filter & " a.belongedYear = '" & year & "' and a.belongedMonth = " & month & " and staffType = '销售'"
        t.DataTable.Load()
        ' Named user styles are registered so rows or cells can later be drawn with the colors
        ' stored under each name.
        t.DataTable.AddUserStyle("待协调专员确认", Color.White, Color.Black)
        t.DataTable.AddUserStyle("协调专员已确认", Color.YellowGreen, Color.Black)
        t.DataTable.AddUserStyle("协调主管已复核", Color.Lime, Color.Black)
        Dim dt As Table = Tables(e.Form.Name & "_Table2")
        dt.SetHeaderRowHeight({60})
        dt.DataTable.LoadFilter = "belongedYear = '" & year & "' and belongedMonth = " & month & "  and staffType = '销售'"
        dt.DataTable.Load()
        dt.Sort = "在职状态"
        dt.DataTable.AddUserStyle("计薪天数", Color.Lime, Color.Black)
        dt.DataTable.AddUserStyle("新入职", Color.Lime, Color.Black)
        dt.DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        dt.DataTable.AddUserStyle("离职结算", Color.Red, Color.Black)
        dt.DataTable.AddUserStyle("入离职", Color.Red, Color.Black)
        dt.DataTable.AddUserStyle("假期", Color.Orange, Color.Black)
        dt.DataTable.AddUserStyle("产假", Color.Yellow, Color.Black)
        dt.DataTable.AddUserStyle("专员可编辑", Color.LightYellow, Color.Black)
        dt.DataTable.AddUserStyle("已锁定", Color.Pink, Color.Black)
        dt.DataTable.AddUserStyle("协调主管标记", Color.Red, Color.Black)
        dt.DataTable.AddUserStyle("特殊离职", Color.SkyBlue, Color.Black)
        dt.DataTable.AddUserStyle("正常暂缓", Color.Lime, Color.Black)

        ' With direct typing off, these columns accept only values from their drop-down lists.
        dt.Cols("在职状态").AllowDirectType = False
        dt.Cols("在职状态").ComboList = "在职|新入职|入离职|离职|离职结算|产假"
        dt.Cols("工资结算建议").AllowDirectType = False
        dt.Cols("工资结算建议").ComboList = "正常|暂缓"
    End Sub

    ''' <summary>
    ''' Same export pattern, writing grid 1 to a sheet named "匹配结果中间表".
    ''' </summary>
    Public Sub AboO9XuxxemfK1OuC(ByVal e As Foxtable.ControlEventArgs)
        Dim FD As New SaveFileDialog()
        FD.Filter = "Excel文件|*.xls"
        Dim R As DialogResult
        R = FD.ShowDialog()
        If R = DialogResult.OK Then
            Dim flgs As Foxtable.SaveExcelFlags
            flgs = New Foxtable.SaveExcelFlags()
            flgs.RowNumber = True
            flgs.CellStyle = True
            flgs.VisibleOnly = True

            Tables(e.Form.Name & "_Table1").SaveExcel(FD.FileName, "匹配结果中间表", flgs)

            Dim Pro As New Foxtable.Process
            Pro.File = FD.FileName
            Pro.Start()
        End If
    End Sub
End Module
