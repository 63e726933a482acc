' Event handlers for Foxtable forms. Each Sub receives event arguments and works through the
' global Tables, DataTables, Forms and Functions collections. The handlers reload data with a
' LoadFilter, narrow loaded rows with Filter and Sort, export or print grids, copy the current row
' of one table into popup controls, and gate actions behind a permission function. They share no
' module state, and most find their grid as the form name plus "_Table1". Option Compare Text
' makes string comparisons such as the "全部" check case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Controls
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO

Partial Public Module UserCode
    '直销模块 办事处管理 点击节点后 加载右边表单
    Public Sub AIg8u8NjOp75fJwYv(ByVal e As Foxtable.TreeViewEventArgs)
        ' Level 0 nodes filter on 省区, except the "全部" node, which clears the filter and loads
        ' every row. Level 1 nodes filter on 地区. Nodes at deeper levels change nothing.
        Select Case e.Node.Level
            Case 0
                If CType(e.Node, CustomTreeNodeProperty).Text = "全部" Then
                    DataTables("直销系统_办事处管理").LoadFilter = ""
                    DataTables("直销系统_办事处管理").Load()
                Else
                    ' Quotes in the node text are doubled, so a text like O'Ma becomes 省区='O''Ma'
                    ' and stays one valid SQL literal.
                    DataTables("直销系统_办事处管理").LoadFilter = " 省区='" + CType(e.Node, CustomTreeNodeProperty).Text.Replace("'", "''") + "' "
                    DataTables("直销系统_办事处管理").Load()
                End If
            Case 1
                DataTables("直销系统_办事处管理").LoadFilter = " 地区='" + CType(e.Node, CustomTreeNodeProperty).Text.Replace("'", "''") + "' "
                DataTables("直销系统_办事处管理").Load()
        End Select
    End Sub
    '直销模块_固定资产管理_未导入清单_行编辑_单击
    Public Sub AXiOSZVtsUfXmYg1j(ByVal e As Foxtable.ControlEventArgs)
    End Sub
    Public Sub AGp4tgxBu0Ddvy8Tk(ByVal e As Foxtable.ControlEventArgs)
        Forms("固定资产管理_未导入清单").Show()
    End Sub
    Public Sub AkN02jLR64RqHOO4Q(ByVal e As Foxtable.ControlEventArgs)
        ' The button caption is rebuilt from the current y and m texts, with 年 and 月 placed
        ' between them.
        e.Form.Controls("button4").text = "导入" & e.Form.Controls("y").text & "年" & e.Form.Controls("m").text & "月的直供数据到流向中"
    End Sub
    '商务模块_流向管理_直销系统_医院进销存回写 年下拉
    Public Sub AmsIMYa7kXJAfXcik(ByVal e As Foxtable.ControlEventArgs)
        ' Passes 2019 to the shared function, and the returned string becomes the year dropdown
        ' list.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2019)
    End Sub
    Public Sub A4TNZBbgr9cKdbhs1(ByVal e As Foxtable.ControlEventArgs)
        '商务模块_数据录入_指标修改_商业公司历史进出存 到处按钮
        Dim flags As New SaveExcelFlags()
        flags.RowNumber = True
        flags.CellStyle = True
        Dim fd As New SaveFileDialog
        fd.Filter = "Excel文件|*.xls"
        If fd.ShowDialog = DialogResult.OK Then
            ' Exports every row of the table with row numbers and cell styles, because VisibleOnly
            ' is not set here, unlike the export further down.
            Tables("商务模块_流向管理_商业公司历史进出存_Table1").SaveExcel(fd.FileName, "商业公司进出存", flags)
        End If
    End Sub
    '商务模块_指标管理_城市字典 根据选择的城市 加载右边省份
    Public Sub AlVk6UExDeIMzYKjV(ByVal e As Foxtable.TreeViewEventArgs)
        ' The node Name must hold an integer, since CInt throws on non-numeric text. The id is
        ' then appended unquoted as a numeric comparison.
        Dim id As Integer = CInt(CType(e.Node, CustomTreeNodeProperty).Name)
        Dim t = Tables(e.Form.Name + "_Table1")
        t.DataTable.LoadFilter = "sSiteId =" & id
        t.DataTable.Load()
    End Sub
    '行政模块_考勤管理_纯销填报
    Public Sub A5UV7KpZZj7G2KzMi(ByVal e As Foxtable.FormEventArgs)
        ' Builds an in-memory table so that Table3 can be bound to it and edited, with 姓名
        ' read-only.
        Dim builder As New DataTableBuilder("纯销填报临时表")
        '通过Add方法,逐一添加数据列的定义,可以代替Build中逗号隔开的定义串
        '参数1是字段名称,参数2是字段类型,参数3是字段长度(可选参数,省略表示用默认长度)
        builder.AddDef("姓名", GetType(System.String), 32)
        builder.AddDef("纯销1号", GetType(Integer))
        builder.AddDef("纯销2号", GetType(Integer))
        builder.AddDef("纯销3号", GetType(Integer))
        builder.AddDef("纯销4号", GetType(Integer))
        builder.AddDef("纯销5号", GetType(Integer))
        builder.AddDef("打款时间", GetType(Date))
        builder.AddDef("备注", GetType(System.String), 255)
        builder.Build(False) '创建数据表
        Tables(e.Form.Name + "_Table3").DataSource = builder.BuildDataSource() '创建表格数据源
        Tables(e.Form.Name + "_Table3").AllowEdit = True
        Tables(e.Form.Name + "_Table3").Cols("姓名").AllowEdit = False
    End Sub
    '内勤模块_办事处管理
    Public Sub AFCvmPAIT4qH4tJ5S(ByVal e As Foxtable.ControlEventArgs)
        ' Filters the loaded rows in memory by a substring of 负责内勤. Empty search text gives like
        ' '%%', which matches every non-null value.
        Tables("内勤模块_办事处管理_Table1").Filter = "  负责内勤  like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%'  "
    End Sub
    '人力模块_招聘管理_V招聘3号_招聘人才库_弹窗
    Public Sub AAVB4K9sHoX9sa7NA(ByVal e As Foxtable.FormEventArgs)
        ' On a Save close, OK discards the pending edits of the current row through Reject. Cancel
        ' sets e.Cancel, so the form stays open.
        If e.CloseMode = DialogCloseMode.Save Then
            Dim result As DialogResult = MessageBox.Show("是否确认不保存数据关闭?", "确认", MessageBoxButtons.OKCancel)
            If result = DialogResult.OK Then
                Tables("V招聘模块_招聘人才库").Current.Reject()
            Else
                e.Cancel = True
            End If
        End If
    End Sub
    Public Sub AAyBQ4xRcu5tmEfKS(ByVal e As Foxtable.ControlEventArgs)
        ' Only the length is checked, so any 11 characters pass. On failure, focus returns to the
        ' phone field.
        If e.Form.Controls("通讯电话").text.length <> 11 Then
            MessageBox.Show("请输入正确的通讯电话,此项必填")
            e.Form.Controls("通讯电话").Select()
        End If
    End Sub
    '事业线模块_项目管理_客户项目上报统计表 导出到Excel
    Public Sub Abll3KBSKJyxB2LOQ(ByVal e As Foxtable.ControlEventArgs)
        Dim fd As New SaveFileDialog
        fd.Filter = "Excel文件|*.xls"
        If fd.ShowDialog = DialogResult.OK Then
            Dim flags As New SaveExcelFlags()
            flags.RowNumber = True
            flags.CellStyle = True
            ' VisibleOnly limits the export to rows and columns currently shown. The Process that
            ' follows opens the saved file with its associated program.
            flags.VisibleOnly = True
            Tables(e.Form.Name + "_Table1").SaveExcel(fd.FileName, "销量计划数统计", flags)
            Dim p As New Foxtable.Process
            p.File = fd.FileName
            p.Start()
        End If
    End Sub
    Public Sub AeoD666Ty8rVjy5wQ(ByVal e As Foxtable.ControlEventArgs)
        ' Reuses button3's click handler instead of duplicating its logic.
        e.Form.Controls("button3").performClick()
    End Sub
    '行政模块_申购管理_物品申购 物品名称的下拉
    Public Sub Ai72fjLaoF0MabrFp(ByVal e As Foxtable.ControlEventArgs)
        Dim table = Tables(e.Form.Name + "_Table1")

        ' "全部|" is prepended so users can pick an all-items entry ahead of the distinct tName
        ' values.
        e.Sender.ComboList = "全部|" & table.DataTable.GetComboListString("tName")
    End Sub
    Public Sub AVflkbpWJyQwdQSgX(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_业务员OA所属公司配置列表").Show()
    End Sub
    Public Sub Ac0l3HuU9jesFC4M8(ByVal e As Foxtable.ControlEventArgs)
        '行政模块_MAC地址绑定 新增按钮 权限控制
        If Functions.Execute("ZMQX", "系统_权限控制_协作系统开通_MAC地址绑定") Then
            Forms("MAC地址绑定").Open()
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If
    End Sub
    '行政模块_MAC地址绑定 行点击-岗位类别=空
    Public Sub An5vH3pqlKSzEqjop(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            ' Guards against having no current row. Otherwise 岗位类别 is cleared and saved at once,
            ' without a separate save step.
            If Tables(e.Form.Name + "_Table1").Current Is Nothing Then Exit Sub
            Tables(e.Form.Name + "_Table1").Current("岗位类别") = ""
            Tables(e.Form.Name + "_Table1").Current.Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If

    End Sub
    '销售协调_市场_回款GO_销售区域分析表 鼠标移入显示提示
    Public Sub A5TuFgVs9XyjERXUa(ByVal e As Foxtable.ControlEventArgs)
        ' Shows the tooltip for 1500 milliseconds.
        e.Sender.ShowToolTip("该数据自动计算,为当年计划数同比上年预估数增长率", 1500)
    End Sub
    '人力模块_晚宴管理_院外活动 新增
    Public Sub AL975kGEqkEkaQMSk(ByVal e As Foxtable.FormEventArgs)
        Tables("销售模块_院外活动").AddNew()
    End Sub

    Public Sub ACD0Y2M2V0n8UAzzS(ByVal e As Foxtable.ControlEventArgs)
        ' Shows only rows with type=0, newest 创建日期 first.
        Tables(e.Form.Name + "_Table1").Filter = "type=0"
        Tables(e.Form.Name + "_Table1").Sort = "创建日期 desc"
    End Sub
    '行政模块_费用管理_报销模板_医药费_弹窗
    Public Sub AI4FxNaRwJSAwKcq3(ByVal e As Foxtable.FormEventArgs)
        ' Copies seven fields from the template table's current row, so that table must have a
        ' current row when this popup loads.
        e.Form.Controls("省份").text = Tables("G销售协调_W费用管理_模板管理_Table1").Current("省份")
        e.Form.Controls("医院").text = Tables("G销售协调_W费用管理_模板管理_Table1").Current("医院")
        e.Form.Controls("类别").text = Tables("G销售协调_W费用管理_模板管理_Table1").Current("类别")
        e.Form.Controls("金额").text = Tables("G销售协调_W费用管理_模板管理_Table1").Current("金额")
        e.Form.Controls("性质").text = Tables("G销售协调_W费用管理_模板管理_Table1").Current("性质")
        e.Form.Controls("科室").text = Tables("G销售协调_W费用管理_模板管理_Table1").Current("科室")
        e.Form.Controls("备注").text = Tables("G销售协调_W费用管理_模板管理_Table1").Current("备注")

    End Sub
    '行政模块_资产管理_资产转仓 把勾选的资产设置到所选位置
    Public Sub AEME3vxU67cfbKk2H(ByVal e As Foxtable.ControlEventArgs)
        ' A positionId of 0 means no location has been chosen yet, so nothing is changed.
        If e.Form.Controls("positionId").value = 0 Then
            MsgBox("请先选择位置")
            Exit Sub
        End If
        Dim table = Tables(e.Form.Name + "_table1")


        ' Every checked row gets the chosen cLocationId. No Save is called here, so the changes
        ' stay pending in the table.
        Dim rows = table.GetCheckedRows()
        For Each row In rows
            row("cLocationId") = e.Form.Controls("positionId").value
        Next

    End Sub
    '采购管理_物资档案管理 搜索按钮
    Public Sub ABJGQknAhvopSGz2I(ByVal e As Foxtable.ControlEventArgs)
        Dim content As String = e.Form.Controls("textbox1").text.trim
        Dim filter As New List(Of String)
        If content <> "" Then
            ' For text abc, the filter becomes (matchName like '%abc%' Or province like '%abc%' Or
            ' city like '%abc%').
            Dim aryField = {"matchName", "province", "city"}
            Dim temp As New List(Of String)
            For Each s In aryField
                temp.Add(s & " like '%" & content.Replace("'", "''") & "%'")
            Next
            filter.Add("(" + String.Join(" Or ", temp.ToArray) + ")")
        End If

        Dim status As String = e.Form.Controls("status").text
        If status <> "" Then
            ' A multi-value status such as a,b becomes status in ('a','b').
            filter.Add("status in ('" + status.Replace(",", "','") + "')")
        End If
        ' The parts are joined with and. With no search text and no status, the filter is empty
        ' and all loaded rows show.
        Tables(e.Form.Name + "_Table1").Filter = String.Join(" and ", filter.ToArray)
    End Sub
    '销售协调_市场_阿胶攻坚战-2月部署表 单击鼠标
    Public Sub AQ9sRAL7S8u0MbyL7(ByVal e As Foxtable.ControlMouseEventArgs)
    End Sub
    Public Sub AjXkQUqIhGWlQo6J5(ByVal e As Foxtable.ControlEventArgs)
        ' Clears the load condition and reloads every row from the source.
        Tables("商务模块_畅点领料_table1").datatable.loadfilter = ""
        Tables("商务模块_畅点领料_table1").datatable.Load()
    End Sub
    '秘书部 备忘事件
    Public Sub AD7tx71iVzfLVJefg(ByVal e As Foxtable.FormEventArgs)
        Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = "id is not null"
        Tables(e.Form.Name + "_Table1").DataTable.load()
        ' Registers the 超时 user style with red and black colors, for use when rows are drawn.
        Tables(e.Form.Name + "_Table1").DataTable.AddUserStyle("超时", System.Drawing.Color.Red, System.Drawing.Color.Black)
        Dim sourceFields = {"status", "remarksTime", "schoolName", "createTime", "createStaffName", "updateTime", "updateStaffName", "remarks"}
        Dim captions = {"状态", "备忘日期", "学校名称", "创建时间", "创建人", "更新时间", "更新人", "内容"}
        Dim cols = Tables(e.Form.Name + "_Table1")
        ' The two arrays are parallel: the same index pairs a field with its caption, and both
        ' hold eight entries.
        For i = 0 To sourceFields.Length - 1
            cols.Cols(sourceFields(i)).Caption = captions(i)
        Next
        cols.DataTable.BuildHeader()
        ' Hides rows already marked 已处理 and lists the rest by remarksTime, earliest first.
        cols.Filter = "status <> '已处理'"
        cols.Sort = "remarksTime asc"
    End Sub
    Public Sub AHHdnTQgQZbNc5QXX(ByVal e As Foxtable.ControlEventArgs)
        Dim 条件 As String = e.Form.Controls("查询1").text.trim
        If 条件 = "" Then
            MsgBox("未输入内容")
        Else
            ' The condition uses the aliases a, b and c, so it depends on the table's load query
            ' defining them. It keeps undeleted rows whose 架构 contains the quote-escaped text.
            Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = " a.beDel = 0 and b.beDel = 0 and  c.架构  Like '%" + 条件.Replace("'", "''") + "%'  "
            Tables(e.Form.Name + "_Table1").DataTable.Load

        End If
    End Sub
    '考勤表 打印
    Public Sub ApX1Xs0tZLaEQAfOY(ByVal e As Foxtable.ControlEventArgs)
        Dim 年, 月 As String
        年 = e.Form.Controls("y").Text
        月 = e.Form.Controls("m").Text
        ' The title is built from the y and m texts, and the subtitle from the current 员工姓名 of
        ' Table1, which must therefore have a current row.
        Dim printinfo = Tables(e.Form.Name + "_Table2").PrintInfo

        printinfo.Title = 年 + "年" + 月 + "月考勤表"
        printinfo.SubTitle = "考勤主管:" & Tables(e.Form.Name + "_Table1").Current("员工姓名")
        printinfo.LandScape = True
        printinfo.PaperKind = PaperKind.A4
        printinfo.FitIntoPage = True
        printinfo = Nothing

        Tables(e.Form.Name + "_Table2").Print(True, True)


    End Sub
    '行政模块_表单申请 -SU员工账号开通申请 考勤打印 姓名编号mac地址 赋值到弹窗表单
    Public Sub AcetVTjbCjBO6ow0q(ByVal e As Foxtable.FormEventArgs)
        ' Fills the popup from the current row of the account-opening table, so that row must be
        ' selected before the form loads.
        e.Form.Controls("员工编号").text = Tables("行政模块_协作系统开通_table1").Current("员工编号")
        e.Form.Controls("员工姓名").text = Tables("行政模块_协作系统开通_table1").Current("员工姓名")
        e.Form.Controls("MAC").text = Tables("行政模块_协作系统开通_table1").Current("MAC")
    End Sub
End Module
