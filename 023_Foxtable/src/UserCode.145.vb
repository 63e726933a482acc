' Holds event handlers for many Foxtable forms. Each handler gets the event args of the form or
' control that raised it. Many find their tables by joining the form name with "_Table1" or
' "_Table2", so they work only on forms whose tables are named that way. The rest open or close
' forms, run another button's click handler through PerformClick, fill year combo lists from a
' shared function, or set load and view filters before loading rows. Option Compare Text makes
' string comparisons in this module, such as the 旷工 check, case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

#Region "MK201_选择外部收款人_Table1"
    Public Sub AMcxHRyW7FxF2nPgj(e As Foxtable.ControlEventArgs)
        ' The form's table is unloaded first when it exists, so opening the form rebuilds it
        ' instead of reusing rows from an earlier opening.
        If DataTables.Contains("MK201_选择外部收款人_Table1") Then DataTables.Unload("MK201_选择外部收款人_Table1")

        Forms("MK201_选择外部收款人").Open()

    End Sub


#End Region

#Region "用友对照表"
    Public Sub AgfqS6Urztz23zbwS(e As Foxtable.ControlEventArgs)

        Forms("精武门用友部门对照表").Show()

    End Sub

#End Region

#Region "设备年月选择_关闭按钮"
    Public Sub AMrxO5uerjkBTfD1C(e As Foxtable.ControlEventArgs)

        e.Form.Close()

    End Sub

#End Region

#Region "HR_年月更新"
    Public Sub AtRxuyyzkCKi1Qhls(e As Foxtable.ControlEventArgs)

        e.Form.Controls("autoSave").value = 1 '即使在月结的状态下也能保存数据

    End Sub

#End Region

#Region "MK083_成本暂估"
    Public Sub AfV0QsIONXFQUmxzG(e As Foxtable.ControlEventArgs)

        ' The year list comes from the shared function with 2024 as its argument; the 出入库单 handler
        ' below passes 2018 instead.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)

    End Sub
#End Region

#Region "MK083_成本暂估"
    Public Sub AmL8q07nlHXxMzqfE(e As Foxtable.ControlEventArgs)

        ' Runs the 年月变更 button's click handler, so that logic is not repeated here.
        e.Form.Controls("年月变更").PerformClick()

    End Sub
#End Region

#Region "MK083_成本暂估"
    Public Sub A3xsN5WeON63xGIUR(e As Foxtable.ControlEventArgs)

        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)

    End Sub
#End Region

#Region "MK083_成本暂估"
    Public Sub A5aGp7sAuIKcDFnNG(e As Foxtable.ControlEventArgs)

        e.Form.Controls("button4").performClick()

    End Sub
#End Region

#Region "MK115_收入拆分审核"
    Public Sub AR01TVVcDe9piNOVy(e As Foxtable.ControlEventArgs)

        Dim oT1 As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Both branches walk every row of the form's first table and set it to the checkbox's
        ' state, so unchecking also clears rows that were checked by hand.
        If e.Sender.Checked Then
            For Each r As Foxtable.Row In oT1.Rows
                r.Checked = True
            Next
        Else
            For Each r As Foxtable.Row In oT1.Rows
                r.Checked = False
            Next
        End If

    End Sub
#End Region

#Region "用友对照表"
    Public Sub A7tSnYicwALXy1012(e As Foxtable.ControlEventArgs)

        Dim oTV As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim oTN As Foxtable.WinForm.TreeNode = oTV.SelectedNode
        ' With no selected node, nothing moves and button11 is not clicked, but focus still
        ' returns to the tree view below.
        If oTN Is Nothing = False Then
            oTN.MoveDown()
            ' button11 is clicked after the node has moved, so its handler sees the new order.
            e.Form.Controls("button11").performClick()
        End If

        oTV.Select()

    End Sub

#End Region

#Region "用友数据源"
    Public Sub Ar7xSt6aEM9b8zbzE(e As Foxtable.FormEventArgs)

        e.Form.Controls("数据源").text = "示例科技集团有限公司"

        Dim oTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        oTable.DataTable.DataCols.Add("是否已导入", GetType(System.String))

        ' The range starts on day 1 of the previous month and ends on the last day of the current
        ' month. In month 3 it runs from day 1 of month 2 to day 31 of month 3; in month 1,
        ' AddMonths(-1) moves the start to month 12 of the previous year.
        e.Form.Controls("startDate").value = New Date(Now.Year, Now.Month, 1).AddMonths(-1)
        e.Form.Controls("endDate").value = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month))

        ' Clears the rows so the table opens empty, with the added column, until data is fetched.
        oTable.DataTable.DataRows.Clear()

        ' Registers a style named 已导入 with a lime back colour and black text.
        oTable.DataTable.AddUserStyle("已导入", System.Drawing.Color.Lime, System.Drawing.Color.Black)

    End Sub

#End Region

#Region "直销系统_表单转到快递表单的关闭按钮"
    Public Sub AdG6cjr7TKiUso0xY(e As Foxtable.ControlEventArgs)

        ' Discards unsaved changes to the current express row before closing, so cancelling leaves
        ' no half-edited record.
        Tables("直销系统_快递管理").Current.Reject()
        e.Form.Close()

    End Sub

#End Region

#Region "HR_组织架构"
    Public Sub As1ZCKLXRRB4CjEw0(e As Foxtable.ControlEventArgs)

        ' Doubling single quotes stops a quote typed in a box from ending the string literal in
        ' the filter text.
        Dim V1 As String = Replace(e.Form.Controls("条件一").text, "'", "''")
        Dim V2 As String = Replace(e.Form.Controls("条件二").text, "'", "''")
        Dim V3 As String = Replace(e.Form.Controls("条件三").text, "'", "''")
        Dim V4 As String = Replace(e.Form.Controls("条件四").text, "'", "''")
        Dim V5 As String = Replace(e.Form.Controls("条件五").text, "'", "''")
        Dim V6 As String = Replace(e.Form.Controls("条件六").text, "'", "''")
        Dim cols() As String = {"员工编号", "员工姓名", "公司邮箱", "省份", "城市", "劳动合同类型", "人员类别", "职员身份", "性别"}
        Dim consa1, consa2, consa3, consa4, consa5, consa6 As String
        consa1 = ""
        consa2 = ""
        consa3 = ""
        consa4 = ""
        consa5 = ""
        consa6 = ""
        ' Each pass adds one test per column to each of the six conditions, joined by "or" after
        ' the first. Conditions one to three use like '%value%', and four to six need an exact
        ' match. With V1 = "王", consa1 becomes 员工编号 like '%王%' or 员工姓名 Like '%王%' and so on
        ' through 性别.
        For Each col As String In cols
            If consa1 = "" Then
                consa1 = consa1 & col & " like '%" & V1 & "%' "
            Else
                consa1 = consa1 & " or " & col & " Like '%" & V1 & "%' "
            End If
            If consa2 = "" Then
                consa2 = consa2 & col & " like '%" & V2 & "%' "
            Else
                consa2 = consa2 & " or " & col & " Like '%" & V2 & "%' "
            End If
            If consa3 = "" Then
                consa3 = consa3 & col & " like '%" & V3 & "%' "
            Else
                consa3 = consa3 & " or " & col & " Like '%" & V3 & "%' "
            End If
            If consa4 = "" Then
                consa4 = consa4 & col & " = '" & V4 & "' "
            Else
                consa4 = consa4 & " or " & col & " = '" & V4 & "' "
            End If
            If consa5 = "" Then
                consa5 = consa5 & col & " = '" & V5 & "' "
            Else
                consa5 = consa5 & " or " & col & " = '" & V5 & "' "
            End If
            If consa6 = "" Then
                consa6 = consa6 & col & " = '" & V6 & "' "
            Else
                consa6 = consa6 & " or " & col & " = '" & V6 & "' "
            End If
        Next

        consa1 = "(" & consa1 & ")"
        consa2 = "(" & consa2 & ")"
        consa3 = "(" & consa3 & ")"
        consa4 = "(" & consa4 & ")"
        consa5 = "(" & consa5 & ")"
        consa6 = "(" & consa6 & ")"

        ' Rows with 是否选中 = 1 are always excluded. Conditions one to three are always added, and an
        ' empty box gives like '%%'. Conditions four to six are added only when their box has
        ' text, since otherwise they would ask for a column equal to an empty string.
        Dim filterstr As String = "(是否选中 is null or 是否选中 <> 1 ) and " & consa1 & " and " & consa2 & " and " & consa3
        If V4 <> "" Then
            filterstr = filterstr & " and " & consa4
        End If
        If V5 <> "" Then
            filterstr = filterstr & " and " & consa5
        End If
        If V6 <> "" Then
            filterstr = filterstr & " and " & consa6
        End If

        Tables(e.Form.Name & "_Table2").Filter = filterstr
        ' Shows the full filter text on the form.
        e.Form.Controls("条件汇总").text = filterstr

    End Sub

#End Region

#Region "佣金跟踪表1"
    Public Sub Azzu7C7xOMnx9aqKa(e As Foxtable.ControlEventArgs)

        Dim oT1 As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        ' Shows only rows of type 月底值 or 当月数据不变 where at least one of the five cd numbers is
        ' negative.
        oT1.Filter = "storageRowType in ('月底值','当月数据不变') and " & "(cd1Num < 0 or cd2Num<0 or cd3Num <0 or cd4Num <0 or cd5Num < 0)"

    End Sub

#End Region

#Region "设备维护_维护计划管理"
    Public Sub AoCg9uuxY6wORwxjU(e As Foxtable.ControlEventArgs)

        Functions.Execute("打开窗口通用方法", "设备维护_维护计划管理", 1)


    End Sub


#End Region

#Region "MK013_出入库单"
    Public Sub AWZ7yCFSkEGwZBRam(e As Foxtable.ControlEventArgs)

        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2018)

    End Sub
#End Region

#Region "MK028_工资发放填写"
    Public Sub AzuJqnCIv1VENyZb3(e As Foxtable.FormEventArgs)

        ' The 刷新 click runs before either table gets its new load filter and reloads.
        e.Form.Controls("刷新").PerformClick()

        ' Only rows with moneyBeClear = 0 are loaded, and the view filter then shows only those
        ' whose _Identify is null.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.moneyBeClear = 0"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Filter = "_Identify is null"

        ' A null 工资部门 and a 工资部门 of 0 are both treated as having no department.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "(工资部门 is null or 工资部门 = 0) and moneyBeClear = 0 "
        Tables(e.Form.Name & "_Table2").DataTable.Load()
        Tables(e.Form.Name & "_Table2").Sort = "劳动合同类型,部门名称,省份"

    End Sub

#End Region

#Region "HR_出差申请_取消按钮"
    Public Sub AIcrFAuPMd5p3CtPa(e As Foxtable.ControlEventArgs)

        e.Form.Close()

    End Sub

#End Region

#Region "财务入库_财务入库单_单号取值"

    Public Sub AyPGJAHlnHOhj3MC9(e As Foxtable.ControlEventArgs)

        ' The sender's text is both the key passed to the connection function and the data source
        ' name given to Fill.
        Dim yonyongcode As String = e.Sender.text

        Functions.Execute("连接用友数据源全部", yonyongcode)

        Dim sql As String = e.Form.Controls("sql").text
        Dim sqlmy As String = Functions.Execute("用友入库单验收人保管人", yonyongcode)
        ' Fills two placeholders in the form's SQL template: *验收人保管人* gets the fragment returned
        ' by the shared function, and *条件* limits rows to those with a null rdrecords01.autoId.
        sql = sql.Replace("*验收人保管人*", sqlmy).Replace("*条件*", "rdrecords01.autoId is null")

        Tables(e.Form.Name & "_Table1").Fill(sql, yonyongcode)
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "rdrecords01.autoId is null"
        Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub
#End Region

#Region "HR_HR_导入OA销售请假流"
    Public Sub AQGUuenzcoZQCI6OO(e As Foxtable.ControlEventArgs)

        Forms("考勤管理_导入OA销售请假流").Show()

    End Sub


#End Region

#Region "HR_员工花名册"
    Public Sub AZZHOW1bCEMvGiYV3(e As Foxtable.ControlEventArgs)

        ' Loads only staff whose 雇佣状态 is 在职, earliest 到职日期 first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 雇佣状态  = '在职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 到职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()

    End Sub

#End Region

#Region "工资计算设定表单"
    Public Sub Az4rLzUzjV82WoTam(e As Foxtable.ControlEventArgs)

        ' Discards unsaved changes to the current row of the settings table, then closes the form.
        Tables("内勤模块_费用管理_计算设定_Table1").Current.Reject()
        e.Form.Close()

    End Sub

#End Region

#Region "HR_HR_出勤异常"
    Public Sub AHfBIlZ4q8hSbLdXZ(e As Foxtable.ControlEventArgs)
        Dim Contorl1 As Foxtable.WinForm.Control = e.Form.Controls("旷工天数")
        Dim Contorl2 As Foxtable.WinForm.Control = e.Form.Controls("Label7")
        ' The absence-day box and its label are shown only for 旷工. Any other choice hides them and
        ' resets the day count to 0, so no hidden value is left behind.
        If e.Sender.text = "旷工" Then
            Contorl1.Visible = True
            Contorl2.Visible = True
        Else
            Contorl1.Visible = False
            Contorl2.Visible = False

            e.Form.Controls("旷工天数").value = 0
        End If


    End Sub

#End Region

#Region "MK013_出入库单"
    Public Sub AxltzNEDDE1U70wsD(e As Foxtable.ControlEventArgs)

        e.Form.Controls("保存标记").value = 1

    End Sub
#End Region

End Module
