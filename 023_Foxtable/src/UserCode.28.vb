' Event handlers for Foxtable forms. Each handler works on the form that raised it: it rebuilds a
' filter and reloads data, copies rows into a grid, exports a table to Excel, or sets global Vars
' and then opens another form that reads them. The Vars must be set before Show or Open is called.
' Some handlers run other buttons' code by calling PerformClick. Option Compare Text makes string
' comparisons in this file ignore case, including the 待审核 and submitStatus checks.
Option Compare Text
Imports Foxtable

Partial Module UserCode

    '物料::e:\资料::Form2951523
    Public Sub AttRZNtG2IfT1QGDE(ByVal e As Foxtable.FormEventArgs)
        '创建一个新的临时表
        Dim dtb As New Foxtable.DataTableBuilder("临时表_资料出库")
        ' The temporary table has two columns: 物料名称, a string of up to 32 characters, and 数量, an
        ' integer. Build creates the table, and it must run before the table is bound as a data
        ' source below.
        dtb.AddDef("物料名称", GetType(String), 32)
        dtb.AddDef("数量", GetType(Integer))
        dtb.Build()
        ' Binding only works after Build, and from here on rows added to the grid go into the
        ' temporary table.
        Tables("编辑快递单_Table1").DataSource = DataTables("临时表_资料出库")

        '创建一个下拉框类型的DataMap
        Dim dm As New Foxtable.TableDataMap
        ' Drop-down choices come from 直销系统_物料入库. The value column and the display column are the
        ' same, so each cell stores the material name itself.
        dm.DataTable = "直销系统_物料入库"
        '在下拉框中要保存的值所在的列
        dm.ValueCol = "物料名称"
        '在下拉框中要显示的值所在的列
        dm.DisplayCol = "物料名称"

        '要显示在下拉框中的列名，以逗号分开
        dm.ListCols = "物料名称"

        '下拉框的排序字段设置
        dm.Sort = "物料名称"
        '使用以上设置的值创建一个DataMap对象
        Tables("编辑快递单_Table1").Cols("物料名称").DataMap = dm.CreateDataMap
        '在详情表中插入行，将物料带入行，并带入每行数量
        Dim drs As List(Of Foxtable.DataRow) = Foxtable.DataTables("直销系统_物料出库").Select("GUID = '" & Tables("直销系统_快递管理").Current.Item("GUID") & "'")
        ' Only outbound rows whose GUID matches the current 直销系统_快递管理 row are used, so that table
        ' must have a current row. If nothing matches, the grid stays empty.
        For Each dr As Foxtable.DataRow In drs
            ' AddNew makes the new row Current, which is why the next two lines write into it.
            Tables("编辑快递单_Table1").AddNew()
            Tables("编辑快递单_Table1").Current.Item("物料名称") = dr.Item("物料名称")
            Tables("编辑快递单_Table1").Current.Item("数量") = dr.Item("数量")
        Next
    End Sub


    '员工编辑_员工工号变更事件::e:\资料::Form1860838
    Public Sub Axd4seWUgZHUcKjS4(ByVal e As Foxtable.ControlEventArgs)
        ' The employee number text is mirrored into label2 each time it changes.
        e.Form.Controls("label2").text = e.Sender.text
    End Sub

    '员工编辑_员工工号变更事件::e:\资料::Form1860838
    Public Sub A53HBMEWVnC3QPcr3(ByVal e As Foxtable.ControlEventArgs)

        ' The employee number is passed as a string to the 离职社保公积金减员 function.
        Functions.Execute("离职社保公积金减员", CStr(e.Form.Controls("员工编号").text))
    End Sub

    '员工编辑_员工工号变更事件::e:\资料::Form1860838
    Public Sub ASEmbjpbCWWdRZeC6(ByVal e As Foxtable.ControlEventArgs)
        ' PerformClick runs button6's click handler right away, as if the user had clicked it.
        e.Form.Controls("button6").performClick
    End Sub

    '员工信息调度_离职人员_汇总按钮事件::E:\资料::Form3009563
    Public Sub AWJg4CtzQsizvqcic(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "薪资模块_导入其他代扣数据", 1)
    End Sub

    '人员简历库_新增简历点击事件::E:\资料::Form3009563
    Public Sub Az9zlmihtA4ExCd45(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "0"
        Vars("传递窗口名称") = e.Form.Name
        Forms("招聘模块_AI评估_问题整理_新增框架类型").Show()
    End Sub

    '周计划明细表编辑_客户名称下拉加载事件::e:\资料::Form2769219
    Public Sub AbBJra7Ac5ZJeptu0(ByVal e As Foxtable.ControlEventArgs)
        ' Hospital, department and doctor are taken from the current client row. Appending ""
        ' turns a null into an empty string, and each single quote is doubled, so O'Neil becomes
        ' O''Neil and the filter's quoting stays intact.
        DataTables("销售模块_周计划明细表").LoadFilter = " 医院 ='" & CStr(Tables("销售模块_客户信息_Table3").Current.Item("终端医院名称") & "").Replace("'", "''") & "' and 科室  = '" & CStr(Tables("销售模块_客户信息_Table3").Current.Item("科室名称") & "").Replace("'", "''") & "' and 医生  = '" & CStr(Tables("销售模块_客户信息_Table3").Current.Item("医生名称") & "").Replace("'", "''") & "' "
        ' Load queries the data again using the new filter.
        DataTables("销售模块_周计划明细表").Load
    End Sub

    '管理_费用报销审核_计算设定_第二次查询审核_时间_值改变事件::e:\资料::Form2072077
    Public Sub AcN76Tx0oFMd1HbCj(ByVal e As Foxtable.ControlEventArgs)
        ' Any value other than 待审核 disables button1 to button4. This handler never enables them
        ' again.
        If e.Sender.text <> "待审核" Then
            For i As Integer = 1 To 4
                e.Form.Controls("button" & i).enabled = False
            Next
        End If
    End Sub

    '人员简历库_录用通知模板点击事件::E:\资料::Form3009563
    Public Sub A8RKZniCRYoZXbbEZ(ByVal e As Foxtable.ControlEventArgs)
        ' The ZMQX result is used as a yes/no permission check for the given permission key.
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            Vars("窗口传递参数文本") = "销售已通知预上岗通知主管邮件模板"
            Forms("通用邮件模板新").Show()
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub

    '库存账查询_Table2编辑_物料搜索_文本_值改变事件::E:\资料::Form2820961
    Public Sub AF247FpT2nSpwHKZK(ByVal e As Foxtable.ControlEventArgs)
        ' The search text goes through EscapeLikeFilterText before being placed inside the like
        ' patterns.
        Dim cInvNumText As String = EscapeLikeFilterText(CStr(e.Sender.Text))
        Dim allCol$
        Dim keyCols() As String = {"cInvName", "cInvStd", "alias", "CAS"}
        For Each keyCol As String In keyCols
            ' Each key column adds " or col like '%text%'", so the string begins with a leading
            ' "or".
            allCol &= $" or {keyCol} like '%{cInvNumText}%'"
        Next
        ' Trim removes the spaces, then Trim("o") and Trim("r") remove the leading "or". The end
        ' is left alone because it is always "%'". For the text abc the result is "cInvName like
        ' '%abc%' or cInvStd like '%abc%' or alias like '%abc%' or CAS like '%abc%'".
        allCol = allCol.Trim().Trim("o").Trim("r")
        If e.Form.Controls("不含0库存数据").Checked Then
            ' The parentheses make the stock condition apply to the whole OR group. Rows with
            ' cInvNum at or below 0.000001 are hidden.
            allCol = $"({allCol}) and cInvNum > 0.000001"
        End If
        Tables(e.Form.Name & "_Table2").Filter = allCol
    End Sub

    '流向匹配_保存到本地按钮::e:\资料::Form2907293
    Public Sub ARQV8rlQ9sj0qRkQA(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Excel文件|*.xls" '筛选
        If sfd.ShowDialog() = DialogResult.OK Then
            Dim Flags As New SaveExcelFlags()
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            ' Only visible rows are exported, with row numbers and cell styles, to a sheet named
            ' 流向匹配结果.
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "流向匹配结果", Flags)
            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            ' Starting a process on the saved file opens it with the program the system assigns to
            ' that file type.
            p.Start()
        End If
    End Sub

    '离职流程调度_劳资处理_返回上一阶段按钮事件::e:\资料::Form3009563
    Public Sub AJ5gVDRp8Nl422T1m(ByVal e As Foxtable.ControlEventArgs)
        ' The current state is copied into 流程退回状态 before it is overwritten, so the state being
        ' left is kept.
        Tables("G劳资模块_销售离职流程表_Table2").Current.Item("流程退回状态") = Tables("G劳资模块_销售离职流程表_Table2").Current.Item("当前状态")
        Tables("G劳资模块_销售离职流程表_Table2").Current.Item("当前状态") = "2劳资" '回退到上个阶段
        e.Form.Close()
    End Sub

    '行点击按钮编辑_删除行_按钮事件
    Public Sub Au64bNfjB3OCM2nuV(ByVal e As Foxtable.ControlEventArgs)
        ' With no selected row there is nothing to delete. Save writes the deletion to the
        ' database right away.
        If Tables(e.Form.Name & "_table1").Current Is Nothing Then Exit Sub
        Tables(e.Form.Name & "_table1").Current.Delete()
        Tables(e.Form.Name & "_table1").Save()
    End Sub

    '企微通知_保存并关闭_按钮事件::Form1955558
    Public Sub Al76qk4LZxCVdOH6Y(ByVal e As Foxtable.ControlEventArgs)
        ' Only the current row is saved. After that the list is sorted by 分组 and 模块, then by 权限 in
        ' descending order.
        Tables("基础档案_权限目录").Current.Save()
        Tables("基础档案_权限目录").Sort = "分组,模块,权限 DESC"
        e.Form.Close()
    End Sub

    '生产中心_黑匣子_数据::e:\黑匣子::Form11974455
    Public Sub AohGs64TZgVVD6JLT(ByVal e As Foxtable.ControlEventArgs)
        ' The target table name reaches the import form through Vars.
        Vars("窗口传递参数文本") = e.Form.Controls("table_name").text
        Forms("生产中心_黑匣子_数据_导入").Show()
    End Sub

    '角色编号23事件::Form3928868
    Public Sub AfDtu4fLgs3bA9lwP(ByVal e As Foxtable.FormEventArgs)
    End Sub

    '工作操作_添加明细项目_自动生成二级库所需数据按钮事件::
    Public Sub A0LHYDxintwYjRFP3(ByVal e As Foxtable.ControlEventArgs)
        ' Only employees with the status 在职 are loaded into the form's Table1.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "  雇佣状态 ='在职'"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    '改过滤条件_按钮事件::e:\资料::Form2969135
    Public Sub AxoR4vpgqqut2eAHS(ByVal e As Foxtable.ControlEventArgs)
        ' This shows only rows with beUsedStorage = 0; another handler further down shows the rows
        ' with 1.
        Tables(e.Form.Name & "_Table1").Filter = "beUsedStorage = 0"
    End Sub

    '库位库存台账_保税库入库_保存并关闭_按钮事件::Form1867920
    Public Sub AkBU29fxv5g94VIFC(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    '上下级管理_点击tabpage查询相关信息_TabControl值改变事件::Form2068537
    Public Sub A5TVrkKAurTc1SD9O(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.SelectedPage.Text = "问题日志" Then
            ' The record is fetched only when the 问题日志 page is selected. resourceId is converted
            ' to Integer and passed to 查询记录.
            Dim id As Integer = e.Form.Controls("resourceId").value
            Dim result As String = Functions.Execute("查询记录", id)
            e.Form.Controls("record").text = result
        End If
    End Sub

    '招聘监控_个人招聘情况监控_跳转招聘明细统计_本地按钮事件::E:\资料::Form3009563
    Public Sub AJ8w14wUFUPXsPy3Z(ByVal e As Foxtable.ControlEventArgs)
        Forms("工作汇报管理_统计").Show

    End Sub

    '销售模块_非考核工资_计算设定_计算设定_新增按钮_新增按钮事件
    Public Sub AQCJ134wVruLZmmtR(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("工资部门").text = ""
        e.Form.Controls("考勤分组").text = ""
    End Sub

    '验房员入住统计_生成excel按钮编辑_生成excel按钮事件::e:\资料::Form3037283
    Public Sub A6x2nGShLERzM1Zbt(ByVal e As Foxtable.ControlEventArgs)
        'StrArr里面放的是要到出的列的列名
        Dim ct As Foxtable.Table = Foxtable.Tables(e.Form.Name & "_Table1")
        ' StrArr, HeadArr and ColWidth are parallel arrays of 15 entries each, so index i gives
        ' the source column, the header and the width. The loops run to StrArr.Length, so the
        ' other two arrays must be at least that long.
        Dim StrArr As String() = {"实际报销年份", "实际报销月份", "录入人姓名", "区域", "代表姓名", "代表工号", "原始凭据张数", "原报销金额", "一级营销中心审核金额", "二级财务专员审核金额", "三级财务主管审核金额", "出纳实际支付金额", "销售协调专员备注", "营销中心备注", "财务专员备注"}
        'HeadArr里面放的是导出表中的每一列的列名
        Dim HeadArr As String() = {"年", "月", "内勤", "区域", "报销人", "工号", "报销单据张数", "报销金额", "一级营销中心审核", "二级财务专员审核", "三级财务主管审核", "出纳实际支付", "协调专员备注", "营销中心备注", "财务专员备注"}
        '为表中的每一列设置列宽，注意这个数组的长度必须和上面两个数组的长度一样。
        Dim ColWidth As Integer() = {100, 100, 80, 80, 80, 120, 100, 100, 100, 100, 100, 100, 100, 100, 100}
        Dim bk As New Foxtable.XLS.Book()
        Dim sht As Foxtable.XLS.Sheet = bk.Sheets(0)

        '创建一个用于设置日期单元格的样式
        Dim DateStyle As Foxtable.XLS.Style = bk.NewStyle()
        DateStyle.Format = "yyyy-MM-dd"

        '导出标题行
        For i As Integer = 0 To StrArr.Length - 1
            ' Row 0 of the sheet holds the headers.
            sht(0, i).Value = HeadArr(i)

            '设置每一列的宽度
            sht.Cols(i).Width = ColWidth(i)
            '如果是日期列，还需要设置一下单元格的样式
            If ct.Cols(StrArr(i)).IsDate Then sht.Cols(i).Style = DateStyle
        Next

        '下面开始导出表中的数据
        For r As Integer = 0 To ct.Rows.Count - 1
            For c As Integer = 0 To StrArr.Length - 1
                ' Table row r is written to sheet row r + 1 because of the header. For example,
                ' table row 0 goes to sheet row 1.
                sht(r + 1, c).Value = ct.Rows(r).Item(StrArr(c))
            Next
        Next

        ' The workbook is fully built before the dialog opens, and it is discarded if the user
        ' cancels.
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Excel文件|*.xls" '筛选
        If sfd.ShowDialog() = DialogResult.OK Then
            '保存到选定的文件
            bk.Save(sfd.FileName)
            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            p.Start()
        End If
    End Sub

    '调用_归零按钮事件::Form2747247
    Public Sub AXlRMqefddbF08J0B(ByVal e As Foxtable.ControlEventArgs)
        ' This runs the 归零 button's click handler.
        e.Form.Controls("归零").performClick()
    End Sub

    '录入状态事件按钮事件::Form4755702
    Public Sub A7qwxYAzvibSYWHhR(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    '绩效管理_汇报明细统计_上下级_点击选择按钮事件::Form2045797
    Public Sub ALxnu9211yYzP47vz(ByVal e As Foxtable.ControlEventArgs)
        ' These three Vars name the form to fill and the pipe-separated source and target fields.
        ' They must be set before 通用模块_人员信息_查询 opens.
        Vars("通用模块_传递窗口名称") = "个人模块_年终总结表编辑"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "直属上级工号|直属上级姓名"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    '薪资模块_考核_非考核工资_离职人员_Table1加载前事件::Form1828478
    Public Sub AW7jMn47g7CSGRRhL(ByVal e As Foxtable.ControlEventArgs)
        Dim year As Integer = e.Form.Controls("年").value
        Dim month As Integer = e.Form.Controls("月").value

        ' The load filter keeps staff whose 离职日期 falls in the year from 年 and whose 职员身份 is 非销售.
        ' Rows come back sorted by 员工编号.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(离职日期)  = " & year & " and  职员身份='非销售'"
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    '员工信息调度_入职人员_导入_点击事件::e:\资料::Form2855512
    Public Sub AohHJo1RG1PIGZNhP(ByVal e As Foxtable.ControlEventArgs)
        DataTables("销售考核工资导入内部表").DeleteFor("  ")
        DataTables("销售考核工资导入内部表").Load()


        Dim ofd As New OpenFileDialog()
        ' Both .xls and .xlsx can be chosen, and because Multiselect is on, several files can be
        ' merged in one go.
        ofd.Filter = "Excel文件|*.xls|Excel2007|*.XLSX" '筛选

        '循环 导入所选的excel 文件并合并内容
        ofd.Multiselect = True
        If ofd.ShowDialog = DialogResult.OK Then
            For Each path As String In ofd.FileNames
                '创建合并器对象
                Dim mg As New Merger

                '指定导入文件名
                mg.SourcePath = path

                '指定 excel 版本
                If path.ToLower().Contains(".xlsx") Then
                    ' A path containing .xlsx in any case is merged as Excel2007; any other path
                    ' uses the older Excel format. Each file is read from Sheet1$.
                    mg.Format = "Excel2007"
                Else
                    mg.Format = "Excel"

                End If

                '指定sheet表
                mg.SourceTableName = "Sheet1$"

                '指定要导入到的数据表
                mg.DataTableName = "销售考核工资导入内部表"

                '执行合并
                mg.Merge()
            Next
        End If
        ' Save runs even when the dialog was cancelled.
        DataTables("销售考核工资导入内部表").Save()
    End Sub

    '销售业务员资料交接表编辑_Table2暂停使用_加载后事件::E:\资料::Form2909465
    Public Sub A7XSKeA9Vby4fFMOc(ByVal e As Foxtable.ControlEventArgs)
        Dim allCol$
        Dim tab As Table = Tables(e.Form.Name & "_Table1")
        Dim submitStatus$ = e.Form.Controls("submitStatus").text
        Dim keyWords$ = CStr(e.Form.Controls("keyWords").text).Replace("'", "''")
        Dim filter$
        ' The ListDictionary maps the displayed status text to the code stored in submitStatus. A
        ' status not in the map gives Nothing, which produces submitStatus =''.
        Dim ldi As New System.Collections.Specialized.ListDictionary()
        ldi.Add("已提交", "submit")
        ldi.Add("已审核", "processed")
        ldi.Add("已拒绝", "rejected")
        If submitStatus <> "" Then
            filter = $"submitStatus ='{ldi(submitStatus)}'"
        End If
        If keyWords <> "" Then
            Dim strArray$() = {"sAssetNum ", "sAssetName", "sDeviceNum", "sStyle"}
            For Each keyCol As String In strArray
                allCol &= $" or {keyCol} like '%{keyWords}%'"
            Next
            ' The same trimming as in the inventory search removes the leading "or" from the
            ' keyword conditions.
            allCol = allCol.Trim().Trim("o").Trim("r")
            If filter = "" Then
                filter = allCol
            Else
                ' The keyword OR group is placed in parentheses so the status condition applies to
                ' all of it.
                filter = filter & " and (" & allCol & ")"
            End If
        End If
        ' If both the status and the keywords are empty, filter is still Nothing when it is
        ' assigned.
        tab.Filter = filter
    End Sub

    '成品入库单_新增按钮_按钮事件
    Public Sub AnOekBMMHITK2Gavf(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "物料管理_选择用友入库单", 1)
    End Sub

    '闲置库存_保税入库单汇总::Form1956894
    Public Sub ArvAH9Wi4JxJEH2es(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Filter = "beUsedStorage = 1"
    End Sub

    '手动触发刷新属性中指定的DataTable::e:\资料::Form2659825
    Public Sub AGAdWpNsAdJtM4hdq(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("刷新").PerformClick()
    End Sub

    '内勤费用汇总编辑表单_配置设定_表单出现事件::e:\资料::Form2653487
    Public Sub Ag55d8RVw21MEVwRQ(ByVal e As Foxtable.FormEventArgs)
        ' A blank row is added to the settings table each time this form event runs.
        Tables("内勤模块_费用管理_计算设定_Table1").AddNew()
    End Sub

    '周计划管理_按客户汇总_加载前事件::E:\资料::Form3009563
    Public Sub As7aAYDYyGjxQgZcb(ByVal e As Foxtable.ControlEventArgs)
        ' Rows with a non-null _Identify are loaded. The 促销市场 column is then widened and row
        ' heights are adjusted.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "_Identify is not null"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Cols("促销市场").Width = 300
        Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
    End Sub

    Public Sub AYZcPukyCizrXS4Bb(ByVal e As Foxtable.ControlEventArgs)
        ' 合计 is the sum of nine expense controls, from 上月扣款 through 维护费_市场维护费.
        e.Form.Controls("合计").value = e.Form.Controls("上月扣款").value + e.Form.Controls("差旅费").value + e.Form.Controls("电话费").value + e.Form.Controls("培训费用").value + e.Form.Controls("市内交通").value + e.Form.Controls("其他").value + e.Form.Controls("维护费_办事处房租").value + e.Form.Controls("维护费_办事处其他费用").value + e.Form.Controls("维护费_市场维护费").value

        Dim upkeep As Object = e.Form.Controls("维护费_市场维护费").value
        ' The percentage is computed only when the market upkeep value is numeric and non-zero;
        ' otherwise it is left blank, which avoids dividing by zero. For example, 150 divided by
        ' 600 gives "0.25".
        If IsNumeric(upkeep) AndAlso CDbl(upkeep) <> 0 Then
            e.Form.Controls("百分比").value = Format(e.Form.Controls("非凭卡消费金额").value / upkeep, "0.00")
        Else
            e.Form.Controls("百分比").value = ""
        End If
    End Sub

End Module
