Option Compare Text
Imports Foxtable
Imports C1.C1Excel
Imports System
Imports System.IO
Imports System.IO.Compression
Imports Foxtable.XLS
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Collections.Generic
Imports System.Web
Imports System.Data.OleDb

Partial Public Module UserCode
    ''' <summary>
    ''' Form-load handler that finds its grid by the convention form name plus "_Table1". The date
    ''' range is set to yesterday through today before button1 is clicked, so button1 already sees
    ''' those dates in startDate and endDate when it runs.
    ''' </summary>
    Sub ARmsfOkkydmBR3ROZ(e As Foxtable.FormEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        t.Cols("transTime").DataCol.SetDateTimeFormat(DateTimeFormatEnum.General)
        e.Form.Controls("startDate").value = now.date.AddDays(-1)
        e.Form.Controls("endDate").value = now.date
        Functions.Execute("表头中文化函数", t.Name)
        e.Form.Controls("button1").performclick()
        ' With AllowDirectType off, the cell accepts only the four listed types. The user styles
        ' added below take their names from transaction types and give each one its own back
        ' colour.
        t.Cols("transType").ComboList = "商务回款|采购付款|工程款|行政付款"
        t.Cols("transType").AllowDirectType = False
        t.Cols("transType").Datatable.AllowEdit = True
        t.DataTable.AddUserStyle("商务回款", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("工程款", Color.Orange, Color.Black)
        t.DataTable.AddUserStyle("行政付款", Color.LightGreen, Color.Black)
        t.DataTable.AddUserStyle("员工报销/离职/借款等", Color.Gainsboro, Color.Black)
        ' The filter combo on the form is filled from the distinct transType values stored in
        ' lyg_finance_bank_history. It can therefore offer values that the grid column's fixed
        ' list does not contain.
        Dim dt As Foxtable.DataTable = Functions.Execute("SQLExecuteReader", "select distinct transType from lyg_finance_bank_history")
        e.Form.Controls("transType").combolist = dt.GetComboListString("transType")
    End Sub

    Sub AK55NOt4iHoSu54W6(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' The shared variable is set before the generic opener is called, so the text is already in
    ''' Vars when the opener runs with this form name and argument 2.
    ''' </summary>
    Sub AdiphkYysukStPeeg(e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "销售"
        Functions.Execute("打开窗口通用方法", "假期管理_独生子女陪护假管理", 2)
    End Sub

    Sub AqAh43VUL4ODV5UWT(e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "劳资模块_员工手册确认", 1)
    End Sub

    ''' <summary>
    ''' An empty aggregate selection stops here with a message, so no empty grouping is built.
    ''' </summary>
    Sub AsXWQ8LixEcjMpGxc(e As Foxtable.ControlEventArgs)
        Dim txt As String = e.Form.Controls("aggregate").text
        If txt = "" Then
            msgbox("请先选择要统计的列")
            Return
        End If
        Dim gtb As New GroupTableBuilder("销量统计表2", Tables(e.Form.Name & "_Table1").DataTable)
        ' Each keyword is tested separately with Contains, and groups are always added in this
        ' fixed order no matter how the text is ordered. For example, "员工,医院" gives the groups
        ' hName, staffId, staffName. The person keywords add both a name column and an id column.
        If txt.Contains("省份") Then
            gtb.Groups.AddDef("province")
        End If
        If txt.Contains("城市") Then
            gtb.Groups.AddDef("city")
        End If
        If txt.Contains("医院") Then
            gtb.Groups.AddDef("hName")
        End If
        If txt.Contains("科室") Then
            gtb.Groups.AddDef("officeName")
        End If
        If txt.Contains("员工") Then
            gtb.Groups.AddDef("staffId")
            gtb.Groups.AddDef("staffName")
        End If
        If txt.Contains("销售经理") Then
            gtb.Groups.AddDef("xsjl")
            gtb.Groups.AddDef("xsjlStaffId")
        End If
        If txt.Contains("区域经理") Then
            gtb.Groups.AddDef("qyjl")
            gtb.Groups.AddDef("qyjlStaffId")
        End If

        If txt.Contains("销售组长") Then
            gtb.Groups.AddDef("xszz")
            gtb.Groups.AddDef("xszzStaffId")
        End If
        If txt.Contains("协调代表") Then
            gtb.Groups.AddDef("xtdb")
            gtb.Groups.AddDef("xtdbStaffId")
        End If
        ' The same six totals are summed whatever grouping was chosen. The result table "销量统计表2"
        ' is built before the form that shows it is opened.
        gtb.Totals.AddDef("cd1Num", False)
        gtb.Totals.AddDef("cd2Num", False)
        gtb.Totals.AddDef("cd3Num", False)
        gtb.Totals.AddDef("cd4Num", False)
        gtb.Totals.AddDef("cd5Num", False)
        gtb.Totals.AddDef("moneyTotal", False)
        gtb.Build()
        Forms("销量模块_销量统计_统计表").open()
    End Sub

    Sub AeiMOZkV5S749P8fB(e As Foxtable.ControlEventArgs)

        ' The text in sqlBasic must alias its source as "a" and must not have its own WHERE,
        ' because a WHERE clause is appended here. Run in month 3, the condition reads
        ' belongedMonth = 3.
        Dim sql As String = e.form.controls("sqlBasic").text
        Dim sqlWhere = sql & " where a.belongedYear =" & Now.Year & " and a.belongedMonth = " & Now.Month & " and (a.belongedCompany = '示例医药集团' or a.belongedCompany = '示例医药集团沪区分部') "
        ' The filtered query becomes a subquery that is counted per department category and tenure
        ' bucket, so each result row is one bucket with its head count in 人数.
        sqlWhere = "select f.部门大类,f.我武工龄统计,count(*) as 人数 from (" & sqlWhere & ") f group by f.部门大类,f.我武工龄统计"
        Tables(e.form.name & "_table1").fill(sqlWhere, "精武门最高数据源")
        Tables(e.Form.Name & "_table1").sort = "部门大类"
        Dim str As String = "部门大类|60|我武工龄统计|60|人数|40|"
        Tables(e.form.name & "_table1").SetColVisibleWidth(str)

        ' Sorting and merging both use 部门大类, so repeated category cells in adjacent rows merge
        ' into one.
        With Tables(e.form.name & "_table1")
            .mergemode = 1
            .Mergecols.Clear()
            .MergeCols.add("部门大类")
            .MergeSort = "部门大类"
            .AllowMerge = True
        End With

        ' Unlike the lines above, this block names its table directly instead of deriving it from
        ' the form name. It sums 人数 for each 部门大类. The {0} in the caption takes the group value,
        ' and GroupAboveData False places each subtotal row below its group.
        With Tables("薪资模块_统计_Table1")
            .SubtotalGroups.Clear()
            .GroupAboveData = False
            .TreeVisible = True
            .SpillNode = True
            Dim Subtotal As New SubtotalGroup()
            Subtotal.Aggregate = AggregateEnum.Sum
            Subtotal.GroupOn = "部门大类"
            Subtotal.TotalOn = "人数"
            Subtotal.Caption = "{0} 小计"
            .SubtotalGroups.Add(Subtotal)
            .Subtotal(False)
        End With


    End Sub

    Sub Am58XsNLFccHmLqKX(e As Foxtable.ControlEventArgs)

        ' Any date earlier than the cut-off literal counts as not yet filled in. The user gets a
        ' message and focus returns to the date control.
        Dim lzdate As Date = e.form.controls("提出离职时间").value

        If lzdate < #1/1/2010# Then
            msgbox("请先完善提出离职日期")
            e.form.controls("提出离职时间").Select()
            Exit Sub

        End If
    End Sub

    Sub A6FY344isXNFpAP11(e As Foxtable.ControlEventArgs)
        Dim 入职日期 As Date = e.form.controls("入职日期").value
        Dim 离职日期 As Date = e.Form.Controls("离职日期").Value

        ' Tenure in months is approximated as total days divided by 30 and rounded. For example,
        ' 95 days gives 3.17, which rounds to 3. Math.Round uses banker's rounding, so 75 days
        ' gives 2.5, which rounds to 2.
        e.form.controls("任职期限").value = Math.Round((离职日期 - 入职日期).TotalDays / 30)
    End Sub

    Sub Ah2fop77ibRUgIuNL(e As Foxtable.ControlEventArgs)

        Forms("网络管理邮箱管理").Show()

    End Sub

    Sub AhBhcVMGEtlDEJJxu(e As Foxtable.FormEventArgs)
        ' The shared text must have the form "year|month". If it has no "|", index 1 throws.
        e.Form.Controls("saleYear").value = Vars("窗口传递参数文本").split("|")(0)
        e.Form.Controls("saleMonth").value = Vars("窗口传递参数文本").split("|")(1)

        Functions.Execute("表头中文化函数", Tables((e.form.name & "_Table1")).Name)
        Dim t As Table = Tables((e.form.name & "_Table2"))
        ' Both grids are emptied on open, so rows from an earlier session are never shown. The red
        ' style marks rows whose match failed.
        t.DataTable.DataRows.Clear()
        Dim t2 As Table = Tables((e.form.name & "_Table1"))
        t2.DataTable.DataRows.Clear()
        t2.DataTable.AddUserStyle("匹配失败", Color.Red, Color.Black)
    End Sub

    Sub AxAHLp9httUcRGgo1(e As Foxtable.ControlEventArgs)
        Dim sender As Foxtable.WinForm.Control = CType(e.Sender, Foxtable.WinForm.Control)

        If TypeOf sender Is Foxtable.WinForm.Button Then
            ' The Static variable keeps the time of the last button click across calls. On the
            ' first call it is DateTime.MinValue, so s is very large.
            Static se As DateTime = Nothing
            Dim s As Double = (System.DateTime.Now - se).TotalMilliseconds
            se = System.DateTime.Now
            If s < 1000 Then
            End If
        End If
    End Sub

    Sub AedJ6AD0bVPyOd1D2(e As Foxtable.ControlEventArgs)
        ' The ZMQX function decides permission from the given key. When it allows, the current row
        ' is changed and saved at once. When there is no current row, the handler returns
        ' silently.
        If Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            If Tables((e.form.name & "_Table1")).Current Is Nothing Then Exit Sub
            Tables((e.form.name & "_Table1")).Current("岗位类别") = "协调代表"
            Tables((e.form.name & "_Table1")).Current.Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub

    Sub A9tRBPFYeOSPhOP4X(e As Foxtable.ControlEventArgs)

        Functions.Execute("打开窗口通用方法", "销量模块_销量申报_特殊费用管理", 1)
    End Sub

    Sub AwOxowP7nfaPKPGhR(e As Foxtable.ControlEventArgs)
        Forms("V招聘模块_简历新增新").show()
    End Sub

    Sub A6eyjXiY6esw8uC2k(e As Foxtable.ControlEventArgs)
        ' Only rows that pass the filter are loaded from the data source, and they come back
        ' sorted by entry date, oldest first.
        Tables((e.Form.Name & "_table1")).DataTable.LoadFilter = " 劳资雇佣状态  = '在职' and 职员身份='非销售' "
        Tables((e.Form.Name & "_table1")).DataTable.LoadOrder = " 入职日期 asc "
        Tables((e.Form.Name & "_table1")).DataTable.Load()
    End Sub

    Sub AtWf7tlysTYJk9viF(e As Foxtable.ControlEventArgs)

        Dim weight_s As Integer = e.form.controls("weight_s").Value
        Dim weight_e As Integer = e.form.controls("weight_e").Value
        Dim 条件 As String = "b.雇佣状态 = '在职' and b.职员身份='销售' "

        ' A weight of 0 means that bound is not set. The upper bound uses less than weight_e + 1,
        ' so the end is inclusive for whole numbers. For example, 3 and 5 give weight>='3' and
        ' weight<'6'.
        If weight_s <> 0 Then
            条件 = 条件 & "and weight>='" & weight_s & "'"
        End If

        If weight_e <> 0 Then
            条件 = 条件 & "and weight<'" & weight_e + 1 & "'"
        End If


        Tables((e.Form.Name & "_Table1")).DataTable.LoadFilter = 条件

        Tables((e.Form.Name & "_Table1")).DataTable.Load()
    End Sub

    Sub AIXoNJhAS4YeokC9p(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub AGIuIfhb5ouQmvkyJ(e As Foxtable.ControlEventArgs)
        Forms("销售模块_销量申报_申报汇总").show()
    End Sub

    Sub ApSEL50t4Jyc3cLQd(e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.form.name & "_Table1")
        ' Every row is deleted and then every column is removed. The column names are copied into
        ' a list first, so the Cols collection is not changed while it is being looped over.
        t.DataTable.DeleteFor("")
        Dim listStr As New List(Of String)
        For Each c As Foxtable.Col In t.Cols
            listStr.Add(c.Name)
        Next

        For Each c As String In listStr
            t.DataTable.DataCols.Delete(c)
        Next

        Dim f As New OpenFileDialog
        f.Filter = "Excel文件|*.xls;*.xlsx"

        Dim strPath As String
        ' If the dialog is cancelled, the handler exits and leaves the table empty with no
        ' columns.
        If f.ShowDialog = DialogResult.Ok Then
            strPath = f.FileName
        Else
            Exit Sub
        End If


        Dim thisRow As Integer

        Dim EndRowNumber As Integer = 20000

        Dim b As New Book(strPath)
        Dim sheetnumber As Integer = 0  '表示第一个sheet
        Dim sheet As Sheet = b.Sheets(sheetnumber)
        Dim strColName As String
        Dim strColHeards As New Dictionary(Of Integer, String)
        Dim colIndex As Integer
        ' Headers are read from the first sheet's row 0, at most 51 columns, stopping at the first
        ' blank header. Each header becomes a new DataCol, and its column index is kept for the
        ' copy step.
        For colIndex = 0 To 50
            strColName = sheet(0, colIndex).Text.Trim
            If strColName = "" Then
                Exit For
            End If
            strColHeards.Add(colIndex, strColName)
            t.DataTable.DataCols.Add(strColName)
        Next

        ' Column 0 is scanned from row 1 until it is blank, so thisRow ends on the first empty
        ' row. For example, data in rows 1 to 3 gives thisRow = 4 and adds 3 rows. If no blank row
        ' is found, the loop ends at 20001.
        For thisRow = 1 To EndRowNumber  '因为模板中员工ID是第一列
            If sheet(thisRow, 0).Text = "" Then
                Exit For
            End If

        Next
        ' A blank row 1 means there is no data. The handler exits with the headers already created
        ' as columns.
        If thisRow <= 1 Then
            Exit Sub
        Else
            t.Addnew(thisRow - 1)
        End If

        ' Sheet row i is copied into table row i - 1, and every value is stored as the cell's
        ' text.
        For i As Integer = 1 To thisRow - 1
            Dim row As Foxtable.Row = t.Rows(i - 1)
            For Each col As Integer In strColHeards.Keys
                row(strColHeards.Item(col)) = sheet(i, col).Text
            Next
        Next


        ' The headers of these three columns are highlighted in lime whenever the file contains
        ' them.
        Dim cols() As String = {"金额", "其他代扣类型", "备注"}
        Dim cs As New List(Of String)
        cs.AddRange(cols)

        For Each c As Foxtable.Col In t.Cols
            If cs.Contains(c.Name) Then
                t.SetHeaderCellBackColor(c.Name, System.Drawing.Color.Lime)
            End If
        Next

    End Sub

    Sub AOX4WDU9fgGQQ3oNv(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub A2xekCIbTNijROFs4(e As Foxtable.ControlEventArgs)
        ' The detail field and its label are shown for any value other than "健康", including an
        ' empty one.
        If e.Form.Controls("健康状况").value = "健康" Then
            e.Form.Controls("健康状况明细").visible = False
            e.Form.Controls("Label004").visible = False
        Else
            e.Form.Controls("健康状况明细").visible = True
            e.Form.Controls("Label004").visible = True
        End If
    End Sub

    Sub APKn8JQRWvnahM2kI(e As Foxtable.ControlEventArgs)
        ' The import form learns its target table from this shared variable, so the variable is
        ' set before the form opens.
        Vars("通用模块_数据导入_表名") = "内部_商务流向_原始流向"
        Forms("通用模块_数据导入").Open
    End Sub

    Sub ABal4YRzhEloqGb1z(e As Foxtable.ControlEventArgs)

        Dim f = New SaveFileDialog
        f.Filter = "Excel文件|*.xls"

        If f.ShowDialog = DialogResult.Ok Then
            ' Only visible columns are exported, together with row numbers and cell styles. The
            ' sheet name is built from the y and m controls.
            Dim flag As New SaveExcelFlags
            flag.RowNumber = True
            flag.CellStyle = True
            flag.VisibleOnly = True
            Tables(e.form.name & "_Table1").SaveExcel(f.filename, e.form.controls("y").value & "年" & e.form.controls("m").value & "月销量数据", flag)
            ' The saved file is opened with the program Windows associates with it.
            Dim objProcess As Foxtable.Process = New Foxtable.Process()
            objProcess.File = f.FileName
            objProcess.Start()
        End If
    End Sub

    Sub AzAGTSjfSt1JhOf4y(e As Foxtable.FormEventArgs)
        ' This form reads the current row of another form's table, so that table must have a
        ' current row when this form loads.
        e.Form.Controls("TextBox1").text = Tables("管理模块_全国市场人员管理_Table1").Current("人员备注")
    End Sub

    Sub A1M5u9UJihNhJMFXC(e As Foxtable.ControlEventArgs)
        Dim c As Integer = e.Sender.value
        ' Only a value of 1 changes the colour. Any other value leaves button2's colour as it is.
        If c = 1 Then
            e.form.controls("button2").backcolor = color.lime
        End If
    End Sub

    Sub AtpFDsRMIhef4RyMd(e As Foxtable.ControlEventArgs)
        Dim tv As Foxtable.WinForm.TreeView = e.Form.Controls("treeview1")

        Dim typeid As Integer

        ' A node must be selected first. Its Name is read through a cast to
        ' CustomTreeNodeProperty.
        If tv.SelectedNode Is Nothing Then
            msgbox("请先选择要添加的母节点类型")
            Exit Sub

        Else
            '选中的节点的Name表示类型的Name
            typeid = CType(tv.SelectedNode, CustomTreeNodeProperty).Name
        End If

        ' The edit form is told the mode text "1" and the name of the calling form through shared
        ' variables before it is shown.
        Vars("窗口传递参数文本") = "1"
        Vars("传递窗口名称") = e.Form.Name

        Forms("固定资产管理_存放位置管理_编辑").Show()
    End Sub

    Sub A6FmQMDATD8LBNbK2(e As Foxtable.ControlEventArgs)
        Dim c As Foxtable.WinForm.ComboBox = e.Form.Controls("离职原因")
        ' The reason list depends on the category: "主动" gets one list, "被动" another, and any other
        ' text, including empty, falls through to the last list.
        If e.Form.Controls("离职类别").text = "主动" Then
            c.ComboList = "招聘|管理|薪资/发展|其他"
        ElseIf e.Form.Controls("离职类别").text = "被动" Then
            c.ComboList = "纪律|业绩|其他"
        Else
            c.ComboList = "连续旷工|其他"
        End If
    End Sub

    Sub AzTTKg5FEkWcTZsGh(e As Foxtable.ControlEventArgs)
        ' The source fields and the receiving controls are parallel pipe-separated lists in the
        ' same order, so 员工姓名 goes to outStaffName and 员工编号 goes to outStaffId.
        Vars("通用模块_传递窗口名称") = e.form.name
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Vars("通用模块_传递控件接收字段") = "outStaffName|outStaffId"

        Forms("通用模块_人员信息_快速查询").Show()

    End Sub

    Sub A5xFY04O3atoeglI9(e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.form.name & "_Table3")
        If t.Current Is Nothing Then
            msgbox("请先选中要删除的数据")
            Exit Sub
        Else
            ' The table is saved right after the delete, so the removal is written to the data
            ' source at once.
            t.Current.Delete
            t.Save
        End If

    End Sub

    Sub AeXEsLrkqmIAFb4zY(e As Foxtable.ControlEventArgs)
        ' An empty LoadFilter loads every row, sorted by 到职日期 with the oldest first.
        Tables((e.Form.Name & "_table1")).DataTable.LoadFilter = ""
        Tables((e.Form.Name & "_table1")).DataTable.LoadOrder = " 到职日期 asc "
        Tables((e.Form.Name & "_table1")).DataTable.Load()

    End Sub


End Module
