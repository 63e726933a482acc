' Event handlers for several forms in one module, wired to control clicks, tooltips and form
' loads. Most of them act on tables found by the form's name plus "_Table1" or "_Table2", so each
' form needs tables named that way. Forms pass values to each other through the shared Vars
' dictionary: the caller writes the keys and then opens the target form, and the target's load
' handler reads them back. Several load handlers fill in defaults and then press a form button, so
' the first query runs through that button's own code.
Option Compare Text
Imports System.Data.OleDb '引用OleDb命名空间
Imports Foxtable
Imports System.Net.Mail

Partial Public Module UserCode

    Sub A14pejwY4TCtTqbB4(e As Foxtable.ControlEventArgs)
        ' Both pipe-separated lists below have the same count and order, so 终端医院名称 pairs with 客户名称
        ' and 省份 with 省份.
        Vars("通用模块_传递窗口名称") = "商务模块_畅点领料_编辑领料"
        Vars("通用模块_传递数据来源字段") = "终端医院名称|省份"
        Vars("通用模块_传递控件接收字段") = "客户名称|省份"
        Forms("商务模块_查找医院").Open()
    End Sub
    Sub AJA6MAOdVQOzDywys(e As Foxtable.ControlEventArgs)
        ' Opens the template editor only if the permission check on the named right returns True;
        ' the template name is passed through Vars before Show.
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            Vars("窗口传递参数文本") = "销售培训后待上岗通知模板"
            Forms("通用邮件模板新").Show(, )
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub

    Sub AEcD9CaEaOcqub3LH(e As FormEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", t.Name)

        ' Styles are only registered here by name; which rows get them depends on code that
        ' assigns these style names.
        t.DataTable.AddUserStyle("作废", Color.Gray)
        t.DataTable.AddUserStyle("已审核", Color.Lime)
        t.DataTable.AddUserStyle("已初审", Color.LightGreen)
        t.DataTable.AddUserStyle("已调用", Color.Orange)
        ' Pressing button3 runs the first data load after the headers and styles are set up.
        e.Form.Controls("button3").performClick()
    End Sub

    Sub ALOw3gIhKZreFz4Jc(e As Foxtable.ControlEventArgs)
        ' The button caption names the next view, not the current one: when it reads 显示所有 it loads
        ' all bug rows, then flips to 显示待处理, and the other branch does the reverse.
        If e.Sender.text() = "显示所有" Then
            Tables(e.Form.Name & "_Table2").DataTable.loadfilter = "class = " & "'" & "bug" & "' "

            ' Load(True) reloads from the database using the new loadfilter, so the sort and row
            ' sizing below must come after it.
            Tables(e.Form.Name & "_Table2").DataTable.Load(True)
            e.Sender.text = "显示待处理"
            Tables(e.Form.Name & "_Table2").Sort = "createTime desc"
            Tables(e.Form.Name & "_Table2").AutoSizeRows(2)
        Else

            Tables(e.Form.Name & "_Table2").DataTable.loadfilter = "class = " & "'" & "bug" & "' and status = " & "'" & "待处理" & "' "

            Tables(e.Form.Name & "_Table2").DataTable.Load(True)
            e.Sender.text = "显示所有"
            Tables(e.Form.Name & "_Table2").Sort = "createTime desc"
            Tables(e.Form.Name & "_Table2").AutoSizeRows(2)

        End If
    End Sub

    Sub A39xbp3V4iQdiIJj7(e As Foxtable.ControlEventArgs)
        ' Each 1号 to 3号 unit adds 7 days, each 4号 unit 14 and each 5号 unit 21; for example 2 of 1号
        ' and 1 of 4号 give 2*7+14 = 28 days after 日期.
        e.Form.Controls("预计用药时间").Value = e.Form.Controls("日期").Value.AddDays(e.Form.Controls("畅迪1号").Value * 7 + e.Form.Controls("畅迪2号").Value * 7 + e.Form.Controls("畅迪3号").Value * 7 + e.Form.Controls("畅迪4号").Value * 14 + e.Form.Controls("畅迪5号").Value * 21)
        e.Form.Controls("总数量").Value = e.Form.Controls("畅迪1号").Value + e.Form.Controls("畅迪2号").Value + e.Form.Controls("畅迪3号").Value + e.Form.Controls("畅迪4号").Value + e.Form.Controls("畅迪5号").Value

    End Sub

    Sub AL7HQTU4QuMjNCSJO(e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递窗口名称") = "商务模块_畅迪领料_新增领料"
        Vars("通用模块_传递数据来源字段") = "员工姓名|公司电话|通讯地址"
        Vars("通用模块_传递控件接收字段") = "收货人|收货人电话|收货地址"
        Forms("商务模块_收货人查询").Open()
    End Sub

    Sub AJlkYl8MgJvUAYFEK(e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "新增"
        Forms("实验记录本_研发项目_新增编辑").Show
    End Sub

    Sub A18l7e6rIBWsEWWuX(e As Foxtable.ControlEventArgs)

        ' The 销售职位 column is shown only when the selected tree node's name contains this code; the
        ' same node name is then used as the 部门代码 in the load filter.
        If e.Form.Controls("TreeView1").SelectedNode.name.contains("01100103") Then
            Tables(e.Form.Name & "_Table1").Cols("销售职位").Visible = True
        Else
            Tables(e.Form.Name & "_Table1").Cols("销售职位").Visible = False
        End If
        Tables(e.Form.Name & "_Table1").DataTable.loadfilter = "雇佣状态 = " & "'" & "在职" & "' and 部门代码 = " & "'" & e.Form.Controls("TreeView1").SelectedNode.name & "'"
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

    Sub AxQSJmthyFynHX99O(e As Foxtable.ControlEventArgs)
        ' Accepts only text of exactly 11 characters; on any other length it warns and moves focus
        ' back to the field.
        If e.Form.Controls("紧急联系人电话").text.length <> 11 Then

            MessageBox.Show("格式错误")
            e.Form.Controls("紧急联系人电话").Select()

        End If
    End Sub

    Sub ARkITMZywJecQZNjs(e As Foxtable.ControlEventArgs)
        Forms("销售报表_季度人员盘点表").Show()
    End Sub

    Sub Alfas8q6OQn2iaENu(e As Foxtable.ControlEventArgs)

        ' Moves the selected entry from ListBox2 into ListBox1: it is added first and then
        ' removed, because after RemoveAt the SelectedIndex would no longer point at the same
        ' item.
        Dim lst = CType(e.Form.Controls("ListBox1"), WinForm.ListBox)
        Dim lst2 = CType(e.Form.Controls("ListBox2"), WinForm.ListBox)

        If lst2.SelectedIndex >= 0 Then
            lst.Items.Add(lst2.Items(lst2.SelectedIndex))
            lst.Select()
        End If
        If lst2.SelectedIndex >= 0 Then
            lst2.Items.RemoveAt(lst2.SelectedIndex)
            lst2.Select()
        End If

    End Sub

    Sub Ay9HJmKhiTEyk8kZ8(e As FormEventArgs)
        ' Reads the text the opening code stored in Vars before it showed this form, such as "新增".
        e.Form.Controls("窗口传递参数文本").Text = vars("窗口传递参数文本")
    End Sub

    Sub Ap8ioW55KcugjqFpg(e As Foxtable.ControlEventArgs)
        Dim t As Table
        t = Tables(e.Form.Name & "_Table1")
        t.DataTable.Load(True)

    End Sub

    Sub AKDyPSzOeS2oH9c7B(e As Foxtable.ControlEventArgs)
        Dim smtpClass = New SmtpClient(companyMailHost)
        Dim webMail As New MailMessage("notify.user@company.example", "notify.user@company.example")
        webMail.From = New MailAddress("notify.user@company.example", "通知")
        webMail.Subject = "发个邮件测试"
        webMail.IsBodyHtml = True
        webMail.Body = "<p>测试</p>"
        smtpClass.UseDefaultCredentials = False
        smtpClass.Credentials = New System.Net.NetworkCredential("mail.account@company.example", "<SMTP_PASSWORD>")
        ' Finally disposes the message and the client even when Send throws; the exception still
        ' propagates, so the success box only appears after a send that did not fail.
        Try
            smtpClass.Send(webMail)
        Finally
            webMail.Dispose()
            smtpClass.Dispose()
        End Try
        MessageBox.Show("发送成功")
    End Sub

    Sub AnPbYpDJMufi8UIK5(e As Foxtable.ControlEventArgs)
        ' The prompt names the previous month from Now().AddMonths(-1), so in January it shows
        ' December of the previous year; the sync function runs only if the confirm dialog returns
        ' True.
        If Functions.Execute("按钮确定", "将同步" & (Now().AddMonths(-1).Year) & "年" & (Now().AddMonths(-1).Month) & "月的订单数据,每月首次同步耗时较高,是否确认同步") Then

        Else
            Exit Sub
        End If
        Functions.Execute("从kettle同步处方订单")
    End Sub

    Sub AiIzzK3lNLM09dmPt(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub AU1ph1C00vSYu7SXQ(e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("此处填写本月至今新增数,单位个!")
    End Sub

    Sub AX0FDXatTfN9V7mnL(e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Sub ATZkarLN4flSRKyYi(e As FormEventArgs)
        ' MergeMode 1 with these columns merges adjacent equal cells, so a shipment's header
        ' fields show once across its item rows.
        With Tables(e.Form.Name & "_Table1")
            .MergeMode = 1
            .MergeCols.Clear()
            .MergeCols.Add("processNo")
            .MergeCols.Add("staffId")
            .MergeCols.Add("staffName")
            .MergeCols.Add("applicationDate")
            .MergeCols.Add("senderName")
            .MergeCols.Add("senderPhone")
            .MergeCols.Add("senderAddres")
            .MergeCols.Add("recipientPhone")
            .MergeCols.Add("recipientAddress")
            .MergeCols.Add("recipientName")
            .MergeCols.Add("userName")
            .MergeCols.Add("lastAdd")
            .MergeCols.Add("remarks_format")
            .MergeCols.Add("totalWeight")
            .MergeCols.Add("postal")
            .MergeCols.Add("recipientProvince_format")
            .MergeCols.Add("recipientCity_format")
            .MergeCols.Add("recipientArea_format")
            .MergeCols.Add("trackingNo_format")
            .AllowMerge = True
        End With

        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("是否导入到仓库", Color.Lime)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("物料id缺失", Color.Red)

        ' Defaults the query to the current year and month, then presses 查询 so the table loads
        ' with those values.
        e.Form.Controls("sYear").Value = Date.Now.Year
        e.Form.Controls("sMonth").Value = Date.Now.Month
        e.Form.Controls("查询").PerformClick()

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Sub AEouHRAODaHzYnCVo(e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("例:XX银行XX省XX市分行XX支行")
    End Sub

    Sub ATXgTUgVQXaB7TfnX(e As Foxtable.ControlEventArgs)
        e.Sender.hideToolTip()
    End Sub

    Sub AuykBYqHd9B9Pdjt1(e As FormEventArgs)
        e.Form.Controls("Button1").PerformClick()
    End Sub

    Sub A4ZJQOKjMgx0V0HJX(e As Foxtable.ControlEventArgs)

        ' "1=1" is true for every row, so this removes any row filter.
        Tables(e.Form.Name & "_Table1").Filter = "1=1"
    End Sub

    Sub A9biQosdGRgxhYiwQ(e As Foxtable.ControlEventArgs)
        e.Form.Controls("status").value = "作废"

    End Sub

    Sub A7pYWiloWzY66JMvV(e As Foxtable.ControlEventArgs)
        Dim input As String = e.Sender.text
        Dim sql As String
        ' Builds " or companyName like '%x%' or companyShortName like '%x%'", doubling single
        ' quotes in the input so they stay inside the literal.
        For Each fieldName In {"companyName", "companyShortName"}
            sql = sql & " or " & fieldName & " like '%" & Replace(input, "'", "''") & "%'"
        Next

        ' Trim removes the outer spaces, Trim("o") and Trim("r") then strip the leading "or"; the
        ' trailing end is always "%'", so neither trim removes anything there.
        sql = sql.Trim().Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = sql
    End Sub

    Sub ANZXoTXsq7FDVwGwB(e As Foxtable.ControlEventArgs)
        Dim m As String = e.Form.Controls("mobile").text
        ' Both checks return early, so the SMS function is called only with an 11-character mobile
        ' and a non-empty company short name.
        If m.length <> 11 Then
            MsgBox("电话号码长度不对")
            Return
        End If

        If e.Form.Controls("belongedCompanyShort").text = "" Then
            MsgBox("公司不对")
            Return
        End If
        ' The form closes only when the SMS function returns True.
        If Functions.Execute("发送入职短信", e.Form.Controls("staffId").text) Then
            MsgBox("短信发送成功")
            e.Form.Close()
        End If
    End Sub

    Sub ATghpKIzwecJp6wcT(e As Foxtable.ControlEventArgs)
        e.Form.Controls("button3").performClick
    End Sub

    Sub Ab9FKFfCAePbXFABZ(e As Foxtable.ControlEventArgs)
        e.Form.Controls("button3").performClick
    End Sub

    Sub A8lyhyWuT2uu578QF(e As Foxtable.ControlEventArgs)
        Forms("内勤模块_费用管理_X费计算").Open()
    End Sub

    Sub AJVv6L9e20oOzHI0T(e As Foxtable.ControlEventArgs)
        Forms("市场管理_查看未填写日汇报人员（不分科室）").Show
    End Sub

    Sub AlJobdwwbVZJI3ReL(e As FormEventArgs)
        e.Form.Controls("storageId").value = vars("窗口传递参数数字")
    End Sub

    Sub AnaJBlu0EQsP3KxCg(e As Foxtable.ControlEventArgs)
        ' The control's own name is passed as the key into the shared list lookup, along with
        ' "office", so the dropdown's values depend on what the control is named.
        e.Sender.ComboList = Functions.Execute("查询公共列表数据值", e.Sender.name(), "office")
    End Sub

    Sub AzDxb50AgL0IzME1R(e As Foxtable.ControlEventArgs)
        ' Passing e.Form.Name lets the lookup form target whichever form opened it; names map by
        ' position to warehouseStaffName and warehouseStaffId.
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Vars("通用模块_传递控件接收字段") = "warehouseStaffName|warehouseStaffId"
        Forms("通用模块_人员信息_查询").Show()
    End Sub

    Sub AhtAyLPG1Ca8OpFR7(e As Foxtable.ControlEventArgs)
        ' The new row is saved right away, so it exists in the database even before any field is
        ' filled.
        Tables(e.Form.Name & "_Table1").AddNew
        Tables(e.Form.Name & "_Table1").Current.Save
    End Sub

    Sub A6ctZYyJ0waQxS5k1(e As Foxtable.ControlEventArgs)
        ' OrElse keeps the field checks from running when there is no current row; otherwise an
        ' empty hospital or department name blocks opening the form.
        If Tables("销售模块_工作台_我的市场").Current Is Nothing OrElse (Tables("销售模块_工作台_我的市场").Current("终端医院名称") = "" Or Tables("销售模块_工作台_我的市场").Current("科室名称") = "") Then
            MessageBox.Show("添加客户信息必须先选择对应的科室!")
        Else
            Forms("销售模块_工作台_新增客户信息").Open()
        End If

    End Sub
End Module
