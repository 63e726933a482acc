' Event handlers for Foxtable form controls and form loads: buttons print, export, filter, reload
' or close, and combo boxes toggle other controls. Most handlers find their grid through the
' naming convention e.Form.Name & "_Table1", so a form whose table is named differently will not
' be found. Gated actions first call Functions.Execute("ZMQX", key) and stop with a message when
' it returns False. Text is handed to the next form through Vars("窗口传递参数文本"), which must be set
' before that form is shown. Option Compare Text makes every = and <> string test here
' case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Util
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports C1.C1Excel
Imports Foxtable.TimeScaleViews
Imports C1.C1Pdf
Imports Foxtable.Sql.OleDb
Imports Foxtable.DataSet

Partial Public Module UserCode

    Public Sub AXXhNDGdu0uw5opPZ(ByVal e As Foxtable.ControlEventArgs)
        Dim strDocSource, strDocDest As String
        Dim doc As Foxtable.WordReport

        ' A completion date before 2000-01-01 counts as not done, so a node-14 date of 1900-01-01
        ' stops printing here before any file is created.
        If CDate(OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("节点14完成日期")).Date < New Date(2000, 1, 1) Then
            MsgBox("第14步完成后才能打印")
            Return
        End If

        strDocSource = OO_00oOO.ProjectPath & "Attachments\销售人员离职结算单模板.doc"

        ' The .doc and .pdf paths share one base name built from the current row, e.g. 工号 A01 and
        ' 姓名 张三 give Reports\销售员离职流程表_A01_张三.doc and .pdf.
        strDocDest = OO_00oOO.ProjectPath & "Reports\销售员离职流程表_" & OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("工号") & "_" & OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("姓名") & ".doc"
        Dim strPdfDest As String = OO_00oOO.ProjectPath & "Reports\销售员离职流程表_" & OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("工号") & "_" & OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("姓名") & ".pdf"
        doc = New WordReport(OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2"), strDocSource, strDocDest)
        ' This test is strictly greater, while the gate above uses less-than. A date of exactly
        ' 2000-01-01 therefore passes the gate but leaves the handler placeholder blank.
        If CDate(OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("节点12完成日期")).Date > New Date(2000, 1, 1) Then
            doc.Replace("*节点12经办人*", OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("节点12经办人"))
        Else
            doc.Replace("*节点12经办人*", "")
        End If

        If CDate(OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("节点14完成日期")).Date > New Date(2000, 1, 1) Then
            doc.Replace("*节点14经办人*", OO_00oOO.Tables.Item("G劳资模块_特殊销售再离职流程表_Table2").Current.Item("节点14经办人"))
        Else
            doc.Replace("*节点14经办人*", "")
        End If
        ' Placeholders must be replaced before Build. Quit runs only after SaveToPDF, because the
        ' PDF is written from the built document.
        doc.Build()
        doc.SaveToPDF(strPdfDest)
        doc.Quit()

        ' Opens the finished PDF with whatever program the system associates with .pdf.
        Dim p As New Process
        p.File = strPdfDest
        p.Start()
    End Sub

    Public Sub ALdm7ySF3HOSu63Ld(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub A80lVz5WC8q4KOZ9j(ByVal e As Foxtable.ControlEventArgs)
        ' 申通快递单 顺丰快递单 平邮快递单
        If e.Form.Controls.Item("快递公司").text = "申通快递" Then
            OO_00oOO.Forms.Item("常用工具申通快递单").Open()
        ElseIf e.Form.Controls.Item("快递公司").text = "顺丰快递" Then
            OO_00oOO.Forms.Item("常用工具顺丰快递单").Open()
        ElseIf e.Form.Controls.Item("快递公司").text = "平邮" Then
            OO_00oOO.Forms.Item("常用工具平邮快递单").Open()
        Else
            MessageBox.Show("尚未支持的快递公司!")
        End If
    End Sub

    Public Sub AGNkNgxbPks8rfzzZ(ByVal e As Foxtable.ControlEventArgs)
        ' Reuses button2's Click handler, so this control always behaves exactly like button2.
        e.Form.Controls.Item("button2").performClick()
    End Sub

    Public Sub ArARcbvJyHFPaiv8I(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = OO_00oOO.Tables.Item(e.Form.Name & "_Table1")
        ' Reloads the backing DataTable with whatever LoadFilter it already has, refreshing rows
        ' without changing the query.
        t.DataTable.Load()
    End Sub

    Public Sub AbfZe3HLKlvJOPLTB(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AJMRx28GnuQ2lfPBs(ByVal e As Foxtable.ControlEventArgs)

        ' Clearing LoadFilter before Load fetches every row of the check-in table, not a filtered
        ' subset.
        OO_00oOO.DataTables.Item("内勤模块_统计报表_工作台签到表").LoadFilter = ""
        OO_00oOO.DataTables.Item("内勤模块_统计报表_工作台签到表").Load()
    End Sub

    Public Sub AR92pBgJpZLvVDV8X(ByVal e As Foxtable.ControlEventArgs)
        If OO_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_人员档案_非销入职通知模板编辑") Then

            ' The template key is stored before Show so the opened form can read it when it loads.
            OO_00oOO.Vars.Item("窗口传递参数文本") = "销售离职通知邮件模板"
            OO_00oOO.Forms.Item("通用邮件模板新").Show()

        Else
            MessageBox.Show("你没有权限")
        End If
    End Sub

    Public Sub A6Vp2e1lruzKiwMsm(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = OO_00oOO.Tables.Item(e.Form.Name & "_Table1")
        ' The same search text is matched as a substring against name, staff number and company
        ' email, joined with or. Any one match keeps the row.
        t.Filter = "  员工姓名  Like '%" & EscapeLikeFilterText(e.Form.Controls.Item("查询").text) & "%'  or  员工编号  Like '%" & EscapeLikeFilterText(e.Form.Controls.Item("查询").text) & "%' or 公司邮箱  Like '%" & EscapeLikeFilterText(e.Form.Controls.Item("查询").text) & "%'   "
    End Sub

    Public Sub AluSst6LkiUQmtF6m(ByVal e As Foxtable.ControlEventArgs)

        ' The True branch is empty. Only the failing case matters: it warns and returns before the
        ' import form is shown.
        If OO_00oOO.Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") Then


        Else
            MsgBox("你没有权限")
            Return
        End If

        OO_00oOO.Forms.Item("商务模块_流向管理新_三级分销匹配导入").Show()

    End Sub

    Public Sub AUjOSaJVa0xUletoz(ByVal e As Foxtable.ControlEventArgs)
        ' Builds a print table from three columns of 基础档案_权限目录. Row 0 holds the headers and data
        ' row n goes to table row n+1.
        Dim pd As New Foxtable.PrintDoc()
        Dim tb As New C1.C1Preview.RenderTable()
        Dim t As Foxtable.Table = OO_00oOO.Tables.Item("基础档案_权限目录")
        Dim Col, Row As Integer
        Dim Cols() As String = {"分组", "模块", "权限"}
        '设置宽度，注意：打印前这里的宽度单位是毫米，
        tb.Width = "Auto"
        tb.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
        tb.Style.Font = t.Font
        '填充列头信息，设置列头样式成居中
        For Col = 0 To Cols.Length - 1
            tb.Cells(0, Col).Text = Cols(Col)
            tb.Cells(0, Col).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
            ' Column widths copy each grid column's PrintWidth, and numeric or date columns are
            ' right-aligned.
            tb.Cols(Col).Width = t.Cols.Item(Cols(Col)).PrintWidth
            If t.Cols.Item(Cols(Col)).IsNumeric OrElse t.Cols.Item(Cols(Col)).IsDate Then
                tb.Cols(Col).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
            End If
            '填充所有行
            For Row = 0 To t.Rows.Count - 1
                ' The +1 offset keeps data clear of the header row written above.
                tb.Cells(Row + 1, Col).Text = t.Rows.Item(Row).Item(Cols(Col))
            Next
        Next

        tb.Style.GridLines.All = New C1.C1Preview.LineDef(System.Drawing.Color.Gray)

        tb.CellStyle.Spacing.All = 0.5
        tb.Rows(0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center

        '添加冻结
        tb.RowGroups(0, 1).Header = C1.C1Preview.TableHeaderEnum.All
        pd.Body.Children.Add(tb)
        pd.Preview()
    End Sub

    Public Sub A15ybEVFpaOmBxGDV(ByVal e As Foxtable.ControlEventArgs)
        ' A value of 0 disables button01 and shows label07 instead of label16. Any other value,
        ' including negatives, does the reverse.
        Dim cmbValue As Integer = e.Sender.value
        If cmbValue <> 0 Then
            e.Form.Controls.Item("button01").enabled = True
            e.Form.Controls.Item("label16").Visible = True
            e.Form.Controls.Item("label07").Visible = False
        Else
            e.Form.Controls.Item("button01").enabled = False
            e.Form.Controls.Item("label16").Visible = False
            e.Form.Controls.Item("label07").Visible = True
        End If
    End Sub

    Public Sub AjwPkXOTG34NfLWnY(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = OO_00oOO.Tables.Item("销售纯销表")

        ' The progress form is opened before its bar is read. Maximum equals the row count, so the
        ' bar reaches Maximum exactly on the last row.
        OO_00oOO.Forms.Item("进度条").Open()
        Dim bar As Foxtable.WinForm.ProgressBar = OO_00oOO.Forms.Item("进度条").Controls.Item("ProgressBar1")
        bar.Maximum = t.Rows.Count
        bar.Minimum = 0
        bar.Value = 0
        For Each r As Row In t.Rows
            bar.Value += 1
            ' Runs once per row, so a 三级分销 value that appears in several rows is passed to the
            ' function several times.
            OO_00oOO.Functions.Execute("进销存通过三级分销创建库存点", r.Item("三级分销"))
            OO_00oOO.Forms.Item("进度条").Text = CInt(bar.Value) & "|" & r.Item("三级分销")
        Next
        OO_00oOO.Forms.Item("进度条").Close()
    End Sub

    Public Sub A9UxfbiW6jDIN7WZh(ByVal e As Foxtable.FormEventArgs)
        ' On load, the passed-in text fills formNum and button1 is clicked to act on it. Users
        ' without the finance permission get groupbox1 disabled.
        e.Form.Controls.Item("formNum").text = OO_00oOO.Vars.Item("窗口传递参数文本")
        e.Form.Controls.Item("button1").performClick()
        If OO_00oOO.Functions.Execute("ZMQX", "销售协调_市场_销量数据管理_财务人员") Then

        Else
            e.Form.Controls.Item("groupbox1").Enabled = False
        End If
    End Sub

    Public Sub A0tczzPYVVrYXoz0H(ByVal e As Foxtable.ControlEventArgs)
        Dim sf As New SaveFileDialog
        sf.Filter = "Excel文件|*.xls"
        ' The default name ends in a 14-digit timestamp from year to second, so repeated exports
        ' do not clash.
        sf.FileName = "销量数据表-" & Format(Now, "yyyyMMddHHmmss")
        If sf.ShowDialog = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            ' Row numbers and cell styles are written, and only visible rows and columns are
            ' exported.
            flags.VisibleOnly = True
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").SaveExcel(sf.FileName, "Sheet1", flags)
            Dim p As New Process
            p.File = sf.FileName
            p.Start()
        End If
    End Sub

    Public Sub Ac4DzX969Tdk5Yc4R(ByVal e As Foxtable.ControlEventArgs)
        ' Only a value of 1 unlocks projectName, and nothing here locks it again for other values.
        If e.Sender.value = 1 Then
            e.Form.Controls.Item("projectName").AllowEditValue = True

        End If
    End Sub

    Public Sub AXv3Re0PKRK43PFsd(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AUBmtxbPbtD5PRbiu(ByVal e As Foxtable.FormEventArgs)
        ' Defaults the year and month fields to the current date when the form loads.
        e.Form.Controls.Item("belongedYear").value = Now.Year
        e.Form.Controls.Item("belongedMonth").value = Now.Month
    End Sub

    Public Sub AuVGVO4uDBKLZnS2y(ByVal e As Foxtable.ControlEventArgs)
        Dim str As String = "是否前任或下任主任或学组带头人"
        str += vbCrLf & "与哪些同事上下级关系特别好或不好"
        str += vbCrLf & "与哪些科室外或院外同行关系特别好或者不好"
        str += vbCrLf & "有哪些同学同乡亲戚在任重要岗位或重要市场"
        ' Shows a four-line tooltip; the matching handler below hides it.
        e.Sender.ShowToolTip(str)
    End Sub

    Public Sub AmwXUwkpsjrRi4nwM(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Public Sub Agezl5feVGsATaDQ1(ByVal e As Foxtable.ControlEventArgs)
        ' Deletes the selected row of the form's 进药详情 table. With no selection it does nothing.
        If OO_00oOO.Tables.Item(e.Form.Name & "_进药详情").Current IsNot Nothing Then
            OO_00oOO.Tables.Item(e.Form.Name & "_进药详情").Current.Delete()
        End If
    End Sub

    Public Sub ABPcDkiS0mF2HSkvg(ByVal e As Foxtable.ControlEventArgs)
        If OO_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            ' The connection function runs before the statistics form opens, so that form loads
            ' after the switch.
            OO_00oOO.Functions.Execute("连接精武门最高数据源")
            OO_00oOO.Forms.Item("薪资模块_统计").Show()


        Else
            MsgBox("你没有权限")
            Return
        End If
    End Sub

    Public Sub A2VD5VgwozUmpu3L5(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AviuKD82PRwB4tb7i(ByVal e As Foxtable.ControlEventArgs)
        Dim sf As New SaveFileDialog
        sf.Filter = "Excel文件|*.xls"
        If sf.ShowDialog = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").SaveExcel(sf.FileName, "Sheet1", flags)
            Dim p As New Process
            p.File = sf.FileName
            p.Start()
        End If
    End Sub

    Public Sub AOGdEdV1Ua0G7hDHM(ByVal e As Foxtable.ControlEventArgs)
        ' Empty text resets the filter to 1=1, which shows all rows. Otherwise the text is matched
        ' as a substring in three columns.
        If e.Sender.Text <> "" Then
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Filter = "staffId like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or staffName like '%" & EscapeLikeFilterText(e.Sender.Text) & "%' or province like '%" & EscapeLikeFilterText(e.Sender.Text) & "%'"
        Else
            OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Filter = "1=1"
        End If
    End Sub

    Public Sub A2Tna6UfU4J0CTsVZ(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AS7eD0eeZn9aNHyGA(ByVal e As Foxtable.ControlEventArgs)
        If OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("未选中要查看的考勤主管")
        Else
            ' Passes the selected row's resourceId to 查询记录 and shows whatever it returns.
            MsgBox(OO_00oOO.Functions.Execute("查询记录", OO_00oOO.Tables.Item(e.Form.Name & "_Table1").Current.Item("resourceId")))
        End If

    End Sub

    Public Sub AHUmmd4iASCYvtOST(ByVal e As Foxtable.ControlEventArgs)
        ' Uses the fixed table 内勤模块_费用管理_Table1 rather than the form-derived name.
        If OO_00oOO.Tables.Item("内勤模块_费用管理_Table1").Current IsNot Nothing Then
            MessageBox.Show("您已选择医院:" & OO_00oOO.Tables.Item("内勤模块_费用管理_Table1").Current.Item("终端医院名称") & ".该医院未按科室拆分计算提成,未按渠道拆分计算库存!点击确定直接进行下一步合并运算.")
            ' Locks hospital and department selection and enables 计算提成, so the calculation runs on
            ' the confirmed choice.
            e.Form.Controls.Item("选择医院").Enabled = False
            e.Form.Controls.Item("选择科室").Enabled = False
            e.Form.Controls.Item("计算提成").Enabled = True
        Else
            MessageBox.Show("您当前没有选择任何一家医院!无法进行下一步操作")
        End If
    End Sub

    Public Sub Ako5xKcEruIY7Hz6t(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AvwZYERwcYDI8J6ra(ByVal e As Foxtable.ControlEventArgs)
        ' Passes 新增 so the rule form opens in add mode.
        OO_00oOO.Vars.Item("窗口传递参数文本") = "新增"
        OO_00oOO.Forms.Item("点刺_特殊费用规则").Show()
    End Sub

    Public Sub A6c1MsZjFaFXGb0kw(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = OO_00oOO.Tables.Item(e.Form.Name & "_Table1")
        ' The load filter keeps only rows with a staff number. 筛选 is then clicked to apply the
        ' form's own filter, and the result is sorted by 员工编号.
        t.DataTable.LoadFilter = " staff.员工编号 is not null"
        t.DataTable.Load()
        e.Form.Controls.Item("筛选").performClick()
        t.Sort = "员工编号 asc"
    End Sub

    Public Sub AvJ9qmh6sud7Vv7an(ByVal e As Foxtable.TreeViewEventArgs)

    End Sub

    Public Sub AajwWez8c85ijmxTZ(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub ACSacO4o0RemqYSR5(ByVal e As Foxtable.ControlEventArgs)
        ' Sets 保存标记 to 1 so other code can tell that a save was requested.
        e.Form.Controls.Item("保存标记").value = 1
    End Sub

End Module
