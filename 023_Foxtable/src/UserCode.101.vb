' Event handlers for several Foxtable forms that steer each form's grid, named as the form name
' plus "_Table1" or "_Table2": tree selections, date pickers, search boxes and buttons build
' SQL-style LoadFilter or Filter strings, then reload or refilter that grid. Other handlers swap
' label captions, guidance text, tooltips and control visibility by the value of a type field, or
' export a grid to Excel and open the file. The handlers share no state of their own beyond those
' tables, the form's controls and the global Vars entry read on Load. Option Compare Text makes
' every string equality here, such as the type checks, compare as text rather than by binary
' value.
Option Compare Text
Imports Foxtable
Imports Foxtable.WinForm

Partial Public Module UserCode


    Public Sub ARetrmyRw5ZOW6vej(ByVal e As Foxtable.TreeViewEventArgs) '事件名称:AfterSelect
        ' A node whose row has an empty fileName offers nothing to create, so the button is reset
        ' to its plain caption and disabled.
        If e.Node.DataRow.Item("fileName") = "" Then
            e.Form.Controls.Item("创建报告").Text = "创建报告"
            e.Form.Controls.Item("创建报告").Enabled = False
        Else
            ' The chosen template row's id is stored in the templateId control so it is on the
            ' form when the create button is pressed.
            e.Form.Controls.Item("templateId").Value = e.Node.DataRow.Item("id")
            e.Form.Controls.Item("创建报告").Text = "创建【" & e.Node.DataRow.Item("template") & "】"
            e.Form.Controls.Item("创建报告").Enabled = True

        End If
    End Sub

    Public Sub ABvOh5dAvHbteXjek(ByVal e As Foxtable.ControlEventArgs) '事件名称:Load
        e.Form.Controls.Item("SSTypeAdd").text = "德清"
    End Sub

    Public Sub AOZrvsrN8idcviiru(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        Dim st As Date = e.Form.Controls.Item("st").Value
        Dim et As Date = e.Form.Controls.Item("et").Value
        Dim strfilter As String = "1=1 "
        ' A Date cannot hold null, so an unset bound equals the default Date value and that
        ' condition is left out; with both unset the filter stays "1=1 " and loads every row.
        If st <> Nothing Then
            strfilter += "and applicationDate >='" & st & "' "
        End If
        If et <> Nothing Then
            ' The end bound is exclusive of the next day: an end date D becomes "< D+1", so rows
            ' stamped at any time on D still pass.
            strfilter += "and applicationDate <'" & et.AddDays(1) & "' "
        End If
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = strfilter
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub A7t8TLp17XtOrPM4g(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        With Tables(e.Form.Name & "_Table1")
            ' Reloads with no date limits, keeping only rows whose beDel is 0, addressed through
            ' the alias a of the table's load query.
            .DataTable.LoadFilter = " a.beDel = 0"
            .DataTable.Load()
        End With
    End Sub

    Public Sub Awq1FtUr5vHIFcXxJ(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        Dim strAddr As String = "内勤模块_费用计算_增加纯销"
        Forms(strAddr).Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AxV2oqWp3JxgVKaMv(ByVal e As Foxtable.ControlEventArgs) '事件名称:ValueChanged
        Dim strType As String = e.Form.Controls.Item("类型").text
        ' Each branch relabels the shared caption controls; the 复试 branch does not touch 内容text,
        ' so that caption keeps whatever text it had before.
        If strType = "沟通" Then
            e.Form.Controls.Item("人员text").text = "沟通人:"
            e.Form.Controls.Item("日期text").text = "沟通日期:"
            e.Form.Controls.Item("内容text").text = "沟通记录:"
        ElseIf strType = "面试" Then
            e.Form.Controls.Item("人员text").text = "面试人:"
            e.Form.Controls.Item("日期text").text = "面试日期:"
            e.Form.Controls.Item("内容text").text = "面试记录:"
            e.Form.Controls.Item("跟踪人text").text = "跟面人:"
        ElseIf strType = "复试" Then
            e.Form.Controls.Item("人员text").text = "复试人:"
            e.Form.Controls.Item("日期text").text = "复试日期:"
            e.Form.Controls.Item("跟踪人text").text = "跟复试人:"
        End If
    End Sub

    Public Sub A5f5uGI4ANCMESeMr(ByVal e As Foxtable.ControlEventArgs) '事件名称:TextChanged

        ' Single quotes are doubled so the typed text stays inside the quoted like pattern.
        Dim strValue As String = CStr(e.Sender.text).Replace("'", "''")
        Dim strFilter As String
        Dim strFieldArray As String() = {"province", "city", "fullname", "员工姓名"}
        For Each strField As String In strFieldArray
            ' Each field adds " or field like '%text%'", so the string starts with a spare " or "
            ' that must be cut away below.
            strFilter = strFilter & " or " & strField & " like '%" & strValue & "%'"
        Next
        ' Trim removes the leading space, then the leading "o" and "r" of that first "or" are
        ' stripped, leaving "province like ... or city like ..." as a valid filter.
        strFilter = strFilter.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = strFilter
    End Sub

    Public Sub ANUTVmYpvRnuZKuBz(ByVal e As Foxtable.FormEventArgs) '事件名称:Load
        Dim chkDCL As CheckedListBox = CType(e.Form.Controls("CheckedListBox1"), CheckedListBox)
        Dim dc As DataCol
        For Each dc In DataTables("直销系统_快递管理").DataCols
            ' Every column of the delivery table except GUID becomes a checkable item.
            If dc.Name <> "GUID" Then chkDCL.Items.Add(dc.Name)
        Next
    End Sub

    Public Sub AXiqrxPXx059EdLe1(ByVal e As Foxtable.ControlEventArgs) '事件名称:ValueChanged

    End Sub

    Public Sub AEyzwCqIZGiAIpqFo(ByVal e As Foxtable.ControlEventArgs) '事件名称:Enter
        ' The second argument is passed as 1500 along with the hint text.
        e.Sender.ShowToolTip("此处协调填写", 1500)

    End Sub

    Public Sub AFj7su1QvnPYU59X5(ByVal e As Foxtable.ControlEventArgs) '事件名称:Enter
        Dim strTooltip As String = "是否前任或下任主任或学组带头人"
        strTooltip = strTooltip & vbCrLf & "与哪些同事上下级关系特别好或不好"
        strTooltip = strTooltip & vbCrLf & "与哪些科室外或院外同行关系特别好或者不好"
        strTooltip = strTooltip & vbCrLf & "有哪些同学同乡亲戚在任重要岗位或重要市场"

        ' Builds a four-line hint, one question per line, shown when the control gains focus.
        e.Sender.ShowToolTip(strTooltip)
    End Sub

    Public Sub A17HZvJQ92ZtEcRsa(ByVal e As Foxtable.ControlEventArgs) '事件名称:Leave
        ' Hides whatever tooltip the sender shows, such as those set by the Enter handlers above.
        e.Sender.HideToolTip()
    End Sub

    Public Sub AL1OYeDhwwlCgRZYc(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        ' Clears both the name and the staff id together so neither is left pointing at a removed
        ' chief.
        e.Form.Controls.Item("highestChiefName").text = ""
        e.Form.Controls.Item("highestChiefStaffId").text = ""
    End Sub

    Public Sub AL4tmD6Fc0FmS3xrh(ByVal e As Foxtable.ControlEventArgs) '事件名称:TextChanged
        Dim strText As String = CStr(e.Sender.text).Replace("'", "''")

        ' One search box matches against employee number, name, company mail and department at
        ' once, with quotes escaped as above.
        Tables(e.Form.Name & "_Table2").Filter = "员工编号 like '%" & strText & "%' or 员工姓名 like '%" & strText & "%' or 公司邮箱 like '%" & strText & "%' or 部门名称 like '%" & strText & "%'"
    End Sub

    Public Sub AIHtqXRJjO7P3Nw1d(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        MessageBox.Show(e.Form.Controls.Item("TextBox1").text & vbCrLf & e.Form.Controls.Item("TextBox2").text)

    End Sub

    Public Sub A3C1TmIm0qlCPmHmT(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            Tables(e.Form.Name & "_Table2").SaveExcel(sfd.FileName, "Sheet1", sf)
            ' After saving, the file is opened through Process so the user sees the exported
            ' sheet.
            Dim pro As New Process
            pro.File = sfd.FileName
            pro.Start()
        End If
    End Sub

    Public Sub ABSTB0rADjFE1FRAT(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        ' The suggested file name carries a yyyyMMddHHmmss stamp, so repeated exports do not
        ' propose the same name.
        sfd.FileName = "销量数据表-" & Format(Now, "yyyyMMddHHmmss")
        If sfd.ShowDialog = DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", sf)
            Dim pro As New Process
            pro.File = sfd.FileName
            pro.Start()
        End If
    End Sub

    Public Sub A8Blz0XMCyw1jc0Qh(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        e.Form.Close()

    End Sub

    Public Sub AeZnV4YLGHuRmoWqh(ByVal e As Foxtable.FormEventArgs) '事件名称:Load
        ' On open only rows with a non-null _Identify are loaded.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        ' Registers a user style named 当前行 with red and black colors and makes it bold.
        DataTables(e.Form.Name & "_Table1").AddUserStyle("当前行", Color.Red, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("当前行").FontBold = True
    End Sub

    Public Sub AgTIMif5spvpWS21a(ByVal e As Foxtable.TreeViewEventArgs) '事件名称:AfterSelect
        ' Only second-level nodes, whose Name holds a coordinator, trigger a load; other levels
        ' leave the grid unchanged.
        If e.Node.Level = 1 Then
            Dim strFilter As String = "协调人员 = '" & e.Node.Name.Replace("'", "''") & "' and 职员身份 ='销售'"
            If e.Form.Controls.Item("全部3").checked = True Then
                ' With 全部3 checked no employment-status condition is added.
                strFilter = strFilter
            ElseIf e.Form.Controls.Item("在职3").checked = True Then
                strFilter = strFilter & "and 雇佣状态='在职'"
            ElseIf e.Form.Controls.Item("离职3").checked = True Then
                strFilter = strFilter & "and 雇佣状态='离职'"
            End If
            ' Newest employee numbers come first after the reload.
            Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = " 员工编号 desc "
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = strFilter
            Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If


    End Sub

    Public Sub AtfLNAdymKwx10lyp(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = DialogResult.OK Then
            Dim sf As New SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            ' An empty sheet name is passed here, unlike the other exports that name the sheet
            ' "Sheet1".
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "", sf)
            Dim pro As New Process
            pro.File = sfd.FileName
            pro.Start()
        End If

    End Sub

    Public Sub AlnHIfCckepUGjjba(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click

    End Sub

    Public Sub A6kEDfjhkdLG0EOun(ByVal e As Foxtable.ControlEventArgs) '事件名称:Leave
        ' Leaving this control fires the 筛选 button's Click, so the filter is applied without a
        ' separate press.
        e.Form.Controls.Item("筛选").performClick()
    End Sub

    Public Sub A75EbTDjXiZBUcV6N(ByVal e As Foxtable.ControlEventArgs) '事件名称:TextChanged
        Dim strType = e.Sender.text
        If strType = "考勤纪律" Then
            ' The 填写要求 box shows guidance text chosen by the selected evaluation type; any other
            ' value resets it to its heading.
            e.Form.Controls.Item("填写要求").text = "(1) 一个月/几个月内,忘记签到,被警告通报的次数(提醒自动生成)." & vbCrLf & "(2) 每天正常签到的时间范围(协调专员填写)"
        ElseIf strType = "费用态度" Then
            e.Form.Controls.Item("填写要求").text = "(1) 数据:每个月/连续多月,维护费总额占销量的比例.(根据入职时间可以选择统计每个月,每个季度,每半年的平均数值)" & vbCrLf & "书写格式:2018年5月/2018年第一季度/2018年上半年/:比例:0.16(保留两位小数)" & vbCrLf & "(2) 对于维护费比例超过/低于(低于一半)省份统一占比的人,要分析费用花费的情况和规律."
        ElseIf strType = "行为习惯" Then
            e.Form.Controls.Item("填写要求").text = "和人日常接触时,所表现出来的习惯性语言和动作.(案例)"
        ElseIf strType = "人员基本素质" Then
            e.Form.Controls.Item("填写要求").text = "抗压能力:在特定的时间内,面对一件或者多件突发的事情时,能够情绪不失控,不惊慌失措,不悲观,能及时调整心态,从容面对.还可以解释为耐挫能力,在面对挫折时,能够以乐观的心态面对并解决.(案例)" & vbCrLf & vbCrLf & "沟通能力:沟通能力包含着表达能力,倾听能力和设计能力(形象设计,动作设计,环境设计).沟通能力看起来是外在的东西,而实际上是个人素质的重要体现,它关系着一个人的知识,能力和品德.在特定的环境下,能够控制情绪,积极倾听,有效沟通,主动促进问题的解决.(案例)" & vbCrLf & vbCrLf & "解决问题的能力:能够主动寻求各种资源,积极促进问题的解决.(案例)" & vbCrLf & vbCrLf & "学习能力:善于发现别人的优点?或者做的好的地方,并及时学习实践;学习一件新的内容时的快慢能力.具有主动学习的能力.(案例)" & vbCrLf & vbCrLf & "执行力:对于公司或者上级安排的事情,可以快速反应,不拖泥带水,别人提出的建议可以快速实践.(案例)"

        Else
            e.Form.Controls.Item("填写要求").text = "填写要求"
        End If
        ' Label15 is shown only for the 人员基本素质 type.
        If e.Sender.text = "人员基本素质" Then
            e.Form.Controls.Item("Label15").visible = True
        Else
            e.Form.Controls.Item("Label15").visible = False

        End If

    End Sub

    Public Sub APoseB65rE5KxO7ug(ByVal e As Foxtable.ControlEventArgs) '事件名称:TextChanged
        ' The probation and contract-expiry fields apply only to 劳动合同 contracts.
        If e.Sender.text = "劳动合同" Then
            e.Form.Controls.Item("Label5").visible = True
            e.Form.Controls.Item("试用期到期日期").visible = True

            e.Form.Controls.Item("Label6").visible = True
            e.Form.Controls.Item("劳动合同到期类型").visible = True
        Else
            e.Form.Controls.Item("Label5").visible = False
            e.Form.Controls.Item("试用期到期日期").visible = False
            ' When hidden, their values are also cleared so a non-contract record does not keep
            ' stale dates or types.
            e.Form.Controls.Item("试用期到期日期").Value = Nothing
            e.Form.Controls.Item("Label6").visible = False
            e.Form.Controls.Item("劳动合同到期类型").visible = False
            e.Form.Controls.Item("劳动合同到期类型").Value = Nothing
        End If
    End Sub

    Public Sub A7nCm2FD6xyDnJF1R(ByVal e As Foxtable.ControlEventArgs) '事件名称:Click
        ' An empty LoadFilter loads all rows, ordered by year then month, newest first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 年 desc,月 desc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AVegI2vg5zBXhkt8E(ByVal e As Foxtable.FormEventArgs) '事件名称:Load
        ' The id comes from the global Vars entry 窗口传递参数数字, which the code that opens this form
        ' must set beforehand; it is converted to Integer.
        Dim id As Integer = Vars("窗口传递参数数字")
        e.Form.Controls.item("id").value = id
    End Sub

End Module
