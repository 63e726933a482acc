' Event handlers for Foxtable forms and their controls. Most handlers find their grid by the
' convention form name plus "_Table1" or "_Table2", and then fill, filter, group, reorder or
' export it. Some handlers hand values to other forms through shared Vars entries before showing
' them. Others call named project functions through Functions.Execute, such as the permission
' check "ZMQX", which gates editing and upload controls.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Threading
Imports Foxtable
Imports Foxtable.Script.Commands
Imports Foxtable.Script.Forms
Imports AesForJwm
Imports Foxtable.Web
Imports Excel = Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web
Imports C1.C1Zip
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports Foxtable.Extensions

Partial Public Module UserCode

    ''' <summary>
    ''' Runs on a form event and fills the form's first grid with the current calendar month's
    ''' dispatch lines. Lines are grouped per date, customer, order code, customer field and
    ''' department, and each group gets the summed iSum plus five per-inventory-code quantity
    ''' columns. Matching captions are then applied to the columns.
    ''' </summary>
    Public Sub AYCwySVMMj3amZZbX(ByVal e As Foxtable.FormEventArgs)


        Dim xingSQL As String
        Dim xingcwHead() As String
        Dim xingcwBody() As String
        Dim xingTable As Table


        '查询条件
        Dim nowYear As Integer = year(Now())
        ' The query tests year() and month() of dDate separately, so its window is the whole
        ' current calendar month. The inner CASE columns move a line's iQuantity into exactly one
        ' changdi column when its inventory code matches, and put 0 in the others, so the outer
        ' sums split quantity by code. Lines with no sales order code or a different sale type
        ' name are dropped.
        Dim nowMonth As Integer = Month(Now())

        'sql只获取本月的数据
        xingSQL = "select a.dDate,a.cCusName,a.cSOCode,a.cCusDefine1,a.cDepName,sum(a.iSum) as moneySum,sum(a.changdi1) as changdi1,sum(a.changdi2) as changdi2,sum(a.changdi3) as changdi3,sum(a.changdi4) as changdi4,sum(a.changdi5) as changdi5 " &
            "from            (Select DispatchLists.cBatch,DispatchList.cDLCode,DispatchList.dDate,SO_SODetails.dPreDate,SaleType.cSTName,Customer.cCusCode,Customer.cCusName,Department.cDepName,Warehouse.cWhName,Inventory.cInvCode," &
            "     Inventory.cInvName,DispatchLists.iQuantity,DispatchLists.iQuotedPrice,DispatchLists.iTaxUnitPrice,DispatchLists.iUnitPrice,DispatchLists.iMoney,DispatchLists.iTaxRate," &
            "       DispatchLists.iTax,DispatchLists.iSum,DispatchList.cMaker,DispatchList.cVerifier,SO_SODetails.cSOCode,Customer.cCusDefine1, " &
            "       Case WHEN Inventory.cInvCode = '04010001' THEN DispatchLists.iQuantity else 0 end as changdi1, " &
            "  Case WHEN Inventory.cInvCode = '04010002' THEN DispatchLists.iQuantity else 0 end as changdi2, " &
            "  Case WHEN Inventory.cInvCode = '04010003' THEN DispatchLists.iQuantity else 0 end as changdi3, " &
            "  Case WHEN Inventory.cInvCode = '04010004' THEN DispatchLists.iQuantity else 0 end as changdi4, " &
            "  Case WHEN Inventory.cInvCode = '04010005' THEN DispatchLists.iQuantity else 0 end as changdi5 " &
           "   from DispatchLists    " &
            " left join DispatchList on DispatchLists.DLID = DispatchList.DLID left join SaleType on DispatchList.cSTCode = SaleType.cSTCode left join Customer on DispatchList.cCusCode = Customer.cCusCode left join Department on DispatchList.cDepCode = Department.cDepCode left join Warehouse on DispatchLists.cWhCode = Warehouse.cWhCode left join Inventory on DispatchLists.cInvCode = Inventory.cInvCode left join SO_SODetails on DispatchLists.iSOsID = SO_SODetails.iSOsID where year(DispatchList.dDate) = " & nowYear & " And month(DispatchList.dDate) = " & nowMonth & " And SO_SODetails.cSOCode Is not null And SaleType.cSTName = '畅迪销售') a " &
             " group by a.dDate,a.cCusName,a.cSOCode,a.cCusDefine1,a.cDepName order by a.cSOCode asc "

        ' Fill loads the grouped query result into the grid, so its columns are the outer select
        ' list only.
        xingTable = Tables(e.Form.Name & "_Table1")
        xingTable.Fill(xingSQL)


        '表头中文里处理
        xingcwHead = { "cBatch", "cDLCode", "dDate", "cSTName", "cCusCode", "cCusName", "cDepName", "cWhName", "cInvCode", "cInvName", "iQuantity", "iQuotedPrice", "iTaxUnitPrice", "iUnitPrice", "iMoney", "iTaxRate", "iTax", "iSum", "cMaker", "cVerifier", "dPreDate", "cSOCode", "cCusDefine1" }
        ' Only dDate, cCusName, cDepName, cSOCode and cCusDefine1 appear in the grouped result, so
        ' only these receive captions; moneySum and the changdi columns keep their SQL names.
        xingcwBody = { "批号", "发货单号", "发货日期", "销售类型", "客户编号", "客户名称", "销售部门", "仓库名称", "存货编码", "存货名称", "数量", "报价", "含税单价", "无税单价", "无税金额", "税率", "税额", "价税合计", "制单人", "审核人", "销售订单日期", "销售订单编号", "付款方式" }

        ' Head and body are paired by index, so both arrays must keep the same length and order.
        ' Names the grouped query does not return are skipped.
        For i As Integer = 0 To xingcwHead.Length - 1
            If xingTable.Cols.Contains(xingcwHead(i)) Then xingTable.Cols(xingcwHead(i)).Caption = xingcwBody(i)
        Next

        '更新表头
        xingTable.DataTable.BuildHeader()

    End Sub

    Public Sub AtWBTQK8Ln2WTuP9G(ByVal e As Foxtable.ControlEventArgs)

        ' Opens the named raw-data form and then shows it.
        Forms("商务模块_流向管理_原始数据").Open()
        Forms("商务模块_流向管理_原始数据").Show()
    End Sub

    Public Sub AUdoEiIw3mWbgLVDs(ByVal e As Foxtable.FormEventArgs)
        ' Passes this form's first grid name to the shared header-caption function.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub A05bausAt7FKoKvwB(ByVal e As Foxtable.ControlEventArgs)
        ' Arithmetic binds tighter than &, so the year is decremented before joining, giving two
        ' entries with the current year first.
        e.Sender.ComboList = Now.Year & "|" & Now.Year - 1

    End Sub

    ''' <summary>
    ''' Moves the current row down by one position. It refuses when no row is current, when the row
    ''' is already last, or when the row sits inside the locked top block whose size comes from the
    ''' lockNum control.
    ''' </summary>
    Public Sub AXRSb3yLuvyoLf7zQ(ByVal e As Foxtable.ControlEventArgs)

        Dim xingTable As Table
        Dim xingLockNum As Integer

        xingTable = Tables(e.Form.Name & "_Table1")

        If xingTable.Current Is Nothing Then
            MsgBox("请选中要删除的列")
            Exit Sub
        End If

        If xingTable.Current.Index = xingTable.Rows.Count - 1 Then
            MsgBox("当前行已经是最底层了")
            Exit Sub
        End If

        '移动范围判断
        '表格锁定前几行
        xingLockNum = e.Form.Controls("lockNum").value

        ' The empty Then branch means the move goes ahead only for index >= lockNum. With lockNum
        ' 3, rows 0 to 2 stay fixed and row 3 may move; a row below the block that moves down
        ' never enters it.
        If xingTable.Current.Index >= xingLockNum Then

        Else
            MsgBox("当前列已锁定,无法下移")
            Exit Sub
        End If

        '向下移动
        xingTable.Current.Move(xingTable.Position + 1)

    End Sub

    ''' <summary>
    ''' Builds a descending year list from the current year down to 2023, with each entry prefixed
    ''' by "|". The result starts with a separator, as in "|N|N-1|...|2023". If the current year
    ''' were below 2023, the loop would not run and the list would stay empty.
    ''' </summary>
    Public Sub ApG37x1ZEuHe3re6m(ByVal e As Foxtable.ControlEventArgs)

        Dim xingDqYear As Integer
        Dim xingnowYear As Integer
        Dim xingYearStr As String

        '当前年份
        xingnowYear = Now.Year

        xingYearStr = ""

        '构造年份下拉
        For xingDqYear = Now.Year To 2023 Step -1
            xingYearStr = xingYearStr & "|" & xingDqYear
        Next

        e.Sender.ComboList = xingYearStr

    End Sub

    Public Sub AdwtF3pgoTwmPf2t7(ByVal e As Foxtable.ControlEventArgs)

        Dim xingBuild As GroupTableBuilder

        ' Groups the form's first data table into a new summary table named 销量统计表, keyed on ten
        ' columns with five summed quantity columns.
        xingBuild = New GroupTableBuilder("销量统计表", DataTables(e.Form.Name & "_Table1"))

        xingBuild.Groups.AddDef("终端医院")
        xingBuild.Groups.AddDef("终端科室")
        xingBuild.Groups.AddDef("库存点名称")
        xingBuild.Groups.AddDef("年")
        xingBuild.Groups.AddDef("月")
        xingBuild.Groups.AddDef("报销人")
        xingBuild.Groups.AddDef("报销人工号")
        xingBuild.Groups.AddDef("hospitalId")
        xingBuild.Groups.AddDef("officeId")
        xingBuild.Groups.AddDef("storageId")

        xingBuild.Totals.AddDef("纯销1号", False)
        xingBuild.Totals.AddDef("纯销2号", False)
        xingBuild.Totals.AddDef("纯销3号", False)
        xingBuild.Totals.AddDef("纯销4号", False)
        xingBuild.Totals.AddDef("纯销5号", False)

        ' Only rows whose match-result column equals the given value enter the grouping.
        xingBuild.Filter = "匹配结果 = '匹配成功'"

        ' Build must run before the binding below, so the named table handed to the second grid
        ' already holds the grouped result.
        xingBuild.Build()

        '设置grid绑定数据
        Tables(e.Form.Name & "_Table2").DataSource = DataTables("销量统计表")


    End Sub

    ''' <summary>
    ''' Joins each row's English field name and width into one "|"-separated string for the clname
    ''' control. For rows (a, 80) and (b, 100) it gives "a|80|b|100|", with a trailing separator.
    ''' The unassigned string acts as empty in the first concatenation.
    ''' </summary>
    Public Sub AjiSvFviJdhhJRx5S(ByVal e As Foxtable.ControlEventArgs)

        Dim xingcomColTxt As String
        Dim xingTable As Table
        Dim xingRow As Row

        xingTable = Tables(e.Form.Name & "_Table1")
        For Each xingRow In xingTable.Rows

            xingcomColTxt = xingcomColTxt & xingRow("字段英文名") & "|" & xingRow("字段宽度") & "|"

        Next

        e.Form.Controls("clname").text = xingcomColTxt

    End Sub

    Public Sub AqmpaE5dQq8onp5rQ(ByVal e As Foxtable.ControlEventArgs)

        ' The shared Vars entry is set before Show, so the value is already in place when the
        ' opened form's code runs.
        Vars("窗口传递参数文本") = "全部"
        Forms("假期管理_年假管理").Show()
    End Sub

    ''' <summary>
    ''' Asks for a save path and does nothing on cancel. On OK it exports only the visible rows of
    ''' the first grid, with row numbers and cell styles, then opens the saved file through Process.
    ''' </summary>
    Public Sub ACFbtGTyHR2jZ1nbu(ByVal e As Foxtable.ControlEventArgs)

        Dim dia As New System.Windows.Forms.SaveFileDialog
        dia.Filter = "Excel文件|*.xls"
        If dia.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim flags As New Foxtable.SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dia.FileName, "Sheet1", flags)
            Dim p As New Foxtable.Process
            p.File = dia.FileName
            p.Start()
        End If

    End Sub

    ''' <summary>
    ''' Merges equal adjacent cells in the 分类 and 主题 columns. MergeSort orders rows by the same two
    ''' columns, so equal values sit next to each other and can merge.
    ''' </summary>
    Public Sub A2uyZy9kQkQ7KUhQj(ByVal e As Foxtable.FormEventArgs)

        With Tables(e.Form.Name & "_Table1")
            .MergeMode = MergeModeEnum.Always
            .MergeCols.Clear()
            .MergeCols.Add("分类")
            .MergeCols.Add("主题")
            .MergeSort = "分类,主题"
            .AllowMerge = True
        End With

        '加载上传按钮权限
        If Functions.Execute("ZMQX", "销售专用_文档_学术资料_上传") Then
            e.Form.Controls("资料上传").visible = True
        End If

    End Sub

    ''' <summary>
    ''' Marks every row of the first grid as checked.
    ''' </summary>
    Public Sub AtYruDZQY9ZECYASg(ByVal e As Foxtable.ControlEventArgs)

        Dim xingTable As Table
        Dim xingRow As Row

        xingTable = Tables(e.Form.Name & "_Table1")
        For Each xingRow In xingTable.Rows
            xingRow.Checked = True
        Next
    End Sub

    Public Sub Ar5cBP8hgUfKIJ02N(ByVal e As Foxtable.ControlEventArgs)

        Dim xingTable As Table
        Dim xingDate1 As Date

        xingTable = Tables(e.Form.Name & "_Table1")
        xingDate1 = e.Form.Controls("date1").value

        ' Keeps rows paid on the chosen day. The lower bound is inclusive and the upper bound is
        ' the next day truncated to midnight by .Date, which is exclusive.
        xingTable.Filter = "付款时间 >= '" & xingDate1 & "' And 付款时间 < '" & (xingDate1.AddDays(1)).Date & "'"
    End Sub

    Public Sub Ag5RU335S9uXXgeHT(ByVal e As Foxtable.ControlEventArgs)

        ' Puts the contact editor into add mode through the shared variable before showing it.
        Vars("学校联系人窗口状态") = "新增"
        Forms("学校档案_联系人信息编辑").Show()
    End Sub

    Public Sub AmnsHHdMC0fTxExas(ByVal e As Foxtable.ControlEventArgs)

        ' Only when the permission function allows row editing does the row move down and the
        ' current row of CurrentTable get saved; otherwise a message is shown.
        if Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") then
            Syscmd.Row.MoveDown()
            CurrentTable.Current.Save()

        else 
            MessageBox.Show("您好,您没有权限")
        End If

    End Sub

    Public Sub Ak8QrLzTXFKX47s8E(ByVal e As Foxtable.ControlEventArgs)

    Syscmd.Project.QuickExport()


    End Sub

    Public Sub AeuSI2xszOPfH9YLb(ByVal e As Foxtable.ControlEventArgs)


        ' Filters by name or employee code containing the query text. Single quotes are doubled so
        ' they stay literal inside the filter expression, so a'b becomes a''b.
        Tables(e.Form.Name & "_Table1").Filter = "   员工姓名  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  员工编号  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  "
    End Sub

    Public Sub A0dlPztkPJ3fanhpp(ByVal e As Foxtable.ControlEventArgs)

        Dim xing城市 = e.Form.Controls("ComboBox5").value
        Dim cb As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox6")
        ' Cascading list: ComboBox6 gets the 县市 values whose 省市 equals the value chosen in
        ' ComboBox5.
        cb.ComboList = DataTables("V招聘模块_行政区域").GetComboListString("县市", "省市 = '" & xing城市 & "'", "")
    End Sub

    Public Sub AM1F9Ry60Y4IpJsrW(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    ''' <summary>
    ''' Locks the sender whenever the second grid has any detail rows and shows a two-second hint;
    ''' with zero rows it is editable again.
    ''' </summary>
    Public Sub Ab9O45ViBvXXPXph2(ByVal e As Foxtable.ControlEventArgs)

        Dim xing清单 As Table
        Dim xing行数 As Integer

        xing清单 = Tables(e.Form.Name & "_table2")

        xing行数 = xing清单.Count()

        If xing行数 = 0 Then
            e.Sender.ReadOnly = BooleanEnum.False
        Else
            e.Sender.ReadOnly = BooleanEnum.True
            e.Sender.ShowToolTip("存在清单明细,已锁定", 2000)
        End If
    End Sub

    Public Sub ApZ8y5sVeMetRdGS6(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Runs the named receipt-confirmation function for each row still tagged pending. Refunded
    ''' rows and order numbers starting with "T" are skipped. Each confirmed row is reloaded and
    ''' counted, and the progress form shows the count in its title.
    ''' </summary>
    Public Sub A1QFQd8vrvuD5ePWk(ByVal e As Foxtable.ControlEventArgs)

        Dim xingTable As Table
        Dim xing起始参数 As Integer = 0
        Dim xing结束参数 As Integer = 20000
        Dim xing总数 As Integer
        Dim xingRow As Row
        Dim xing各单号 As String
        Dim xing进度条 As Foxtable.WinForm.ProgressBar
        Dim xing暂停 As String

        xingTable = Tables(e.Form.Name & "_Table1")

        xing总数 = xingTable.Rows.Count


        '打开进度条
        Forms("进度条").Open()

        xing进度条 = Forms("进度条").Controls("ProgressBar1")

        ' The bar maximum is the smaller of the cap and the row count, so it never exceeds the
        ' number of rows.
        xing进度条.Maximum = Math.Min(xing结束参数, xing总数)
        xing进度条.Minimum = 0
        xing进度条.Value = 0

        For Each xingRow In xingTable.Rows

            ' The bar advances for every row visited up to its maximum, including skipped ones, so it
            ' shows rows scanned rather than orders confirmed.
            If xing进度条.Value < xing进度条.Maximum Then xing进度条.Value = xing进度条.Value + 1

            If xingRow("receive_tag") = "待处理" Then

            Else
                Continue For
            End If

            ' The empty Then branch skips refunded orders without counting them.
            If xingRow("订单状态") = "已退款" Then

            Else
                xing各单号 = xingRow("订单号")

                If xing各单号.Substring(0, 1) = "T" Then
                    Continue For
                End If

                '先完成订单,云仓系统自动完成订单
                Functions.Execute("医易网确认收货", xing各单号)

                '刷新该行
                xingRow.DataRow.load(True)

                xing起始参数 = xing起始参数 + 1

                ' DoEvents lets the form repaint and take clicks during the loop, which is how the
                ' stop button's text can change. Sleep spaces the calls, so 100 confirmations take
                ' at least 20 seconds.
                Application.DoEvents()
                System.Threading.Thread.Sleep(200)

                ' The count is raised before this test, so the loop leaves after the 20001st
                ' confirmation.
                If xing起始参数 > xing结束参数 Then
                    Exit For
                End If


                ' The stop text is read only at multiples of 10, so a stop request takes effect at
                ' the next tenth confirmed order.
                If xing起始参数 Mod 10 = 0 Then
                    xing暂停 = e.Form.Controls("button11").text

                    If xing暂停 = "停止" Then
                        Exit For
                    End If
                End If

                Forms("进度条").Text = "进度条|" & xing起始参数

            End If

        Next

        ' Every Exit For lands here, so the progress form closes on early stops too.
        Forms("进度条").Close()
    End Sub

    Public Sub AoLut12v5eXPOKJtO(ByVal e As Foxtable.ControlEventArgs)

        ' Shows an example of the expected bank-branch format; the following handler hides it
        ' again.
        e.Sender.ShowToolTip("例:XX银行XX市分行XX支行")


    End Sub

    Public Sub AP92rLO2LxCVDsgvD(ByVal e As Foxtable.ControlEventArgs)

        e.Sender.HideToolTip()
    End Sub

    ''' <summary>
    ''' Rebuilds subtotals on the salary grid. Existing groups are cleared first so repeated runs do
    ''' not stack groups. Then two Sum groups, by 工资部门 and by 所属公司, total the same ten columns. {0}
    ''' in the caption takes each group's value.
    ''' </summary>
    Public Sub A0shLhjUlJFE2n6el(ByVal e As Foxtable.ControlEventArgs)

        Dim xing生成薪资 As Foxtable.Table = Foxtable.OO_00oOO.Tables("薪资模块_生成薪资_Table1")
        Dim xing小计组 As SubtotalGroup

        xing生成薪资.SubtotalGroups.Clear()
        xing生成薪资.GroupAboveData = True
        xing生成薪资.TreeVisible = True

        '不显示父节点中间面的行
        xing生成薪资.SpillNode = True

        xing小计组 = New Foxtable.SubtotalGroup
        xing小计组.Aggregate = Foxtable.AggregateEnum.Sum
        xing小计组.GroupOn = "工资部门"
        xing小计组.TotalOn = "记录数,基本工资,计薪天数,缺勤应扣,病假天数,病假工资,考勤罚扣,工资调整,加班工资,考核工资"
        xing小计组.Caption = "{0} 小计"
        xing生成薪资.SubtotalGroups.Add(xing小计组)

        xing小计组 = New Foxtable.SubtotalGroup
        xing小计组.Aggregate = Foxtable.AggregateEnum.Sum
        xing小计组.GroupOn = "所属公司"
        xing小计组.TotalOn = "记录数,基本工资,计薪天数,缺勤应扣,病假天数,病假工资,考勤罚扣,工资调整,加班工资,考核工资"
        xing小计组.Caption = "{0} 小计"
        xing生成薪资.SubtotalGroups.Add(xing小计组)
        xing生成薪资.Subtotal()

    End Sub

    Public Sub AXPzwPtdvAzlDLlis(ByVal e As Foxtable.FormEventArgs)

        '默认参保年月
        e.Form.Controls("belongedYear").value = Now.AddMonths(-1).Year
        ' Year and month both come from Now.AddMonths(-1), so a run in January yields month 12 of
        ' the previous year, not month 0.
        e.Form.Controls("belongedMonth").value = Now.AddMonths(-1).Month

        Dim xing社保基础数据管理 As Table

        xing社保基础数据管理 = Tables(e.Form.Name & "_Table1")

        ' Passes the grid name and a fixed source table name to the shared header-caption
        ' function.
        Functions.Execute("表头中文化函数", xing社保基础数据管理.Name, "薪资模块_社保基础数据管理_Table1")
    End Sub

    Public Sub AtiZdNzY6F70VLuU9(ByVal e As Foxtable.ControlEventArgs)

        Forms("销售模块_畅皓_从三级分销创建库存").Show()
    End Sub

    Public Sub AIg4INM5qF2NaYGzZ(ByVal e As Foxtable.ControlEventArgs)

        ' The always-true load filter makes Load fetch every row of the table.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "1=1"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    ''' <summary>
    ''' Exports the columns checked in the list box from the exam grid to an Excel file. At least
    ''' one column must be checked. The column names go in sheet row 0, and grid row i goes to sheet
    ''' row i + 1. The file is saved to a fixed path and then opened through Process.
    ''' </summary>
    Public Sub ArQXlz6MsHfw9vb0S(ByVal e As Foxtable.ControlEventArgs)

        Dim xingBook As Foxtable.XLS.Book
        Dim xingSelect As Foxtable.WinForm.CheckedListBox = e.Form.Controls("CheckedListBox1")
        Dim xing考试统计 As Table
        Dim xing选中列 As New List(Of String)
        Dim xingp As Foxtable.Process
        Dim xingSheet As Foxtable.XLS.Sheet
        Dim xing列数, xing行数, xing2 As Integer

        '获取单选列
        For xing列数 = 0 To xingSelect.Items.Count - 1

            If xingSelect.GetItemChecked(xing列数) Then
                xing选中列.Add(xingSelect.Items(xing列数))
            End If
        Next

        If xing选中列.Count = 0 Then
            MessageBox.Show("至少要选择一列", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        '获取表格
        xing考试统计 = Tables("销售员考试_Table1")

        '创建excel
        xingBook = New Foxtable.XLS.Book
        xingSheet = xingBook.Sheets(0)

        '写入表头
        For xing列数 = 0 To xing选中列.Count - 1
            xingSheet(0, xing列数).Value = xing选中列(xing列数)
        Next

        '写入数据
        For xing行数 = 0 To xing考试统计.Rows.Count - 1
            For xing2 = 0 To xing选中列.Count - 1
                xingSheet(xing行数 + 1, xing2).Value = xing考试统计.Rows(xing行数)(xing选中列(xing2))
            Next
        Next

        '写入文件
        xingBook.Save("d:\直销系统_考试统计表.xls")

        xingp = New Foxtable.Process
        xingp.File = "d:\直销系统_考试统计表.xls"

        xingp.Start()

    End Sub

End Module
