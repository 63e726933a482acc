' Event handlers for Foxtable forms, each bound to a control, form or tree-view event. They load
' filtered rows into form tables, copy values between controls and current rows, normalise typed
' numbers and dates, and open or close windows. Handlers share state through Vars entries and
' through tables' Current rows, so a handler that reads Current relies on a row having been
' selected first. Some handlers hand work to another button by calling performClick. Option
' Compare Text makes the string comparisons here case-insensitive.
Option Compare Text
Imports System.Data.OleDb
Imports System.Math
Imports Foxtable
Imports Foxtable.Print
Imports System.Web.HttpUtility
Partial Public Module UserCode

    Public Sub AwmVhvcUyFeM7BXMu(ByVal e As Foxtable.ControlEventArgs)
        Dim searchText As String = e.Form.Controls("textbox1").text
        ' A Nothing text becomes empty, which gives '%%' and matches every row. Quotes are doubled
        ' so the text stays inside the filter literal, for example O'Neil becomes O''Neil.
        Dim safeText As String = If(searchText, "").Replace("'", "''")
        With Tables(e.Form.Name & "_Table1")
            .DataTable.LoadFilter = "cCusCode like '%" & safeText & "%' or cCusName like '%" & safeText & "%'"
            .DataTable.Load()
            ' The sort is applied after loading so the newest sendDate comes first.
            .Sort = "sendDate desc"
        End With
    End Sub


    Public Sub AAOnoo8OKCjgHn0Vr(ByVal e As Foxtable.FormEventArgs)
        Dim tableRoot As String = "个人模块_我的考评_年度考评编辑"
        ' All four text boxes read whichever row is current in the edit form's table2, so that row
        ' must be chosen before this form event runs.
        e.Form.Controls("TextBox1").value = Tables(tableRoot & "_table2").Current("项目名称")
        e.Form.Controls("TextBox2").value = Tables(tableRoot & "_table2").Current("项目目标")
        e.Form.Controls("TextBox3").value = Tables(tableRoot & "_table2").Current("目标达成或进展情况")
        e.Form.Controls("TextBox4").value = Tables(tableRoot & "_table2").Current("角色内容及贡献")

    End Sub

    Public Sub AwQt2FTpUHavFapkL(ByVal e As Foxtable.ControlEventArgs)
        Dim dNum As Double = e.Sender.value
        ' The value is rounded to two decimals through a text format, for example 3.456 becomes
        ' 3.46.
        e.Sender.value = Format(dNum, "0.00")
    End Sub


    '弹性工作方式下拉菜单
    Public Sub ALm56Ffd9QC1l39tW(ByVal e As Foxtable.ControlEventArgs)
        ' The list is looked up by the control's own name, so renaming the control changes which
        ' list is fetched.
        e.Sender.ComboList = Functions.Execute("查询公共列表数据值", e.Sender.name, "office")
    End Sub

    Sub Ag2PDlYK265um2aJC(ByVal e As Foxtable.FormEventArgs)
        If Vars("窗口传递参数文本") <> "" Then
            ' The Vars text is split on "|" and its second part is shown, so it must contain at
            ' least one "|".
            e.Form.Controls("label1").Text = Vars("窗口传递参数文本").split("|")(1)
        Else
            MessageBox.Show("无可用参数")
        End If
    End Sub

    Public Sub A8Z6UZU3USd0QyDiw(ByVal e As Foxtable.ControlEventArgs)
        ' Only non-sales staff whose employment status is active are loaded.
        Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = "职员身份='非销售' and 雇佣状态 ='在职'"
        Tables(e.Form.Name + "_Table1").DataTable.Load()
    End Sub


    Public Sub AhqijrNHHTJg9hEoF(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("storageId").value = Vars("窗口传递参数数字")
    End Sub

    Sub Ar0bAn3Fpoa6geTX7(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub APAiVZWH7AlYPXMcy(ByVal e As Foxtable.FormEventArgs)
        ' AddNew makes the new row current, so the next line writes the hospital name from
        ' Table1's current row into that new row.
        Tables("销售模块_客户信息_Table2").AddNew
        Tables("销售模块_客户信息_Table2").Current("终端医院名称") = Tables("销售模块_客户信息_Table1").Current("终端医院名称")
    End Sub

    Public Sub A6dASuDFR9jjiyKU6(ByVal e As Foxtable.ControlEventArgs)
        Tables("商务模块_畅点领料_table1").DataTable.LoadFilter = "状态='待审核'"
        Tables("商务模块_畅点领料_table1").DataTable.Load()
    End Sub

    Sub ACQ75p4lCoXLucUTO(ByVal e As Foxtable.FormEventArgs)
        If e.Form.ExistControl("WebBrowser1") Then
            ' The editor lives in the browser's first frame, so nothing happens until that frame
            ' exists.
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                ' While the flag is 1 the frame is not reseeded from TextBox1. Each call then
                ' copies the frame's HTML back into TextBox1, so the text box tracks the edits.
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("TextBox1").text
                    Vars("编辑器校验") = 1
                End If
                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub

    Public Sub AVIHqsHjv9oyhW2Jc(ByVal e As Foxtable.ControlEventArgs)
        ' Every name must match a control on the form. Enabling them all and swapping the enabled
        ' state of Button1 and Button2 switches the form into editing.
        Dim conList() As String = {"备注", "变更记录", "二级商业或医院", "返利价格_畅迪1号", "返利价格_畅迪2号", "返利价格_畅迪3号", "返利价格_畅迪4号", "返利价格_畅迪5号", "返利开始时间", "返利模式", "返利原因", "返利周期", "负责代表", "区域", "商业公司", "原因"}
        Dim bj As String
        For Each bj In conList
            e.Form.Controls(bj).Enabled = True
        Next
        e.Form.Controls("Button1").Enabled = False
        e.Form.Controls("Button2").Enabled = True
    End Sub


    Sub A0YmY5GqtAoImtaC0(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name + "_Table1")
            .DataTable.LoadFilter = "id is not null and beDel = 0"
            .DataTable.Load()
        End With
        ' Button3's handler runs only after the reload, so it sees the fresh rows.
        e.Form.Controls("button3").performClick
    End Sub

    Public Sub AfiyHRuwPnHjUlzjm(ByVal e As Foxtable.ControlEventArgs)
        '保存标记
        e.Form.Controls("保存标记").value = 1
    End Sub

    Public Sub AgfZt3anwcH2zjMhK(ByVal e As Foxtable.ControlEventArgs)
        Tables("基础档案_终端医院").Current.Save
        e.Form.Close
    End Sub

    Public Sub A63OBFrcZAxP6bXeI(ByVal e As Foxtable.TreeViewEventArgs)
        Dim gKey As String
        ' The node Name must be numeric, the root's included, because it is parsed before the
        ' level check. Deeper levels match no Case and leave gKey unset.
        Dim stasus As Integer = CInt(CType(e.Node, CustomTreeNodeProperty).Name)
        Select Case e.Node.Level
            Case 0
                '根节点查全部
                gKey = "状态<>''"
            Case 1
                If stasus = 22 Then
                    '优秀人才集
                    gKey = "优秀人才集 = 1"
                Else
                    gKey = "状态 = '" & stasus & "'"
                End If
        End Select
        With Tables(e.Form.Name & "_table4").DataTable
            .LoadFilter = gKey
            ' The empty Then branch means paging is reset to the first page with a 2000-row cap
            ' only at the root or for statuses 0, 3, 5 and 20. Status 7 at level 1, for example,
            ' loads with the existing page settings.
            If e.Node.Level = 1 And (stasus <> 0 And stasus <> 3 And stasus <> 5 And stasus <> 20) Then
            Else
                .LoadPage = 0
                .LoadTop = 2000
            End If
            .Load()
            ' The label shows page 1 out of TotalPages.
            e.Form.Controls("Label1").Text = "1/" & .TotalPages
        End With
        If stasus = 19 Then
            ' The specs alternate column name and width. Status 19, statuses 10 to 18 (sorted by
            ' expected arrival date) and all others each get their own layout.
            Tables(e.Form.Name & "_table4").SetColVisibleWidth("工号|35|姓名|45|性别|10|最高学历|32|职位|60|联系电话|80|毕业时间|32|学校|80|专业|80|我|20|武|20|生|20|物|20|长|5|成|5|来|5|同|5|共|5|司|5|公|5|和|5|我9|5|动物|40|评价|20|籍贯|60|可分配地点|120|状态|100|预计到岗时间|70|视频负责人|45|面试日期|70|电话沟通人|45|简历来源|60|最近操作人|45|最近操作日期|70|提醒日期|70|培训期数|40")
            Tables(e.Form.Name & "_table4").Sort = ""
        ElseIf stasus >= 10 And stasus <= 18 Then
            Tables(e.Form.Name & "_table4").SetColVisibleWidth("姓名|45|性别|10|最高学历|32|毕业时间|32|学校|80|专业|80|我|20|武|20|生|20|物|20|评价|20|长|5|成|5|来|5|同|5|共|5|司|5|公|5|和|5|我9|5|动物|40|籍贯|60|可分配地点|120|拜1|7|拜2|7|拜3|7|拜4|7|预计到岗时间|70|安排省份|50|安排城市|50|安排医院|50|安排科室|50|安排情况备注|100|行为记录1|100|行为记录2|100|行为记录3|100|行为记录4|100|行为记录5|100|积极性评价|60|积极性事例|100|个人信息|100|负因素|100|学术成绩|15|销售拜访成绩|15|视频负责人|45|面试日期|70|电话沟通人|45|简历来源|60|最近操作人|45|最近操作日期|70|提醒日期|70|培训期数|40")
            Tables(e.Form.Name & "_table4").Sort = "预计到岗时间"
        Else
            Tables(e.Form.Name & "_table4").SetColVisibleWidth("姓名|45|性别|10|最高学历|32|职位|60|联系电话|80|毕业时间|32|学校|80|专业|80|我|20|武|20|生|20|物|20|长|5|成|5|来|5|同|5|共|5|司|5|公|5|和|5|我9|5|动物|40|评价|20|籍贯|60|可分配地点|120|状态|100|预计到岗时间|70|视频负责人|45|面试日期|70|电话沟通人|45|简历来源|60|最近操作人|45|最近操作日期|70|提醒日期|70|培训期数|40")
            Tables(e.Form.Name & "_table4").Sort = ""
        End If
        If Tables(e.Form.Name & "_table4").Rows.Count > 0 Then
            ' Selecting the first row gives dependent controls a defined Current row.
            Tables(e.Form.Name & "_table4").Select(0, 0)
        End If
    End Sub

    Public Sub At3PmU6dPNgxphqG6(ByVal e As Foxtable.ControlEventArgs)
        ' Reject discards unsaved edits to the current row before the form closes.
        Tables("销售模块_有问必答").Current.Reject
        e.Form.Close
    End Sub

    Public Sub A1o8NXkMg2uqYeYkI(ByVal e As Foxtable.ControlEventArgs)
        Dim names As New List(Of String)
        ' The column to clean is the second "|" part of that control's text.
        Dim column As String = e.Form.Controls("窗口传递参数文本").text.split("|")(1)
        Dim row As Foxtable.Row
        For Each row In Tables(e.Form.Name & "_Table1").Rows
            ' Values are trimmed before comparison. Blanks and repeats get the marker, and the
            ' first occurrence is kept. For example "A", " A", "" becomes "A", marker, marker.
            row(column) = row(column).trim
            If row(column) = "" Then
                row(column) = "【删除】"
            ElseIf names.Contains(row(column)) Then
                row(column) = "【删除】"
            Else
                names.Add(row(column))
            End If
        Next
        ' The marked rows are deleted and the remaining changes are saved.
        Tables(e.Form.Name & "_Table1").DataTable.DeleteFor(column & " = '【删除】'")
        Tables(e.Form.Name & "_Table1").Save
    End Sub

    Sub ApvGRFQZCTvqqmGuh(ByVal e As Foxtable.FormEventArgs)
        ' Doctors are limited to customers matching both the hospital and the department of the
        ' current department row.
        Dim comboBox As WinForm.CheckedComboBox = e.Form.Controls("checkedComboBox1")
        '赠送科室页面的下拉逻辑
        comboBox.ComboList = DataTables("基础档案_终端客户").GetComboListString("医生名称", " 终端医院名称 = '" & Tables("基础档案_终端科室").Current.Item("终端医院名称") & "' and 科室名称 = '" & _
        Tables("基础档案_终端科室").Current.Item("科室名称") & "'     ", "")
    End Sub

    Public Sub A5A7xCsY16kH9vEop(ByVal e As Foxtable.ControlEventArgs)
        ' Rows with a non-null _Identify are loaded, then sorted by category and then topic.
        Tables("销售模块_学术资料_Table1").DataTable.LoadFilter = " _Identify is not null "
        Tables("销售模块_学术资料_Table1").DataTable.Load()
        Tables("销售模块_学术资料_Table1").Sort = "分类,主题"
    End Sub

    Public Sub AhGEOX4T5PyITUOzh(ByVal e As Foxtable.ControlEventArgs)
        ' The refresh logic is delegated to the 刷新 button.
        e.Form.Controls("刷新").performClick
    End Sub

    Sub AzFugk3PmR3HAlnYb(ByVal e As Foxtable.ControlEventArgs)
        Dim tempDate As System.DateTime = e.Sender.value
        Select Case tempDate
            ' Dates earlier than 1 January 2000 are cleared.
            Case Is < #01/01/2000#
                e.Sender.value = Nothing
        End Select
    End Sub


    Public Sub ADaS34zwv3jA4SZ4G(ByVal e As Foxtable.ControlEventArgs)
        Dim tempDate As System.DateTime = e.Sender.value
        Select Case tempDate
            ' Later dates move to the last day of their month, for example 2023-02-10 becomes
            ' 2023-02-28. Dates on or before 1 January 2000 are left as they are.
            Case Is > #01/01/2000#
                e.Sender.value = New Date(tempDate.Year, tempDate.Month, DateTime.DaysInMonth(tempDate.Year, tempDate.Month))
        End Select
    End Sub

    Sub A5B5g8RYZLHfGow8R(ByVal e As Foxtable.ControlEventArgs)
        ' Name and staff id are cleared together so they stay consistent.
        e.Form.Controls("highestChiefName").value = ""
        e.Form.Controls("highestChiefStaffId").value = ""

    End Sub

    Public Sub AA2Gm5tIm7CLw0LFL(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close
    End Sub

    Public Sub ArylQ6YznYvFDhJSA(ByVal e As Foxtable.ControlEventArgs)
        Forms("招聘状态流").Open()
    End Sub

    Public Sub A2rGWFvBoGMXXVn3k(ByVal e As Foxtable.ControlEventArgs)
        ' The window is opened through the shared open-window function, passing its name and 1.
        Functions.Execute("打开窗口通用方法", "薪资模块_社保公积金变更管理", 1)
    End Sub

End Module
