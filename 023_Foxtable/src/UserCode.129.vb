' Event handlers for Foxtable forms. Each handler reads controls through e.Form and works on the
' grid named after the form plus "_Table1", or on the shared tables, variables, functions and
' forms reached through OO_00oOO. Some handlers trigger others by clicking buttons in code, or
' hand values to another form through Vars before opening it. Option Compare Text makes every
' string "=" test below case-insensitive.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    '显示及隐藏  社保缴费地区
    Public Sub A5KBi53XfM6P9WnBA(ByVal e As Foxtable.ControlEventArgs)
        ' A "非销售" person type always disables the area box, whatever the contract type, but leaves
        ' any text already in it.
        Dim personType As String = e.Form.Controls("personType").text
        If personType = "非销售" Then
            e.Form.Controls("socialInsuranceArea").enabled = False

        Else
            ' Only the two contract types that include a labour contract enable the area. ReadOnly
            ' is lifted only while the record status is still editable ("新增", "暂存" or "劳资退回"). In
            ' other statuses ReadOnly keeps whatever value it already had.
            If e.Sender.text = "劳动合同" Or e.Sender.text = "实习协议和劳动合同" Then
                e.Form.Controls("socialInsuranceArea").enabled = True
                If e.Form.Controls("status").text = "新增" Or e.Form.Controls("status").text = "暂存" Or e.Form.Controls("status").text = "劳资退回" Then
                    e.Form.Controls("socialInsuranceArea").ReadOnly = False
                End If
            Else
                ' Any other contract type disables the area and empties it, so no stale area is
                ' kept.
                e.Form.Controls("socialInsuranceArea").enabled = False
                e.Form.Controls("socialInsuranceArea").text = ""
            End If

        End If
    End Sub

    Public Sub AVNniFF44jLCyadEx(ByVal e As Foxtable.ControlEventArgs)

        Dim v_年 As Integer
        Dim v_月 As Integer

        v_年 = e.Form.Controls("年").value
        v_月 = e.Form.Controls("月").value

        ' The filter is built from the year and month controls. For example, 年 = Y and 月 = 3 gives
        ' " year(入职日期) = Y and month(入职日期) = 3 ". The filter and the order must both be set before
        ' Load, which fetches the matching rows.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(入职日期)  = " & v_年 & " and  month(入职日期)  = " & v_月 & "  "

        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "

        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load

    End Sub

    '选择地区
    Public Sub AsUsHIobNHGIkfADb(ByVal e As Foxtable.ControlEventArgs)
        ' District is emptied each time this handler runs, so a value chosen under the earlier
        ' selection does not remain.
        e.Form.Controls("District").value = ""
    End Sub

    Public Sub ASdtcl3AwtffF9Sb1(ByVal e As Foxtable.ControlEventArgs)
        ' The region table is loaded only if it is not already in memory, so repeated drop-downs
        ' do not reload it.
        If Not OO_00oOO.DataTables.Contains("基础档案_行政区域") Then
            OO_00oOO.DataTables.Load("基础档案_行政区域")
        End If
        Dim filter As String = e.Form.Controls("Province").Value
        ' The combo list holds the 市 values of the rows whose 省 equals the chosen Province.
        e.Sender.ComboList = OO_00oOO.DataTables("基础档案_行政区域").GetComboListString("市", "省 = '" & filter & "'")
    End Sub

    '搜索表格
    Public Sub AeXSJItWs1hPstAgS(ByVal e As Foxtable.ControlEventArgs)
        ' The same keyword is matched as a substring against six columns, joined with "or". Each
        ' single quote is doubled so it stays inside the string literal. For example, O'Neil
        ' becomes O''Neil.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & _
                                                          "%'  or  员工编号  Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & _
                                                           "%' or 公司邮箱  Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & _
                                                           "%' or 部门名称   Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & _
                                                           "%'  or  公司电话  Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & _
                                                         "%'   or   通讯电话    Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & "%'  "

    End Sub

    Public Sub AJF6t3aiDj4aAEewH(ByVal e As Foxtable.ControlEventArgs)
        ' Each check shows a message and exits before any row is added, so a blank payer account
        ' or a zero amount never creates a record.
        If e.Form.Controls("付款人帐号").text = "" Then MessageBox.Show("付款人不可为空") : Exit Sub
        If (e.Form.Controls("金额").value = 0) Then MessageBox.Show("付款金额不可为空") : Exit Sub

        ' AddNew makes the new row Current, so every assignment below fills that row. Save then
        ' stores it.
        OO_00oOO.Tables(e.Form.Name & "_Table1").AddNew()
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("付款人名称") = e.Form.Controls("付款人名称").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("付款人帐号") = e.Form.Controls("付款人帐号").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("付款帐号开户行") = e.Form.Controls("付款帐号开户行").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("是否工行帐号") = e.Form.Controls("是否工行帐号").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("收款人名称") = e.Form.Controls("收款人名称").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("收款银行") = e.Form.Controls("收款银行").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("收款帐号开户行") = e.Form.Controls("收款帐号开户行").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("收款地区") = e.Form.Controls("收款地区").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("收款人帐号") = e.Form.Controls("收款人帐号").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("币种") = e.Form.Controls("币种").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("金额") = e.Form.Controls("金额").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("付款用途") = e.Form.Controls("付款用途").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("备注") = e.Form.Controls("备注").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("打款类型") = e.Form.Controls("打款类型").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("staffId") = e.Form.Controls("staffId").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current("companyFullName") = e.Form.Controls("companyFullName").text
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Save()
        ' Only the payee, amount and note controls are cleared. The payer fields stay filled for
        ' the next entry.
        e.Form.Controls("收款银行").text = Nothing
        e.Form.Controls("收款人名称").text = Nothing
        e.Form.Controls("收款帐号开户行").text = Nothing
        e.Form.Controls("收款人帐号").text = Nothing
        e.Form.Controls("收款地区").text = Nothing
        e.Form.Controls("金额").text = Nothing
        e.Form.Controls("备注").text = Nothing
        ' The count and sum are recomputed after the save, so they include the row just added.
        e.Form.Controls("总笔数").value = OO_00oOO.Tables(e.Form.Name & "_table1").Rows.Count
        e.Form.Controls("总金额").value = OO_00oOO.Tables(e.Form.Name & "_table1").Compute("Sum(金额)")
    End Sub

    Public Sub ATn7ZMMJDOnnpDJdQ(ByVal e As Foxtable.FormEventArgs)
        ' Clicking button6 in code runs that button's own click handler.
        e.Form.Controls("button6").performClick()
    End Sub

    Public Sub Alz1oP315xdSuSEMn(ByVal e As Foxtable.ControlEventArgs)
        Dim textValue As String = CStr(e.Sender.text).Replace("'", "''")
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "问题 like '%" & textValue & "%' or 答案 like '%" & textValue & "%'"
    End Sub

    Public Sub AY0fJzEtm5zXvuF23(ByVal e As Foxtable.FormEventArgs)
        ' The year and month are written before button1 is clicked, so its handler reads the new
        ' values.
        Dim 当前时间 As DateTime = Foxtable.OO_00oOO.Functions.Execute("返回当前薪资年月")
        e.Form.Controls("belongedYear").value = 当前时间.Year
        e.Form.Controls("belongedMonth").value = 当前时间.Month

        '产生实时数据，
        e.Form.Controls("button1").performClick()
        e.Form.Controls("button3").text = "导入" & 当前时间.Year & "年" & 当前时间.Month & "月的非销售房租至其他代扣列"
        '调用表头中文化函数

        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub AHPge1MxmK8Fq2JBr(ByVal e As Foxtable.ControlEventArgs)


        ' Rows are walked from the last index down. A deletion then cannot shift the indexes still
        ' to be visited. Only rows in the Added or Modified state are deleted; unchanged rows
        ' stay.
        For i As Integer = OO_00oOO.Tables(e.Form.Name & "_table1").Rows.Count - 1 To 0 Step -1

            Dim Row As Foxtable.Row = OO_00oOO.Tables(e.Form.Name & "_table1").Rows(i)
            Dim rowState As Foxtable.DataRowState = Row.DataRow.RowState

            If rowState = Foxtable.DataRowState.Added Or rowState = Foxtable.DataRowState.Modified Then

                Row.Delete()

            End If

        Next

    End Sub

    Public Sub ASmscOIJi58TB04Om(ByVal e As Foxtable.ControlEventArgs)
        ' The drop-down list is whatever the named function returns for these two arguments.
        e.Sender.combolist = OO_00oOO.Functions.Execute("查询公共列表数据值", "requestDepartmentGroup", "招聘")

    End Sub

    Public Sub AW7V1yN8ZNzvx8stR(ByVal e As Foxtable.FormEventArgs)
        ' Each business table is loaded only when it is not already present.
        If Not Foxtable.OO_00oOO.DataTables.Contains("商务模块_商业流向数据") Then
            OO_00oOO.DataTables.Load("商务模块_商业流向数据")
        End If
        If Not Foxtable.OO_00oOO.DataTables.Contains("商务模块_品名矫正") Then
            OO_00oOO.DataTables.Load("商务模块_品名矫正")

        End If

        e.Form.BaseForm.WindowState = System.Windows.Forms.FormWindowState.Maximized
        e.Form.BaseForm.ShowInTaskbar = True
    End Sub

    Public Sub Agd3X8Uz7gPw7T824(ByVal e As Foxtable.TreeViewEventArgs)
        ' The parameter joins the 数据源 text and the node's _Identify value with "|". For example,
        ' source "A" and id 12 give "A|12". It is passed to the opened form through Vars.
        Dim formId As Integer = e.Node.DataRow("_Identify")
        Dim param = e.Form.Controls("数据源").text & "|" & formId
        OO_00oOO.Vars("窗口传递参数文本") = param
        OO_00oOO.Forms("精武门用友部门对照表_选择用友部门").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub A4hWgdNyAuDYITqm3(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Functions.Execute("打开窗口通用方法", "销售模块_个体工商户_银行账户管理", 1)


    End Sub

    Public Sub AAqJNhGz59zhF20za(ByVal e As Foxtable.ControlEventArgs)
        ' The three Vars must be set before Open. The two "|"-separated field lists each hold two
        ' names, in matching order.
        OO_00oOO.Vars("通用模块_传递窗口名称") = "劳资模块_市场划分_市场分配"
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "市场负责员工编号|市场负责员工"
        OO_00oOO.Forms("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AkDDdayjCf4XATu12(ByVal e As Foxtable.FormEventArgs)
        ' The header function runs on the grid before 刷新 is clicked.
        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        e.Form.Controls("刷新").PerformClick()
    End Sub

End Module
