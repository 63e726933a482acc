' Event handlers for Foxtable forms, each tied to a form load, control load, text change,
' validation, strip item or button click. Most find their grid as Tables(form name & "_Table1"),
' "_Table2" or "_Table3", so each form must own tables named that way. Several load handlers take
' a record key from the number a caller left in Vars("窗口传递参数数字"). Several handlers hand work to
' other buttons through performClick, so they depend on those buttons' own handlers. Shared work
' such as header localisation goes through Functions.Execute.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    Public Sub AkD2s9H141tDnKPH4(ByVal e As Foxtable.FormEventArgs)  'Form: Load

        ' A zero parameter is treated as invalid, and the form closes before any filter is set, so
        ' the grid never loads with mailId=0.
        If Vars("窗口传递参数数字") = 0 Then
            MessageBox.Show("参数错误！")
            e.Form.Close()
            Exit Sub
        End If

        ' LoadFilter and LoadOrder must be set before Load to take effect. The filter is built by
        ' concatenating the number, so 57 gives mailId=57.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "mailId=" & Vars("窗口传递参数数字")

        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "createTime desc"

        Tables(e.Form.Name & "_Table1").DataTable.Load()
        ' Header localisation runs on the table after it has been filled.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

    End Sub

    Public Sub AsTCZbRMl8s6k14TM(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        Forms("未入职员工档案_家庭信息_新增").Open()

    End Sub

    Public Sub Ar9LhwzJJpPXRm9Zt(ByVal e As Foxtable.ControlEventArgs)  'Control: Load

        ' The total is computed only when this control loads, so later edits to the five inputs do
        ' not change 总数量 here.
        e.Form.Controls("总数量").value = e.Form.Controls("畅迪1号").value + e.Form.Controls("畅迪2号").value + e.Form.Controls("畅迪3号").value + e.Form.Controls("畅迪4号").value + e.Form.Controls("畅迪5号").value

    End Sub

    Public Sub AOAUKjs0zejxXW9t3(ByVal e As Foxtable.FormEventArgs)  'Form: Load

        ' The passed number goes into the id box. The three tables are not reloaded here; they
        ' only get localised headers.
        e.Form.Controls("id").value = Vars("窗口传递参数数字")


        Dim table1 As Table
        Dim table2 As Table
        Dim table3 As Table

        table1 = Tables(e.Form.Name & "_Table1")
        table2 = Tables(e.Form.Name & "_Table2")
        table3 = Tables(e.Form.Name & "_Table3")

        Functions.Execute("表头中文化函数", table1.Name)
        Functions.Execute("表头中文化函数", table2.Name)
        Functions.Execute("表头中文化函数", table3.Name)

    End Sub

    Public Sub ATa83hBAk5yFA3ooS(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' Static keeps ot between clicks, so each click is measured against the one before. On the
        ' first click ot still holds its default date, so the gap is very large and the click
        ' passes.
        Static ot As Date

        Dim ctl As Foxtable.WinForm.Control = CType(e.Sender, Foxtable.WinForm.Control)

        If TypeOf ctl Is Foxtable.WinForm.Button Then

            Dim jg As TimeSpan

            ' ot is reset before the check, so a rejected click also restarts the window. Clicks
            ' at 0, 600 and 1200 ms are each measured against the click just before, so the second
            ' and third are both rejected.
            jg = Now - ot
            ot = Now

            '若间隔小于1000毫秒,则不让提交
            If jg.TotalMilliseconds < 1000 Then
                Exit Sub
            End If

        End If


    End Sub

    Public Sub ARQerzVNLGK0w5yJB(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' The connection function runs before the shared opener is called, which gets the window
        ' name and 1 as its arguments.
        Functions.Execute("连接精武门最高数据源")

        Functions.Execute("打开窗口通用方法", "劳资模块_人员档案_合同管理", 1)

    End Sub

    Public Sub AlKmxgdDfNeY3Kts1(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' Only the current row of 劳资人事_工资说明 is saved before the form closes.
        Tables("劳资人事_工资说明").Current.Save()
        e.Form.Close()

    End Sub

    Public Sub AIgqOwgy9ksddZJbs(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' The four region boxes are copied into the current hospital row, and then only that row
        ' is saved.
        Tables("基础档案_终端医院").Current("省") = e.Form.Controls("省").text
        Tables("基础档案_终端医院").Current("市") = e.Form.Controls("市").text
        Tables("基础档案_终端医院").Current("县") = e.Form.Controls("县").text
        Tables("基础档案_终端医院").Current("国") = e.Form.Controls("国").text
        Tables("基础档案_终端医院").Current.Save()
        e.Form.Close()

    End Sub

    Public Sub A07Rq01to7yBS04SO(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' This passes the click on to button8's Click handler.
        e.Form.Controls("button8").performClick()

    End Sub

    Public Sub AQgOcaZ4V8lWsrSot(ByVal e As Foxtable.ControlEventArgs)  'Control: Load

        ' The combo list comes from the shared function, with 2019 as its argument.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2019)

    End Sub

    Public Sub AVoznPVHx8nyfg5ah(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' Builds a preview table from six columns of 基础档案_员工. Row 0 holds the titles, and data row
        ' n goes to table row n+1, so n=2 lands in row 3.
        Dim pdc As Foxtable.PrintDoc = New Foxtable.PrintDoc()
        Dim rt = New C1.C1Preview.RenderTable()

        Dim ColNames = {"员工编号", "员工姓名", "部门代码", "性别", "雇佣状态", "人员类别"}
        'Define the first row as column titles:

        Dim i, n As Integer
        Dim tb As Table = Tables("基础档案_员工")

        rt.Width = "Auto"
        rt.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded

        rt.Style.Font = tb.Font

        For i = 0 To ColNames.Length - 1
            rt.Cells(0, i).Text = ColNames(i)
            rt.Cells(0, i).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
            ' Width comes from the source column's print width. Numeric or date columns are right
            ' aligned.
            rt.Cols(i).Width = tb.Cols(ColNames(i)).PrintWidth
            ' numeric column
            If tb.Cols(ColNames(i)).IsNumeric OrElse tb.Cols(ColNames(i)).IsDate Then
                rt.Cols(i).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
            End If
            ' display data rows
            For n = 0 To tb.Rows.Count - 1
                rt.Cells(n + 1, i).Text = tb.Rows(n).Item(ColNames(i))
            Next
        Next

        rt.Style.GridLines.All = New C1.C1Preview.LineDef(Color.Gray)
        rt.CellStyle.Spacing.All = 0.5
        rt.Rows(0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
        ' Marking row 0 as a header group repeats the titles on every page the table spans.
        rt.RowGroups(0, 1).Header = C1.C1Preview.TableHeaderEnum.All
        pdc.Body.Children.Add(rt)
        pdc.Preview()

    End Sub

    Public Sub ASsohU2S1bSXqR4op(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        Dim Group As String
        Group = e.Form.Controls("aggregate").text
        ' Each keyword found in the aggregate text adds group columns. An empty selection stops
        ' here with a prompt.
        If Group = "" Then
            MsgBox("请先选择要统计的列")
        Else

            Dim gb As Foxtable.GroupTableBuilder
            ' The checks run in a fixed order, so grouping follows province, city, hospital and so
            ' on, whatever order the keywords appear in. Text holding 员工 and 省份 groups by
            ' province, then staffId and staffName.
            gb = New Foxtable.GroupTableBuilder("销量统计表2", Tables(e.Form.Name & "_Table1").DataTable)

            If Group.Contains("省份") Then
                gb.Groups.AddDef("province")
            End If

            If Group.Contains("城市") Then
                gb.Groups.AddDef("city")
            End If

            If Group.Contains("医院") Then
                gb.Groups.AddDef("hName")
            End If

            If Group.Contains("科室") Then
                gb.Groups.AddDef("officeName")
            End If

            If Group.Contains("员工") Then
                gb.Groups.AddDef("staffId")
                gb.Groups.AddDef("staffName")
            End If


            If Group.Contains("销售经理") Then
                gb.Groups.AddDef("xsjl")
                gb.Groups.AddDef("xsjlStaffId")
            End If

            If Group.Contains("区域经理") Then
                gb.Groups.AddDef("qyjl")
                gb.Groups.AddDef("qyjlStaffId")
            End If

            If Group.Contains("销售组长") Then
                gb.Groups.AddDef("xszz")
                gb.Groups.AddDef("xszzStaffId")
            End If

            If Group.Contains("协调代表") Then
                gb.Groups.AddDef("xtdb")
                gb.Groups.AddDef("xtdbStaffId")
            End If

            ' The six totals are added whatever groups were chosen.
            gb.Totals.AddDef("cd1Num", False)
            gb.Totals.AddDef("cd2Num", False)
            gb.Totals.AddDef("cd3Num", False)
            gb.Totals.AddDef("cd4Num", False)
            gb.Totals.AddDef("cd5Num", False)
            gb.Totals.AddDef("moneyTotal", False)

            ' Build runs before the statistics form opens, so 销量统计表2 already exists when that form
            ' shows.
            gb.Build()

            Forms("销量模块_销量统计_统计表").Open()


        End If

    End Sub

    Public Sub ASQrJYxBOuT6uUjXV(ByVal e As Foxtable.ControlEventArgs)  'Control: Validated

        ' On validation, 档案编号 is rebuilt by joining the three class codes and the in-volume number
        ' with hyphens. A, 01, 3 and 12 give A-01-3-12.
        Tables("档案模块_常规档案").Current("档案编号") = Tables("档案模块_常规档案").Current("一类编号") + "-" + Tables("档案模块_常规档案").Current("二类编号") + "-" + Tables("档案模块_常规档案").Current("三类编号") + "-" + Tables("档案模块_常规档案").Current("卷内序号")

    End Sub

    Public Sub AtbMonUHUF4dTV7lz(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        e.Form.Close()

    End Sub

    Public Sub A6sv5QqcFGZLIJsqf(ByVal e As Foxtable.StripItemEventArgs)  '按钮条: Click

        ' 标记隐藏 clicks button4 and 取消隐藏 clicks button5. Any other strip item does nothing.
        Select Case e.StripItem.Name

            Case "标记隐藏"
                e.Form.Controls("button4").performclick()

            Case "取消隐藏"
                e.Form.Controls("button5").performclick()


        End Select

    End Sub

    Public Sub AKWSlpfIJEk80zgFA(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' AddNew makes the new row current, so the next two assignments fill that row with the
        ' employee number and the status 正常.
        Tables(e.Form.Name & "_Table3").AddNew
        Tables(e.Form.Name & "_Table3").Current("员工编号") = e.Form.Controls("员工编号").text
        Tables(e.Form.Name & "_Table3").Current("状态") = "正常"

    End Sub

    Public Sub ATnUywQMDzPAGsge8(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        Forms("费控_库存").Show()

    End Sub

    Public Sub ATXmtkKkyPzAV6PRH(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        Forms("证券模块_专利数据_查询权限新增").Show()

    End Sub

    Public Sub A2c6bGF4esBCoheBG(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' Leaving edit mode makes the grid read-only, enables the action buttons and disables only
        ' 退出编辑模式.
        Tables(e.Form.Name & "_Table1").AllowEdit = False

        e.Form.Controls("清除未归档数据").Enabled = True

        e.Form.Controls("导入数据").Enabled = True

        e.Form.Controls("导出数据").Enabled = True

        e.Form.Controls("归档").Enabled = True

        e.Form.Controls("撤销归档").Enabled = True

        e.Form.Controls("增加").Enabled = True

        e.Form.Controls("删除").Enabled = True

        e.Form.Controls("进入编辑模式").Enabled = True

        e.Form.Controls("退出编辑模式").Enabled = False

    End Sub

    Public Sub AOf20fgRCjVtjwEhJ(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        Forms("物流_发货清单").Show()

    End Sub
    Public Sub AoN6ci4E5djRRdtdm(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        Dim treeView As Foxtable.WinForm.TreeView = CType(e.Form.Controls("TreeView1"), Foxtable.WinForm.TreeView)

        Dim node As Foxtable.WinForm.TreeNode = treeView.SelectedNode
        ' The node moves down and button11 is clicked only when a node is selected. Focus goes
        ' back to the tree in either case.
        If node IsNot Nothing Then

            node.MoveDown()


            e.Form.Controls("button11").performClick

        End If

        treeView.Select()

    End Sub

    Public Sub ACLJ6HOxo1k1Wh46Q(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' The filter names the alias a, so it relies on the table's load query using that alias.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.id is not null"
        Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub

    Public Sub AnpG0fXg1KxcKpev2(ByVal e As Foxtable.ControlEventArgs)  'TextBox: TextChanged

        ' Single quotes are doubled so a keyword like O'Neil stays inside the quoted Like pattern.
        ' A match in any of the four columns keeps the row.
        Dim keyword As String = Convert.ToString(e.Form.Controls("TextBox1").text).Replace("'", "''")

        Tables(e.Form.Name & "_Table2").Filter = "  员工编号  Like '%" & keyword & "%'  or 部门分组  Like '%" & keyword & "%'  or  员工姓名  Like '%" & keyword & "%'  or 公司邮箱  Like '%" & keyword & "%' "

    End Sub

    Public Sub AI1b4ep56eKiDSjy0(ByVal e As Foxtable.FormEventArgs)  'Form: Load

        ' Loading reuses the 刷新 button's handler to fill the form.
        e.Form.Controls("刷新").performClick()

    End Sub

    Public Sub AdSz5q62oIvNZOKfg(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        Forms("内勤模块_费用计算_维护费新增").Open()

    End Sub

    Public Sub Aa1FT9ulUhETPQhnP(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' Exports the visible rows of _Table1, with row numbers and cell styles, to the chosen
        ' .xls file, then opens that file. Cancelling the dialog does nothing.
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sef As New SaveExcelFlags
            sef.RowNumber = True
            sef.CellStyle = True
            sef.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", sef)
            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            p.Start()
        End If


    End Sub

    Public Sub AfwpoHC8vb2lqRuAL(ByVal e As Foxtable.ControlEventArgs)  'Control: TextChanged

        Dim sStatus As String
        Dim t As Table

        sStatus = e.Form.Controls("sStatus").text
        t = Tables(e.Form.Name & "_Table1")
        If sStatus = "" Then
            t.Filter = "1=1"
            t.Sort = "createTime desc"
        Else
            ' A comma list becomes an IN list, so A,B gives status in ('A','B'). Empty text clears
            ' the filter with 1=1. Both branches sort by createTime descending.
            t.Filter = "status in ('" & sStatus.Replace(",", "','") & "')"
            t.Sort = "createTime desc"
        End If

    End Sub

    Public Sub ArLsGJKriGfUDRph7(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        Forms("代表管理_二号单额度管理").Show()

    End Sub

    Public Sub AlHm6kZCRUAlRSZlZ(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        ' The same export steps as the earlier Excel handler: visible rows, row numbers and
        ' styles, then the file is opened.
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sef As New SaveExcelFlags
            sef.RowNumber = True
            sef.CellStyle = True
            sef.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", sef)
            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            p.Start()
        End If

    End Sub

    Public Sub Ase420P10kiczsSic(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        e.Form.Close()

    End Sub

    Public Sub AjZC8RSTPc67yDgM6(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        e.Form.Close()

    End Sub

    Public Sub A3gDKm34OIEdEzdhK(ByVal e As Foxtable.FormEventArgs)  'Form: Load

        ' resumeId is set before button1 is clicked, so button1's handler can read it from the
        ' box.
        e.Form.Controls("resumeId").value = Vars("窗口传递参数数字")
        e.Form.Controls("button1").performClick()

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

    End Sub

    Public Sub Ak7EQ1r9L6TcrHrm6(ByVal e As Foxtable.ControlEventArgs)  'Button: Click

        Forms("销售模块_银行卡管理_银行流水上传").Show()

    End Sub

    Public Sub AxjW11AfFaP0iug0k(ByVal e As Foxtable.ControlEventArgs)  'Control: Validated

        ' Basic payment is recomputed on validation as the contract part plus the allowance.
        e.Form.Controls("paymentBasic").value = e.Form.Controls("paymentBasicContract").value + e.Form.Controls("paymentBasicAllowance").value

    End Sub


    Public Sub A6yAuI463CslX9vS6(ByVal e As Foxtable.FormEventArgs)  'Form: Load

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        ' AddMonths(-1) rolls over the year, so in January y becomes the previous year and m
        ' becomes 12.
        e.Form.Controls("y").Value = System.DateTime.Now.AddMonths(-1).Year
        e.Form.Controls("m").Value = System.DateTime.Now.AddMonths(-1).Month

        Dim t As Table

        t = Tables(e.Form.Name & "_Table1")


        ' Five named user styles are registered with back and fore colours before search is
        ' clicked, so rows can use them from the first load.
        t.DataTable.AddUserStyle("锁定", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("修改", Color.SkyBlue, Color.Black)
        t.DataTable.AddUserStyle("不结算", Color.Gray, Color.Black)
        t.DataTable.AddUserStyle("我武线下", Color.Orange, Color.Black)
        t.DataTable.AddUserStyle("连山线下", Color.Yellow, Color.Black)

        e.Form.Controls("search").PerformClick()

    End Sub

End Module
