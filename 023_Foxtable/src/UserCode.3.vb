' Event handlers for several Foxtable forms; each reads controls on the form that raised it
' (e.Form) and finds its tables by that form's name plus a suffix such as _Table1. Handlers that
' open another form first write parameters into the shared Foxtable.OO_00oOO.Vars collection, so
' those values are in place before Show runs; 表单_Open reads 窗口传递参数数字 in the same way. Query
' handlers build load filters from control values, doubling single quotes inside them. Two
' handlers summarise a data table into a grouped table with GroupTableBuilder. Option Compare Text
' makes the = and <> string comparisons below ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Command
Imports System.IO
Imports System.Web
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports C1.C1Excel
Imports C1.C1Pdf
Imports C1.C1Report
Imports System.Environment
Imports Microsoft.Office.Interop

Partial Module UserCode

    ''' <summary>
    ''' Fills the department fields and the superior chain from the department code.
    ''' PeopleInfoDirectFromDep is read at indexes 0 to 2 (identity, name, group).
    ''' PeopleInfoUndirectFromDep also takes the employee number and is read at indexes 0 to 12;
    ''' from index 3 on, each name sits at an odd index with its number right after it. The arrays
    ''' created on the declaring lines are replaced by the function results, so the returned arrays
    ''' alone decide which indexes exist.
    ''' </summary>
    Public Sub 新增_Click(e As Foxtable.ControlEventArgs)
        Dim deptInfo As String() = New String(0 To 3) {}
        deptInfo = Foxtable.OO_00oOO.Functions.Execute("PeopleInfoDirectFromDep", e.Form.Controls("所属部门代码").value)
        e.Form.Controls("职员身份").value = deptInfo(0)
        e.Form.Controls("部门名称").value = deptInfo(1)
        e.Form.Controls("部门分组").text = deptInfo(2)
        Dim superiorInfo As String()
        superiorInfo = New String(0 To 13) {}
        superiorInfo = Foxtable.OO_00oOO.Functions.Execute("PeopleInfoUndirectFromDep", e.Form.Controls("所属部门代码").value, e.Form.Controls("员工编号").value)
        e.Form.Controls("上级编号").text = superiorInfo(1) '上级员工工号
        e.Form.Controls("上级姓名").text = superiorInfo(0)
        e.Form.Controls("架构").text = superiorInfo(2)
        e.Form.Controls("销售总监").text = superiorInfo(3)
        e.Form.Controls("销售总监编号").text = superiorInfo(4)
        e.Form.Controls("销售经理").text = superiorInfo(5)
        e.Form.Controls("销售经理编号").text = superiorInfo(6)
        e.Form.Controls("区域经理").text = superiorInfo(7)
        e.Form.Controls("区域经理编号").text = superiorInfo(8)
        e.Form.Controls("销售组长").text = superiorInfo(9)
        e.Form.Controls("销售组长编号").text = superiorInfo(10)
        e.Form.Controls("协调代表").text = superiorInfo(11)
        e.Form.Controls("协调代表编号").text = superiorInfo(12)
        Dim tabPage As WinForm.TabPage
        tabPage = e.Form.Controls("TabControl1").TabPages(3)

        ' The fourth tab (index 3) is shown only for the identity 销售 and is hidden for any other
        ' value, including an empty one.
        If e.Form.Controls("职员身份").value = "销售" Then
            tabPage.Visible = True
        Else
            tabPage.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Opens the drop-down on every text change and, once it is open, puts focus in TextBox1 of the
    ''' 下拉窗口_选择人员 form.
    ''' </summary>
    Public Sub editbox8_TextChanged(e As Foxtable.ControlEventArgs)
        e.Sender.OpenDropDown()
        If e.Sender.DroppedDown Then
            Foxtable.OO_00oOO.Forms("下拉窗口_选择人员").Controls("TextBox1").Select()
        End If
    End Sub

    Public Sub textbox8_Validated(e As Foxtable.ControlEventArgs)
        e.Sender.value = e.Sender.value.trim
    End Sub

    ''' <summary>
    ''' Takes the record id from the 窗口传递参数数字 variable set by the opener, then runs 表头中文化函数 on the
    ''' form's three tables, passing each table by name.
    ''' </summary>
    Public Sub 表单_Open(e As Foxtable.FormEventArgs)
        e.Form.Controls("id").value = Foxtable.OO_00oOO.Vars("窗口传递参数数字")
        Dim dtTable As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        Dim dtTable2 As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2")
        Dim dtTable3 As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table3")
        Foxtable.OO_00oOO.Functions.Execute("表头中文化函数", dtTable.Name)
        Foxtable.OO_00oOO.Functions.Execute("表头中文化函数", dtTable2.Name)
        Foxtable.OO_00oOO.Functions.Execute("表头中文化函数", dtTable3.Name)
    End Sub

    Public Sub Button3_Click(e As Foxtable.ControlEventArgs)
        Dim ctl As WinForm.Control = CType(e.Sender, WinForm.Control)
        If TypeOf ctl Is WinForm.Button Then
            Static prevMTEvent As DateTime = Nothing
            Dim diff As TimeSpan = DateTime.Now - prevMTEvent
            prevMTEvent = DateTime.Now
            ' 小于1秒（1000毫秒）
            If diff.TotalMilliseconds < 1000 Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a load filter from the start date, end date and inventory code controls, joining the
    ''' conditions with And. For example, a code of O'K alone gives "rdrecords01.cInvCode =  'O''K'
    ''' ": the fixed text already ends in a space, and the quote is doubled.
    ''' </summary>
    Public Sub 联动查询_Click(e As Foxtable.ControlEventArgs)
        Dim dtTable1 As Foxtable.Table
        dtTable1 = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")

        Dim loadFilter As String = ""

        Dim sql As String

        Dim dataSource As String
        Dim index As Integer
        Dim filterCol() As String = {"dDateStart", "dDateEnd", "cInvCode"}
        Dim filterSql() As String = {"rdrecord01.dDate >=", "rdrecord01.dDate <=", "rdrecords01.cInvCode = "}
        For index = 0 To filterCol.Length - 1
            Dim ctr As Object = e.Form.Controls(filterCol(index))
            ' Only a Value of Nothing is skipped; an empty string still adds a condition.
            If ctr.Value IsNot Nothing Then
                If loadFilter <> "" Then
                    loadFilter = loadFilter & " And "
                End If
                loadFilter = loadFilter & filterSql(index) & " '" & Replace(ctr.Value & "", "'", "''") & "' "
            End If
        Next

        dataSource = e.Form.Controls("数据源").text
        sql = e.Form.Controls("sql").text
        ' The *条件* placeholder in the SQL typed into the sql control becomes rdrecords01.autoId is
        ' null before Fill runs against the named data source.
        sql = sql.Replace("*条件*", "rdrecords01.autoId is null")

        MsgBox(sql)

        dtTable1.Fill(sql, dataSource, True)
        ' The cbustype = '普通采购' condition is always present; any control conditions come before
        ' it, joined with and. Load(True) then reloads with this filter.
        dtTable1.DataTable.LoadFilter = IIf(loadFilter <> "", loadFilter & " and ", "") & "rdrecord01.cbustype = '普通采购'"
        dtTable1.DataTable.Load(True)
        dtTable1.DataTable.DataCols.Add("是否已导入", GetType(String))

    End Sub

    ''' <summary>
    ''' Loads only the rows whose 工号 equals _UserID, with quotes doubled, ordered by 工号 descending.
    ''' </summary>
    Public Sub Button12_Click(e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "工号 = '" & Replace(_UserID, "'", "''") & "' "
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 工号 desc "
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load(True)
    End Sub

    Public Sub 查询_Click(e As Foxtable.ControlEventArgs)
        ' Reuses button12's handler, so 查询 runs the same load.
        e.Form.Controls("button12").performClick
    End Sub

    Public Sub 配送药店_DropDown(e As Foxtable.ControlEventArgs)

        ' The list is rebuilt from _Table1's 配送药店 values each time the drop-down opens.
        e.Sender.ComboList = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("配送药店")

    End Sub

    Public Sub button5_Click(e As Foxtable.ControlEventArgs)
        ' Deletes the current row of _Table1 only after a Yes answer, then saves straight away so
        ' the deletion is stored without a separate save step.
        Dim result As DialogResult = MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Delete()
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Save()
            MessageBox.Show("已删除")
        End If

    End Sub

    Public Sub button2_Click(e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("医易网_代表助理对照表").Show()
    End Sub

    Public Sub 统计_Click(e As Foxtable.ControlEventArgs)
        ' The labels chosen in the aggregate control decide the grouping columns of 销量统计表2. Group
        ' order follows the If blocks below, not the text: "医院,省份" still groups province before
        ' hName.
        Dim flds As String = e.Form.Controls("aggregate").text

        If flds = "" Then
            MsgBox("请先选择要统计的列")
        Else

            Dim tableName As String
            tableName = "销量统计表2"
            Dim builder As New Foxtable.GroupTableBuilder(tableName, Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable)
            If flds.Contains("省份") Then
                builder.Groups.AddDef("province")

            End If

            If flds.Contains("城市") Then
                builder.Groups.AddDef("city")

            End If

            If flds.Contains("医院") Then
                builder.Groups.AddDef("hName")

            End If

            If flds.Contains("科室") Then
                builder.Groups.AddDef("officeName")

            End If

            If flds.Contains("员工") Then
                builder.Groups.AddDef("staffId")

                builder.Groups.AddDef("staffName")

            End If

            ' Contains checks for substrings, so each label adds its pair of columns wherever it
            ' appears in the text.
            If flds.Contains("销售经理") Then
                builder.Groups.AddDef("xsjl")

                builder.Groups.AddDef("xsjlStaffId")
            End If

            If flds.Contains("区域经理") Then
                builder.Groups.AddDef("qyjl")

                builder.Groups.AddDef("qyjlStaffId")
            End If

            If flds.Contains("销售组长") Then
                builder.Groups.AddDef("xszz")
                builder.Groups.AddDef("xszzStaffId")
            End If

            If flds.Contains("协调代表") Then
                builder.Groups.AddDef("xtdb")
                builder.Groups.AddDef("xtdbStaffId")
            End If

            builder.Totals.AddDef("cd1Num", False) '第一个参数指定要统计的列
            builder.Totals.AddDef("cd2Num", False)
            builder.Totals.AddDef("cd3Num", False)
            builder.Totals.AddDef("cd4Num", False)
            builder.Totals.AddDef("cd5Num", False)
            builder.Totals.AddDef("moneyTotal", False)

            builder.Build()

            ' The statistics form opens only after Build has produced 销量统计表2.
            Foxtable.OO_00oOO.Forms("销量模块_销量统计_统计表").Open()

        End If

    End Sub

    Public Sub 新增返利收入审批表_Click(e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("商务模块_流向管理新_新增返利").Show()

    End Sub

    Public Sub 编辑_Click(e As Foxtable.ControlEventArgs)
        ' Edit mode makes _Table1 editable and disables every action button except 退出编辑模式.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").AllowEdit = True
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

    Public Sub 增加任命通知_Click(e As Foxtable.ControlEventArgs)
        ' Passes 销售 through 窗口传递参数文本 before the appointment-notice form is shown.
        Foxtable.OO_00oOO.Vars("窗口传递参数文本") = "销售"
        Foxtable.OO_00oOO.Forms("劳资模块_人员档案_任命通知管理").Show()
    End Sub

    Public Sub button13_Click(e As Foxtable.ControlEventArgs)
        e.Form.Controls("staffId").Value = ""
        e.Form.Controls("staffName").Value = ""
    End Sub

    Public Sub editbox16_Validated(e As Foxtable.ControlEventArgs)
        Dim enteredDate = e.Sender.value
        Dim minDate = New Date(1920, 1, 1)
        ' Clears any date earlier than 1 January 1920; later dates are kept as entered.
        If enteredDate < minDate Then
            e.Sender.value = Nothing
        End If
    End Sub

    Public Sub Button14_Click(e As Foxtable.ControlEventArgs)
        ' Summarises 销售纯销表 into 销量统计表 by hospital, office, storage, year, month and reimburser,
        ' with their ids, and sums 纯销1号 to 纯销5号. The filter means only rows marked 匹配成功 count.
        ' _Table2 is then bound to the result.
        Dim builder As New Foxtable.GroupTableBuilder("销量统计表", Foxtable.OO_00oOO.DataTables("销售纯销表"))
        builder.Groups.AddDef("终端医院")
        builder.Groups.AddDef("终端科室")
        builder.Groups.AddDef("库存点名称")
        builder.Groups.AddDef("年")
        builder.Groups.AddDef("月")
        builder.Groups.AddDef("报销人")
        builder.Groups.AddDef("报销人工号")
        builder.Groups.AddDef("hospitalId")
        builder.Groups.AddDef("officeId")
        builder.Groups.AddDef("storageId")

        builder.Totals.AddDef("纯销1号", False) '第一个参数指定要统计的列
        builder.Totals.AddDef("纯销2号", False)
        builder.Totals.AddDef("纯销3号", False)
        builder.Totals.AddDef("纯销4号", False)
        builder.Totals.AddDef("纯销5号", False)
        builder.Filter = "匹配结果 = '匹配成功'"
        builder.Build()
        Dim dtTable2 As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2")
        dtTable2.DataSource = Foxtable.OO_00oOO.DataTables("销量统计表")
    End Sub

    Public Sub 选择人员_Click(e As Foxtable.ControlEventArgs)
        ' Sets up the shared person-picker form: the fields it shows and their widths (100 each),
        ' the filter 职员身份='销售', and that the picked 员工编号 goes into this form's newStaffId control.
        ' All six variables are set before Show.
        Foxtable.OO_00oOO.Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Foxtable.OO_00oOO.Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Foxtable.OO_00oOO.Vars("窗口传递人员字段条件") = " 职员身份='销售' "
        Foxtable.OO_00oOO.Vars("通用模块_传递窗口名称") = e.Form.Name
        Foxtable.OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号"
        Foxtable.OO_00oOO.Vars("通用模块_传递控件接收字段") = "newStaffId"
        Foxtable.OO_00oOO.Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub

    Public Sub 生成计算表_Click(e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("销售模块_销售提成计算").Show()
    End Sub

    Public Sub 选择协办人_DropDown(e As Foxtable.ControlEventArgs)
        ' Writes every 员工姓名 value of _Table2 into selectNames as a comma list; for example, A|B
        ' becomes A,B.
        e.Form.Controls("selectNames").text = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").DataTable.GetComboListString("员工姓名").Replace("|", ",")
    End Sub

    Public Sub 日期表单_Open(e As Foxtable.FormEventArgs)
        ' Sorts newest 开始时间 first, sets the range to the 14 days up to today using date parts
        ' only, then raises button3's click so the query runs with that range.
        Dim table1 As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        table1.Sort = "开始时间 desc"

        e.Form.Controls("开始日期").value = (Now.AddDays(-14)).Date
        e.Form.Controls("结束日期").value = (Now).Date
        e.Form.Controls("button3").performClick
    End Sub

    Public Sub 选择_Click(e As Foxtable.ControlEventArgs)
        Dim dlg = New Windows.Forms.SaveFileDialog()
        dlg.Filter = "Excel文件|*.xls"
        ' Returns with nothing saved if the dialog is cancelled. Otherwise it saves _Table1 with
        ' row numbers, cell styles and VisibleOnly set, then opens the saved file through
        ' Foxtable.Process.
        If dlg.ShowDialog <> DialogResult.OK Then
            Return
        End If
        Dim sef = New Foxtable.SaveExcelFlags()
        sef.RowNumber = True
        sef.CellStyle = True
        sef.VisibleOnly = True
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", sef)
        Dim Process As New Foxtable.Process
        Process.File = dlg.FileName
        Process.Start
    End Sub

    Public Sub 刷新简历库_Click(e As Foxtable.ControlEventArgs)
        ' Runs 刷新简历库状态, then expands every node of TreeView1 on the V招聘模块_招聘人才库 form.
        Foxtable.OO_00oOO.Functions.Execute("刷新简历库状态")
        Dim treeView As WinForm.TreeView
        treeView = Foxtable.OO_00oOO.Forms("V招聘模块_招聘人才库").Controls("TreeView1")
        treeView.ExpandAll()
    End Sub

    Public Sub 现有态度_Validated(e As Foxtable.ControlEventArgs)
        If e.Sender.Value <> "" And e.Sender.Value <> "暂缓" And e.Sender.Value <> "不同意转正" Then
        End If
    End Sub

End Module
