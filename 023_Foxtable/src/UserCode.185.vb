' Event handlers for Foxtable forms, each receiving form or control event arguments and acting on
' that form's controls and on grid tables named from the form name plus "_Table1" or "_Table2".
' Keyword searches turn typed text into filter strings, doubling single quotes, while query
' handlers build a LoadFilter and reload rows from the database. Other handlers open forms, close
' forms, or trigger another button's click handler, and several pass values through the shared
' Vars collection before the next handler or form runs. Option Compare Text makes the string "="
' comparisons below case-insensitive.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    Public Sub ASC9T5UxgKGNUwHpx(ByVal e As Foxtable.ControlEventArgs)
        ' Only the two campus sources enable 校招方式; any other source first blanks that field on the
        ' current talent-pool row, so a disabled field never keeps an old value.
        If e.Form.Controls("简历来源").SelectedValue = "校园招聘" Or e.Form.Controls("简历来源").SelectedValue = "校招带回" Then
            e.Form.Controls("校招方式").enabled = True
        Else
            Tables("V招聘模块_招聘人才库").Current("校招方式") = ""
            e.Form.Controls("校招方式").enabled = False
        End If
        ' The referrer label and box appear only for internal referral and are hidden for every
        ' other source.
        If e.Form.Controls("简历来源").SelectedValue = "内部推荐" Then
            e.Form.Controls("label49").visible = True
            e.Form.Controls("内部推荐人").visible = True
        Else
            e.Form.Controls("label49").visible = False
            e.Form.Controls("内部推荐人").visible = False
        End If
    End Sub

    Public Sub AiexMrGVIAMj0Ej9r(ByVal e As Foxtable.ControlEventArgs)
        ' The ZMQX function's result is used as the permission decision; when it is false, only a
        ' message is shown.
        If Functions.Execute("ZMQX", "系统_权限控制_角色权限管理_添加权限") Then
            Forms("添加权限").Open(Integer.MaxValue, Integer.MaxValue)
        Else
            MessageBox.Show("您没有执行该项操作的权限!")
        End If

    End Sub

    Public Sub AwfewVQK0KRmjgu02(ByVal e As Foxtable.FormEventArgs)

        ' Only submitted rows are shown, newest submission first, with the first three columns
        ' frozen.
        Tables(e.Form.Name & "_Table1").Filter = "状态 = '提交'"
        Tables(e.Form.Name & "_Table1").Sort = "提交时间 desc"
        Tables(e.Form.Name & "_Table1").Cols.Frozen = 3
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("校园招聘", Color.Lime, Color.Black)
    End Sub

    Public Sub AlANi2uV3ZZOkpIY3(ByVal e As Foxtable.FormEventArgs)
        ' The shared value must be copied into the control before 刷新 is clicked, because that
        ' button's handler then runs against it.
        e.Form.Controls("窗口传递参数数字").value = Vars("窗口传递参数数字")
        e.Form.Controls("刷新").performClick
    End Sub

    Public Sub ArqMhjaPxeGaow7mX(ByVal e As Foxtable.ControlEventArgs)
        ' Copying the total page count into the page box jumps to the last page.
        e.Form.Controls("page").Value = e.Form.Controls("pageSum").Text
    End Sub

    Public Sub Aj9KY6tsi1tlofuCi(ByVal e As Foxtable.ControlEventArgs)
        ' Reject discards unsaved edits to the current row, so closing the form does not keep
        ' them.
        Foxtable.Tables("个人模块_年终总结表编辑_table1").Current.Reject
        e.Form.Close

    End Sub

    Public Sub AnSHY5CnwASwmzhzG(ByVal e As Foxtable.ControlEventArgs)

        ' Doubling single quotes keeps the keyword inside the quoted literal, e.g. O'Neil becomes
        ' O''Neil.
        Dim kw As String = Replace(e.Sender.text, "'", "''")

        Dim myFilter As String
        For Each column As String In New String() {"设备名称", "选中供应商", "落选供应商"}
            ' myFilter starts as Nothing, which concatenates as empty, so each column adds " or
            ' <column> like '%kw%'".
            myFilter = myFilter & " or " & column & " like '%" & kw & "%'"
        Next
        ' Trim strips the leading space and then the leading "o" and "r", e.g. " or 设备名称 like
        ' '%泵%' or …" becomes " 设备名称 like '%泵%' or …"; the trailing quote protects the end.
        myFilter = myFilter.Trim.Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = myFilter
        Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
    End Sub

    Public Sub AwA7sje0jU88TspM8(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close
    End Sub

    Public Sub ASk3pFS935vPD1TsJ(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_导入OA差旅单").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub A07i3ZuhBdWes47Yh(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("TextBox1").text= ""
    End Sub

    Public Sub AAmRyLTQywdRX8kwq(ByVal e As Foxtable.ControlEventArgs)
        Dim changeType As String = e.Sender.text
        ' Staff leaving or entered without insurance get both the social-security and housing-fund
        ' bases set to 0.
        if changeType="减员" or changeType="不参保录入" then
            e.Form.Controls("SS_basic").value = 0
            e.Form.Controls("AF_basic").value = 0
        end if
    End Sub

    Public Sub AWU7Dv5M5dtEohu9q(ByVal e As Foxtable.ControlEventArgs)
        ' Groups the form's Table1 by ten columns and sums the five 纯销 columns, counting only rows
        ' whose 匹配结果 is 匹配成功; Build must run before Table2 is bound to the 销量统计表 result.
        Dim gtb1 As New GroupTableBuilder("销量统计表", DataTables(e.Form.Name & "_Table1"))
        gtb1.Groups.AddDef("终端医院")
        gtb1.Groups.AddDef("终端科室")
        gtb1.Groups.AddDef("库存点名称")
        gtb1.Groups.AddDef("年")
        gtb1.Groups.AddDef("月")
        gtb1.Groups.AddDef("报销人")
        gtb1.Groups.AddDef("报销人工号")
        gtb1.Groups.AddDef("hospitalId")
        gtb1.Groups.AddDef("officeId")
        gtb1.Groups.AddDef("storageId")
        gtb1.Totals.AddDef("纯销1号", False)
        gtb1.Totals.AddDef("纯销2号", False)
        gtb1.Totals.AddDef("纯销3号", False)
        gtb1.Totals.AddDef("纯销4号", False)
        gtb1.Totals.AddDef("纯销5号", False)

        gtb1.Filter = "匹配结果 = '匹配成功'"
        gtb1.Build()

        Tables(e.Form.Name & "_Table2").DataSource = DataTables("销量统计表")
    End Sub

    Public Sub AY7Y2uDssmBqRqeb4(ByVal e As Foxtable.ControlEventArgs)

        With Tables(e.Form.Name & "_Table2")

            ' "1=1" matches every row, so the reload brings back the whole table.
            .DataTable.LoadFilter = "1=1  "
            .DataTable.Load(True)
        End With
    End Sub

    Public Sub ACqijGXyJdAw5MrEA(ByVal e As Foxtable.ControlEventArgs)

        Dim kw As String = Replace(e.Sender.text, "'", "''")

        Dim myFilter As String
        ' Same search pattern with a single column, giving " cVenName like '%kw%'" after trimming.
        For Each column As String In New String() {"cVenName"}
            myFilter = myFilter & " or " & column & " like '%" & kw & "%'"
        Next
        myFilter = myFilter.Trim.Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = myFilter

    End Sub

    Public Sub AuK6wg0yxbCguVvKG(ByVal e As Foxtable.ControlEventArgs)


        ' Each filled control adds one condition joined with And; if none is filled, the
        ' LoadFilter stays empty.
        Dim loadFilter As String = ""


        With e.Form.Controls("日期")
            If .Value IsNot Nothing Then
                If loadFilter <> "" Then
                    loadFilter = loadFilter & " And "
                End If

                ' The date range is strict on both ends, so a row stamped exactly at the chosen
                ' value is excluded and rows up to just before the same time next day are
                ' included.
                loadFilter = loadFilter & "[日期] >'" & .value & "' and [日期] <'" & .value.AddDays(1) & "'"

            End If
        End With


        With e.Form.Controls("工号")
            If .Value IsNot Nothing Then
                ' Comparing with "" using > is true for any non-empty string, so it works like <>
                ' here.
                If loadFilter > "" Then
                    loadFilter = loadFilter & " And "
                End If
                ' Appending "" turns the value into a string before its quotes are doubled.
                loadFilter = loadFilter & " 用户编号 = '" & Replace(.Value & "", "'", "''") & "'"
            End If
        End With

        With e.Form.Controls("事件")
            If .Value IsNot Nothing Then
                If loadFilter > "" Then
                    loadFilter = loadFilter & " And "
                End If
                loadFilter = loadFilter & " 事件 = '" & Replace(.Value & "", "'", "''") & "'"
            End If
        End With

        With e.Form.Controls("操作人")
            If .Value IsNot Nothing Then
                If loadFilter > "" Then
                    loadFilter = loadFilter & " And "
                End If
                loadFilter = loadFilter & " 操作人 = '" & Replace(.Value & "", "'", "''") & "'"
            End If
        End With
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = loadFilter
        Tables(e.Form.Name & "_Table1").DataTable.Load
    End Sub

    Public Sub AULSBaQYnAa7V3jme(ByVal e As Foxtable.ControlEventArgs)
        '传递新增的Table1对象
        Vars("窗口传递参数文本") = "新增"
        ' lastClick survives between calls and starts at the minimum date, so the first click
        ' always passes. It is updated even for ignored clicks, so a rapid series keeps being
        ' ignored. The 新增 marker is set on every click, including ignored ones.
        Static lastClick As Date = Nothing
        Dim elapsed As TimeSpan = Date.Now - lastClick
        lastClick = Date.Now
        If elapsed.TotalMilliseconds < 500 Then
            '两次点击间隔过短时忽略
        Else
            Functions.Execute("打开窗口通用方法", "系统_账号密码管理_编辑", 2)
        End If

    End Sub

    Public Sub ALG8u1YLdeGnddeR7(ByVal e As Foxtable.ControlEventArgs)

        With Tables(e.Form.Name & "_Table1")
            ' Rows are loaded only where id is present, and the sort is applied after the load,
            ' largest id first.
            .DataTable.LoadFilter = "id is not null"
            .DataTable.Load
            .sort="id desc"
        end With
    End Sub

    Public Sub AZgBIfZ5MZWYqv7G8(ByVal e As Foxtable.ControlEventArgs)
        ' The same quote-escaped text is matched against name, staff number and company email.
        Tables(e.Form.Name & "_Table2").Filter = "  姓名  Like '%" & Replace(e.Form.Controls("查询1").text, "'", "''") & "%'  or  工号  Like '%" & Replace(e.Form.Controls("查询1").text, "'", "''") & "%' or 公司邮箱  Like '%" & Replace(e.Form.Controls("查询1").text, "'", "''") & "%'   "
    End Sub
    Public Sub AqomEbChJSXgnDJqv(ByVal e As Foxtable.FormEventArgs)
        ' Loads only active staff whose identity is 销售; the "b." prefix refers to a source in the
        ' table's own query.
        Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = "b.雇佣状态='在职' and b.[职员身份]='销售' "
        Tables(e.Form.Name + "_Table1").DataTable.Load(True)
    End Sub

    Public Sub AapIy7JAUiBD2TSvx(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close
    End Sub

    Public Sub AMWxTuA41N8FEgoh4(ByVal e As Foxtable.ControlEventArgs)
        ' Delegates to the 更新招聘hr button's click handler.
        e.Form.Controls("更新招聘hr").perFormClick
    End Sub

    Public Sub A0L2GkwNNEMtihZfr(ByVal e As Foxtable.ControlEventArgs)

        ' These Vars entries are set before the generic staff picker is shown. They hold the
        ' fields to display, a header that alternates names and column widths, a row condition,
        ' this form's name, and the source and target field lists.
        Vars("窗口传递人员字段") = "员工姓名,员工编号,部门分组,职员身份"
        vars("窗口传递人员字段表头") = "员工姓名|100|员工编号|80|部门分组|100|职员身份|100"
        Vars("窗口传递人员字段条件") = "(moneyBeClear = 0  )  "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "FinishStaffId|finishStaffName"
        Forms("通用模块_人员信息_全自定义查询").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub ApmgM4ig5BQGL15Se(ByVal e As Foxtable.FormEventArgs)
        ' The header-localization function is given the grid's name.
        Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")
    End Sub

    Public Sub AEHOEbc9U1OVn2K0x(ByVal e As Foxtable.ControlEventArgs)
        ' Once the overall progress is 确认完成, the move-in form is not opened.
        if e.Form.Controls("整体进度").text= "确认完成" then
            Msgbox("已最终完成,无法修改")
            Exit sub
        End if
        Forms("销量计划数_移入市场").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub A99w2V7J67PWgnBZO(ByVal e As Foxtable.FormEventArgs)
        ' On the first pass (编辑器校验 = 0), TextBox1's HTML is loaded into the editor frame, and the
        ' flag is set so later calls do not overwrite edits. Every pass then copies the frame body
        ' back into TextBox1.
        If e.Form.ExistControl("WebBrowser1") Then
            If e.Form.Controls("WebBrowser1").BaseControl.Document.Window.Frames.Count > 0 Then
                If Vars("编辑器校验") = 0 then
                    e.Form.Controls("WebBrowser1").BaseControl.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("TextBox1").text
                    Vars("编辑器校验")=1
                End if
                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").BaseControl.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub

    Public Sub ANHj2AdMDIWkFVDAp(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_查看主科室数量").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub


    Public Sub A2nJ5ijwQpnGv2Ut7(ByVal e As Foxtable.ControlEventArgs)

        Dim kw As String = Replace(e.Sender.text, "'", "''")

        Dim myFilter As String
        ' Keyword search across five columns, using the same "or"-trimming pattern as above.
        For Each column As String In New String() {"thirdSalor","endName","province","city","storageName"}
            myFilter = myFilter & " or " & column & " like '%" & kw & "%'"
        Next
        myFilter = myFilter.Trim.Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = myFilter

    End Sub

    Public Sub AblEKtKBsShtrT6Vp(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法","销售模块_特殊费用管理",1)
    End Sub

    Public Sub Afz5pnV5W3WWw4nXy(ByVal e As Foxtable.ControlEventArgs)
        ' The current salary period's year and month are passed separately to the attendance sync.
        Dim ym As Date = Functions.Execute("返回当前薪资年月")

        Functions.Execute("同步考勤数据", ym.Year, ym.Month)
    End Sub

    Public Sub AjAFQlZ2vGmy1ehPW(ByVal e As Foxtable.ControlEventArgs)
        ' Delegates to the 归零 button's click handler.
        e.Form.Controls("归零").performclick
    End Sub

End Module
