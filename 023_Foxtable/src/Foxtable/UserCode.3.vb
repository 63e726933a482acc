' Event handlers for Foxtable forms and controls, each of which works on the calling form's own
' tables by joining e.Form.Name with a suffix such as "_Table1". Some handlers export a table to
' Excel and open the file. Others show other forms, fill or toggle controls, or call named project
' functions through OO_00oOO.Functions.Execute and act on what those functions return. Values
' cross between forms through the shared OO_00oOO.Vars entries. Several handlers finish by
' clicking another button on the same form so that button's refresh code runs again. Option
' Compare Text makes string comparisons here ignore case.
Option Compare Text
Imports Newtonsoft.Json.Linq

Namespace Foxtable
Partial Public Module UserCode

    ''' <summary>
    ''' Asks for a target file, writes the form's Table1 to it as a sheet named from the 年 and 月份
    ''' controls, then opens it. For example, 年 showing "A" and 月份 showing "B" gives the sheet name
    ''' "医易网销量A年B月".
    ''' </summary>
    Sub AK14jFOs9CTEOUAOw(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 导出表格数据
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True   '保留样式
            sf.VisibleOnly = True '只导出可见的行

            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "医易网销量" & e.Form.Controls("年").text & "年" & e.Form.Controls("月份").text & "月", sf)

            '打开Excel
            Dim p As New Process
            ' Starting a Process on the saved .xls path opens it in whatever program the system
            ' associates with that extension.
            p.File = dlg.FileName
            p.Start()
        End If

    End Sub
    ''' <summary>
    ''' Reduces social insurance for the record in the id control after the user confirms. The
    ''' action passed to 社保减员 is always 封存, and the function's reply is read as JSON.
    ''' </summary>
    Sub ADmCySh8jHxxrsS5X(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 社保减员
        Dim iResult As DialogResult = System.Windows.Forms.MessageBox.Show("是否确认?", "确认", MessageBoxButtons.OKCancel)

        ' Only OK continues. Cancel or closing the box returns before anything is called.
        If iResult = DialogResult.OK Then
        Else
            Exit Sub
        End If

        Dim id As Integer
        id = e.Form.Controls("id").value

        Dim action As String
        action = "封存"

        Dim Result As JObject

        ' The function must return JSON object text, because Parse throws on any other reply.
        Result = Newtonsoft.Json.Linq.JObject.Parse(OO_00oOO.Functions.Execute("社保减员", id, action))
        ' A code of 0 means failure, so its error text is shown. Any other code counts as success.
        If CInt(Result("code")) = 0 Then

            MsgBox(Result("error"))
            Exit Sub
        End If
        ' Clicking button3 reruns that button's Click handler, so the form reloads after a
        ' successful change.
        e.Form.Controls("button3").performClick

    End Sub
    ''' <summary>
    ''' Uses the same export steps as the sales export, but the sheet name here is fixed.
    ''' </summary>
    Sub Ask9BSM7F140gT4rK(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 导出表格数据
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True   '保留样式
            sf.VisibleOnly = True '只导出可见的行

            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "运维记录", sf)

            '打开Excel
            Dim p As New Process
            p.File = dlg.FileName
            p.Start()
        End If

    End Sub
    ''' <summary>
    ''' Prints delivery slips for the checked rows of Table1. Each distinct order gets one header
    ''' and one detail table, and the result goes to a preview.
    ''' </summary>
    Sub AfHYCxAo3Ufb6sTPG(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 批量打印快递单  
        Dim t As Table
        t = OO_00oOO.Tables(e.Form.Name & "_Table1")
        Dim crList As List(Of Row) = t.GetCheckedRows()

        If crList.Count = 0 Then
            MsgBox("没有选择数据")
            Exit Sub
        End If

        Dim orderList As New List(Of String)
        For Each r As Row In crList
            ' Orders keep the order they were first seen and duplicates are dropped. For example,
            ' checked rows with orderIds A, B, A produce the list A, B, so each order prints once.
            If Not orderList.Contains(r.Item("orderId")) Then
                orderList.Add(r.Item("orderId"))

            End If

            ' This check sits inside the loop, so a single checked row with a blank receiveName
            ' stops the whole batch before any document is built.
            If r.Item("receiveName").trim = "" Then
                MsgBox("存在没有收件人的数据,请先完善")
                Exit Sub
            End If


        Next
        Dim doc As New PrintDoc
        doc.PageSetting.PaperKind = System.Drawing.Printing.PaperKind.A5
        doc.PageSetting.TopMargin = 40
        doc.PageSetting.LeftMargin = 15
        doc.PageSetting.RightMargin = 15


        ' icount tells whether the current order is the last one, so the last order gets no page
        ' break.
        Dim icount As Integer = 0
        For Each orderId As String In orderList
            icount = icount + 1
            doc.Body.Children.Add(OO_00oOO.Functions.Execute("打印销售订单表头", orderId))
            Dim tb As New C1.C1Preview.RenderTable    '添加表格
            ' The function's returned table replaces the empty RenderTable created on the line
            ' above.
            tb = OO_00oOO.Functions.Execute("打印销售明细表", orderId)
            ' With 3 orders, tables 1 and 2 break to a new page after themselves and table 3 does
            ' not, so no blank page is left at the end.
            If icount < orderList.Count Then
                tb.BreakAfter = C1.C1Preview.BreakEnum.Page
            End If

            doc.Body.Children.Add(tb)

        Next

        doc.Preview()
    End Sub
    ''' <summary>
    ''' Opens the task-book creation form for the no of the current row.
    ''' </summary>
    Sub A0G2vp8kSUW3F8xWT(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 创建任务书
        If OO_00oOO.Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
        Dim no As String = OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Item("no")
        If no = "" Then
            MessageBox.Show("请先选择需要关联任务书的合集")
            Exit Sub
        End If
        ' The mode and the no travel together in one string separated by "|", and both Vars are
        ' set before Show.
        OO_00oOO.Vars("窗口传递参数文本") = "新增|" & no
        OO_00oOO.Vars("窗口传递参数数字") = 1
        OO_00oOO.Forms("销售模块_医彩任务书_新增").Show()

    End Sub
    Sub ANDufVZIbknjKHocY(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub '新增员工
        OO_00oOO.Forms("V招聘模块_招聘状态流新增").Open()

    End Sub
    Sub ApnOXysuyNFYQvoyj(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub '行政区域增加
        OO_00oOO.Forms("行政区域").Open()

    End Sub
    Sub AllbwXu2CyIG35stP(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 关闭
        e.Form.Close()
    End Sub
    ''' <summary>
    ''' Resets the person-in-charge picker. It clears the 屏蔽离职销售员 check, reloads Table33 with only
    ''' sales staff who are 在职, sorts it by name in descending order, and filters Table44 to rows
    ''' with a null id.
    ''' </summary>
    Sub A9KBvt8ffVkRdDLk4(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub '初始化负责人
        e.Form.Controls("屏蔽离职销售员").checked = False

        ' LoadFilter only takes effect on the next Load, so it has to be set before the Load call
        ' below.
        OO_00oOO.Tables(e.Form.Name & "_Table33").DataTable.LoadFilter = " 职员身份= '销售' and 雇佣状态='在职' "
        OO_00oOO.Tables(e.Form.Name & "_Table33").DataTable.Load()
        OO_00oOO.Tables(e.Form.Name & "_Table33").RepeatFilter("员工姓名")
        OO_00oOO.Tables(e.Form.Name & "_Table33").Sort = "员工姓名 desc"
        OO_00oOO.Tables(e.Form.Name & "_Table44").Filter = "id is null"

    End Sub
    ''' <summary>
    ''' Loads 订单 only when it isn't loaded yet, then clears its rows so the form opens with no
    ''' orders shown.
    ''' </summary>
    Sub AJtIdFIGlLIOEMB5r(ByVal e As Foxtable.FormEventArgs)
        '# 此代码可以处理窗体的加载事件,窗体的其它事件代码可以在空行处按下F4查看.
        '写事件代码的主要操作:
        '1.使用e.Form获取当前窗体
        '2.使用"变量名.控件名"获取控件,或使用e.Form.Controls"控件名"获取控件,控件名最好用中文
        '3.使用F1查看智能提示及帮助
        If Not OO_00oOO.DataTables.Contains("订单") Then
            OO_00oOO.DataTables.Load("订单")
        End If
        OO_00oOO.DataTables("订单").DataRows.Clear()

    End Sub
    ''' <summary>
    ''' Shows 查看 only while the changed control's value is 编辑. Any other value hides it.
    ''' </summary>
    Sub At8iWuwQ33Mn1bOFj(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 转序修改
        '#当用户修改此对象的值时发生,用户点击任一按钮都将触发
        '写事件代码的主要操作:
        '1.使用e.Form获取当前窗体
        '2.使用"变量名.控件名"获取控件,或使用e.Form.Controls"控件名"获取控件,控件名最好用中文
        '3.使用F1查看智能提示及帮助
        If e.Sender.Value = "编辑" Then
            e.Form.Controls("查看").Visible = True
        Else
            e.Form.Controls("查看").Visible = False
        End If


    End Sub
    ''' <summary>
    ''' Builds the 销量统计表 group table from Table1, with one row per distinct combination of the
    ''' listed group columns. Each row sums 纯销1号 to 纯销5号, and the result is then shown in Table2.
    ''' </summary>
    Sub AmmvBT6rOdc7QosUD(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 按钮11
        Dim gtb As New GroupTableBuilder("销量统计表", OO_00oOO.DataTables(e.Form.Name & "_Table1"))
        gtb.Groups.AddDef("终端医院")
        gtb.Groups.AddDef("终端科室")
        gtb.Groups.AddDef("库存点名称")
        gtb.Groups.AddDef("年")
        gtb.Groups.AddDef("月")
        gtb.Groups.AddDef("报销人")
        gtb.Groups.AddDef("报销人工号")
        gtb.Groups.AddDef("hospitalId")
        gtb.Groups.AddDef("officeId")
        gtb.Groups.AddDef("storageId")

        gtb.Totals.AddDef("纯销1号", False)
        gtb.Totals.AddDef("纯销2号", False)
        gtb.Totals.AddDef("纯销3号", False)
        gtb.Totals.AddDef("纯销4号", False)
        gtb.Totals.AddDef("纯销5号", False)

        ' Rows whose 匹配结果 isn't 匹配成功 are left out of every group and total.
        gtb.Filter = "匹配结果 = '匹配成功'"
        gtb.Build()

        OO_00oOO.Tables(e.Form.Name & "_Table2").DataSource = OO_00oOO.DataTables("销量统计表")
    End Sub
    ''' <summary>
    ''' When the text Var holds an id, this load handler fills the hospital name and the df1 to df5
    ''' controls from the matching lyg_hospital_df row.
    ''' </summary>
    Sub ApHG6SYYhxQ0wpVSU(ByVal e As Foxtable.FormEventArgs)
        If OO_00oOO.Vars("窗口传递参数文本") <> "" Then
            Dim id As String = OO_00oOO.Vars("窗口传递参数文本")
            Dim idValue As Long
            ' Only text that parses as a Long goes on into the query. For example, "12" passes,
            ' but "新增|12" shows the error and stops.
            If Not Long.TryParse(id, idValue) Then
                System.Windows.Forms.MessageBox.Show("唯一标识有误，请关闭窗口重试！")
                Exit Sub
            End If
            Dim dt As DataTable
            ' The left join keeps the df row even without a matching hospital, and in that case
            ' fullName comes back null.
            dt = OO_00oOO.Functions.Execute("SQLExecuteReader", "select a.*,h.fullName from lyg_hospital_df a left join lyg_basic_hospital h on a.hospitalId=h.id where a.id=" & idValue)
            If dt.DataRows.Count = 0 Then
                System.Windows.Forms.MessageBox.Show("唯一标识有误，请关闭窗口重试！")
            Else
                Dim dr As DataRow = dt.DataRows(0)
                e.Form.Controls("hospital").Text = dr.Item("fullName")

                e.Form.Controls("df1").Value = dr.Item("df_1")

                e.Form.Controls("df2").Value = dr.Item("df_2")

                e.Form.Controls("df3").Value = dr.Item("df_3")

                e.Form.Controls("df4").Value = dr.Item("df_4")

                e.Form.Controls("df5").Value = dr.Item("df_5")

            End If

        End If
    End Sub
    ''' <summary>
    ''' Copies the template from the project's Attachments folder to the path the user picks. The
    ''' suggested name differs from the source file's name, and the copy takes whatever name the
    ''' user confirms. The copied file is then opened.
    ''' </summary>
    Sub A21GHwmYwmPwVyeeF(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 下载模板
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        dlg.FileName = "市场费用导入模板.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            ' Passing True lets the copy overwrite an existing file at the chosen path.
            OO_00oOO.FileSys.CopyFile(OO_00oOO.ProjectPath & "Attachments\个体户费用导入模板.xls", dlg.FileName, True)
            Dim p As New Process
            p.File = dlg.FileName
            p.Start()
        End If

    End Sub
    Sub AlNI79Omch1Dd91Zi(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 时程分析
        e.Form.Controls("获取数据").PerformClick()

    End Sub
    ''' <summary>
    ''' Converts Table1's headers to Chinese through the named function, then loads it. A LoadFilter
    ''' of "1=1" matches every row, so all rows are loaded.
    ''' </summary>
    Sub Ai99Qp7Mn5pXdG894(ByVal e As Foxtable.FormEventArgs)
        '# 此代码可以处理窗体的加载事件,窗体的其它事件代码可以在空行处按下F4查看.
        '写事件代码的主要操作:
        '1.使用e.Form获取当前窗体
        '2.使用"变量名.控件名"获取控件,或使用e.Form.Controls"控件名"获取控件,控件名最好用中文
        '3.使用F1查看智能提示及帮助
        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "1=1"
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub
    ''' <summary>
    ''' Builds the combo list from the current year Y: first Y up to Y+4, then Y-1 counting down to
    ''' 2000, all joined with "|".
    ''' </summary>
    Sub Ah1vX2HyEyV9561r4(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 添加招聘年份Y
        Dim t As DateTime = Now()
        Dim y As Integer = t.Year
        Dim shu As String = y.ToString() & "|" & (y + 1).ToString() & "|" & (y + 2).ToString() & "|" & (y + 3).ToString() & "|" & (y + 4).ToString()
        For i As Integer = y - 1 To 2000 Step -1
            shu = shu & "|" & i.ToString
        Next
        e.Sender.ComboList = shu

    End Sub
    ''' <summary>
    ''' Passes the device id and the current year to the function that updates the yearly
    ''' maintenance plan.
    ''' </summary>
    Sub A0DxlmWurAPxwHW4A(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 更新划线日期
        Dim deviceId As Integer
        deviceId = e.Form.Controls("deviceId").value

        Dim t As DateTime = Now()
        Dim y As Integer = t.Year

        OO_00oOO.Functions.Execute("更新设备维护年度计划", deviceId, y)

    End Sub
    ''' <summary>
    ''' Sets the expected medication date to 日期 plus a number of days. Each unit of 1号, 2号 and 3号
    ''' adds 7 days, each unit of 4号 adds 14, and each unit of 5号 adds 21. For example, two of 1号
    ''' and one of 5号 give 2*7+21 = 35 days.
    ''' </summary>
    Sub AI65JQgzi4a7Bulom(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 预计用药时间
        e.Form.Controls("预计用药时间").value = e.Form.Controls("日期").value.adddays((e.Form.Controls("畅迪1号").value * 7) + (e.Form.Controls("畅迪2号").value * 7) + (e.Form.Controls("畅迪3号").value * 7) + (e.Form.Controls("畅迪4号").value * 14) + (e.Form.Controls("畅迪5号").value * 21))

        e.Form.Controls("总数量").value = e.Form.Controls("畅迪1号").value + e.Form.Controls("畅迪2号").value + e.Form.Controls("畅迪3号").value + e.Form.Controls("畅迪4号").value + e.Form.Controls("畅迪5号").value

    End Sub
    ''' <summary>
    ''' Copies the selected role number from 角色权限管理_Table1 into the current employee row and saves
    ''' it. It then reloads 角色权限管理_Table2, confirms, and closes the form.
    ''' </summary>
    Sub AsISrtIGoAi8qUOz3(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 添加角色按钮
        If OO_00oOO.Tables("角色权限管理_Table1").Current.Item("角色编号") IsNot Nothing And OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Item("员工编号") IsNot Nothing Then

            OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Item("角色") = OO_00oOO.Tables("角色权限管理_Table1").Current.Item("角色编号")
            ' Saving first writes the new role back, so the reload below reads the changed data.
            OO_00oOO.Tables(e.Form.Name & "_Table1").Save()

            OO_00oOO.Tables("角色权限管理_Table2").DataTable.Load() '将表格重新加载
            MessageBox.Show("角色添加成功!")
            e.Form.Close()
        End If
    End Sub
    Sub AYQiLr3LB6SPwSHVA(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 从上期导入

    End Sub
    Sub AuaXkNRseJWUhA2za(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 导入返利客户
        OO_00oOO.Forms("商务模块_流向管理新_导入返利客户").Show()
    End Sub
    ''' <summary>
    ''' Setting e.Cancel rejects the pending change when the control has no value.
    ''' </summary>
    Sub A0ITwl7Fg2Ib1ZpmF(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Value Is Nothing Then
            e.Cancel = True

        End If
    End Sub
    Sub Awh1rLfNe5FRgVjnl(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub '生成社保数据
        OO_00oOO.Forms("薪资模块_生成社保数据").Show()
    End Sub
    Sub A6lax2GEtG1EFinJA(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub 导出
    End Sub
    ''' <summary>
    ''' When 无 or 不知道 is chosen, the same text is copied into the middle-school province and city,
    ''' so no real place has to be picked.
    ''' </summary>
    Sub AAHiR7z9caKbP5XsZ(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.text = "无" Or e.Sender.text = "不知道" Then
            e.Form.Controls("初中省份").text = e.Sender.text
            e.Form.Controls("初中城市").text = e.Sender.text
        End If
    End Sub
    ''' <summary>
    ''' Marks the current web resume as 已处理 in the local table and then in cms_jobbook on the
    ''' 测评结果数据源 connection. The row is matched by _Identify, reloaded, and the form is closed.
    ''' </summary>
    Sub AN7gSzec8KZoly94l(ByVal e As Foxtable.ControlEventArgs)
        '  End Sub '处理
        OO_00oOO.Tables("V招聘模块_网站简历_Table1").Current.Item("处理") = "已处理"
        OO_00oOO.Tables("V招聘模块_网站简历_Table1").Current.Save()
        OO_00oOO.Tables("V招聘模块_网站简历_Table1").Save()

        Dim cmd As New SQLCommand
        cmd.ConnectionName = "测评结果数据源"
        cmd.CommandText = "UPDATE {cms_jobbook} SET 处理 = '已处理'  Where [_Identify] = " & CLng(OO_00oOO.Tables("V招聘模块_网站简历_Table1").Current.Item("_Identify")) & " "
        cmd.ExecuteNonQuery()

        ' Reloading the current row reads back the stored values after the external update.
        OO_00oOO.Tables("V招聘模块_网站简历_Table1").Current.Load()

        e.Form.Close()

    End Sub
    ''' <summary>
    ''' The function returns True on success. Only then is a message shown and 刷新人员 clicked. On
    ''' False nothing is shown.
    ''' </summary>
    Sub ABN3PAE0qOl3JyIaO(ByVal e As Foxtable.ControlEventArgs)
        '# 一键计算可调休时长
        Dim result As Boolean
        result = OO_00oOO.Functions.Execute("计算非销可调休时长")
        If result Then
            System.Windows.Forms.MessageBox.Show("操作成功!")
            e.Form.Controls("刷新人员").performClick
        End If

    End Sub

End Module
End Namespace
