' Holds Foxtable form and control event handlers that set load filters, sorting, styles, helper
' columns, subtotals and data maps on each form's grid tables, and switch control states. Most
' handlers find their tables by joining the form's name with "_Table1" or "_Table2", so each form
' needs tables named that way. Open handlers often finish with PerformClick, which runs another
' button's handler only after columns, captions or connections are ready. Option Compare Text
' makes string comparisons such as filter > "" and the Vars tests ignore case.
Option Compare Text

Imports System.Web
Imports Foxtable
Imports Foxtable.Web
Imports System.Data.OleDb
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Public Module UserCode

    Private a As DateTime
    Private et As DateTime

    ''' <summary>
    ''' Builds a database load condition from the three combo boxes, skipping any left empty, then
    ''' reloads Table1. Year goes through Val, so it is written unquoted. Month and name are quoted,
    ''' with single quotes doubled: a name O'Neil becomes 录入人姓名 = 'O''Neil'.
    ''' </summary>
    Public Sub ARtL5wHaXuyC9T31e(ByVal e As Foxtable.ControlEventArgs)

        Dim filter As String
        Dim Control1 As Object = e.Form.Controls("ComboBox1")
        If Control1.Value IsNot Nothing Then
            filter = "   年 = " & Val(Control1.Value) & "   "
        End If
        Dim Control2 As Object = e.Form.Controls("ComboBox2")
        If Control2.Value IsNot Nothing Then
            ' An unset filter compares equal to "", so " And " goes in only after the first
            ' condition is added.
            If filter > "" Then
                filter = filter & " And "
            End If
            filter = filter & " 月 = '" & Replace(CStr(Control2.Value), "'", "''") & "'"
        End If
        Dim Control3 As Object = e.Form.Controls("ComboBox3")
        If Control3.Value IsNot Nothing Then
            If filter > "" Then
                filter = filter & " And "
            End If
            filter = filter & " 录入人姓名 = '" & Replace(CStr(Control3.Value), "'", "''") & "'"
        End If
        ' LoadFilter takes effect only when Load runs, which fetches the rows again from the
        ' source.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
        Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub

    ''' <summary>
    ''' "1=1" matches every loaded row, so this clears the local filter and shows the newest 安排日期
    ''' first.
    ''' </summary>
    Public Sub AyuoG4oJrnDNAG2Hk(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Filter = "1=1 "
        Tables(e.Form.Name & "_Table1").Sort = "安排日期 desc"
    End Sub

    ''' <summary>
    ''' Only the values 销售 and 非销售 change 职员身份; any other passed value leaves the control as it is.
    ''' </summary>
    Public Sub ATF8l0eoPuKgvQP01(ByVal e As Foxtable.FormEventArgs)
        If Vars("窗口传递参数文本") = "销售" Then
            e.Form.Controls("职员身份").text = "销售"
        ElseIf Vars("窗口传递参数文本") = "非销售" Then
            e.Form.Controls("职员身份").text = "非销售"
        End If


        With tables(e.Form.name & "_Table1")
            .DataTable.AddUserStyle("有效", System.Drawing.Color.Lime, System.Drawing.Color.Black)
            .DataTable.AddUserStyle("其他", System.Drawing.Color.Orange, System.Drawing.Color.Black)

            '数据表添加辅助列
            .DataTable.DataCols.Add("当前周期_是否有育儿假", GetType(String), 10)
            ' These helper columns exist only in the loaded table, for this form's use.
            .DataTable.DataCols.Add("当前周期_开始日期", GetType(DateTime))
            .DataTable.DataCols.Add("当前周期_结束日期", GetType(DateTime))
            .DataTable.DataCols.Add("当前周期_总天数", GetType(Double))
            .DataTable.DataCols.Add("当前周期_已请天数", GetType(Double))
        end with


        ' The refresh click comes last, so its load runs against tables that already have their
        ' styles, helper columns and translated headers.
        Functions.Execute("表头中文化函数", e.Form.name & "_Table1")
        Functions.Execute("表头中文化函数", e.Form.name & "_Table2")
        e.Form.Controls("刷新").performClick()

    End Sub

    ''' <summary>
    ''' A checked box disables every control inside GroupBox1; unchecking enables them again.
    ''' </summary>
    Public Sub A2CH1YAm3NFyC2ngR(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Checked Then
            e.Form.Controls("GroupBox1").Enabled = false
        else
            e.Form.Controls("GroupBox1").Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes softly: it sets beDel to 1 on every row, saves that flag to the database, then
    ''' clears the loaded rows.
    ''' </summary>
    Public Sub A9ZJkE87IIElrIOli(ByVal e As Foxtable.ControlEventArgs)
        Dim tb1 As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        For Each row As Foxtable.Row In tb1.Rows
            row("beDel") = 1
        Next
        tb1.Save()
        tb1.DataTable.DataRows.Clear(true)


        ' Runs after the clear, so the count and sum show what is still loaded in the table.
        e.form.Controls("总笔数").value = Tables(e.Form.Name & "_table1").Rows.count
        e.form.Controls("总金额").value = Tables(e.Form.Name & "_table1").Compute("Sum(金额)")
    End Sub

    ''' <summary>
    ''' Unticks the current row, filters Table2 by the condition typed in 条件汇总, then shows only rows
    ''' still ticked, so the row just unticked drops out of view.
    ''' </summary>
    Public Sub AQIE9sWVXQvEYfzAr(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Current("是否选中") = 0
        Tables(e.Form.Name & "_Table2").Filter = e.Form.Controls("条件汇总").text
        Tables(e.Form.Name & "_Table1").Filter = "是否选中 = 1"
    End Sub

    ''' <summary>
    ''' Removes a field row from Table1 and marks its matching Table2 entry as no longer present.
    ''' </summary>
    Public Sub AuiPglwHsrVnUAiLi(ByVal e As Foxtable.ControlEventArgs)
        Dim fieldName As String
        Dim indexCount, num As Integer
        Dim tb1 As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        If tb1.Current Is Nothing Then
            MsgBox("请选中要删除的列")
            Exit Sub
        End If
        indexCount = e.Form.Controls("lockNum").value
        ' The first lockNum rows are locked. With lockNum 3, rows at index 0 to 2 are refused and
        ' index 3 can be deleted.
        If tb1.Current.Index >= indexCount Then
        Else
            MsgBox("当前列已锁定,无法删除")
            Exit Sub
        End If


        ' The English field name is read before Delete, because the row is gone afterwards.
        fieldName = tb1.Current("字段英文名")
        tb1.Current.Delete

        Dim tb2 = Tables(e.Form.Name & "_Table2")
        num = tb2.FindRow("fieldName ='" & fieldName & "'")
        tb2.Rows(num)("是否已存在") = "否"
    End Sub

    Public Sub AOJYlNHtbVsdouiD6(ByVal e As Foxtable.ControlMouseEventArgs)

    End Sub

    ''' <summary>
    ''' Reject drops the unsaved edits on the current 终端科室 row before the form closes.
    ''' </summary>
    Public Sub Az7BGOFBbWS8AEHQu(ByVal e As Foxtable.ControlEventArgs)
        Tables("基础档案_终端科室").Current.Reject()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Copies the 市场备注 of the row selected in another form's Table4 into this form's text box.
    ''' </summary>
    Public Sub AV26zJhL7IdRowBuL(ByVal e As Foxtable.FormEventArgs)
        e.Form.controls("TextBox1").text = Tables("管理模块_全国市场人员管理_Table4").Current("市场备注")
    End Sub

    Public Sub ARKpZ9KapmhEh5Ctp(ByVal e As Foxtable.ControlEventArgs)
        Dim yearNum As Integer = e.Form.Controls("belongedYear").value
        With Tables(e.Form.name & "_Table1")
            ' The "a." prefix must match an alias in the table's load query.
            .DataTable.LoadFilter = "a.belongedYear = " & yearNum
            .DataTable.Load()
            .sort = "sFirstDutyStaffId,sAssetName,sStyleRemarks,deviceId asc"
            '设置行高
            .AutoSizeRows(2)
        end with

    End Sub

    ''' <summary>
    ''' Removes any earlier groups first, so repeated clicks do not stack subtotal levels. It then
    ''' adds two sums of 主单位数量: one per cInvId and one per batchNum. In the caption, {0} is replaced
    ''' by each group's value.
    ''' </summary>
    Public Sub Ac2Hq5DKqgyD7As8t(ByVal e As Foxtable.ControlEventArgs)
        Dim tb1 As Foxtable.Table = Tables("仓库管理_查询表单汇总_Table1")
        Dim sub1, sub2 As Foxtable.SubtotalGroup

        tb1.SubtotalGroups.Clear
        tb1.GroupAboveData = false
        tb1.TreeVisible = True
        tb1.SpillNode = True

        sub1 = new Foxtable.SubtotalGroup
        sub1.Aggregate = Foxtable.AggregateEnum.Sum
        sub1.GroupOn = "cInvId"
        sub1.TotalOn = "主单位数量"
        sub1.Caption = "{0} 小计"
        tb1.SubtotalGroups.Add(sub1)

        sub2 = new Foxtable.SubtotalGroup
        sub2.Aggregate = Foxtable.AggregateEnum.Sum
        sub2.GroupOn = "batchNum"
        sub2.TotalOn = "主单位数量"
        sub2.Caption = "{0} 小计"
        tb1.SubtotalGroups.Add(sub2)

        tb1.Subtotal(false)
    End Sub

    ''' <summary>
    ''' Sets today as both start and end date and picks a default data source before the captions
    ''' are set.
    ''' </summary>
    Public Sub AIb4sPVJYtLiZ89lU(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("dDateStart").value = Now.Date
        e.Form.Controls("dDateEnd").value = Now.Date
        e.Form.Controls("数据源").value = "样例企业甲"

        Dim oldDict(), newDict() As String
        ' Pairs with oldDict by position: each has 14 entries, and cCode gets caption 入库单号. An
        ' entry added or dropped in only one array shifts every caption after it.
        newDict = {"cHandler","cCode","dDate","cPTName","cbustype","cVenName","cWhName",
                   "cInvCode","cInvName","cComUnitName","cInvStd","iQuantity",
                   "iNQuantity","cbMemo"}
        oldDict = {"审核人","入库单号","入库时间","采购类型","入库类型",
                   "供应商名称","仓库","存货编码","存货名称","单位","规格",
                   "实收","应收","备注"}
        For i As Integer = 0 To newDict.Length-1
            Tables(e.Form.name & "_Table1").Cols(newDict(i)).Caption = oldDict(i)
        Next

        ' BuildHeader runs after all the captions are set, so the header uses the new Chinese
        ' names.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader
        Tables(e.Form.name & "_Table1").SetColVisibleWidth(e.Form.Controls("header").text)
    End Sub

    Public Sub AYOGlVD4UTQBqJSWS(ByVal e As Foxtable.ControlEventArgs)
        Forms("行政模块_协作系统开通_MAC绑定").Open
    End Sub

    ''' <summary>
    ''' Loads only the batch passed in through Vars. It then loads three lookup tables, each with
    ''' its own filter, and maps id columns so the grid shows names instead of ids.
    ''' </summary>
    Public Sub Aun4Ri2XWchSHBQuI(ByVal e As Foxtable.FormEventArgs)
        Dim str1 As String = Vars("窗口传递参数文本")

        Dim col2, col3, col4, col5 As Foxtable.Col
        Dim dm2, dm3, dm4 As Foxtable.TableDataMap
        Dim tb1 As Foxtable.Table
        tb1 = Tables(e.Form.Name & "_Table1")

        tb1.DataTable.LoadFilter = "batchNum ='" & str1 & "'"
        tb1.DataTable.Load


        ' Loads each lookup table only if it is not there yet. The LoadFilter and Load that follow
        ' still refresh it each time.
        If DataTables.Contains("lyg_warehouse") Then
        Else
            DataTables.Load("lyg_warehouse")
        End If
        DataTables("lyg_warehouse").LoadFilter = "beDel = 0"
        DataTables("lyg_warehouse").Load

        dm2 = new Foxtable.TableDataMap
        dm2.DataTable = "lyg_warehouse"
        dm2.ValueCol = "wId"
        dm2.DisplayCol = "wName"
        dm2.ListCols = "wName"
        col2 = tb1.Cols("wId")
        col2.DataMap = dm2.CreateDataMap
        '***************************************************************************************************

        If DataTables.Contains("lyg_fa_cards_position") Then
        Else
            DataTables.Load("lyg_fa_cards_position")
        End If
        DataTables("lyg_fa_cards_position").LoadFilter = "id is not null"
        DataTables("lyg_fa_cards_position").Load

        dm3 = new Foxtable.TableDataMap
        dm3.DataTable = "lyg_fa_cards_position"
        dm3.ValueCol = "id"
        dm3.DisplayCol = "completeName"
        col3 = tb1.Cols("cLocationId")
        col3.DataMap = dm3.CreateDataMap
        ' Turning off direct typing makes the user choose the location through the drop form. That
        ' keeps cLocationId a real position id.
        col3.AllowDirectType = false
        col3.DropForm = "下拉窗口_资产存放位置"
        '****************************************************************************************************

        If DataTables.Contains("lyg_inventory_type") Then
        Else
            DataTables.Load("lyg_inventory_type")
        End If
        ' Keeps only inventory types whose hierarchy starts with "物料>".
        DataTables("lyg_inventory_type").LoadFilter = "typeHierarchy like '物料>%'"
        DataTables("lyg_inventory_type").Load

        dm4 = new Foxtable.TableDataMap
        dm4.DataTable = "lyg_inventory_type"
        dm4.ValueCol = "tid"
        dm4.DisplayCol = "typeName"
        dm4.ListCols = "typeName"
        col4 = tb1.Cols("tId")
        col4.DataMap = dm4.CreateDataMap
        '***********************************************************************************************************
        col5 = tb1.Cols("cInvCode")
        col5.AllowDirectType = false
        col5.DropForm = "下拉窗口_用友存货档案"

        col5 = tb1.Cols("cInvEnabledDate")
        col5.UsetBuildInEditor = true

    end Sub

    Public Sub A1kqOcBk5MWo1wRBe(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        ' The OA connection is opened before 获取数据 is clicked, so that fetch has a connection to
        ' use.
        Functions.Execute("连接OA数据库")
        e.Form.Controls("st").Value = Now()
        e.Form.Controls("et").Value = Now()

        e.Form.Controls("获取数据").PerformClick
        e.Form.Controls("筛选未导入数据").PerformClick
        Tables(e.Form.Name & "_Table1").DefaultRowHeight = 24
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("未导入",System.Drawing.Color.LightGray, System.Drawing.Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已导入",System.Drawing.Color.Lime, System.Drawing.Color.Black)
    End Sub

    Public Sub A4xuBAbxHrkReZicg(ByVal e As Foxtable.TreeViewEventArgs)
        ' Loads only sales staff whose 架构 contains the clicked node's text. Quotes in the node
        ' text are doubled.
        Tables(e.Form.name & "_Table1").DataTable.LoadFilter = " 架构 like '%" & Replace(e.Node.text, "'", "''") & "%' and 职员身份='销售' "
        Tables(e.Form.name & "_Table1").DataTable.Load
    End Sub

    Public Sub AED7CKDKAn7kXCSQB(ByVal e As Foxtable.ControlEventArgs)
        ' Keeps the value between 0 and 100: 150 becomes 100 and -5 becomes 0.
        If e.Sender.value > 100 Then
            e.Sender.value = 100
        elseIf e.Sender.value < 0 Then
            e.Sender.value = 0
        End If
    End Sub

    ''' <summary>
    ''' Leaves edit mode. The table becomes read-only and only the enter-edit button is enabled, not
    ''' the exit-edit one.
    ''' </summary>
    Public Sub AqFTD6duwDJVEqpcE(ByVal e As Foxtable.ControlEventArgs)
        tables("流向_原始数据_Table1").AllowEdit = false
        e.Form.Controls("清除当前数据").Enabled = True
        e.Form.Controls("导入数据").Enabled = true
        e.Form.Controls("进入编辑模式").enabled = true
        e.Form.Controls("退出编辑模式").Enabled = false
    End Sub
End Module
