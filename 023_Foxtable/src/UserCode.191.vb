' Event handlers for Foxtable forms, each tied to a form load, a button click or a tree selection.
' Most of them act on a grid named after the form plus a suffix such as "_Table1". Values are
' handed to other forms through the shared Vars dictionary, so they are set before Show or Open is
' called. Other handlers load rows by setting LoadFilter and LoadOrder before Load, build subtotal
' trees, export the visible rows to Excel, or import a CSV file into new grid columns. Option
' Compare Text makes = and <> string comparisons in this module case-insensitive.
Option Compare Text
Imports System.Data.OleDb
Imports System.IO
Imports System.Math
Imports System.Text
Imports C1.C1Excel
Imports Foxtable
Imports Foxtable.Sheet
Imports Foxtable.Web
Imports Foxtable.WinForm
Imports CYS.PDFDictionary
Imports PDFView
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Foxtable.Database

Partial Public Module UserCode

    Public Sub Ay6A4XcdJCwi8haxD(ByVal e As Foxtable.FormEventArgs) '窗口加载
        ' The number comes from Vars, so the caller must store it before this form loads; for 5
        ' the filter reads "a.salesId =5".
        Dim s As Integer = Vars("窗口传递参数数字")
        Dim table = Tables(e.Form.Name & "_Table1")
        table.DataTable.LoadFilter = "a.salesId =" & s
        ' LoadFilter must be set before Load, because Load fetches only the rows that match it.
        table.DataTable.Load()
        Functions.Execute("表头中文化函数", table.Name)

    End Sub

    Public Sub A9KJtSUZMzao1oWhr(ByVal e As Foxtable.ControlEventArgs) '汇总
        Dim gs As SubtotalGroup
        Dim t As Foxtable.Table
        t = Tables(e.Form.Name & "_Table1")
        ' Existing groups are cleared first, so repeated clicks rebuild the tree instead of
        ' stacking more groups.
        t.SubtotalGroups.Clear()

        t.GroupAboveData = True
        t.TreeVisible = True '让树型结构可见
        t.SpillNode = True '展开子节点
        '按小个人合计
        gs = New SubtotalGroup
        ' Both groups sum the same five columns, first split on belongedCompany and then on
        ' AF_type; the group value fills {0} in the caption.
        gs.Aggregate = AggregateEnum.Sum '汇总
        gs.GroupOn = "belongedCompany"  '分组列
        gs.TotalOn = "recordNum,AF_basic,AF_company,AF_person,AF_total" '汇总列
        gs.Caption = "{0} 小计"
        t.GroupAboveData = True
        t.SubtotalGroups.Add(gs)
        '按大个人合计
        gs = New SubtotalGroup
        gs.Aggregate = AggregateEnum.Sum '汇总
        gs.GroupOn = "AF_type"  '分组列
        gs.TotalOn = "recordNum,AF_basic,AF_company,AF_person,AF_total" '汇总列
        gs.Caption = "{0} 小计"
        t.GroupAboveData = True
        t.SubtotalGroups.Add(gs)

        ' Subtotal() builds the tree only after both groups are in SubtotalGroups.
        t.Subtotal()

    End Sub

    Public Sub AsKEvBmNulBbhDNAZ(ByVal e As Foxtable.ControlEventArgs) '通用模块_数据导入
        ' The target table name is put in Vars before the import form opens.
        Vars("通用模块_数据导入_表名") = "商务模块_公司发货数据_临时表"
        Forms("通用模块_数据导入").Open()
        ' e.Sender.name looks up the clicked control itself, so the image changes on whichever
        ' button raised the event.
        e.Form.Controls(e.Sender.name).image = GetImage("select.png")
    End Sub

    Public Sub AcFdjyhnL22iepBtR(ByVal e As Foxtable.ControlEventArgs) '按员工编号编号排序
        ' 员工编号 is sorted as a column value, so the order follows that column's type.
        Tables(e.Form.Name & "_Table1").Sort = "员工编号 asc"
    End Sub

    Public Sub Asl303sEtd2QYQXcw(ByVal e As Foxtable.ControlEventArgs) '重置
        e.Form.Controls("page").Value = 1
    End Sub

    Public Sub ASEfYEG86UIFJVXPy(ByVal e As Foxtable.ControlEventArgs) '表头中人员
        ' The header string pairs each column with a width (员工编号 at 100, 员工姓名 at 100), and the
        ' condition limits the list to employed staff.
        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递人员字段条件") = "雇佣状态='在职' "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        ' The selected person's 员工编号 goes into the calling form's submitStaffId control, found
        ' through the form name stored above.
        Vars("通用模块_传递数据来源字段") = "员工编号"
        Vars("通用模块_传递控件接收字段") = "submitStaffId"
        Forms("通用模块_人员信息_全自定义查询").Show()

    End Sub

    Public Sub ACl6Kw82DQvqfpzEp(ByVal e As Foxtable.ControlEventArgs) '导出评估
        Forms("代表管理_导出人员评估").Show()
    End Sub

    Public Sub A8LANFZlvQe2odiWS(ByVal e As Foxtable.ControlEventArgs) '上一个tab页
        ' Clicking button9 in code reuses its handler, so both buttons share one path.
        e.Form.Controls("button9").performClick()
    End Sub

    Public Sub AGcSXmrIUXyPEVn74(ByVal e As Foxtable.TreeViewEventArgs) '树型目录选择事件
        Dim table = Tables(e.Form.Name & "_Table1")
        Dim columns() As String = {"province", "city", "fullname"}
        ' The node level picks the column: 0 is province, 1 is city and 2 is fullname. A node at
        ' level 1 with city X gives "city = 'X'". The array has three entries, so the tree may be
        ' at most three levels deep.
        If e.Node.Level < 2 Then
            table.Filter = columns(e.Node.Level) & " = '" & e.Node.DataRow.Item(columns(e.Node.Level)) & "'"
        Else
            ' At the third level the match is partial, so any fullname containing the node's value
            ' is kept.
            table.Filter = columns(e.Node.Level) & " like '%" & e.Node.DataRow.Item(columns(e.Node.Level)) & "%'"
        End If
    End Sub

    Public Sub AVDMGb6dVkUk6dgcm(ByVal e As Foxtable.ControlEventArgs) '导出薪资数据
        ' The permission check runs before the save dialog, so a user without the right never sees
        ' it.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") = False Then
            MsgBox("你没有权限")
            Exit Sub
        End If
        Dim dlg As New System.Windows.Forms.SaveFileDialog()
        Dim a As Foxtable.SaveExcelFlags
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            a = New Foxtable.SaveExcelFlags()
            ' VisibleOnly exports only what the grid currently shows, so the active Filter and
            ' hidden columns carry into the file.
            a.RowNumber = True
            a.CellStyle = True
            a.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "薪资数据", a)
            'After export the data,start the file.
            Dim p As New Foxtable.Process
            p.File = dlg.FileName
            p.Start()
        End If
    End Sub

    Public Sub ASZC3I44OP7Cxa0ds(ByVal e As Foxtable.ControlEventArgs) '多个条件查询
        Dim s As String
        s = e.Sender.text
        Dim sql As String
        For Each col As String In New String() {"sAssetName"}
            ' sql starts as Nothing, which &= treats as empty, so each column adds " or col like
            ' '%text%'". Quotes in the text are doubled.
            sql &= " or " & col & " like '%" & s.Replace("'", "''") & "%'"
        Next
        ' The Trim calls strip the first " or". For text ab, "or sAssetName like '%ab%'" becomes
        ' "r sAssetName…" and then " sAssetName like '%ab%'". The closing "%'" ends in neither o
        ' nor r, so the end of the string is untouched.
        sql = sql.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = sql
    End Sub

    Public Sub AV2KeanWObfskfpnQ(ByVal e As Foxtable.ControlEventArgs) '导入下属数据
        ' button6's handler runs before the file is read, even if the dialog is then cancelled.
        e.Form.Controls("button6").performClick()
        Dim OFD As New System.Windows.Forms.OpenFileDialog
        Dim filePath As String
        Dim body As String
        Dim lines() As String
        Dim dataArr() As String
        Dim colDict As Dictionary(Of Integer, String)
        OFD.Filter = "csv文件|*.csv"
        If OFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            filePath = OFD.FileName
        Else
            Exit Sub
        End If
        Dim table = Tables(e.Form.Name & "_Table1")
        Dim i, j As Integer
        Dim row As Foxtable.Row
        ' Drops every "=" here and CsvLineFields drops the quotes, so cells saved as ="00123" arrive
        ' as 00123. The file is read with the system default code page, and the outer Trim keeps a
        ' trailing newline from adding an empty last row.
        body = Foxtable.FileSys.ReadAllText(filePath, System.Text.Encoding.Default).Replace("=", "").Trim
        lines = body.Split(Chr(10))
        colDict = New Dictionary(Of Integer, String)
        i = 0
        '添加导入列
        table.DataTable.DataCols.Add("导入结果", GetType(String), 50)
        For Each col As String In CsvLineFields(lines(0))
            table.DataTable.DataCols.Add(col.Trim, GetType(String), 200)
            ' colDict maps field position to column name; the header "a,b" gives {0:"a", 1:"b"}.
            colDict.Add(i, col.Trim)
            i += 1
        Next
        ' One row is added per data line. Line j then fills row j-1, which matches the new rows
        ' only when the table starts empty.
        table.AddNew(lines.Length - 1)
        For j = 1 To lines.Length - 1
            row = table.Rows(j - 1)
            ' A comma inside quotes stays in its value. Each line needs at least as many fields as
            ' the header, or dataArr(key) throws.
            dataArr = CsvLineFields(lines(j).Trim)
            For Each key As Integer In colDict.Keys
                row(colDict(key)) = dataArr(key)
            Next
        Next
        e.Form.Controls("当前数据").text = "主表"
    End Sub

    Public Sub AHhwRSBGnWL7cjrDe(ByVal e As Foxtable.ControlEventArgs) '寄送三方邮件模板编辑
        ' The template name goes through Vars only after the permission check passes.
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") = True Then
            Vars("窗口传递参数文本") = "寄送三方邮件模板"
            Forms("通用邮件模板新").Show()
        Else
            System.Windows.Forms.MessageBox.Show("您没有权限")
        End If
    End Sub

    Public Sub Ay1uisJfGSnVa2yaQ(ByVal e As Foxtable.ControlEventArgs) '重置
        e.Form.Controls("city").text = ""
    End Sub

    Public Sub AScFuLzmqly09BtJp(ByVal e As Foxtable.FormEventArgs) '窗口加载
        ' The load handler clicks 刷新, so the first load and a manual refresh run the same code.
        e.Form.Controls("刷新").PerformClick()
    End Sub

    Public Sub ADTV2DLnXkHg6F5JH(ByVal e As Foxtable.ControlEventArgs) '多选删除节点
        Dim t As Foxtable.WinForm.TreeView
        Dim ctn As Foxtable.WinForm.TreeNode
        t = e.Form.Controls("treeView1")
        ctn = t.SelectedNode
        ' With no node selected, nothing changes; otherwise only the selected node's icon is
        ' replaced.
        If ctn Is Nothing Then Exit Sub

        ctn.IconFile = "floor.png"

    End Sub

    Public Sub AnQRnNhwg62Tl4XOI(ByVal e As Foxtable.ControlEventArgs) '撤销
        If Tables("招聘培训_简历库").Current IsNot Nothing Then
            ' Reject discards the unsaved edits of the current résumé row before the form closes;
            ' the form closes in both branches.
            Tables("招聘培训_简历库").Current.Reject()
            e.Form.Close()
        Else
            e.Form.Close()
        End If
    End Sub

    Public Sub A8lEcY6pNPs2C2vQi(ByVal e As Foxtable.ControlEventArgs) '编辑
        ' Every other action button is disabled while editing, which leaves 退出编辑模式 as the only way
        ' out.
        Tables(e.Form.Name & "_Table1").AllowEdit = True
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

    Public Sub AZjwQtYUOaJKFYAsj(ByVal e As Foxtable.ControlEventArgs) '刷新下属待审计划表格
        ' The Vars value is pasted verbatim inside In (...), so it must already be a valid SQL
        ' value list.
        If Vars("直接下属工号数组") <> "" Then
            Tables(e.Form.Name & "_下属待审计划").DataTable.LoadFilter = " [代表工号] In (" & Vars("直接下属工号数组") & ")  and  审核状态 ='待审'    "
            Tables(e.Form.Name & "_下属待审计划").DataTable.LoadOrder = "工作周 desc "
            Tables(e.Form.Name & "_下属待审计划").DataTable.Load()
        Else
            ' With no subordinates the In list would be empty. A _Identify is null filter is
            ' loaded instead, so the grid still reloads with the same order.
            Tables(e.Form.Name & "_下属待审计划").DataTable.LoadFilter = " _Identify is null"
            Tables(e.Form.Name & "_下属待审计划").DataTable.LoadOrder = "工作周 desc "
            Tables(e.Form.Name & "_下属待审计划").DataTable.Load()
        End If
    End Sub

    Public Sub Az8D5QPE8BzuVHiuR(ByVal e As Foxtable.ControlEventArgs) '生成每月考勤

    End Sub

    Public Sub AibCYcrXvuNusyAQ1(ByVal e As Foxtable.ControlEventArgs) '选择库存
        Forms("销售模块_从三级分销创建库存").Show()
    End Sub

    Public Sub AlRjgQkYMwiT1SoUP(ByVal e As Foxtable.ControlEventArgs) '个人账查询
        ' button1's handler runs first, and the day subtotal is then built on its result.
        e.Form.Controls("button1").performClick()
        Dim gs As SubtotalGroup
        Dim t As Foxtable.Table
        t = Tables(e.Form.Name & "_Table1")
        t.GroupAboveData = True
        t.TreeVisible = True '让树型结构可见
        t.SpillNode = True '展开子节点

        gs = New SubtotalGroup
        gs.Aggregate = AggregateEnum.Sum '汇总
        gs.GroupOn = "transTime"  '分组列
        gs.TotalOn = "amount" '汇总列
        ' DateGroup Day groups transTime by calendar day, and {0} receives that day in the
        ' caption.
        gs.DateGroup = DateGroupEnum.Day

        gs.Caption = "{0}号 小计"
        With t
            .TreeVisible = True
            ' Clearing inside the With block keeps only this one group in the tree on every click.
            .SubtotalGroups.Clear()
            .SubtotalGroups.Add(gs)
            .Subtotal()
        End With
    End Sub

    Public Sub AjLoQPRZ104h4vImJ(ByVal e As Foxtable.ControlEventArgs) '重新加载所有在职的员工
        ' The load keeps only employed staff whose 职员身份 is 销售, ordered by hiring date from
        ' earliest.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 雇佣状态  = '在职' and 职员身份='销售' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 到职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub At86jXv9yeMEd9SYf(ByVal e As Foxtable.ControlEventArgs) '编辑
        ' All seven detail fields are unlocked together; the edit button then disables itself, and
        ' button2 and the upload button become available.
        e.Form.Controls("typeName").ReadOnly = BooleanEnum.False
        e.Form.Controls("remarks").ReadOnly = BooleanEnum.False
        e.Form.Controls("alias").ReadOnly = BooleanEnum.False
        e.Form.Controls("physicalType").ReadOnly = BooleanEnum.False
        e.Form.Controls("specialType").ReadOnly = BooleanEnum.False
        e.Form.Controls("temperatureType").ReadOnly = BooleanEnum.False
        e.Form.Controls("CAS").ReadOnly = BooleanEnum.False

        e.Sender.Enabled = False
        e.Form.Controls("button2").enabled = True
        e.Form.Controls("上传图片").Visible = True
    End Sub

    Public Sub AL2AjnYXhrHApT5lu(ByVal e As Foxtable.ControlEventArgs) '分配 设置 分配状态
        ' Current must not be Nothing here. The status is written and then saved at once, without
        ' waiting for a later save.
        Tables(e.Form.Name & "_Table4").Current("分配状态") = "已分配"

        Tables(e.Form.Name & "_Table4").Current.Save()
    End Sub

    Public Sub AZCQrXGPue6Y6bWhC(ByVal e As Foxtable.ControlEventArgs) '源表头 一线负责人
        Vars("通用模块_传递窗口名称") = e.Form.Name
        ' Source fields and receiving controls pair by position: 员工姓名 goes to sFirstDutyName and
        ' 员工编号 to sFirstDutyStaffId.
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Vars("通用模块_传递控件接收字段") = "sFirstDutyName|sFirstDutyStaffId"
        Forms("通用模块_人员信息_快速查询").Show()

    End Sub

    Public Sub ABir6crOKb5v1358Q(ByVal e As Foxtable.ControlEventArgs) '按钮
        Forms("内勤模块_费用计算_纯销管理").Show()
    End Sub

    Public Sub ALjLLGVLUtPKRVVy5(ByVal e As Foxtable.ControlEventArgs) '显示所有人
        ' An empty Filter shows every row, which are then grouped by sorting on 在职状态.
        Tables(e.Form.Name & "_Table2").Filter = ""
        Tables(e.Form.Name & "_Table2").Sort = "在职状态"
    End Sub

    Public Sub A799QNLJFRhLZjMy5(ByVal e As Foxtable.ControlEventArgs) '查看 考勤主管的考勤信息
        ' The Nothing check comes before reading resourceId, because Current is empty when no row
        ' is selected.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("未选中要查看的考勤主管")
            Exit Sub
        End If
        MsgBox(Functions.Execute("查询记录", Tables(e.Form.Name & "_Table1").Current("resourceId")))
    End Sub

    Public Sub AyTkz3FkVoCVkkTnM(ByVal e As Foxtable.ControlEventArgs) '选择
        Functions.Execute("打开窗口通用方法", "仓库管理_设置我的常用仓库", 1)
    End Sub

    Public Sub AuVH8fEndsVVgWPdJ(ByVal e As Foxtable.ControlEventArgs)
        ' The handler exits when no row is current or the row is already last. With 5 rows and
        ' Position 2, Move(3) swaps it one place down and Save stores the new order.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing OrElse Tables(e.Form.Name & "_Table1").Position >= Tables(e.Form.Name & "_Table1").Rows.Count - 1 Then Exit Sub
        Tables(e.Form.Name & "_Table1").Current.Move(Tables(e.Form.Name & "_Table1").Position + 1)
        Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub

    Public Sub Afdd9erE1Yxw7nrsc(ByVal e As Foxtable.ControlEventArgs) '网络邮箱管理
        Forms("网络管理邮箱管理").Show()
    End Sub

    Public Sub A7zhyWTRYcF5JwrPk(ByVal e As Foxtable.ControlEventArgs) '用人申请-增加
        Forms("个人模块_用人申请_增加").Open()
    End Sub

    Public Sub Ay5xQNAoF3ieRK25V(ByVal e As Foxtable.ControlEventArgs) '节点排序
        Dim tv As Foxtable.WinForm.TreeView
        tv = e.Form.Controls("treeview1")
        If tv.SelectedNode Is Nothing Then
            MsgBox("请先选择要进行排序的节点")
        Else
            ' The selected node is cast to CustomTreeNodeProperty to read its Name, which is
            ' passed along with the calling form's name.
            Vars("窗口传递参数文本") = CType(tv.SelectedNode, CustomTreeNodeProperty).Name
            Vars("传递窗口名称") = e.Form.Name
            Forms("固定资产管理_存放位置管理_编辑排序").Show()
        End If
    End Sub

    Public Sub AocfXVVm3sGlxMoql(ByVal e As Foxtable.ControlEventArgs) '导出Excel
        Dim dlg As New System.Windows.Forms.SaveFileDialog()

        Dim a As Foxtable.SaveExcelFlags
        dlg.Filter = "Excel文件|*.xls"
        ' This export works like the salary export but has no permission check and writes to a
        ' sheet named Sheet1.
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            a = New Foxtable.SaveExcelFlags()
            a.RowNumber = True
            a.CellStyle = True
            a.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", a)
            'After export the data,start the file.
            Dim p As New Foxtable.Process
            p.File = dlg.FileName
            p.Start()
        End If

    End Sub

    Public Sub AJPs64IqvlFDRioR3(ByVal e As Foxtable.ControlEventArgs) '销售离职流程表-按钮
        ' Even when the permission check passes, the handler only points the user to another
        ' module.
        If Functions.Execute("ZMQX", "【劳资_日常工作_销售离职流程表_劳资专员】") Then
            MsgBox("请前往人员档案模块中发送销售离职交接清单")
        Else
            MessageBox.Show("当前的操作人不是你,无权操作!")
        End If

    End Sub

    Public Sub AqqdXeHkzeePL1qpr(ByVal e As Foxtable.FormEventArgs) '进入窗口
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        ' The styles are registered by name on the DataTable, so rows can later be coloured red
        ' for 校验失败 and lime for 校验成功.
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("校验失败", Color.Red, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("校验成功", Color.Lime, Color.Black)
        ' transTime is displayed with seconds, which separates entries made within the same
        ' minute.
        Tables(e.Form.Name & "_Table1").DataTable.DataCols("transTime").SetDateTimeFormat(DateTimeFormatEnum.TimeWithSeconds)
    End Sub

End Module
