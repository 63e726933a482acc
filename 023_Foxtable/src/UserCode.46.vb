' Holds Foxtable form and control event handlers that filter, load, group, import and edit rows in
' tables named after each form, usually "<form name>_Table1" or "_Table2". Handlers pass values to
' other forms through the shared Vars collection. Some handlers delegate to named Functions or to
' other buttons' click handlers. A few write straight back to storage with Save. Option Compare
' Text makes the VB "=" and Like comparisons in this module case-insensitive.
Option Compare Text

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D
Imports Foxtable
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Module UserCode


    '2b35d47a-78eb-4dec-b52d-ae9ba0cd542f
    Public Sub AHWvgozAO7VyN9xBJ(ByVal e As Foxtable.ControlEventArgs)
        ' The statistics run only when the "aggregate" control holds some text. That text is a
        ' combined list of the chosen column captions.
        Dim aggregate As String = e.Form.Controls("aggregate").text
        If aggregate = "" Then
            MsgBox("请先选择要统计的列")
            Exit Sub
        End If
        ' The group table is built from the rows currently in this form's Table1. Groups are added
        ' in the fixed order of the If blocks below, not in the order the user picked them.
        Dim builder As New GroupTableBuilder("销量统计表2", Tables(e.Form.Name & "_Table1").DataTable), r As GroupTableRow

        '添加分组
        '省份	城市	医院	科室	员工	销售经理	区域经理	销售组长	协调代表	
        If aggregate.Contains("省份") Then
            ' Each caption is tested with a substring Contains, so one text value can switch on
            ' several groups at once.
            builder.Groups.AddDef("province")
        End If
        If aggregate.Contains("城市") Then
            builder.Groups.AddDef("city")
        End If
        If aggregate.Contains("医院") Then
            builder.Groups.AddDef("hName")
        End If
        If aggregate.Contains("科室") Then
            builder.Groups.AddDef("officeName")
        End If
        If aggregate.Contains("员工") Then
            ' A person is grouped by both an id column and a name column, so two people who share
            ' a name still form separate rows.
            builder.Groups.AddDef("staffId")
            builder.Groups.AddDef("staffName")
        End If
        If aggregate.Contains("销售经理") Then
            builder.Groups.AddDef("xsjl")
            builder.Groups.AddDef("xsjlStaffId")
        End If
        If aggregate.Contains("区域经理") Then
            builder.Groups.AddDef("qyjl")
            builder.Groups.AddDef("qyjlStaffId")
        End If
        If aggregate.Contains("销售组长") Then
            builder.Groups.AddDef("xszz")
            builder.Groups.AddDef("xszzStaffId")
        End If
        If aggregate.Contains("协调代表") Then
            builder.Groups.AddDef("xtdb")
            builder.Groups.AddDef("xtdbStaffId")
        End If

        ' Six numeric columns are totalled for every group, whatever grouping was chosen.
        builder.Totals.AddDef("cd1Num", False)
        builder.Totals.AddDef("cd2Num", False)
        builder.Totals.AddDef("cd3Num", False)
        builder.Totals.AddDef("cd4Num", False)
        builder.Totals.AddDef("cd5Num", False)
        builder.Totals.AddDef("moneyTotal", False)
        ' Build runs only after all groups and totals are defined. The result form opens
        ' afterwards.
        builder.Build()
        Forms("销量模块_销量统计_统计表").Open()
    End Sub

    '0b5bb0fe-ab72-4f9f-bf1d-6cc095a0214c
    Public Sub AZWcPnOaw6JJTUirH(ByVal e As Foxtable.ControlEventArgs)
        ' filter starts as Nothing, and concatenating Nothing behaves like an empty string.
        Dim str As String, filter As String   '   保存过滤好的数据    '定义要过滤的字符串
        str = e.Sender.text                 '  得到当前控件的值
        For Each s As String In {"存货编码", "存货名称"}
            ' Single quotes are doubled so the typed text stays inside the like-pattern.
            filter = filter & " or " & s & " like '%" & Replace(str, "'", "''") & "%'"
        Next
        ' The loop leaves a leading " or ", which the trims remove. For input A, " or 存货编码 like
        ' '%A%' or 存货名称 like '%A%'" trims to "r 存货编码…" and then to " 存货编码 like '%A%' or 存货名称 like
        ' '%A%'". The trailing quote stops the trims from touching the end.
        filter = filter.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    '17d88ce8-9d51-4eae-8c78-a2c4a92f1427
    Public Sub A0edtxreVYe127gtD(ByVal e As Foxtable.ControlEventArgs)
        e.Form.close()
    End Sub

    '1a9a06ad-3e94-4b1b-b968-bb97dd480ab1
    Public Sub AT5v7a4EkNF9dN8No(ByVal e As Foxtable.ControlEventArgs)
        For Each R1 As Row In Tables(e.Form.Name & "_Table1").GetCheckedRows
            ' Each checked row is set to 0 and saved one by one, so rows saved before any failure
            ' stay changed.
            R1.Item("是否主要科室") = 0
            R1.Save()
        Next
    End Sub

    '20681af0-31f7-4a31-a319-978f8667914f
    Public Sub A7RSJmWMi5tB9cAES(ByVal e As Foxtable.ControlEventArgs)
        ' The staging table's rows are deleted with a blank condition and the table is reloaded
        ' before any merge. The Save at the end then runs even when the dialog is cancelled.
        DataTables("流向数据导入内部表").DeleteFor("  ")
        DataTables("流向数据导入内部表").Load()
        Dim opf As New System.Windows.Forms.OpenFileDialog
        '设置文件类型 
        opf.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        '设置可以多选
        opf.Multiselect = True
        If opf.ShowDialog() = DialogResult.OK Then
            Dim fn As String, m As Merger
            ' Every selected file is merged into the same staging table from its Sheet1$ sheet.
            For Each fn In opf.FileNames
                m = New Merger
                '设置数据源
                m.SourcePath = fn
                '指定Excel格式
                If fn.ToLower().Contains(".xlsx") Then
                    m.Format = "Excel2007"
                Else
                    m.Format = "Excel"
                End If
                '指定Sheet名称，请根据实际修改
                m.SourceTableName = "Sheet1$"
                '指定要合并到的表，请根据实际修改
                m.DataTableName = "流向数据导入内部表"
                '执行合并
                m.Merge()
            Next
        End If
        DataTables("流向数据导入内部表").Save()
    End Sub

    '2595d214-dd3a-40d7-8417-1941507a4100
    Public Sub APympCmEQitgpJ0qn(ByVal e As Foxtable.ControlEventArgs)
        Dim 当前年 As Integer
        Dim 当前月 As Integer
        当前年 = e.Form.Controls("年").value
        当前月 = e.Form.Controls("月").value
        ' The load keeps non-sales staff whose leave date falls in the year and month from the
        ' form's 年 and 月 controls.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(离职日期)  = " & 当前年 & " and month(离职日期) = " & 当前月 & " and  职员身份='非销售'"
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()

    End Sub

    '26a86f89-d591-4f51-9c36-eb13ecb42156
    Public Sub ADF8I7BaP6gUdD7MT(ByVal e As Foxtable.ControlEventArgs)
        e.Form.close()
    End Sub

    '29d95455-42fb-4f31-89d4-b58b38d9214a
    Public Sub A6DqItLQToDnOGgPA(ByVal e As Foxtable.ControlEventArgs)
        Forms("销量计划数_市场检测").Show()
    End Sub

    '2c79ee5a-e46b-411b-9992-c6f443853fa1
    Public Sub AJJObp1TY2n9v1way(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table
        t = Tables("销售纯销表")
        Forms("进度条").Open()
        Dim ProgressBar As Foxtable.WinForm.ProgressBar = forms("进度条").Controls("ProgressBar1")
        ' The bar's range equals the row count, so it reaches Maximum exactly after the last row.
        ' With zero rows the progress form just opens and closes.
        ProgressBar.Maximum = t.Rows.Count
        ProgressBar.Minimum = 0
        ProgressBar.Value = 0
        Dim Row As Row
        For Each Row In t.Rows
            ProgressBar.Value = ProgressBar.Value + 1
            ' The named function runs once per row with that row's 三级分销 value. The title then
            ' shows the running count and that value, separated by "|".
            Functions.Execute("进销存通过三级分销创建库存点", Row.Item("三级分销"))
            Forms("进度条").Text = CInt(ProgressBar.Value) & "|" & Row.Item("三级分销")
        Next
        Forms("进度条").close()
    End Sub

    '2e37a82d-fcb2-4c42-87b5-c622973cc2dc
    Public Sub ACb9vbQwsVQR9T8VX(ByVal e As Foxtable.FormEventArgs)
        ' Rows are loaded only for the window name stored earlier in Vars("窗口").
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 窗口 = '" & Vars("窗口") & "'"
        Tables(e.Form.Name & "_table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
        ' With no current row there is no key to build, so table2 and the list box are left as
        ' they are.
        If Tables(e.Form.Name & "_table1").Current Is Nothing Then
            Exit Sub
        End If
        ' The key joins 分组, 模块, 窗口 and 权限 with underscores inside 【】. Table2 then matches that key
        ' as a substring of each employee's 授权 text.
        Dim 当前行 As String = "【" & Tables(e.Form.Name & "_table1").Current.Item("分组") & "_" & Tables(e.Form.Name & "_table1").Current.Item("模块") & "_" & Tables(e.Form.Name & "_table1").Current.Item("窗口") & "_" & Tables(e.Form.Name & "_table1").Current.Item("权限") & "】"
        Tables(e.Form.Name & "_table2").DataTable.LoadFilter = " 授权 like '%" & 当前行 & "%' and 雇佣状态 = '在职'"
        Tables(e.Form.Name & "_table2").DataTable.Load()
        Dim CheckedListBox1 As Foxtable.WinForm.CheckedListBox = e.Form.Controls("CheckedListBox1"), myRow As DataRow
        ' Every loaded row of table1 adds its 权限 value to the list box. Items already in the list
        ' are not removed first.
        For Each myRow In DataTables(e.Form.Name & "_table1").DataRows
            CheckedListBox1.Items.Add(myRow.Item("权限"))
        Next
        e.Form.Controls("当前权限").text = 当前行

    End Sub

    '32a92e1d-486c-4056-9e1c-721b4cb495f0
    Public Sub AzPDnWuc4HJ4oEnsy(ByVal e As Foxtable.ControlEventArgs)
        ' The form opens only when the named function returns False.
        If Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If
        Forms("考勤管理_打卡记录").Show()
    End Sub

    '33e484dd-3521-471f-a407-5ddd372abce6
    Public Sub AmWTzxTbEjePqzpEl(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("查找").text = "" Then
            ' An empty search box sets a blank filter instead of building like-patterns.
            Tables(e.Form.Name & "_Table1").Filter = "  "
        Else
            ' A row passes when the search text appears in its id, name or company email.
            Tables(e.Form.Name & "_Table1").Filter = "     员工编号  like '%" & Replace(e.Form.Controls("查找").text, "'", "''") & "%' or 员工姓名  like '%" & Replace(e.Form.Controls("查找").text, "'", "''") & "%' or 公司邮箱 like '%" & Replace(e.Form.Controls("查找").text, "'", "''") & "%'     "
        End If
    End Sub

    '47391ab2-bf3a-4b4d-9f34-24f075d6b214
    Public Sub AvpFauDxgOrE3i9AQ(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    '4c468ce8-0b1d-4f63-a94f-583d18b2f2ac
    Public Sub APTCejyvH0MZQ2Nw4(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    '5299b0ea-f2d6-416f-afd6-019900e62702
    Public Sub A0TLyDF6C8S198QpF(ByVal e As Foxtable.ControlEventArgs)
        ' The number is handed to the query form through Vars before it is shown.
        Vars("窗口传递参数数字") = 34901

        Forms("修改记录查询").Show()
    End Sub

    '61195b0e-7af3-493b-a5b6-9ca9c1987dae
    Public Sub AvJCSlgnmj1wDiRGn(ByVal e As Foxtable.FormEventArgs)
        Dim filename As String = ProjectPath & "Attachments/ShowTmp"
        ' The browser shows ProjectPath plus "Attachments/ShowTmp.htm".
        e.Form.Controls("WebBrowser1").address = filename & ".htm"
    End Sub

    '621c1a2d-5c9a-474d-bcce-0c20b6663b18
    Public Sub AWvyq7albHt3wTaVV(ByVal e As Foxtable.ControlEventArgs)
        Dim sb As String
        For Each r As Row In Tables("销售协调销售架构管理_Table1").Rows
            ' Find returns -1 when no row in the other table has this 员工编号. Such a row exists in
            ' only one of the two tables.
            If Tables("销售协调销售架构管理_Table2").Find(r.Item("员工编号"), 0, "员工编号", False, False, True) = -1 Then
                sb = sb & r.Item("员工编号") & r.Item("员工姓名")
            End If
        Next
        ' The second pass checks the opposite direction, so the message lists ids found in either
        ' table but not in both. Each entry is id followed by name, with no separator.
        For Each r As Row In Tables("销售协调销售架构管理_Table2").Rows
            If Tables("销售协调销售架构管理_Table1").Find(r.Item("员工编号"), 0, "员工编号", False, False, True) = -1 Then
                sb = sb & r.Item("员工编号") & r.Item("员工姓名")
            End If
        Next
        MessageBox.Show(sb)
    End Sub

    '668a3f45-f482-4919-9423-614773e284e1
    Public Sub AGP2hArPIqcGlRbhb(ByVal e As Foxtable.FormEventArgs)
        ' The start-date filter defaults to one month before now.
        e.Form.Controls("orderCreateDateStart").value = Now.AddMonths(-1)
        With Tables(e.Form.Name & "_Table1")
            .MergeMode = 1
            .MergeCols.Clear()

            ' Cells in these order-level columns can merge across rows of one order.
            .MergeCols.Add("orderId")
            .MergeCols.Add("orderType")
            .MergeCols.Add("orderCreateTime")
            .MergeCols.Add("orderPayTime")
            .MergeCols.Add("acctualPayment")
            .MergeCols.Add("receiveName")
            .MergeCols.Add("receivePhone")
            .MergeCols.Add("address")
            .MergeCols.Add("yyNum")
            .MergeCols.Add("status")
            .MergeCols.Add("cRemarks")
            .MergeCols.Add("shopRemarks")
            .MergeCols.Add("postNum")
            .MergeCols.Add("relatedWork")

            ' Rows are sorted by pay time, then by orderId, so every line of an order sits
            ' together for merging. Within an order, rows are ordered by beFree.
            .MergeSort = "orderPayTime desc,orderId asc,beFree asc"
            .AllowMerge = True

            ' These named styles are registered on the DataTable so row styling can refer to them
            ' by name.
            .DataTable.AddUserStyle("赠品", Color.LightGray, Color.Black)
            .DataTable.AddUserStyle("员工赠品", Color.LightGreen, Color.Black)
            .DataTable.AddUserStyle("待发货", Color.Orange, Color.Black)
            .DataTable.AddUserStyle("有赞", Color.Orange, Color.Black)
            .DataTable.AddUserStyle("橙色", Color.Orange, Color.Black)
            .DataTable.AddUserStyle("cyan", Color.LightCyan, Color.Black)
            .AllowEdit = True
        End With

        ' The click runs after merge settings and styles are in place, so whatever it loads is
        ' shown with them. Column headers are renamed last.
        e.Form.Controls("button1").performClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

    End Sub

    '69c149d7-0d4f-4b8d-b4a6-bf0d17ab529d
    Public Sub A4s5bxO9aQT58W0t7(ByVal e As Foxtable.FormEventArgs)
        ' The load takes every row with a non-null _Identify.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        DataTables(e.Form.Name & "_Table1").AddUserStyle("当前行", Color.Red, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("当前行").FontBold = True

    End Sub

    '6c75403f-731a-4a51-bd39-dcefa76ef1cf
    Public Sub ADqHKCL8QdoAaat4I(ByVal e As Foxtable.ControlEventArgs)
        ' The note is written to the current row of the personnel form's table, not this form's.
        ' It is saved before this dialog closes.
        Tables("管理模块_全国市场人员管理_Table1").Current.Item("人员备注") = e.Form.Controls("TextBox1").text
        Tables("管理模块_全国市场人员管理_Table1").Current.Save()
        e.Form.close()

    End Sub

    '70d643ee-5ae3-467c-b6c1-5a0a88a4e415
    Public Sub ALaL0kiLvXRo7oN6v(ByVal e As Foxtable.ControlEventArgs)
        ' Each name must match a control on this form exactly. Enabling them all unlocks the whole
        ' review for editing.
        Dim BtList As String() = {"部门", "日期", "上级领导_工作积极性", "周数", "上级领导_交流沟通能力", "上级领导_特殊关注事件", "上级领导_同时处理多样事物能力", "上级领导_学习能力", "上级领导_执行力", "上级领导工号", "上级领导姓名", "员工编号", "员工姓名", "直属上级工号", "直属上级姓名", "直属上级_工作积极性", "直属上级_交流沟通能力", "直属上级_特殊关注事件", "直属上级_同时处理多样事务能力", "直属上级_学习能力", "直属上级_执行力", "职位", "工作积极性_具体事例", "工作积极性_说明", "交流沟通能力_具体事例", "交流沟通能力_说明", "特殊关注事件_具体事例", "特殊关注事件_说明", "同时处理多样事物能力_具体事例", "同时处理多样事物能力_说明", "学习能力_具体事例", "学习能力_说明", "执行力_具体事例", "执行力_说明"}
        Dim bt As String
        For Each bt In BtList
            e.Form.Controls(bt).enabled = True
        Next
        ' Button2 is enabled and Button5 disabled, so only one of the two can be clicked while
        ' editing.
        e.Form.Controls("Button2").enabled = True
        e.Form.Controls("Button5").enabled = False
    End Sub

    '7450e110-d894-4b84-ac9e-6365558afd1b
    Public Sub AjsHurcoo4VYTeiXD(ByVal e As Foxtable.ControlEventArgs)
        With Tables("V招聘模块_招聘人才库_Table1").DataTable
            ' Page 0 is loaded with paging over _Identify in reverse order. The page box shows
            ' "1/total pages".
            .LoadPage = 0
            .LoadOver = "_Identify"
            .LoadReverse = True
            .Load()
            e.Form.Controls("TextBox1").Value = 1 & "/" & .TotalPages
        End With
    End Sub

    '75105001-6005-4ee2-a6be-be0cee654d13
    Public Sub A5lexeId2W559dPh2(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.Image = GetImage("editEnter.png")
    End Sub

    '85b82ae1-7cfb-4920-bd85-fe84689bb505
    Public Sub AXOXIu7RQ2DZi8O4V(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.image = GetImage("editLeave.png")
    End Sub

    '977f4253-2df5-4689-8226-72f6ad9a50bc
    Public Sub Ao3SeaMXvutt6GXn9(ByVal e As Foxtable.ControlEventArgs)
        ' The quick-search form receives the calling form's name. It also gets two pipe-separated
        ' lists of source fields and target controls, given in the same order.
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Vars("通用模块_传递控件接收字段") = "inStaffName|inStaffId"
        Forms("通用模块_人员信息_快速查询").Show()
    End Sub

    '97d5ca3a-5edf-4d3a-9681-818e807daf2a
    Public Sub ApfrIGTyUNaYDGreJ(ByVal e As Foxtable.ControlEventArgs)
        ' Like 员工编号, 员工姓名 and 公司邮箱 each use the typed text as a contains-match, with quotes
        ' doubled.
        Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  公司邮箱  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%' or  员工编号  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'    "

    End Sub

    '98f4274b-8ca6-41be-a5a0-3037eff8dbb4
    Public Sub AsZaMOqxmZOLehVfb(ByVal e As Foxtable.ControlEventArgs)
        Forms("劳资模块_人员档案_发送调薪通知_添加人员").Show()
    End Sub

    '99d7aaaf-3067-4347-b112-fbcde67038d3
    Public Sub Age8VSKOJcbtxWktG(ByVal e As Foxtable.ControlEventArgs)
        ' Deleting needs a current row. Otherwise the user is told nothing is selected.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("未选中行")
            Exit Sub
        Else
            Tables(e.Form.Name & "_Table1").Current.Delete()
        End If

    End Sub

    '9b3424bd-2db3-445f-bb37-ae1b42a40ea7
    Public Sub AQTa5pVzhY8jWrTLD(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("刷新").PerformClick()
    End Sub

    '9ded493b-0b2e-436a-9cb9-ddec7d2a3942
    Public Sub AEhXUY18A7HrvOQlT(ByVal e As Foxtable.ControlEventArgs)

        Dim filename As String
        Dim opf As New System.Windows.Forms.OpenFileDialog
        '设置文件类型 
        opf.Filter = "Excel文件|*.xls;*.xlsx"

        If opf.ShowDialog() = DialogResult.OK Then
            ' Only one workbook is read. Cancelling leaves the table untouched.
            filename = opf.Filename
        Else
            Exit Sub
        End If

        With Tables(e.Form.Name & "_Table1")

            Dim book As New Foxtable.XLS.Book(filename)
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)

            ' Reading starts at row 1 of the first sheet, column 0, so row 0 is skipped.
            Dim index As Integer = 1
            Dim s As String
            Do
                s = sheet(index, 0).Text
                ' The first blank cell ends the import. At most 200 rows are read, from index 1
                ' through 200.
                If s = "" Then
                    Exit Do
                End If
                ' Each value becomes a new row holding only orderId. This handler does not save
                ' the added rows.
                .AddNew()
                .Current("orderId") = s
                index = index + 1
            Loop While index <= 200
        End With
    End Sub

End Module
