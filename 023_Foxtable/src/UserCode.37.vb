' Event handlers for Foxtable forms that filter, load, delete and export rows of the grid table
' named after the form plus "_Table1" or "_Table2", open other forms, and prefill a login form
' from ProjectConfig. Forms pass values to each other through Foxtable.Vars: a sender writes keys,
' and the receiver reads them and then resets them to an empty string so a later opening does not
' see stale values. Option Compare Text makes = and <> string tests in this file case-insensitive.
Option Compare Text
Imports System.Windows.Forms
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Each non-empty control adds one clause, and the clauses are joined with AND. For example,
    ''' staff "li" plus company "A" gives "(staffId like '%li%' or staffName like '%li%' or email
    ''' like '%li%') AND belongedCompany =  'A'".
    ''' </summary>
    Public Sub AKssefc5NRFevWVjv(ByVal e As Foxtable.ControlEventArgs)
        Dim strList As List(Of String) = New List(Of String)
        Dim tmp As String

        Dim ctlstaff = e.Form.Controls("staff")
        If ctlstaff.text.trim() <> "" Then
            ' Wrapping "[", "%" and "*" in brackets makes the like pattern match them literally,
            ' and doubling "'" keeps the quoted literal closed. For example, "50%" becomes
            ' "50[%]".
            Dim staffText As String = CStr(ctlstaff.text.trim()).Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]").Replace("'", "''")
            tmp = "(staffId like '%" & staffText & "%' or staffName like '%" & staffText & "%' or email  like '%" & staffText & "%')"
            strList.Add(tmp)
        End If
        ctlstaff = Nothing

        Dim ctleampcompany = e.Form.Controls("belongedCompany")
        ' The value "全部" means no restriction, so no clause is added for this column.
        If ctleampcompany.Value IsNot Nothing And ctleampcompany.value <> "全部" Then
            tmp = "belongedCompany =  '" & CStr(ctleampcompany.Value).Replace("'", "''") & "'"
            strList.Add(tmp)
        End If
        ctleampcompany = Nothing

        Dim ctlstaffType = e.Form.Controls("staffType")
        If ctlstaffType.Value IsNot Nothing And ctlstaffType.value <> "全部" Then
            tmp = "staffType=  '" & CStr(ctlstaffType.Value).Replace("'", "''") & "'"
            strList.Add(tmp)
        End If
        ctlstaffType = Nothing

        ' When no control contributed, Join returns an empty string, which clears the table's
        ' filter.
        tmp = String.Join(" AND ", strList.ToArray)
        Tables(e.Form.Name & "_Table1").Filter = tmp
    End Sub

    Public Sub A8Ci5PDdIc7uto7Y9(ByVal e As Foxtable.ControlEventArgs)
        Dim xtNameBox = e.Form.Controls("XTName")
        xtNameBox.text = ""
    End Sub

    Public Sub AGz1iG1qefZ8tJYCJ(ByVal e As Foxtable.ControlEventArgs)
        Dim tbxfz = Tables(e.Form.Name & "_Table1")
        Dim dr As DialogResult
        ' With no current row the handler only shows a message. Otherwise the user must press OK
        ' before anything is deleted.
        If tbxfz.Current Is Nothing Then
            MsgBox("请先选中行")
            Exit Sub
        Else
            dr = MessageBox.Show("是否确认删除?", "确认", MessageBoxButtons.OKCancel)
            If dr = DialogResult.OK Then
            Else
                Exit Sub
            End If
            tbxfz.Current.Delete()
            ' Save runs after Delete so the removal is written to the data source, not just to the
            ' grid.
            tbxfz.Save()
        End If
    End Sub

    Public Sub AZs0BqpSEP6UC5pIr(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_畅皓_库存管理").Show(2147483647, 2147483647)
    End Sub

    Public Sub AHrAO0gvVSe50xTwd(ByVal e As Foxtable.ControlEventArgs)
        Dim year As String = e.Form.Controls("y").Value
        ' An empty year falls back to the current year and is written back to the control so the
        ' form shows what was loaded.
        If year = "" Then
            Dim nowDate As Date = Now()
            year = nowDate.Year
            e.Form.Controls("y").Value = year
        End If
        Dim bgdate = CDate(year & "-01-01")
        Dim eddate = CDate(year & "-12-31")
        ' The filter keeps rows with beDel=0 whose startDate–endDate span overlaps the year. A
        ' record that starts in the previous year and ends in this one passes, because its endDate
        ' is on or after the first day and its startDate is before the last day.
        Dim cuFilter As String = "beDel=0 and startDate<='" & eddate & "' and endDate>='" & bgdate & "' "

        ' LoadFilter is set before Load so the reload fetches only the matching rows.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = cuFilter
        Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub

    Public Sub Af3gdllcAnJeINflQ(ByVal e As Foxtable.FormEventArgs)
        Dim arr = {"日期", "区域", "收件人", "快递公司", "快递单号", "重量", "寄件人", "收件人联系电话", "收件地址", "寄件备注", "寄件单位", "寄件地址", "寄件省", "寄件市", "寄件区", "寄件人联系电话", "收件省", "收件市", "收件单位", "收件人工号"}
        Dim i As String

        ' Each name is used both as a control name and as a column name of the current row, so the
        ' two must match exactly.
        For Each i In arr
            e.Form.controls(i).value = Foxtable.Tables("基础工具快递管理_Table1").Current(i)
        Next
    End Sub

    Public Sub AZWFPgaFYV2Vu0J7d(ByVal e As Foxtable.ControlEventArgs)
        Dim tb2 As String = e.Form.Name & "_Table2"
        Dim row = Foxtable.Tables(tb2).Current
        If row Is Nothing Then
            MsgBox("未选择又侧数据")
            Exit Sub
        End If
        ' The row is deleted without Save. The click on button4 runs that button's Click handler
        ' after the deletion.
        row.Delete()
        e.Form.Controls("button4").performClick()
    End Sub


    Public Sub A0sSlHk46hXqz4srO(ByVal e As Foxtable.FormEventArgs)
        Foxtable.Functions.Execute("初始化年假数据")
        ' The Date column and the two user styles are added to the loaded DataTable before
        ' button2's handler runs.
        Tables(e.Form.Name + "_Table1").DataTable.DataCols.add("工作满一年日", GetType(Date))
        Tables(e.Form.Name + "_Table1").DataTable.AddUserStyle("年假剩余列", System.Drawing.Color.Lime, System.Drawing.Color.Black)
        Tables(e.Form.Name + "_Table1").DataTable.AddUserStyle("红色", System.Drawing.Color.Red, System.Drawing.Color.Black)


        e.Form.Controls("窗口传递参数文本").text = Foxtable.Vars("窗口传递参数文本")
        ' Two months are subtracted first, so in January and February the previous year is chosen,
        ' and from March on the current one.
        e.Form.Controls("年度").value = Now.AddMonths(-2).Year
        ' The passed text is cleared after being copied into the control.
        Foxtable.Vars("窗口传递参数文本") = ""
        e.Form.Controls("button2").performClick()

    End Sub

    Public Sub AkzDmJKmIS8iXTPat(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button9").performClick()
    End Sub

    Public Sub APmBq2zDz4br2xArd(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Vars("窗口传递人员字段") = "员工编号,员工姓名"
        Foxtable.Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Foxtable.Vars("窗口传递人员字段条件") = " 职员身份='销售' "

        Foxtable.Vars("通用模块_传递窗口名称") = e.Form.Name
        ' Source fields and receiving controls pair up by position: 员工编号 goes to staffId3 and 员工姓名
        ' goes to staffName3.
        Foxtable.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Foxtable.Vars("通用模块_传递控件接收字段") = "staffId3|staffName3"
        Forms("通用模块_人员信息_全自定义查询").show(2147483647, 2147483647)

    End Sub

    Public Sub A7IB2danyAAbWzi35(ByVal e As Foxtable.ControlEventArgs)
        ' The text must contain at least one "|". For example, "x|订单" gives the table name "订单",
        ' while text without "|" makes the index throw.
        Dim tableName As String = e.Form.Controls("窗口传递参数").text.split("|")(1)
        Foxtable.Tables(tableName).SetColVisibleWidth(e.form.controls("显示列名").text)
        e.Form.Close()
    End Sub

    Public Sub Aqb64yjwdd9ccNr1a(ByVal e As Foxtable.ControlEventArgs)
        Dim tbxfz = Tables(e.Form.Name & "_Table1")
        tbxfz.filter = "工资类型 = '当月薪资转正'"
    End Sub

    Public Sub ASV0LHpXDuGW2nzBH(ByVal e As Foxtable.ControlEventArgs)
        ' The combo list is rebuilt from the distinct status values each time this event fires.
        e.sender.ComboList = Functions.Execute("SQLExecuteReader", "select distinct status from lyg_silkarmor_order").getComboliststring("status")
    End Sub

    Public Sub AE8X0Q21z6hWdw9E9(ByVal e As Foxtable.ControlEventArgs)
        Forms("内勤模块_费用计算_设置计算规则").show(2147483647, 2147483647)
    End Sub


    Public Sub AUlIqVi3x09RetMzl(ByVal e As Foxtable.ControlEventArgs)
        Dim sd As New System.Windows.Forms.SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        If sd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim ep As New Foxtable.SaveExcelFlags
            ep.RowNumber = True
            ep.CellStyle = True
            ' Only visible rows and columns are exported, with row numbers and cell styles. The
            ' saved file is then opened with its associated program.
            ep.VisibleOnly = True
            Tables(e.Form.Name + "_Table1").SaveExcel(sd.FileName, "流向明细数据", ep)
            Dim ps As New Foxtable.Process
            ps.File = sd.FileName
            ps.Start()
        End If
    End Sub

    Public Sub ALdrF8FfUlhgjGQ0D(ByVal e As Foxtable.ControlEventArgs)
        Dim str As String = e.Sender.Text
        str = str.Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]").Replace("'", "''")

        Dim filter As String
        ' "[", "%", "*" and "'" are escaped above, so the same text is matched against each of these
        ' four columns.
        For Each i In {"cInvName", "cInvStd", "alias", "CAS"}
            filter &= " or " & i & " like '%" & str & "%'"
        Next

        ' Every pass prepends " or ", so the string starts with " or ". Trim removes the spaces,
        ' Trim("o"c) then removes the leading "o", and Trim("r"c) removes the "r". The trailing
        ' "'" stops either end being cut further.
        filter = filter.Trim().Trim("o"c).Trim("r"c)

        Tables(e.Form.Name & "_Table1").filter = filter
    End Sub

    Public Sub AQpS49YEfyLLL0jp9(ByVal e As Foxtable.ControlEventArgs)
        ' When this call returns True, the handler returns without opening the form.
        If Foxtable.Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If
        Forms("销售模块_查看未关联库存点的三级分销").show(2147483647, 2147483647)
    End Sub

    Public Sub ATazW9oxx1fJUr9ms(ByVal e As Foxtable.ControlEventArgs)
        Forms("维护费_办事处房租查询").show(2147483647, 2147483647)
    End Sub


    Public Sub AOYuaf2yUKasZ5AXY(ByVal e As Foxtable.FormEventArgs)
        Dim str As String = Foxtable.Vars("窗口传递参数文本")
        ' Only a value whose first "|" part is "新增" fills staffId. An empty string splits to a
        ' single empty part and is skipped.
        If str.split("|")(0) = "新增" Then
            e.Form.Controls("staffId").text = str.split("|")(1)

        End If

        Foxtable.Vars("窗口传递参数文本") = ""

    End Sub

    Public Sub A5TrNp2BozPGlaYBi(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Vars("编辑器校验") = 1
    End Sub

    Public Sub ALQIisUt8gyQmtLY6(ByVal e As Foxtable.FormEventArgs)
        e.Form.BaseForm.ShowInTaskbar = True
        Dim userIdBox As WinForm.TextBox = e.Form.Controls("UserID")
        Dim passwordBox As WinForm.TextBox = e.Form.Controls("Userpassword")
        Dim ck As WinForm.CheckBox = e.Form.Controls("CheckBox1")
        ' Saved credentials are loaded only when a stored UserID exists, and the checkbox is
        ' ticked in exactly that case.
        If ProjectConfig.GetConfigValue("UserID", "") <> "" Then
            userIdBox.Value = ProjectConfig.GetConfigValue("UserID", "")
            passwordBox.Value = ProjectConfig.GetConfigValue("Userpassword", "")
        End If
        If ProjectConfig.GetConfigValue("UserID", "") <> "" Then
            ck.Checked = True
        Else
            ck.Checked = False
        End If
    End Sub

    Public Sub AJOlqLPsVh2VL7Yjt(ByVal e As Foxtable.ControlEventArgs)
        If Foxtable.Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_工资条") Then
            ' Each table is loaded only if it is not already in DataTables, so reopening the form
            ' does not load it again.
            If Not Foxtable.DataTables.Contains("劳资人事_工资条") Then
                Foxtable.DataTables.Load("劳资人事_工资条")
            End If
            If Not Foxtable.DataTables.Contains("劳资人事_工资说明") Then
                Foxtable.DataTables.Load("劳资人事_工资说明")
            End If
            Foxtable.Forms("劳资人事_工资条_特殊销售").show(2147483647, 2147483647)
        Else
            MessageBox.Show("您好,您没有查看权限,请联系管理员!")
        End If
    End Sub

    Public Sub AqfAwXQawwtN1UOHa(ByVal e As Foxtable.ControlEventArgs)
        ' Or does not short-circuit, so all four permission calls run. Passing any one of them
        ' lets the handler continue to the repeat-click check.
        If ((Foxtable.Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") Or Foxtable.Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限")) Or Foxtable.Functions.Execute("ZMQX", "商务_销售_商务销售管理_协调主管")) Or Foxtable.Functions.Execute("ZMQX", "商务_销售_商务销售管理_营销中心") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        If Foxtable.Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If
        Forms("商务模块_流向管理新_流向数据").show(2147483647, 2147483647)
    End Sub
End Module
