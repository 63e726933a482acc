' Event handlers for several Foxtable forms. Each handler looks up controls and tables by name,
' and table names are usually built from the calling form's name plus a suffix such as "_Table1".
' The handlers lock an edit form and discard the current row's edits, open other forms, and load
' one month of data. They also prepare grid columns and headers, export grids to Excel, and filter
' a grid by keyword. Cross-form data is passed through the shared Vars collection, which the
' lookup form opened afterwards reads. Option Compare Text makes string comparisons here ignore
' case.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Returns the edit form to view mode. Button8 and Button9 are enabled while the edit controls
    ''' are disabled, and some text boxes become ReadOnly instead, so their text can still be
    ''' selected. The current row's unsaved changes are then rolled back with Reject.
    ''' </summary>
    Public Sub ASHn7XitJJDwE2UyD(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("Button8").Enabled = True
        e.Form.Controls("Button1").Enabled = False
        e.Form.Controls("Button3").Enabled = False
        e.Form.Controls("Button9").Enabled = True
        e.Form.Controls("ComboBox3").Enabled = False
        e.Form.Controls("textbox5").Enabled = False
        e.Form.Controls("DropBox1").Enabled = False
        e.Form.Controls("textbox4").Enabled = False
        e.Form.Controls("textbox2").Enabled = False
        e.Form.Controls("textbox12").Enabled = False
        e.Form.Controls("textbox02").Enabled = False
        e.Form.Controls("Combobox2").Enabled = False
        e.Form.Controls("textbox05").Enabled = False
        e.Form.Controls("ComboBox4").Enabled = False
        e.Form.Controls("textbox19").Enabled = False
        e.Form.Controls("ComboBox1").Enabled = False
        e.Form.Controls("textbox11").Enabled = False
        e.Form.Controls("DateTimePicker2").Enabled = False
        e.Form.Controls("Button2").Enabled = False
        e.Form.Controls("Button4").Enabled = False
        e.Form.Controls("textbox01").Enabled = False
        e.Form.Controls("textbox13").Enabled = False
        e.Form.Controls("ComboBox5").Enabled = False
        e.Form.Controls("ComboBox6").Enabled = False
        e.Form.Controls("ComboBox9").Enabled = False
        e.Form.Controls("ComboBox11").Enabled = False
        e.Form.Controls("textbox6").Enabled = False
        e.Form.Controls("DateTimePicker3").Enabled = False
        e.Form.Controls("textbox16").Enabled = False
        e.Form.Controls("textbox17").Enabled = False
        e.Form.Controls("textbox9").ReadOnly = True
        e.Form.Controls("textbox1").ReadOnly = True
        e.Form.Controls("txtB1").Enabled = False
        e.Form.Controls("txtB2").Enabled = False
        e.Form.Controls("txtB3").Enabled = False
        e.Form.Controls("txtB4").Enabled = False
        e.Form.Controls("txtX1").ReadOnly = True
        e.Form.Controls("txtX2").ReadOnly = True
        e.Form.Controls("txtX3").ReadOnly = True
        e.Form.Controls("txtX4").ReadOnly = True
        e.Form.Controls("txtX5").ReadOnly = True
        e.Form.Controls("txtG").ReadOnly = True
        e.Form.Controls("txtF").ReadOnly = True
        e.Form.Controls("txtJ").ReadOnly = True
        e.Form.Controls("cmbJ").Enabled = False
        e.Form.Controls("txtS1").Enabled = False
        e.Form.Controls("txtS2").Enabled = False
        e.Form.Controls("txtM").Enabled = False
        e.Form.Controls("txtH").Enabled = False
        e.Form.Controls("txtK").Enabled = False
        e.Form.Controls("txtBackground").Enabled = False
        e.Form.Controls("comboM").Enabled = False
        e.Form.Controls("txtNum").Enabled = False
        e.Form.Controls("btnA").Enabled = False
        Tables("V招聘模块_招聘人才库").Current.Reject()
    End Sub

    Public Sub A6fW2mEVJLNSN6G6w(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售物资_物资列表").Show()
    End Sub

    ''' <summary>
    ''' Loads only the records whose b.endDate falls in the chosen year and month, ordered by
    ''' employee number.
    ''' </summary>
    Public Sub AlKGX6kiBM0comPTc(ByVal e As Foxtable.ControlEventArgs)
        Dim mon As Integer
        Dim endDay, startDay As Date
        ' CInt fails on a blank or non-numeric value, and New Date fails when the month is outside
        ' 1 to 12.
        Dim yr As Integer = CInt(e.Form.Controls("年").value)
        mon = CInt(e.Form.Controls("月").value)
        startDay = New Date(yr, mon, 1)
        ' The last day comes from DaysInMonth. For month 2 in a leap year the range runs from day
        ' 1 to day 29.
        endDay = New Date(yr, mon, Date.DaysInMonth(yr, mon))
        Dim dt As Foxtable.DataTable = Tables(e.Form.Name & "_table1").DataTable
        ' The dates are turned into text by implicit conversion, so the quoted literal follows the
        ' current culture's date format. The filter takes effect only when Load runs.
        dt.LoadFilter = "b.endDate >='" & startDay & "' and b.endDate <= '" & endDay & "'"
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load(True)
    End Sub

    Public Sub AQjUJ5ZLRTlG2uVun(ByVal e As Foxtable.ControlEventArgs)
        Forms("考勤管理_非销请假管理_查看").Show()
    End Sub

    ''' <summary>
    ''' Prepares the form's grids when it opens. Table2 gets two string columns of length 5 and 20
    ''' plus their visible widths.
    ''' </summary>
    Public Sub AOh7kHXOp0D4gol9x(ByVal e As Foxtable.FormEventArgs)
        Dim t2 As Table = Tables(e.Form.Name & "_Table2")
        t2.DataTable.DataCols.Add("员工编号", GetType(String), 5)
        t2.DataTable.DataCols.Add("员工姓名", GetType(String), 20)
        t2.SetColVisibleWidth("员工编号|70|员工姓名|100")
        t2.DataTable.DeleteFor("")
        Dim t3 As Table = Tables(e.Form.Name & "_Table3")
        t3.Cols("createTime").Caption = "创建时间"
        t3.Cols("status").Caption = "状态"
        ' BuildHeader is called after the captions change so the grid header shows the new Chinese
        ' captions.
        t3.DataTable.BuildHeader()
        Dim t4 As Table = Tables(e.Form.Name & "_Table4")
        t4.Cols("staffId").Caption = "员工编号"
        t4.Cols("staffName").Caption = "员工姓名"
        t4.DataTable.BuildHeader()
    End Sub

    Public Sub ARHoMadNAPSYKkj82(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog()
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog() = DialogResult.OK Then
            Dim flags As New SaveExcelFlags()
            ' The export includes row numbers and cell styles, and it is limited to visible
            ' content.
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "流向匹配结果", flags)
            ' Opens the saved file with the program associated with its type.
            Dim proc As New Foxtable.Process()
            proc.File = dlg.FileName
            proc.Start()
        End If
    End Sub

    ''' <summary>
    ''' Sets the query range to the last seven days up to today. The click on 查询 is triggered before
    ''' the header and date-format steps, so they act on the table after the query has run.
    ''' </summary>
    Public Sub AGMNvrVsvQvNySEPH(ByVal e As Foxtable.FormEventArgs)
        Dim t As Table
        e.Form.Controls("startDate").value = Now.AddDays(-7)
        e.Form.Controls("endDate").value = Now.Date
        e.Form.Controls("查询").performClick()
        t = Tables(e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        t.Cols("creation_date").DataCol.SetDateTimeFormat(CType(3, Foxtable.DateTimeFormatEnum))
    End Sub

    Public Sub AJrjhgKqOQiLJ4mJd(ByVal e As Foxtable.ControlEventArgs)
        ' The quick-lookup form reads these Vars. The pipe-separated lists pair by position: 员工编号
        ' goes to staffId and 员工姓名 goes to staffName on the named form.
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "staffId|staffName"
        Forms("通用模块_人员信息_快速查询").Open()
    End Sub

    Public Sub AJSXowI1AOQu0W2V9(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog()
        dlg.Filter = "Excel|*.xls"
        If dlg.ShowDialog() = DialogResult.OK Then
            Dim exp As New Exporter()
            ' The source table name is fixed, so this export ignores which form raised the event.
            exp.SourceTableName = "行政模块_邮箱管理_Table1"
            exp.Format = "Excel"
            exp.Fields = "员工姓名,员工编号,性别,雇佣状态,公司邮箱状态,公司邮箱,部门分组,职位"
            exp.Filter = ""
            exp.FilePath = dlg.FileName
            exp.Export()
        End If
    End Sub

    Public Sub AybA1FPOjQGfHiPmS(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text <> "" Then
            ' Each single quote is doubled so the keyword stays inside the quoted filter literal.
            ' For example, a'b becomes a''b.
            Dim keyword As String = CStr(e.Sender.Text).Replace("'", "''")
            Tables(e.Form.Name & "_Table1").Filter = "fullName like '%" & keyword & "%' or province like '%" & keyword & "%' or city like '%" & keyword & "%' "
        Else
            ' When the text is blank, the filter is replaced by an always-true condition and every
            ' row is shown again.
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If
    End Sub

End Module
