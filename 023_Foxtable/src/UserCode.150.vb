' Event handlers for Foxtable forms: filters, combo lists, validation and saving, form opening and
' simple field calculations. Each handler reads its controls and tables through the event's Form
' and Sender, or through fixed table and form names. Some handlers share state through Vars.
' Filters and table lookups are often built from the form's own name plus a "_Table1" or "_Table2"
' suffix. With Option Compare Text, every string comparison in this module ignores case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode


    '''<summary>
    '''快捷筛选-大区/城市经理
    '''</summary>
    Public Sub AjtNZJK1ZnsTIgW5i(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.DataTable
        ' Lists the distinct coordinators of sales staff who either have MoneyBeClear = 0 or have
        ' a special-resign record whose remarks are not '非销售'. GetComboListString then turns the
        ' returned column into the combo box's item list.
        dt = Foxtable.Functions.Execute("SQLExecuteReader", "SELECT DISTINCT 协调人员 FROM 基础档案_员工 WHERE 职员身份 = '销售' AND (MoneyBeClear = 0 OR EXISTS (SELECT staffId FROM lyg_hr_sales_special_resign WHERE staffId = 基础档案_员工.员工编号 AND remarks <> '非销售')) ")
        e.Sender.ComboList = dt.GetComboListString("协调人员", "", "")
    End Sub

    '''<summary>
    '''保存后（发放工资-销售）
    '''</summary>
    '''<remarks>表单名称:劳资模块_发放工资_单据|表单标题:编辑器|控件名称:保存|控件标题:保存|事件:保存后</remarks>
    Public Sub A3oUsMJQqJiKG5LEp(ByVal e As Foxtable.ControlEventArgs)
        ' Copies the saved control's value into the 出纳实际支付 control so the form shows the paid
        ' amount after saving.
        e.Form.Controls("出纳实际支付").text = e.Sender.value
    End Sub

    '''<summary>
    '''模板下载
    '''</summary>
    Public Sub A2ckpWS782lfX6sAC(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xlsx"
        ' If the user cancels the dialog, nothing is copied or opened.
        If dlg.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        ' The True argument overwrites a file the user picked that already exists. The copied file
        ' is then opened with a process.
        Foxtable.FileSys.CopyFile(Foxtable.ProjectPath & "Attachments\返利客户导入模板.xlsx", dlg.FileName, True)
        Dim p As New Foxtable.Process
        p.File = dlg.FileName
        p.Start()
    End Sub

    '''<summary>
    '''快捷筛选-年份
    '''</summary>
    Public Sub AVu7MNSxNdup8WEg7(ByVal e As Foxtable.ControlEventArgs)
        ' The & operator binds looser than subtraction, so year N gives the two-item list "N|N-1".
        e.Sender.ComboList = Now.Year & "|" & Now.Year - 1
    End Sub

    '''<summary>
    '''员工账号回车筛选
    '''</summary>
    Public Sub AQWrhNElcyvRveN4U(ByVal e As Foxtable.ControlEventArgs)
        ' Matches the typed text anywhere in ID, name or email. Single quotes are doubled so an
        ' apostrophe cannot end the filter's string literal.
        Tables.Item(e.Form.Name & "_table1").Filter = "  员工编号  like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 员工姓名  like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 公司邮箱  like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' "
    End Sub

    '''<summary>
    '''关闭窗体
    '''</summary>
    Public Sub ANpGj1bp9FKqhKrJU(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    '''<summary>
    '''计算
    '''</summary>
    Public Sub AnEvJVL5xjMRsu6i6(ByVal e As Foxtable.ControlEventArgs)
        ' Each unit of the first three sizes adds 7 days, size 4 adds 14 and size 5 adds 21.
        ' Example: 2 of 畅迪1号 and 1 of 畅迪5号 add 2*7 + 1*21 = 35 days to 日期.
        e.Form.Controls("预计用药时间").value = e.Form.Controls("日期").value.adddays(e.Form.Controls("畅迪1号").value * 7 + e.Form.Controls("畅迪2号").value * 7 + e.Form.Controls("畅迪3号").value * 7 + e.Form.Controls("畅迪4号").value * 14 + e.Form.Controls("畅迪5号").value * 21)
        e.Form.Controls("总数量").value = e.Form.Controls("畅迪1号").value + e.Form.Controls("畅迪2号").value + e.Form.Controls("畅迪3号").value + e.Form.Controls("畅迪4号").value + e.Form.Controls("畅迪5号").value
    End Sub

    '''<summary>
    '''重置筛选条件
    '''</summary>
    Public Sub A6DLbTWAY9xzEDbT0(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("年").text = ""
        e.Form.Controls("月").text = ""
        e.Form.Controls("省份").text = ""
        e.Form.Controls("渠道").text = ""
        e.Form.Controls("科室").text = ""
        e.Form.Controls("医院").text = ""
    End Sub

    '''<summary>
    '''文本框筛选
    '''</summary>
    Public Sub AUECOZSohjqdjTrbc(ByVal e As Foxtable.ControlEventArgs)
        Dim usertext As String = e.Form.Controls("sStatus").text
        Dim tb As Foxtable.Table
        tb = Tables.Item(e.Form.Name & "_Table1")
        ' An empty box shows all rows through the always-true filter "1=1". Both branches apply
        ' the same newest-first sort.
        If usertext = "" Then
            tb.Filter = "1=1"
            tb.Sort = "createTime desc"
        Else
            ' Comma-separated input becomes an IN list. For example, "a,b" gives status in
            ' ('a','b').
            tb.Filter = "status in ('" & usertext.Replace(",", "','") & "')"
            tb.Sort = "createTime desc"
        End If
    End Sub

    '''<summary>
    '''设置列标题
    '''</summary>
    Public Sub AmTtGK4WqynQwL7XJ(ByVal e As Foxtable.ControlEventArgs)
        Dim sCode() As String = {"orderid", "request_id", "source_id", "pay_type", "pay_num", "pay_status", "pay_time", "create_time"}
        Dim sCaption() As String = {"业务订单号", "请求订单号", "渠道订单号", "支付类型", "支付金额", "支付状态", "支付时间", "创建时间"}

        ' The two arrays are parallel: the caption at index i labels the column code at index i,
        ' so both must keep the same length and order.
        For i As Int32 = 0 To sCode.Length - 1
            Tables.Item(e.Form.Name & "_Table1").Cols(sCode(i)).Caption = sCaption(i)
        Next

        ' Rebuilds the header so the new captions take effect.
        Tables.Item(e.Form.Name & "_Table1").DataTable.BuildHeader()
    End Sub

    '''<summary>
    '''员工筛选
    '''</summary>
    Public Sub AY219drfEeJaXO2wl(ByVal e As Foxtable.ControlEventArgs)
        Tables.Item(e.Form.Name & "_Table1").Filter = "  员工编号  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 员工姓名  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 公司邮箱  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'    "
    End Sub

    '''<summary>
    '''保存
    '''</summary>
    Public Sub Awjo5leBIoVLaoZCB(ByVal e As Foxtable.ControlEventArgs)
        ' The four checks run in order, and the first empty field shows its message and returns
        ' before anything is saved.
        If Tables.Item("内勤模块_费用管理_计算设定_Table1").Current("终端医院名称") Is Nothing Or Tables.Item("内勤模块_费用管理_计算设定_Table1").Current("终端医院名称") = "" Then
            MessageBox.Show("终端医院名称不可为空!")
            Exit Sub
        End If

        If Tables.Item("内勤模块_费用管理_计算设定_Table1").Current("是否按渠道区分库存") Is Nothing Or Tables.Item("内勤模块_费用管理_计算设定_Table1").Current("是否按渠道区分库存") = "" Then
            MessageBox.Show("是否按渠道计算库存不可为空!")
            Exit Sub
        End If

        If Tables.Item("内勤模块_费用管理_计算设定_Table1").Current("计算模式") Is Nothing Or Tables.Item("内勤模块_费用管理_计算设定_Table1").Current("计算模式") = "" Then
            MessageBox.Show("计算模式不可为空!")
            Exit Sub
        End If

        ' 计算模式备注 is required only when the mode is 人工计算.
        If Tables.Item("内勤模块_费用管理_计算设定_Table1").Current("计算模式") = "人工计算" Then
            If Tables.Item("内勤模块_费用管理_计算设定_Table1").Current("计算模式备注") Is Nothing Or Tables.Item("内勤模块_费用管理_计算设定_Table1").Current("计算模式备注") = "" Then
                MessageBox.Show("计算模式备注不可为空!")
                Exit Sub
            End If
        End If

        Tables.Item("内勤模块_费用管理_计算设定_Table1").Current.Save()
        e.Form.Close()
    End Sub

    '''<summary>
    '''开启
    '''</summary>
    Public Sub ABAzibQoqisfgv9Yh(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("保存").enabled = True
        e.Form.Controls("邮件标题").enabled = True
        e.Form.Controls("WebBrowser1").enabled = True
    End Sub

    '''<summary>
    '''供应商名称
    '''</summary>
    Public Sub A1OOxKsOrgPEmKIEf(ByVal e As Foxtable.ControlEventArgs)
        Dim usertext As String = Replace(e.Sender.text, "'", "''")
        Dim usercolname() As String = {"cVenName", "cVenCode", "cCompanyName", "cVenType", "cVenState"}
        Dim keyw窗体 As String

        For Each keyw As String In usercolname
            ' Each column adds " or col like '%text%'". The string starts unset, so the first pass
            ' yields " or cVenName like ...".
            keyw窗体 = keyw窗体 & " or " & keyw & " like '%" & usertext & "%'"
        Next

        ' Strips the leading " or": Trim removes the space, then the 'o' and 'r'. The trailing
        ' quote stops any trimming at the end. Result: "cVenName like '%x%' or cVenCode like ...".
        keyw窗体 = keyw窗体.Trim.Trim("o"c).Trim("r"c)
        Tables.Item(e.Form.Name & "_Table1").Filter = keyw窗体
    End Sub

    '''<summary>
    '''关闭
    '''</summary>
    Public Sub AAHUrrVGj6YDkUVs2(ByVal e As Foxtable.ControlEventArgs)
        ' Resets the shared 编辑器校验 flag before closing.
        Vars.Var("编辑器校验") = 0
        e.Form.Close()
    End Sub

    '''<summary>
    '''员工筛选
    '''</summary>
    Public Sub AEOrslmMgmyhZRiwb(ByVal e As Foxtable.ControlEventArgs)
        ' Same as the three-column staff filter, plus a match on 部门分组.
        Tables.Item(e.Form.Name & "_Table1").Filter = "  员工编号  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 员工姓名  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 公司邮箱  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 部门分组  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'   "
    End Sub

    '''<summary>
    '''销售考勤比率管理
    '''</summary>
    Public Sub AxtKDOsX3A38ncxVA(ByVal e As Foxtable.ControlEventArgs)
        Forms("G劳资模块_特殊销售人员选择").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    '''<summary>
    '''返回
    '''</summary>
    Public Sub ApjRkiWtY2Eo1iM4t(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    '''<summary>
    '''查看库存
    '''</summary>
    Public Sub AzGe7t9BGUquR8yEv(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_库存管理").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    '''<summary>
    '''刷新后
    '''</summary>
    Public Sub AvYooIgmqPOCbW1AS(ByVal e As Foxtable.FormEventArgs)
        Dim Maxvalue As Integer
        Dim filter As String
        ' Takes the highest id already loaded, so only rows with a larger id are appended. False
        ' and Nothing are passed through to AppendLoad. The sort is then reapplied.
        Maxvalue = Tables.Item(e.Form.Name & "_Table1").Compute("Max(id)")
        filter = "[id] > " & Maxvalue
        Tables.Item(e.Form.Name & "_Table1").DataTable.AppendLoad(filter, False, Nothing)
        Tables.Item(e.Form.Name & "_Table1").Sort = "操作时间 desc"
    End Sub

    Public Sub Af8DofyfJt1CqmJw8(ByVal e As Foxtable.ControlEventArgs)
        ' Paired with the next handler, which hides this tooltip.
        e.Sender.ShowToolTip("此处填写本月至今新增数,单位个!")
    End Sub

    Public Sub AAzSBJ7Tb664h0tgv(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    '''<summary>
    '''人才中心
    '''</summary>
    Public Sub Av6Ew6YMGBSO6LyPu(ByVal e As Foxtable.ControlEventArgs)
        ' Returns at once when ZM禁止连击 returns true. The next line stops with a message unless ZMQX
        ' grants the 打开 right.
        If Functions.Execute("ZM禁止连击", 1) Then Exit Sub
        If Not Functions.Execute("ZMQX", "招聘_人才中心_简历库_打开") Then MessageBox.Show("您好,您没有查看权限,请联系管理员!") : Exit Sub


        ' Loads the data table only the first time, so later clicks reuse it.
        If Not DataTables.Contains("V招聘模块_招聘人才库") Then DataTables.Load("V招聘模块_招聘人才库")
        ' The progress bar is opened only when the target form is not open yet. It is set to 20,
        ' and DoEvents repaints it before the slower Show call.
        If Not Forms("V招聘模块_招聘人才库").Opened Then
            Forms("进度条").Open(Integer.MaxValue, Integer.MaxValue)
            With Forms("进度条").Controls("ProgressBar1")
                .Maximum = 100
                .Minimum = 0
                .Value = 20
                Application.DoEvents()
            End With
        End If
        Forms("V招聘模块_招聘人才库").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    '''<summary>
    '''搜索人员
    '''</summary>
    Public Sub AWKwUaSvQfYDmB5yS(ByVal e As Foxtable.ControlEventArgs)
        ' Hands the query form three shared values: the form to fill, the source fields, and the
        ' receiving controls. The pipe-separated lists pair up by position, so 员工编号 goes to 上级编号
        ' and 员工姓名 to 上级姓名.
        Vars("通用模块_传递窗口名称") = "劳资模块_人员档案_人事操作单"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "上级编号|上级姓名"
        Forms("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    '''<summary>
    '''新增数表单
    '''</summary>
    Public Sub AvvdUn9xMTydkUcNK(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售报表_三月内新增数报表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    '''<summary>
    '''查询
    '''</summary>
    Public Sub AUxkCWCA0IaZji2xe(ByVal e As Foxtable.ControlEventArgs)
        ' Builds or replaces the 销量统计表 data table from 销售纯销表. It has one row per combination of
        ' the ten group columns, with the five 纯销 columns totalled.
        Dim gtb As Foxtable.GroupTableBuilder = New Foxtable.GroupTableBuilder("销量统计表", DataTables("销售纯销表"))

        With gtb
            .Groups.AddDef("终端医院" _
             )
            .Groups.AddDef("终端科室" _
             )
            .Groups.AddDef("库存点名称" _
             )
            .Groups.AddDef("年" _
             )
            .Groups.AddDef("月" _
             )
            .Groups.AddDef("报销人" _
             )
            .Groups.AddDef("报销人工号" _
             )
            .Groups.AddDef("hospitalId" _
             )
            .Groups.AddDef("officeId" _
             )
            .Groups.AddDef("storageId" _
             )


            .Totals.AddDef("纯销1号", False _
                )
            .Totals.AddDef("纯销2号", False _
                )
            .Totals.AddDef("纯销3号", False _
                )
            .Totals.AddDef("纯销4号", False _
                )
            .Totals.AddDef("纯销5号", False _
                )

            ' Only rows with 匹配结果 = '匹配成功' are counted. After Build, the result is bound to this
            ' form's _Table2.
            .Filter = "匹配结果 = '匹配成功'"
            .Build()
        End With
        Tables.Item(e.Form.Name & "_Table2").DataSource = DataTables.Item("销量统计表")
    End Sub

    '''<summary>
    '''关闭
    '''</summary>
    Public Sub ApvXeDIAVcEEXt40z(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    '''<summary>
    '''提交
    '''</summary>
    Public Sub AllHdKwBBWZMYHznp(ByVal e As Foxtable.ControlEventArgs)
        Dim strList As String = ""
        ' Joins each row with a non-empty 证照名称 as "name|expiry", separated by commas. Blank names
        ' are skipped, and no leading comma is added.
        For Each r As Foxtable.Row In Tables.Item("商务模块_客户管理_编辑客户_Table1").Rows
            If r("证照名称") <> "" Then
                If strList <> "" Then
                    strList = strList & "," & r("证照名称") & "|" & r("有效期")
                Else
                    strList = r("证照名称") & "|" & r("有效期")
                End If
            End If
        Next
        If Not Tables.Item("商务模块_客户管理_编辑客户_Table1").Current Is Nothing Then
            ' Removing "00:00:00" strips the midnight time that the date text carries, leaving
            ' only the date part.
            Tables.Item("商务模块_客户管理_Table1").Current.Item("证照") = strList.Replace("00:00:00", "")
        End If

        ' The customer row is saved whether or not the line above ran.
        Tables.Item("商务模块_客户管理_Table1").Current.Save()
        e.Form.Close()
    End Sub

    '''<summary>
    '''清空筛选文本框
    '''</summary>
    Public Sub AhbbTTxKg8m7CKZrY(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("TextBox1").text = ""
    End Sub

    Public Sub Asr4pnVqBbzSgcIJj(ByVal e As Foxtable.ControlEventArgs)
        ' Only shows the 功能关闭 message and does nothing else.
        MsgBox("功能关闭")
        Exit Sub
    End Sub
End Module
