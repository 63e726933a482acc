' A module of event handlers for forms and controls. Most handlers find a form's grid by its name
' plus "_Table1" or "_Table2", then filter, sort, load or save it. Other windows are opened with
' Forms(...).Show or the shared "打开窗口通用方法" function. Values pass between windows through global
' Vars entries such as "窗口传递参数文本", which must be set before the target form opens. The "编辑器校验"
' flag links three handlers: two reset it to 0, and the editor handler pushes 内容 into the browser
' frame once, sets the flag to 1, and then copies the frame back on each call.
Option Compare Text

Imports Foxtable
Imports Foxtable.Print

Public Module UserCode


    Public Sub AmnLAM6HkEahXEFKv(ByVal e As ControlEventArgs)

        '权限
        If Functions.Execute("ZMQX", New Object() {"商务_销售_商务销售管理_管理层"}) Or _
        Functions.Execute("ZMQX", New Object() {"商务_销售_商务销售管理_商务组权限"}) Or _
        Functions.Execute("ZMQX", New Object() {"商务_销售_商务销售管理_协调主管"}) Or _
        Functions.Execute("ZMQX", New Object() {"商务_销售_商务销售管理_营销中心"}) Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        ' When ZM禁止连击 returns true, the handler ends before the window is opened.
        If Functions.Execute("ZM禁止连击") Then Exit Sub
        Functions.Execute("打开窗口通用方法", "点刺_流向数据查看", 1)

    End Sub

    '录用通知模板
    Public Sub AwwzfwQ0oeKeHTNrV(ByVal e As ControlEventArgs)
        If Functions.Execute("ZMQX", New Object() {"招聘_人才中心_简历库_录用通知模板编辑"}) Then
            ' The template form reads this Vars entry while it opens, so the entry has to be
            ' written before Show.
            Vars.Var("窗口传递参数文本") = "应届生非销录用模板" '[销售类/非销售类/实习生]录用通知模板
            Forms("通用邮件模板新").Show(Integer.MaxValue, Integer.MaxValue)
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub

    Public Sub AyNzQ8m2k6MUgMQ4q(ByVal e As FormEventArgs)

        ' The header captions are set before the 刷新 click loads data into the grid.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        e.Form.Controls("刷新").performClick()

    End Sub

    Public Sub AzFevm3w9Ysa41Jlj(ByVal e As ControlEventArgs)

        Forms("销售模块_销量申报_申报汇总").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub AWxPlABin2PlkmJ2l(ByVal e As ControlEventArgs)

        ' The button caption is built from the current sYear and sMonth values, so it changes
        ' whenever either control changes.
        e.Form.Controls("button3").text = "提交" & e.Form.Controls("sYear").value & "年" & e.Form.Controls("sMonth").value & "月销量数据明细"

    End Sub

    Public Sub AcWykKsqaODeNUzIT(ByVal e As ControlEventArgs)

        e.Form.Controls("changeType").text = e.Sender.text

    End Sub

    Public Sub ARF4subGPh2HqcVIq(ByVal e As FormEventArgs)

        Tables(e.Form.Name & "_Table1").Sort = "省份,市场负责员工编号"

    End Sub

    Public Sub AbcYtPh5ATYQIRJm7(ByVal e As ControlEventArgs)

        Forms("工作汇报管理_统计").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub AANHxhPU0SyrYgZcb(ByVal e As ControlEventArgs)

        ' An empty LoadFilter drops any earlier load condition, so the whole table is reloaded.
        ' LoadOrder must also be set before Load to take effect.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""

        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 到职日期 asc "

        Tables(e.Form.Name & "_table1").DataTable.Load()

    End Sub

    '检测奖励 excel粘贴非法奖励的值
    Public Sub AQ17p5tN5nDZ2LWGY(ByVal e As ControlEventArgs)

        Dim price As Integer

        price = e.Sender.Value

        ' A negative value cancels the edit so it is not accepted. Zero and positive values pass.
        If price < 0 Then

            MsgBox("该处奖励不能为负值")

            e.Cancel = True

        End If

    End Sub

    Public Sub AVDtFh1R5tJA6t0X1(ByVal e As ControlEventArgs)

        ' An empty search box sets a blank filter, so every row shows again.
        If e.Sender.Text = "" Then

            Tables(e.Form.Name & "_Table1").Filter = "  "

        Else

            ' Every single quote in the search text is doubled so the text stays inside the
            ' literal. The same text is then matched with OR across eight columns; for example,
            ' typing 北 keeps any row whose city, province, name or other listed column contains 北.
            Tables(e.Form.Name & "_Table1").Filter = "  通讯电话  like '%" & Replace(CStr(e.Sender.Text), "'", "''") & "%' or  公司电话  like '%" & Replace(CStr(e.Sender.Text), "'", "''") & "%' or  城市  like '%" & Replace(CStr(e.Sender.Text), "'", "''") & "%' or 省份  like '%" & Replace(CStr(e.Sender.Text), "'", "''") & "%' or  员工编号  like '%" & Replace(CStr(e.Sender.Text), "'", "''") & "%' or 员工姓名  like '%" & Replace(CStr(e.Sender.Text), "'", "''") & "%' or 公司邮箱 like '%" & Replace(CStr(e.Sender.Text), "'", "''") & "%'  or 协调人员 like '%" & Replace(CStr(e.Sender.Text), "'", "''") & "%'   "

        End If
    End Sub

    Public Sub AOyMYVKtWvx82Xgbr(ByVal e As ControlEventArgs)

        ' "新增" tells the order detail window to open in add mode. It has to be set before the
        ' window opens.
        Vars.Var("窗口传递参数文本") = "新增"
        Functions.Execute("打开窗口通用方法", "丝铠订单_订单详情", 1)

    End Sub

    Public Sub ASOYOix6ntRGsSxNT(ByVal e As ControlEventArgs)

        e.Form.Close()

    End Sub

    Public Sub Ajs1XkRn10n1WM2Ja(ByVal e As ControlEventArgs)

        ' Runs whatever button2's click handler does, so both controls act the same.
        e.Form.Controls("button2").PerformClick()

    End Sub

    Public Sub A8HipBm2x4IFgqRuT(ByVal e As ControlEventArgs)

        Dim Tab As Table = Tables(e.Form.Name & "_Table1")

        Dim total, amount1, amount2, amount3 As Integer

        ' The total counts the rows currently visible in the grid. The three Compute calls count
        ' 员工编号 values under their own conditions.
        total = Tab.Rows.Count

        amount1 = Tab.Compute("count(员工编号)", "result = '已发送'")

        ' The read and confirmed counts compare readTime and confirmTime against a fixed literal
        ' in the condition text.
        amount2 = Tab.Compute("count(员工编号)", "readTime > '2025-07-01'")

        amount3 = Tab.Compute("count(员工编号)", "confirmTime > '2025-07-01'")

        e.Form.Controls("统计").text = "下表总人数" & "【" & total & "】人," & "已发送" & "【" & amount1 & "】人," & "已阅读" & "【" & amount2 & "】人," & "已确认" & "【" & amount3 & "】人"

    End Sub

    Public Sub AcExf7TOEMZwk6put(ByVal e As ControlEventArgs)

        Functions.Execute("自动同步打卡数据")

    End Sub

    ''' <summary>
    ''' Fills the header controls from the current row of the market overview grid and renames the
    ''' columns of both grids. It then loads the left grid for one staff member and the right grid
    ''' with unassigned entries.
    ''' </summary>
    Public Sub AOxNfsKas8wzSKxCU(ByVal e As FormEventArgs)

        Dim Chuang As String

        Dim marketTab As Table = Tables("市场安排总览_Table1")
        ' This needs a current row in 市场安排总览_Table1; each field is read from that row.
        e.Form.Controls("省份").text = marketTab.Current("省份")
        e.Form.Controls("区域").text = marketTab.Current("区域")
        e.Form.Controls("经理").text = marketTab.Current("经理")
        e.Form.Controls("人员").text = marketTab.Current("人员")
        e.Form.Controls("人员编号").text = marketTab.Current("人员编号")
        marketTab = Nothing

        Dim table1 As Table = Tables(e.Form.Name & "_Table1")
        table1.Cols("fullname").Caption = "医院全名"
        table1.Cols("officeName").Caption = "科室"
        table1.Cols("marketType").Caption = "市场类型"
        table1.Cols("marked").Caption = "标记"
        ' BuildHeader is needed for the new captions to appear.
        table1.BuildHeader()
        table1 = Nothing


        Dim table2 As Table = Tables(e.Form.Name & "_Table2")
        table2.Cols("fullname").Caption = "医院全名"
        table2.Cols("officeName").Caption = "科室"
        table2.Cols("marketType").Caption = "市场类型"
        table2.Cols("alias").Caption = "别名"
        table2.Cols("shortname").Caption = "简称"
        table2.Cols("staffId").Caption = "员工编号"
        table2.Cols("province").Caption = "省份"
        table2.Cols("city").Caption = "城市"

        table2.BuildHeader()
        table2 = Nothing

        ' With no staff number, the left grid loads rows whose staffId is "dkf" followed by the
        ' overview row's _Identify, and only 待开发移入 is enabled. Otherwise it loads by the quoted
        ' staff number and enables the other three move buttons.
        If e.Form.Controls("人员编号").text = "" Then
            Chuang = Tables("市场安排总览_Table1").Current("_Identify")
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.staffId = 'dkf" & Tables("市场安排总览_Table1").Current("_Identify") & "' and a.beDel = 0   "
            Tables(e.Form.Name & "_Table1").DataTable.Load()
            e.Form.Controls("待开发移入").enabled = True
        Else
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.staffId = '" & Replace(CStr(e.Form.Controls("人员编号").text), "'", "''") & "' and a.beDel = 0  "
            Tables(e.Form.Name & "_Table1").DataTable.Load()
            e.Form.Controls("促销移入").enabled = True
            e.Form.Controls("兼管移入").enabled = True
            e.Form.Controls("开发移入").enabled = True
        End If

        ' The right grid holds undeleted rows with a null or empty staffId whose joined b row is
        ' also undeleted.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "a.beDel = 0 and (a.staffId is null or a.staffId = '') and b.beDel = 0 "
        Tables(e.Form.Name & "_Table2").DataTable.Load()

    End Sub

    Public Sub A2fkZVKq1JVZ37Mvi(ByVal e As ControlEventArgs)

        ' The current row is saved before Close so its edits are stored.
        Tables("销售模块_有问必答").Current.Save()

        e.Form.Close()

    End Sub

    Public Sub A6BcOlZaVXSRpSuae(ByVal e As ControlEventArgs)

        ' A value of Nothing cancels the change.
        If e.Sender.Value Is Nothing Then e.Cancel = True

    End Sub

    Public Sub AYB7jc79NFdwn4uzf(ByVal e As ControlEventArgs)

        Tables(e.Form.Name & "_Table1").Save()

    End Sub


    Public Sub AysDXBJRRquCabJHN(ByVal e As FormEventArgs)

        ' Resetting the flag to 0 makes the editor handler push 内容 into the browser frame on its
        ' next run.
        Vars.Var("编辑器校验") = 0

    End Sub

    Public Sub AvV6IRYx4NpSCoK39(ByVal e As FormEventArgs)

        ' This runs only when the browser control exists and has at least one frame loaded.
        If e.Form.ExistControl("WebBrowser1") Then
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then

                ' Only the first run after a reset copies 内容 into the editor and enables the
                ' browser.
                If Vars.Var("编辑器校验") = 0 Then

                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("内容").text

                    e.Form.Controls("WebBrowser1").enabled = True

                    Vars.Var("编辑器校验") = 1

                End If

                ' Each run copies the editor HTML back into 内容, so the text control follows the
                ' user's edits.
                e.Form.Controls("内容").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml

            End If
        End If

    End Sub

    Public Sub AbEinjYBj01nfxrrh(ByVal e As ControlEventArgs)

        Dim tab = Tables(e.Form.Name & "_Table1")

        ' Shows the total order amount, leaving out rows whose status is 已退款.
        Msgbox(tab.Compute("sum(订单金额)", "订单状态 <> '已退款'"))

    End Sub

    Public Sub AUjfTGvmJTK1yb4we(ByVal e As ControlEventArgs)

        Forms("销售模块_畅皓销量申报_申报汇总").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub APORPKuXnpG4sw8zZ(ByVal e As FormEventArgs)

        ' A value of 0 counts as a missing parameter. Close does not end this handler, so the
        ' title line below still runs.
        If Vars.Var("窗口传递参数数字") = 0 Then

            MessageBox.Show("无效传参！")

            e.Form.Close()

        End If

        e.Form.Text = Vars.Var("窗口传递参数文本")

    End Sub

    Public Sub An4KYR4yyoRpW5r2D(ByVal e As FormEventArgs)

        ' The default view shows pending work orders, newest first, with row heights fitted to
        ' content.
        Tables(e.Form.Name & "_Table1").Filter = "工单状态 = '待处理'"
        Tables(e.Form.Name & "_Table1").Sort = "提交日期 desc"
        Tables(e.Form.Name & "_Table1").AutoSizeRows(2)

        ' button8 becomes visible only when the user has the mailbox permission.
        If Functions.Execute("ZMQX", New Object() {"系统_维护_日常运维_开通邮箱"}) Then

            e.Form.Controls("button8").visible = True

        End If

        ' Now() fills in the current time as well as the date.
        e.Form.Controls("日期").value = Now()

    End Sub

    Public Sub AxIuZhQNziNGKYrK9(ByVal e As ControlEventArgs)

        ' Resets the editor flag, then discards unsaved changes on the current work order row
        ' before closing.
        Vars.Var("编辑器校验") = 0
        Tables("基础档案_工作单").Current.Reject()
        e.Form.Close()

    End Sub
End Module
