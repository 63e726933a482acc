Option Compare Text
Imports System.IO
Imports Foxtable
Imports Foxtable.UserFunctions
Imports System.Management
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Web.HttpUtility
Imports C1.Win.C1Command
Imports PDFView
Imports Microsoft.Office.Interop.Excel
Imports AesForJwm.Utils

Partial Public Module UserCode
    Public Sub A4f2TD6EjiIKdoqdl(ByVal e As FormEventArgs) '窗口事件(Form_Load)

        ' Both values come from the same date one month back, so in January the year also rolls
        ' back and the pair names December of the previous year.
        e.Form.Controls("y").Value = Now.AddMonths(-1).Year
        e.Form.Controls("m").Value = Now.AddMonths(-1).Month

        ' Runs Button1's click handler so the table is loaded for that month as soon as the form
        ' opens.
        e.Form.Controls("Button1").PerformClick()

    End Sub

    Public Sub AMgjK6pE13nql8wlp(ByVal e As ControlEventArgs) '按钮事件(单击)

        ' An empty year or month box falls back to the current year or month before the values are
        ' converted to Integer below.
        If e.Form.Controls("y").Value = "" Then
            e.Form.Controls("y").Value = Now.Year
        End If

        If e.Form.Controls("m").Value = "" Then
            e.Form.Controls("m").Value = Now.Month
        End If

        Dim y As Integer
        y = e.Form.Controls("y").Value

        Dim m As Integer
        m = e.Form.Controls("m").Value

        ' Builds the load condition from the two integers; year Y with month 3 gives
        ' "belongedYear=Y and belongedMonth=3", and the reload then fetches only that month's
        ' rows.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "belongedYear=" & y & " and belongedMonth=" & m
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)

    End Sub

    Public Sub AUw7D8rszxsC3FVtA(ByVal e As ControlEventArgs) '按钮事件(单击)

        e.Form.Close()

    End Sub

    Public Sub AxK1hUIJmctItqzQF(ByVal e As ControlEventArgs) '按钮事件(单击)

        Dim _table As Table
        Dim connect_condition As string

        _table = Tables(e.Form.Name & "_Table2")
        connect_condition = e.Form.Controls("connectCondition").text 

        ' An empty condition text stops the query. When Table2 holds more than one condition row,
        ' the user must also pick an OR/AND relation before loading.
        if e.Form.Controls("conditionTotal").text = "" then
            msgbox("未添加条件")
            exit sub
        elseif _table.rows.count > 1 and connect_condition = "" then
            msgbox("需要选择条件关系,是OR还是AND")
            exit sub
        end if

        dim table_name as string
        table_name =  e.Form.Controls("tableName").text

        ' The combined condition text is used verbatim as the load filter of the table whose name
        ' is typed in tableName.
        Tables(table_name).DataTable.LoadFilter = e.Form.Controls("conditionTotal").text
        Tables(table_name).DataTable.Load(True)

    End Sub

    Public Sub AlPDGis7x5PcfEGyn(ByVal e As ControlEventArgs) '按钮事件(单击)

        Dim _table As Table
        dim entry_time, departure_time As DateTime
        _table = Tables(e.Form.Name & "_Table1")

        ' The tenure column is created at runtime as a Double, and only if the table does not have
        ' it yet, so repeated clicks reuse it.
        If _table.Cols.Contains("在职时长") = False Then
            _table.DataTable.DataCols.Add("在职时长", gettype(double))
        End If

        For Each curRow As Row In _table.Rows
            entry_time = CDate(curRow("入职日期"))
            departure_time = CDate(curRow("离职日期"))

            ' A departure date earlier than 1/1/1990 is replaced. A row marked 离职 that was entered
            ' before 2020 gets a tenure of zero; every other row is measured up to now.
            If departure_time < #1/1/1990# Then 
                If curRow("雇佣状态") = "离职" And entry_time < #1/1/2020# Then
                    departure_time = entry_time
                Else
                    departure_time = Now
                End If
            End If
            Dim c As TimeSpan
            c = departure_time - entry_time

            ' Whole days are divided by 365, so 730 days gives 2.0 and 400 days gives about 1.096.
            curRow("在职时长") = c.Days / 365
        Next

    End Sub

    Public Sub Azbyzo4W8oWvKpJpm(ByVal e As ControlEventArgs) '按钮事件(单击)

        Dim _Table As Table
        _Table = Tables(e.Form.Name & "_Table1")
        ' Checks both the empty string and null so that every row lacking a tracking number is
        ' shown.
        _Table.Filter = "trackingNo = '' or trackingNo is null"

    End Sub

    Public Sub AXfI63Wiq1nH1QYJJ(ByVal e As ControlEventArgs) '按钮事件(单击)

        DataTables("考试成绩导入内部表").DeleteFor("  ")
        DataTables("考试成绩导入内部表").Load()

        Dim ofd As New OpenFileDialog
        ofd.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        ofd.Multiselect = True
        If ofd.ShowDialog = DialogResult.OK Then
            ' Each selected workbook's Sheet1 is appended into the same import table. All files
            ' are merged before the single save below.
            For Each fileName As String In ofd.FileNames

                Dim mer As New Merger '合并器
                mer.SourcePath = fileName '设置源文件
                ' The format is chosen from the lower-cased name, so "a.XLSX" is read as Excel2007
                ' and "a.xls" as Excel.
                If fileName.ToLower().Contains(".xlsx") Then
                    mer.Format = "Excel2007"
                Else
                    mer.Format = "Excel"
                End If
                mer.SourceTableName = "Sheet1$"
                mer.DataTableName = "考试成绩导入内部表"
                mer.Merge()
            Next
        End If

        ' This runs even when the dialog is cancelled, saving whatever the table holds after the
        ' reload.
        DataTables("考试成绩导入内部表").Save()

    End Sub

    Public Sub AZn12qx5MX9qxQ32s(ByVal e As ControlEventArgs) '按钮事件(单击)

        Dim _ftp As New Foxtable.FTPClient
        _ftp.Host = "203.0.113.10"
        _ftp.Account = "ftp_user"
        _ftp.Password = "<FTP_PASSWORD>"
        _ftp.Port = 22
        _ftp.RootDir = "/files.example/web2015/sysfile/客户档案/"
        ' The remote file, named by the selected list item, is deleted only when it exists. The
        ' list entry is removed afterwards either way.
        If _ftp.FileExists(e.Form.Controls("ListBox1").Selecteditem) Then
            _ftp.Delete(e.Form.Controls("ListBox1").Selecteditem)
        End If
        Dim index As Integer
        Dim _list_box As Foxtable.WinForm.ListBox
        _list_box = e.Form.Controls("ListBox1")
        index = _list_box.SelectedIndex

        ' SelectedIndex is -1 when nothing is selected, so the list is left unchanged in that
        ' case.
        If index >= 0 Then
            _list_box.Items.RemoveAt(index)
        End If


        ' The attachment field is rebuilt from the remaining list items joined by "|". Items a.pdf
        ' and b.doc give "a.pdf|b.doc", and an empty list leaves "".
        Tables("商务模块_客户档案").Current("附件") = ""
        For i As Integer = 0 To e.Form.Controls("ListBox1").Items.Count - 1 '当前行的附件是否为空
            If Tables("商务模块_客户档案").Current("附件") = "" Then
                Tables("商务模块_客户档案").Current("附件") = e.Form.Controls("ListBox1").Items(i)
            Else
                Tables("商务模块_客户档案").Current("附件") = Tables("商务模块_客户档案").Current("附件") & "|" & e.Form.Controls("ListBox1").Items(i)
            End If
        Next

    End Sub

    '删除，
    Public Sub At7R0XlW4UJxRWKWh(ByVal e As ControlEventArgs) '按钮事件(单击)

        ' The ZMQX function is called with a permission key, and its result decides whether the
        ' delete is allowed.
        If Functions.Execute("ZMQX", "销售专用_文档_学术资料_删除") Then

            If Tables(e.Form.Name & "_table1").Current Is Nothing Then
                MessageBox.Show("必须选中一条客户记录!")
            Else

                Dim _retu As DialogResult
                _retu = MessageBox.Show("确认删除" & Tables("销售模块_学术资料_table1").Current("文件名") & "吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If _retu = DialogResult.Yes Then

                    ' The row is deleted first, then the deletion is saved to the database, and
                    ' then the table is reloaded so the grid reflects the stored data.
                    Tables(e.Form.Name & "_table1").Current.Delete()
                    Tables(e.Form.Name & "_table1").Save()
                    Tables(e.Form.Name & "_table1").DataTable.Load(True)

                End If

            End If

        Else

            MessageBox.Show("您好,您没有权限")

        End If


    End Sub

    Public Sub AT24DMUlNS05FRZpU(ByVal e As ControlEventArgs) '按钮事件(单击)

        ' The empty Then branch lets permitted users fall through to the form below, while others
        ' get a message and return.
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_发送调薪通知") Then
        Else
            MsgBox("您没有权限")
            Exit Sub
        End If

        Forms("劳资模块_人员档案_发送调薪通知").Show()

    End Sub

    Public Sub AY7mfYr9An5DV3CwG(ByVal e As ControlEventArgs) '输入框事件(TextChanged)

        Dim _search_text As String = e.Sender.text

        Dim _filter As string
        dim search_name_array As String() = {"province", "staff_id", "staff_name", "hospital", "doctor_name"}
        For Each item as string In search_name_array
            ' _filter starts as Nothing, which concatenates as "". Single quotes in the search
            ' text are doubled, so each of the five columns gets its own LIKE test, prefixed by "
            ' or ".
            _filter = _filter & " or " & item & " like '%" & _search_text.Replace("'", "''") & "%'"
        Next
        ' Removes the leading " or ": after Trim the text starts with "or province", Trim("o"c)
        ' drops the o and Trim("r"c) drops the r. The trailing "%'" is not touched.
        _filter = _filter.Trim.Trim("o"c).Trim("r"c)

        Tables(e.Form.Name & "_Table1").Filter = _filter

    End Sub

    Public Sub A1VJA77R1ZR4ZGpDL(ByVal e As ControlEventArgs) '窗口事件(Form_Load)

        Dim _table As Foxtable.DataTable
        _table = DataTables("基础档案_快递管理")

        ' LoadPage counts from zero, so the last page is TotalPages-1. With 5 pages the table
        ' loads page 4 and the box shows "【5/5】". Nothing happens when the last page is already
        ' loaded.
        If _table.LoadPage < _table.TotalPages - 1 Then
            _table.LoadPage = _table.TotalPages - 1
            _table.Load(True)
            e.Form.Controls("TextBox1").Value = "【" & CStr(_table.TotalPages) & "/" & CStr(_table.TotalPages) & "】"
        End If

        _table = Nothing

    End Sub

    Public Sub ANFmVdBxTneKIWutI(ByVal e As ControlEventArgs) '下拉框事件(SelectedIndexChanged)


    End Sub

    Public Sub A6SeKl0mzzrgq4feC(ByVal e As ControlEventArgs) '文本框事件(Enter)

    End Sub

    Public Sub AQQBQMoGweU3rFgno(ByVal e As ControlEventArgs) '按钮事件(单击)

        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        ' Only visible columns are written, with row numbers and cell styles. The saved file is
        ' then started as a process so it opens in its associated program.
        If sfd.ShowDialog = DialogResult.OK Then
            Dim opt As New SaveExcelFlags
            opt.RowNumber = True
            opt.CellStyle = True
            opt.VisibleOnly = True
            Tables(e.Form.Name & "_Table2").SaveExcel(sfd.FileName, "", opt)
            Dim pro As New Foxtable.Process
            pro.File = sfd.FileName
            pro.Start()
        End If

    End Sub

    Public Sub AgB2uMeRDc7ebs205(ByVal e As ControlEventArgs) '按钮事件(单击)

        Dim _table As Table
        _table = Tables(e.Form.Name & "_Table1")
        ' The column layout string is put into the shared Vars entry just before the next form is
        ' shown.
        Vars("窗口传递参数文本") = _table.GetColVisibleWidth
        Forms("固定资产管理_固定资产表头").Show()
    End Sub

    Public Sub AsIXgqFxuctNG6D4Q(ByVal e As FormEventArgs) '窗口事件(Form_Load)
        ' Loads only rows whose id does not appear in the relation table, newest createTime first.
        ' The header function is called after the load.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "id not in (select thirdSalorId from lyg_sales_thirdSalor_relation_ch) "
        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "createTime desc "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub AYjtXCS8UG4utZdJ1(ByVal e As ControlEventArgs) '组合下拉框事件(DropDown)

        Dim _this_year As Integer
        _this_year = Now.Year

        ' The Integer year is converted to text implicitly. The loop then appends the four
        ' previous years, so year Y gives "Y|Y-1|Y-2|Y-3|Y-4", rebuilt each time the list drops
        ' down.
        Dim _combo_list As string = _this_year

        For i As Integer = 1 To 4
            _combo_list = _combo_list & "|" & CStr(_this_year - i)
        Next

        e.Sender.ComboList = _combo_list

    End Sub

    Public Sub Am9ieP9SXiURg2Ude(ByVal e As ControlEventArgs) '按钮事件(单击)

        Tables(e.Form.Name & "_Table1").AddNew()

    End Sub

    Public Sub AWkQpEsyEaNBGQigt(ByVal e As ControlEventArgs) '按钮事件(单击)

        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            Vars("窗口传递参数文本") = "非销预上岗通知邮件模板"
            Forms("通用邮件模板新").Show()

        Else

            MessageBox.Show("您没有权限")

        End If

    End Sub

    Public Sub AGVlEuvETYJkW13uY(ByVal e As TopicLinkEventArgs)

        Dim _tab As Foxtable.WinForm.TabControl

        _tab = e.Form.Controls("tabControl1")


        ' The template page selects the first tab. Any other page selects the second tab and
        ' copies the link's text into the tab caption and label8, and its name into detailId.
        If e.Page.Name = "评估模板" Then
            _tab.SelectedIndex = 0
            '切换页面
        Else

            '切换页面
            _tab.SelectedIndex = 1
            '设置
            CType(_tab.SelectedPage, C1.Win.C1Command.C1DockingTabPage).Text = e.Link.Text

            e.Form.Controls("label8").text = e.Link.Text
            e.Form.Controls("detailId").value = e.Link.Name

            If e.Page.Name = "计分项" Then

                ' Labels 5 to 7 swap 描述 for 计分, or back, depending on the page. Clicking the same
                ' page again leaves the text unchanged.
                For i As Integer = 5 To 7

                    e.Form.Controls("label" & i).text = e.Form.Controls("label" & i).text.Replace("描述", "计分")

                Next

            ElseIf e.Page.Name = "描述项" Then

                For i As Integer = 5 To 7
                    e.Form.Controls("label" & i).text = e.Form.Controls("label" & i).text.Replace("计分", "描述")

                Next

            End If


        End If
    End Sub


    Public Sub AcDacNuoSn4t1XzPD(ByVal e As ControlEventArgs) '下拉框事件(DropDown)

        ' The list holds the 经理 values from rows whose 省份 equals the text of the 省份 control, so it
        ' changes with the chosen province.
        e.Sender.ComboList = Tables("市场安排总览_Table1").DataTable.GetComboListString("经理", "省份 = '" & e.Form.Controls("省份").text & "'", "")

    End Sub

    '非销售工号关联招聘人才库工号
    Public Sub AMDEgHvSFyNlzz6Bn(ByVal e As ControlEventArgs) '按钮事件(单击)

        ' AndAlso stops the check when no row is current, so 工号 is read only from an existing row
        ' and must be neither Nothing nor empty.
        If Tables("V招聘模块_招聘人才库").Current IsNot Nothing AndAlso (Not Tables("V招聘模块_招聘人才库").Current.Item("工号") Is Nothing And Tables("V招聘模块_招聘人才库").Current.Item("工号") <> "") Then
            Forms("V招聘模块_人事关联上岗信息").Open
        Else
            MessageBox.Show("查无此工号或暂无关联记录.")
        End If

    End Sub


    '高级查询
    Public Sub AAERuzRPRk24pMKlx(ByVal e As ControlEventArgs) '按钮事件(单击)
        ' The same search text, with its quotes doubled, is matched against name, email and
        ' employee number; a row is shown if any one of them contains it.
        Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%'  " & "or  公司邮箱  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%' " & "or  员工编号  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%'    "
    End Sub

    Public Sub AAsvdeuM3BRYF8ueU(ByVal e As FormEventArgs) '窗口事件(Form_Load)
        Dim _table As Table
        _table = Tables(e.Form.Name & "_Table1")
        ' Must run before the Fill, which queries through the 用友数据源 data source.
        Functions.Execute("连接用友数据库")
        _table.Fill("Select cCusName,cCusCode from customer", "用友数据源")
        _table.Cols("cCusName").Caption = "一级分销"
        ' The caption is set before BuildHeader. SetColVisibleWidth then takes name|width pairs,
        ' giving cCusName 400 and cCusCode 100.
        _table.DataTable.BuildHeader()
        _table.SetColVisibleWidth("cCusName|400|cCusCode|100")
    End Sub

End Module
