' Event handlers for Foxtable forms, where most handlers reach their form through e.Form, find
' controls by name, and find tables by the form name plus a suffix such as _Table1. Data is pulled
' from the database by setting a table's LoadFilter and calling Load, while text-box handlers
' instead set the in-memory Filter of rows already loaded. Several handlers hand work to other
' buttons through PerformClick, so those named buttons must exist on the same form. Window-load
' handlers read their input from the shared Vars store as pipe-separated text. Option Compare Text
' makes the = string comparisons in this module case-insensitive.
Option Compare Text
Imports Foxtable
Imports System.Drawing

Partial Public Module UserCode
    '功能　：清空员工和id 用于销售工作台转客户
    '参数  ：e (ControlEventArgs) - 事件对象，包括触发事件的有关对象
    '返回值：无
    Public Sub Aa0wI9K1xme3tFajx(ByVal e As ControlEventArgs)
        e.Form.Controls("XTstaffName").value = ""
        e.Form.Controls("XTstaffId").value = ""
    End Sub

    '按钮【转交确认】.被单击(e:ControlEventArgs) 事件
    Public Sub AyDIWehURfZ1WfYmK(ByVal e As Foxtable.ControlEventArgs)
        ' Both permission checks run, because Or does not short-circuit, and either one is enough
        ' to continue.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资主管") Or Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then

        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        Forms("考勤管理_确认销售结清人员").Show(2147483647, 2147483647)


    End Sub

    '窗口.已加载(e:FormEventArgs) 事件
    Public Sub AsZ4iaawU103x4ZbQ(ByVal e As FormEventArgs)
        ' The parameter must be exactly two pipe-separated parts, e.g. "12|34" gives mainId 12 and
        ' formId 34, while "12" or "1|2|3" stops with a message.
        Dim param As String = Vars("窗口传递参数文本")
        If param = "" Then
            MessageBox.Show("参数异常")
            Exit Sub
        End If
        Dim params As String() = param.Split("|")
        If params.Length <> 2 Then
            MessageBox.Show("参数异常")
            Exit Sub
        End If
        e.Form.Controls("mainId").Value = params(0)
        e.Form.Controls("formId").Value = params(1)

        ' The header is set before the data refresh runs, and add and edit are only enabled once
        ' both have finished.
        e.Form.Controls("设置表头").PerformClick()
        e.Form.Controls("刷新数据").PerformClick()
        Tables(e.Form.Name & "_Table1").AllowAddNew = True
        Tables(e.Form.Name & "_Table1").AllowEdit = True
    End Sub

    '文本框.值改变(e:ControlEventArgs) 事件
    Public Sub AxJs38bxw1xSoLf2p(ByVal e As Foxtable.ControlEventArgs)
        ' The mode picks the load key: 新增 loads by groupId with single quotes doubled, and 编辑
        ' loads by projectId. An id of zero or less closes the form.
        Dim modes As String = e.Form.Controls("operate").Value
        If modes = "新增" Then
            Dim sectionId As String = e.Form.Controls("groupId").Value
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "groupId='" & Replace(sectionId, "'", "''") & "' and beDel=0"
            Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If
        If modes = "编辑" Then
            Dim id As Integer = e.Form.Controls("id").Value
            If id > 0 Then
                Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0 and projectId=" & id
                Tables(e.Form.Name & "_Table1").DataTable.Load()
            Else
                MessageBox.Show("参数异常!")
                e.Form.Close()
            End If
        End If
    End Sub
    '按钮【显示全部】.被单击(e:ControlEventArgs) 事件
    Public Sub Aw04F6iQtRkx8R1uD(ByVal e As Foxtable.ControlEventArgs)
        ' An empty LoadFilter removes the restriction, so Load brings back every row.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    '文本框.文本改变(e:ControlEventArgs) 事件
    Public Sub AwvlJZvU4WrYHv0hs(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button2").PerformClick
    End Sub

    '表格.行单击(e:ControlEventArgs) 事件
    Public Sub AzMivlKoAHDUDG1Gz(ByVal e As Foxtable.ControlEventArgs)
        Dim StandardId As Integer
        ' With no current row there is no standard to show, so the detail table keeps its previous
        ' rows.
        If Tables(e.Form.Name & "_Table2").Current Is Nothing Then
            Exit Sub
        End If

        StandardId = Tables(e.Form.Name & "_Table2").Current.Item("id")
        Tables(e.Form.Name & "_Table3").DataTable.LoadFilter = "standardId = " & StandardId
        Tables(e.Form.Name & "_Table3").DataTable.Load()

        ' The caption is built from the same row that supplied the id, so it names the standard
        ' whose rules are loaded.
        e.Form.Controls("label3").text = Tables(e.Form.Name & "_Table2").Current.Item("standardName") & "规则明细"
    End Sub

    '按钮【生成中】.被单击(e:ControlEventArgs) 事件
    Public Sub Ai2SoAShrG1YNZemI(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_营销中心管理") Then

        Else
            MsgBox("您没有权限,请找人事主管开通该权限")
            Exit Sub
        End If
        ' These controls start disabled, and the permission check is the only way this handler
        ' unlocks them.
        Dim controlNames As String() = {"选择直接负责人", "选择最高负责人", "保存销售信息", "安排省份销售", "安排城市销售", "安排医院", "安排科室", "通过城市自动获取协调专员", "手动选择协调专员", "清空协调专员", "清空直接负责人", "清空最高负责人", "teacherRemarks"}
        For Each controlName As String In controlNames
            e.Form.Controls(controlName).enabled = True
        Next
        ' Disabling the sender means unlocking happens once per form session.
        e.Sender.enabled = False
    End Sub

    '按钮【保存】.被单击(e:ControlEventArgs) 事件
    Public Sub AjgWZKS92oR6HqtVj(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button13").performClick
    End Sub

    '文本框.值改变(e:ControlEventArgs) 事件
    Public Sub At2c3Wo1iHemwM7lT(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.value = e.Sender.value.trim
    End Sub

    '按钮【编辑器获取内容】.被单击(e:ControlEventArgs) 事件
    Public Sub Ano1nFAEpQBVD8uJD(ByVal e As Foxtable.ControlEventArgs)
        ' The inner getContent call runs first in the page script, and its result is passed back
        ' as the single argument to insertHtml.
        e.Form.Controls("WebBrowser1").basecontrol.Document.InvokeScript("insertHtml", New Object() {e.Form.Controls("WebBrowser1").basecontrol.Document.InvokeScript("getContent")})
    End Sub

    '按钮【取消】.被单击(e:ControlEventArgs) 事件
    Public Sub AJ9xpihMgA4VJksJx(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    '按钮【离职员工】.被单击(e:ControlEventArgs) 事件
    Public Sub AtsP2n6R27rSgzfGj(ByVal e As Foxtable.ControlEventArgs)
        ' This loads departed staff only, with the earliest hire date first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 雇佣状态  = '离职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 到职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    '窗口.已加载(e:FormEventArgs) 事件
    Public Sub A0DzKnoPFukvpxq7r(ByVal e As Foxtable.FormEventArgs)

        ' This needs a node to be selected in TreeView1 on the window named by Vars("窗口"), and
        ' that node's DataRow supplies the full name and the WX department id.
        Dim dataRow As DataRow = Forms(Vars("窗口")).Controls("TreeView1").SelectedNode.DataRow
        e.Form.Controls("上级部门").Text = dataRow.Item("FullName")

        e.Form.Controls("WXDepId").value = dataRow.Item("newWXDepId")

    End Sub

    '按钮【发放提醒】.被单击(e:ControlEventArgs) 事件
    Public Sub AXYHh55tolADasQw6(ByVal e As Foxtable.ControlEventArgs)
        ' The handler loads staff, loads confirmed, undeleted 育儿假 records that started within the
        ' last year, and then writes each staff row's current-cycle fields from those records.
        Dim tb1 As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        Dim staff_filter As String
        Dim staff_f As String = e.Form.Controls("雇佣状态").Text
        ' 全部 or an empty box only requires a non-null _Identify, so no employment-status condition
        ' is added.
        If staff_f = "全部" Or staff_f = "" Then
            staff_filter = "a._Identify is not null"
        Else
            staff_filter = "a._Identify is not null and a.雇佣状态 = '" & Replace(staff_f, "'", "''") & "'"
        End If
        Dim staff_type As String = e.Form.Controls("职员身份").Text
        If staff_type = "销售" Or staff_type = "非销售" Then
            staff_filter &= " and a.职员身份 ='" & staff_type & "'"
        End If

        tb1.DataTable.LoadFilter = staff_filter
        tb1.DataTable.Load()

        Dim tb2 As Foxtable.Table
        ' The one-year start limit also bounds every later Compute, so leave older than a year is
        ' never counted even when a cycle begins earlier.
        Dim U_day_filter As String = "type = '育儿假' and beDel = 0 and ensured= 1 and startDate > '" & Now.AddYears(-1) & "'"
        If staff_type = "销售" Or staff_type = "非销售" Then
            U_day_filter &= " and staffType ='" & staff_type & "'"
        End If

        tb2 = Tables(e.Form.Name & "_Table2")
        tb2.DataTable.LoadFilter = U_day_filter
        tb2.DataTable.Load()

        tb2.Sort = "id desc"
        Dim tb2_Dt As DataTable = tb2.DataTable

        Dim tb1_row As Row
        Dim Min_cDate As DateTime = #1/1/1900#
        Dim cDate1 As Date
        Dim cDate2 As Date
        Dim cDate3 As Date
        Dim period_S As DateTime
        For Each tb1_row In tb1.Rows
            ' Staff who are not on a 劳动合同 contract are always marked 否, and their days are summed
            ' from one year ago.
            If tb1_row.Item("人员类别") = "劳动合同" Then
            Else
                tb1_row.Item("当前周期_是否有育儿假") = "否"
                period_S = Now.AddYears(-1)
                tb1_row.Item("当前周期_已请天数") = tb2_Dt.Compute("sum(totalDays)", "staffId = '" & tb1_row.Item("员工编号") & "' and startDate > '" & period_S & "'")
                Continue For
            End If
            cDate1 = tb1_row.Item("cDate1")
            cDate2 = tb1_row.Item("cDate2")
            cDate3 = tb1_row.Item("cDate3")
            ' cDate1 must be within the last three years and later than Min_cDate, which treats
            ' the floor value as an unset date.
            If cDate1.AddYears(3) > Now And cDate1 > Min_cDate Then
                ' 计算当前周期 总天数 已请天数
                tb1_row.Item("当前周期_是否有育儿假") = "是"
                ' The total is 10 days for 非上海, or when cDate2 is also within three years, and 5
                ' days otherwise.
                If tb1_row.Item("area") = "非上海" Then
                    tb1_row.Item("当前周期_总天数") = 10
                ElseIf cDate2.AddYears(3) > Now And cDate2 > Min_cDate Then
                    tb1_row.Item("当前周期_总天数") = 10
                Else
                    tb1_row.Item("当前周期_总天数") = 5
                End If

                ' The cycle starts on this year's anniversary of cDate1, or on last year's if this
                ' year's has not come yet. For example, with cDate1 in September and today in
                ' March, the cycle runs from last September's anniversary to the day before this
                ' September's.
                If cDate1.AddYears(Now.Year - cDate1.Year) > Now Then
                    period_S = cDate1.AddYears(Now.Year - cDate1.Year - 1)
                Else
                    period_S = cDate1.AddYears(Now.Year - cDate1.Year)
                End If

                tb1_row.Item("当前周期_开始日期") = period_S
                tb1_row.Item("当前周期_结束日期") = period_S.AddYears(1).AddDays(-1)
                tb1_row.Item("当前周期_已请天数") = tb2_Dt.Compute("sum(totalDays)", "staffId = '" & tb1_row.Item("员工编号") & "' and startDate >= '" & period_S & "'")
            Else
                tb1_row.Item("当前周期_是否有育儿假") = "否"
                ' Once the three years have passed, counting starts at the third anniversary, and
                ' with no valid cDate1 it starts one year back.
                If cDate1.AddYears(3) < Now And cDate1 > Min_cDate Then
                    period_S = cDate1.AddYears(3)
                Else
                    period_S = Now.AddYears(-1)
                End If
                tb1_row.Item("当前周期_已请天数") = tb2_Dt.Compute("sum(totalDays)", "staffId = '" & tb1_row.Item("员工编号") & "' and startDate >= '" & period_S & "'")
            End If
        Next
    End Sub

    '按钮【基本信息】.被单击(e:ControlEventArgs) 事件
    Public Sub A9G8WreOWDp2fDgHb(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "医易网_咨询订单列表", 1)
    End Sub

    '窗口.已加载(e:FormEventArgs) 事件
    Public Sub Aoa6xXWrFXyYV2sa0(ByVal e As Foxtable.FormEventArgs)
        ' Refresh runs before the styles and the header translation are applied. The status box is
        ' then preset to show submitted and audited items.
        e.Form.Controls("刷新").performClick()
        Dim Table As Table = Tables(e.Form.Name & "_Table1")
        Table.DataTable.AddUserStyle("已审核", Color.Lime, Color.Black)
        Table.DataTable.AddUserStyle("提交", Color.Orange, Color.Black)
        Table.DataTable.AddUserStyle("已作废", Color.Gray, Color.Black)
        Table.DataTable.AddUserStyle("已停用", Color.Red, Color.Black)
        Functions.Execute("表头中文化函数", Table.Name)
        e.Form.Controls("status").text = "提交,已审核"
    End Sub

    '按钮【导出Excel】.被单击(e:ControlEventArgs) 事件
    Public Sub Al1ILGvx4Bch8si4f(ByVal e As Foxtable.ControlEventArgs)
        Dim Dialog As New SaveFileDialog
        Dialog.Filter = "Excel文件|*.xls"
        ' Cancelling the dialog skips both the export and the opening of the file.
        If Dialog.ShowDialog() = DialogResult.OK Then
            Dim p As New SaveExcelFlags
            p.RowNumber = True
            p.CellStyle = True
            ' Only visible columns are written, along with row numbers and cell styles, and the
            ' saved file is then opened with its default program.
            p.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(Dialog.FileName, "Sheet1", p)
            Dim P1 As New Process
            P1.File = Dialog.FileName
            P1.Start
        End If
    End Sub

    '窗口.已加载(e:FormEventArgs) 事件
    Public Sub AT3WnLtwwCN5qA7Sg(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("ProgressBar1").Select
    End Sub

    '文本框.值改变(e:ControlEventArgs) 事件
    Public Sub A0xtojQulzyzbbGhJ(ByVal e As Foxtable.ControlEventArgs)
        ' Quotes are doubled, so a'b becomes a''b inside the like patterns.
        Dim keyword As String = Replace(e.Sender.text, "'", "''")
        Dim Filter As String
        For Each Item As String In {"thirdSalor", "endName", "province", "city"}
            Filter &= " or " & Item & " like '%" & keyword & "%'"
        Next
        ' The loop leaves " or thirdSalor like ... or city like '%k%'". Trim drops the space,
        ' Trim("o") then Trim("r") remove the leading "or", and the trailing quote keeps the end
        ' untouched.
        Filter = Filter.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = Filter
    End Sub
    '文本框.文本改变(e:ControlEventArgs) 事件
    Public Sub Awf4FIrjA6Ata9nHb(ByVal e As Foxtable.ControlEventArgs)
        ' A row matches when either the payee name or the account contains the query text.
        Tables(e.Form.Name & "_Table2").Filter = "  收款单位 Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%' or  收款帐号 Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'     "
    End Sub

    '窗口.已加载(e:FormEventArgs) 事件
    Public Sub AZJLJ4YmFAgZe9udp(ByVal e As Foxtable.FormEventArgs)
        ' Vars holds "mode|status", and the status part is only read in 新增 mode. 类型 is set only
        ' when that status equals 2.
        Dim PageModify As String = Vars("窗口传递参数文本").split("|")(0)
        If PageModify = "新增" Then
            Dim status As Integer = Vars("窗口传递参数文本").split("|")(1)
            If status = 2 Then
                e.Form.Controls("类型").text = "新增"
            End If
        End If
    End Sub

    '按钮【生成安排记录】.被单击(e:ControlEventArgs) 事件
    Public Sub AgaBoZfNTVAbhfBvH(ByVal e As Foxtable.ControlEventArgs)
        ' The caption joins year, quarter and drug type into one label, e.g. y, then 年, then the
        ' quarter value and drug type, then 人员盘点数据.
        e.Form.Controls("Button1").Text = "生成" & e.Form.Controls("y").Value & "年" & e.Form.Controls("quarter").Value & e.Form.Controls("drugType").Value & "人员盘点数据"
    End Sub
End Module
