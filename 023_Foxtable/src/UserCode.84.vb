' Event handlers for several archive-management forms in Foxtable. They add and save rows, unlock
' controls for editing, build filter expressions from search boxes, reload and export tables, and
' format grid columns. Most handlers find their grid by joining the form name with "_Table1" or
' "_Table2", so each form's tables must follow that naming. Handlers that open another form first
' write values into the shared Vars dictionary, which the opened form reads when it loads; the
' Open handler below reads "窗口传递参数数字" this way. Option Compare Text makes the =, <> and Like
' string comparisons in this module case-insensitive.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
'行政模块_档案管理_操作登记 档案查阅 Click
#Region "档案查阅"
Public Sub A6vj0bETDsBciN6rq(ByVal e As Foxtable.ControlEventArgs)
    Tables("行政模块_档案管理_Table6").AddNew()
    ' Current is the row that AddNew just created, so these two field writes must come after
    ' AddNew. Otherwise they would overwrite whichever row was selected before.
    Tables("行政模块_档案管理_Table6").Current("操作方式") = "查阅"
    Tables("行政模块_档案管理_Table6").Current("状态") = "未结"
    Forms("行政模块_档案管理_操作登记").Open(2147483647, 2147483647)

End Sub
#End Region
'行政模块_档案管理_操作登记 markepd Click
#Region "markepd"
Public Sub AZ5UJcarW30izFGWC(ByVal e As Foxtable.ControlEventArgs)
    ' Editing is unlocked only when the form's status is not "已审核". Buttons 1, 5 and 6 are enabled
    ' and Button3 is disabled, which switches the form into its edit state.
    If e.Form.Controls("状态").text <> "已审核" Then
        ' Every name in this array must match a control on the form, because each one is looked up
        ' by name in the loop.
        Dim myArry() As String = {"备注", "部门", "采血针订单", "出库单回执日期", "客户类型", "点刺液订单", "发票签收回执日期", "方式", "粉尘螨", "负责人", "负责人工号", "金额", "领料原因", "录入人", "录入人工号", "录入日期", "日期", "审核人", "审核人工号", "审核日期", "收货人", "收货地址", "收货人电话", "阳性对照", "一次性实用采血针", "阴性对照", "状态", "总数量"}
        For Each aryStr As String In myArry
            e.Form.Controls(aryStr).Enabled = True
        Next
        e.Form.Controls("Button1").Enabled = True
        e.Form.Controls("Button5").Enabled = True
        e.Form.Controls("Button6").Enabled = True
        e.Form.Controls("Button3").Enabled = False
    Else
        MessageBox.Show("您好,您没有权限")
    End If

End Sub
#End Region
'行政模块_档案管理_操作登记 选择负责人 Click
#Region "选择负责人"
Public Sub Acaj0TP4y9wzGUnvv(ByVal e As Foxtable.ControlEventArgs)
    ' These values set up the shared multi-select picker and must be written before it is shown.
    ' Header widths come as name|width pairs. Source fields map by position to receiving controls:
    ' 员工编号 goes to recordStaffId and 员工姓名 goes to recordStaffName, and several picks are joined
    ' with ",".
    Vars("窗口传递查询字段") = "员工编号,员工姓名"
    Vars("窗口传递显示字段表头") = "员工编号|100|员工姓名|100"
    Vars("窗口传递查询条件") = " 职员身份='非销售' "
    Vars("通用模块_传递窗口名称") = e.Form.Name
    Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
    Vars("通用模块_传递控件接收字段") = "recordStaffId|recordStaffName"
    Vars("通用模块_传递多选分割符") = ","
    Vars("窗口传递数据表名") = "基础档案_员工"
    Forms("实验记录本_通用_数据多选").Show(200, 200)

End Sub
#End Region
'行政模块_档案管理_操作登记 selectId 录入检验
#Region "selectId 录入检验"
Public Sub AfwpqUaxRP39tEOg0(ByVal e As Foxtable.ControlEventArgs)
 ' The entry is cancelled when the sender has no value, so an empty selection is never committed.
 If e.Sender.Value Is Nothing Then
        e.Cancel = True
    End If

End Sub
#End Region
'行政模块_档案管理_操作登记 搜素 Click
#Region "搜素"
Public Sub AalqVF42Ckv6qpOEE(ByVal e As Foxtable.ControlEventArgs)
    ' Single quotes are doubled so the typed text stays inside the quoted literal of the filter
    ' expression.
    Dim str11 As String = Replace(e.Form.Controls("条件一").text, "'", "''")
    Dim str22 As String = Replace(e.Form.Controls("条件二").text, "'", "''")
    Dim str33 As String = Replace(e.Form.Controls("条件三").text, "'", "''")
    Dim str44 As String = Replace(e.Form.Controls("条件四").text, "'", "''")
    Dim str55 As String = Replace(e.Form.Controls("条件五").text, "'", "''")
    Dim str66 As String = Replace(e.Form.Controls("条件六").text, "'", "''")

    ' Each condition box becomes one OR group over these eight fields. Boxes one to three use
    ' substring Like matching, and boxes four to six need an exact match.
    Dim strArrys() As String = {"员工编号", "员工姓名", "公司邮箱", "省份", "城市", "劳动合同类型", "人员类别", "职员身份"}
    Dim strYG1 As String = "", strYG2 As String = "", strYG3 As String = "", strYG4 As String = "", strYG5 As String = "", strYG6 As String = ""
    For Each fieldName As String In strArrys
        If strYG1 = "" Then
            strYG1 &= fieldName & " like '%" & str11 & "%' "
        Else
            strYG1 &= " or " & fieldName & " Like '%" & str11 & "%' "
        End If

        If strYG2 = "" Then
            strYG2 &= fieldName & " like '%" & str22 & "%' "
        Else
            strYG2 &= " or " & fieldName & " Like '%" & str22 & "%' "
        End If

        If strYG3 = "" Then
            strYG3 &= fieldName & " like '%" & str33 & "%' "
        Else
            strYG3 &= " or " & fieldName & " Like '%" & str33 & "%' "
        End If

        If strYG4 = "" Then
            strYG4 &= fieldName & " = '" & str44 & "' "
        Else
            strYG4 &= " or " & fieldName & " = '" & str44 & "' "
        End If

        If strYG5 = "" Then
            strYG5 &= fieldName & " = '" & str55 & "' "
        Else
            strYG5 &= " or " & fieldName & " = '" & str55 & "' "
        End If

        If strYG6 = "" Then
            strYG6 &= fieldName & " = '" & str66 & "' "
        Else
            strYG6 &= " or " & fieldName & " = '" & str66 & "' "
        End If
    Next
    ' Each OR group is wrapped in parentheses so that the AND joins below combine whole groups,
    ' not single terms.
    strYG1 = "(" & strYG1 & ")"
    strYG2 = "(" & strYG2 & ")"
    strYG3 = "(" & strYG3 & ")"
    strYG4 = "(" & strYG4 & ")"
    strYG5 = "(" & strYG5 & ")"
    strYG6 = "(" & strYG6 & ")"
    ' Groups one to three are always included. An empty box there becomes like '%%', which matches
    ' any row with a non-null value in one of the fields. Only rows whose 是否选中 is null or not 1
    ' are kept. For example, 条件一 = "张" gives (员工编号 like '%张%' or 员工姓名 Like '%张%' ...).
    Dim str As String = "(是否选中 is null or 是否选中 <> 1 ) and " & strYG1 & " and " & strYG2 & " and " & strYG3
    ' The exact-match groups are added only when their box has text. Otherwise = '' would demand
    ' an empty field.
    If str44 <> "" Then str &= " and " & strYG4
    If str55 <> "" Then str &= " and " & strYG5
    If str66 <> "" Then str &= " and " & strYG6

    Tables(e.Form.Name & "_Table2").Filter = str
    ' The finished expression is shown in 条件汇总, which lets the user see the filter that was
    ' applied.
    e.Form.Controls("条件汇总").text = str

End Sub
#End Region
'行政模块_档案管理_操作登记 djzm Change
#Region "djzm"
Public Sub AWTr6kBByukQBGkws(ByVal e As Foxtable.ControlEventArgs)
    Dim str As String = Replace(e.Sender.text, "'", "''")
    Dim strArrys() As String = {"公司邮箱", "员工编号", "员工姓名"}
    Dim strTiaojian As String
    For Each aryStr As String In strArrys
        ' strTiaojian starts as Nothing, and &= treats that as an empty string. So the text always
        ' begins with " or ".
        strTiaojian &= " or " & aryStr & " like '%" & str & "%'"
    Next
    ' The leading " or" is removed by trimming spaces, then 'o', then 'r'. For input "李", " or
    ' 公司邮箱 like '%李%' or ..." becomes " 公司邮箱 like '%李%' or ...". The closing quote at the end
    ' stops the trim from touching the end of the text.
    strTiaojian = strTiaojian.Trim().Trim("o").Trim("r")
    Tables(e.Form.Name & "_Table1").Filter = strTiaojian
End Sub
#End Region
'行政模块_档案管理_操作登记 查阅完成 Click
#Region "查阅完成"
Public Sub AFpxEHfDeX1sBWCpv(ByVal e As Foxtable.ControlEventArgs)
    Dim staffId As String = e.Form.Controls("staffId").Value
    ' Without a staffId nothing opens. Otherwise the numeric parameter is set to 0 and the staff
    ' id is passed as the text parameter.
    If staffId = "" Then
        MessageBox.Show("请选择员工！")
    Else
        Vars("窗口传递参数数字") = 0
        Vars("窗口传递参数文本") = staffId
        Forms("销售模块_提成特殊计算规则配置_市场科室选择").Show(2147483647, 2147483647)
    End If

End Sub
#End Region
'行政模块_档案管理_操作登记_Table1 Load
#Region "Load"
Public Sub AO01Ls6dXIGdnU6qs(ByVal e As Foxtable.ControlEventArgs)
    Dim dt As Table = Tables(e.Form.Name & "_Table1")
    ' Only rows whose status is 已提交 are shown when the table loads.
    dt.Filter = "status='已提交' "

End Sub
#End Region
'行政模块_档案管理_操作登记 Open
#Region "Open"
Public Sub AZKqTpiYWZvnJfZY6(ByVal e As Foxtable.FormEventArgs)
    ' This reads the number that the calling handler left in Vars, so the caller must set it
    ' before opening this form.
    e.Form.Controls("id").value = Vars("窗口传递参数数字")
    Dim dt As Table = Tables(e.Form.Name & "_Table1")
    Functions.Execute("表头中文化函数", dt.Name)
End Sub
#End Region
'行政模块_档案管理_操作登记 bulid Click
#Region "bulid"
Public Sub AhrstceUS3BqVYFS4(ByVal e As Foxtable.ControlEventArgs)
    ' The table is loaded only if it is not already present. It is then reloaded with every row
    ' that has an _Identify value.
    If Not DataTables.Contains("外部_商务流向_流向匹配") Then DataTables.Load("外部_商务流向_流向匹配")
    DataTables("外部_商务流向_流向匹配").LoadFilter = " _Identify is not null"
    DataTables("外部_商务流向_流向匹配").Load(True, Nothing)
    Dim sf As New SaveFileDialog
    sf.Filter = "Excel|*.xls"
    ' If the dialog is cancelled, nothing is exported. An empty exp.Filter exports all loaded
    ' rows, limited to the listed fields.
    If sf.ShowDialog = DialogResult.OK Then
        Dim exp As New Exporter
        exp.SourceTableName = "外部_商务流向_流向匹配"
        exp.Format = "Excel"
        exp.Fields = "省,多流向,是否直供,是否生效,一级,二级,三级,终端,代码,价格1号,价格2号,价格3号,价格4号,价格5号,返利1号,返利2号,返利3号,返利4号,返利5号,再返1号,再返2号,再返3号,再返4号,再返5号,假流向"
        exp.Filter = ""
        exp.FilePath = sf.FileName
        exp.Export()
        MessageBox.Show("导出成功")
    End If
End Sub
#End Region
'行政模块_档案管理_操作登记 Close Click
#Region "Close"
Public Sub A7HpBKmOpEVJRWXqD(ByVal e As Foxtable.ControlEventArgs)
    e.Form.Close()

End Sub
#End Region
'行政模块_档案管理_操作登记_table2 加载完成
#Region "加载完成"
Public Sub A3wXoebeE6Fpwv3sQ(ByVal e As Foxtable.ControlEventArgs)
    ' The table is reloaded with every row that has an identity, then sorted so the newest 提交日期
    ' comes first.
    Tables(e.Form.Name & "_table2").DataTable.LoadFilter = " _Identify is not null "
    Tables(e.Form.Name & "_table2").DataTable.Load(True, Nothing)
    Tables(e.Form.Name & "_table2").Sort = "提交日期 desc"
End Sub
#End Region
'新增流向数据 Click
#Region "新增流向数据"
Public Sub AT4Qx4sIjPDGgfnRm(ByVal e As Foxtable.ControlEventArgs)
      Tables(e.Form.Name & "_Table1").AddNew()
      ' The new row is saved at once, so it is stored even if the user edits nothing.
      Tables(e.Form.Name & "_Table1").Current.Save()
End Sub
#End Region
'行政模块_档案管理_人员变动区域_table1 点击节点
#Region "点击节点"
Public Sub Avf6uLwFHvqvPJP5X(ByVal e As Foxtable.TreeViewEventArgs)

' The root node applies the "_Identify is null" filter. Any other node filters by its row's id;
' for example, id 12 gives "工资部门编号 = 12".
If   e.Node.Level=0 then
     Tables(e.Form.Name & "_Table1").Filter="_Identify is null"
Else
   Dim dr as DataRow
   dr=e.Node.DataRow
    dim zm as integer
    zm= dr("id")
    Tables(e.Form.Name & "_Table1").Filter="工资部门编号 = "&zm
End If
End Sub
#End Region
'行政模块_档案管理_人员变动区域_table1 本月变动
#Region "本月变动"
Public Sub AKsz6q8YfgT12tNNx(ByVal e As Foxtable.ControlEventArgs)
  ' The pipe lists pair source and receiving fields by position. For example, 部门分组 fills 区域 and
  ' 工作地点 fills 城市, so both lists must keep the same order and length.
  Vars("G通用模块_窗口名称")="G销售协调_W费用管理_新增"
  Vars("G通用模块_来源字段")="员工编号|员工姓名|上级编号|上级姓名|部门分组|工作地点|入职日期|劳动合同类型|雇佣状态|人员类别|是否加入黑名单"
  Vars("G通用模块_接收字段")="员工编号|员工姓名|上级编号|上级姓名|区域|城市|入职日期|劳动合同类型|雇佣状态|人员类别|是否加入黑名单"
  Forms("G通用模块_人员选择").Open(2147483647, 2147483647)
End Sub
#End Region
'行政模块_档案管理_人员变动区域_table1 保存
#Region "保存"
Public Sub ACUErpzuqdgzQwETQ(ByVal e As Foxtable.ControlEventArgs)

  Tables(e.Form.Name & "_Table1").Current.Move(Tables(e.Form.Name & "_Table1").Position+1)
  Tables(e.Form.Name & "_Table1").Current.save()

End Sub
#End Region
'行政模块_档案管理_经销商客户信息 编辑
#Region "编辑"
Public Sub AWH31JzhbQcci5Mkl(ByVal e As Foxtable.ControlEventArgs)

        ' This switches the form to edit mode by clearing ReadOnly on each listed control, then
        ' disabling Button3 and enabling Button1.
        Dim myArry() As String = {"备货说明", "备用信息", "备注", "财务电话", "财务联系人", "仓储地址", "仓储负责人联系方式", "产品类别", "传真", "地区", "地址", "电汇费", "二级配送商", "合作状态", "结束时间", "经营地址", "联系电话", "联系人", "流向费", "流向网址", "流向有效期截止", "每月流向来源", "密码", "排款日期", "排款说明", "企业法人联系方式", "上班时间", "手机", "微信或qq", "统计流向注意事项", "销售订单", "业务联系人联系方式", "一级配送商名称", "用户名", "质量负责人联系方式", "注册地址"}
        For Each aryStr As String In myArry
            e.Form.Controls(aryStr).ReadOnly = False

        Next

        e.Form.Controls("Button3").enabled=false
        e.Form.Controls("Button1").enabled=true

End Sub
#End Region
'行政模块_档案管理_操作登记 Opened
#Region "Opened"
Public Sub ANJgbt7V8GEajQACg(ByVal e As Foxtable.FormEventArgs)
Dim dt As Table = Tables(e.Form.Name & "_Table1")
    Functions.Execute("表头中文化函数", dt.Name)

    ' Columns whose names contain "_rate" are shown as percentages. SS_damage_company_rate keeps
    ' three decimals, so 0.12345 shows as 12.345%; the others show 12.3%.
    For Each column As Col In dt.Cols
        If column.Name.Contains("_rate") Then
            If column.Name = "SS_damage_company_rate" Then
                column.DataCol.SetFormat("0.000%")
            Else
                column.DataCol.SetFormat("0.0%")
            End If
        End If

    Next

    ' Alternating rows get a beige background.
    dt.DataTable.SysStyles("Alternate").BackColor = Color.Beige

End Sub
#End Region
'行政模块_档案管理_人员变动_table1 查询
#Region "查询"
Public Sub AMIxxTVsad0qlMraQ(ByVal e As Foxtable.ControlEventArgs)
  Dim str As String = Replace(e.Sender.text, "'", "''")
        ' This uses the same OR-and-trim technique as the djzm handler, over staffId and 员工姓名.
        Dim strArrys() As String = {"staffId", "员工姓名"}
        Dim strTiaojian As String
        For Each aryStr As String In strArrys
            strTiaojian &= " or " & aryStr & " like '%" & str & "%'"
        Next
        strTiaojian = strTiaojian.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = strTiaojian
End Sub
#End Region
'行政模块_档案管理_人员变动等级_table1 全选
#Region "全选"
Public Sub Ahjjlycc4Y8L2u8tF(ByVal e As Foxtable.ControlEventArgs)
 Dim dt As Table = Tables(e.Form.Name & "_Table1")
 ' Every row in the table's Rows collection is marked as checked.
 For Each r As Row In dt.Rows
   r.Checked = True
 Next

End Sub
#End Region
'行政模块_档案管理_权限组_table2 表头中文化
#Region "表头中文化"
Public Sub AvcG4bHCGtoe9tlEk(ByVal e As Foxtable.FormEventArgs)
    Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    Functions.Execute("表头中文化函数", e.Form.Name & "_Table2")

End Sub
#End Region
'行政模块_档案管理_角色权限管理 添加角色 Click
#Region "添加角色"
Public Sub AQqgG0sg1zeuMcS5s(ByVal e As Foxtable.ControlEventArgs)
' The form opens only when the ZMQX function returns true for this permission key. Otherwise a
' message is shown.
if functions.execute("ZMQX","系统_权限控制_角色权限管理_添加角色") then
Forms("添加角色").open(2147483647,2147483647)
else
messagebox.show("您没有执行该项操作的权限!")
End If

End Sub
#End Region
'行政模块_档案管理_信息登记 Open
#Region "Open"
Public Sub A9aNYaO30nUALHr42(ByVal e As Foxtable.FormEventArgs)
    Dim dt As Table = Tables(e.Form.Name & "_Table1")
    Functions.Execute("表头中文化函数", dt.Name)
    ' This registers an orange-on-black user style named "非医院终端" and sorts the newest createTime
    ' first.
    dt.DataTable.AddUserStyle("非医院终端", Color.Orange, Color.Black)
    dt.Sort = "createTime desc"
End Sub
#End Region
'行政模块_档案管理_流向明细导入-2(上传-其他系统) Open
#Region "Open"
Public Sub AyC4a22m05jX3goeU(ByVal e As Foxtable.FormEventArgs)

    ' The text parameter must have the form "year|month". Parts 0 and 1 are converted to Integer,
    ' and text without "|" makes index 1 out of range.
    Dim 当前流向表年份, 当前流向表月份 As Integer
    当前流向表年份 = Vars("窗口传递参数文本").split("|")(0)
    当前流向表月份 = Vars("窗口传递参数文本").split("|")(1)

    e.Form.Controls("y").value = 当前流向表年份
    e.Form.Controls("m").value = 当前流向表月份
    ' The year and month set the form title and the upload button caption.
    e.Form.Text = "导入" & 当前流向表年份 & "年" & 当前流向表月份 & "月流向明细数据"
    e.Form.Controls("button1").text = "上传" & 当前流向表年份 & "年" & 当前流向表月份 & "月流向明细数据"
End Sub
#End Region

End Module
