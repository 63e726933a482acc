' Event handlers for Foxtable forms, each bound to a form open or close, a button click, a key or
' a mouse event. Most handlers find their grids by joining the form's name with "_Table1",
' "_Table2" and so on, so each form needs tables named that way. Forms pass values to each other
' through the shared Vars collection: one handler stores values and then opens another form, whose
' open or save handler reads them back. Text filters double single quotes before splicing user
' input into filter strings. Option Compare Text makes the string = and <> tests here
' case-insensitive.
Option Compare Text
Imports System.Drawing
Imports Foxtable

Public Partial Module UserCode '注意：此行代码之前的代码不允许修改

    Public Sub A4LX7nw5sl25DvzdI(e As Foxtable.FormEventArgs)'事件名：打开、函数名：载入前 
        ' Reads the selected row of a fixed table, not one derived from this form, so whichever
        ' row is current there when the form opens fills the three boxes.
        e.Form.Controls("TextBox1").value = tables("个人模块_年终总结表填报_table1").Current("任务名称")
        e.Form.Controls("TextBox2").value = tables("个人模块_年终总结表填报_table1").Current("年度工作总量")
        e.Form.Controls("TextBox3").value = tables("个人模块_年终总结表填报_table1").Current("工作完成质量")
    End Sub

    Public Sub AlbLj4ZTsnh1qb3tK(e As Foxtable.ControlEventArgs)'事件名：点击刷新、函数名：删除
        ' With no selected row there is nothing to delete, so the handler returns quietly.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
        Tables(e.Form.Name & "_Table1").Current.Delete()
    End Sub

    Public Sub AEahna9DhpR5K28eC(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：默认排序
        ' The filter is cleared first so every row is visible before it is ordered by 在职状态.
        Tables(e.Form.Name & "_Table2").Filter = ""
        Tables(e.Form.Name & "_Table2").Sort = "在职状态"
    End Sub

    Public Sub AqFNniIkWbZRMcFqK(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：保存关闭
        ' The row is saved before the form closes, so the save always runs first.
        Tables("销售模块_销售工作台_Table4").Current.Save()
        e.Form.Close()
    End Sub

    Public Sub AU9DLK4ELG2xS9GqM(e As Foxtable.FormEventArgs)'事件名：打开、函数名：载入前 
        ' The shared function gets the grid's name. The user style "停用" is then registered with
        ' the two given colors on the underlying DataTable.
        Functions.Execute("表头中文化函数", Tables(e.Form.Name & "_Table1").Name)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("停用", Color.Red, Color.Black)
    End Sub

    Public Sub ATiaVl4EJWi0nko9A(e As Foxtable.ControlEventArgs)'事件名：打开、函数名：选项
        ' The shared function builds the year list for the combo box, with 2020 passed as its
        ' argument.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2020)
    End Sub

    Public Sub A2Rct92Yvi7RHCpJF(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：搜索
        ' Year and month are converted to Integer, so they go into the filter without quotes. For
        ' example, 2024 and 3 give "a.belongedYear = 2024 and a.belongedMonth = 3", and the table
        ' then reloads with that filter.
        Dim year As Integer = e.Form.Controls("year").value
        Dim month As Integer = e.Form.Controls("month").value
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.belongedYear = " & year & " and a.belongedMonth = " & month
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

    Public Sub AGqGyy2yDkjCZkfkd(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：新增1
        Tables(e.Form.Name & "_Table1").AddNew()
    End Sub

    Public Sub AYzDMnqGd2fCueykm(e As Foxtable.FormEventArgs)'事件名：打开、函数名：载入前 
        e.Form.Controls("id").value = Vars("窗口传递参数数字")

    End Sub

    Public Sub A8mZUlmGAr6YoeFYi(e As Foxtable.FormEventArgs)'事件名：关闭、函数名：关闭询问
        ' The 改动标记 control acts as an unsaved-changes flag, where 1 means dirty. If the user
        ' confirms, the flag is reset and the close goes ahead. Otherwise e.Cancel keeps the form
        ' open.
        If e.Form.Controls("改动标记").value = 1 Then
            If Functions.Execute("按钮确定", "检测到有未保存的数据,点击确认未保存的数据可能丢失") Then
                e.Form.Controls("改动标记").value = 0
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Public Sub Az8QR5IL16uUCEthh(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：社保权限
        ' ZMQX is called with a permission key, and its result decides whether the form opens.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资主管") Then
            Forms("劳资模块_人员档案_社保权限").Show
        Else
            MsgBox("你没有权限")
        End If
    End Sub

    Public Sub Af6iYhZK9ptvGAyO7(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：导出excel
        ' The Then branch is empty on purpose: holding either permission lets the handler
        ' continue. VB's Or evaluates both checks.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调主管") Or Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        Dim myDialog As New SaveFileDialog()

        myDialog.Filter = "Excel文件|*.xls"

        If myDialog.ShowDialog() = DialogResult.OK Then

            Dim myFlag As New SaveExcelFlags

            ' Row numbers and cell styles are exported, and VisibleOnly limits the export to
            ' visible content, so what the grid hides is left out.
            myFlag.RowNumber = True
            myFlag.CellStyle = True
            myFlag.VisibleOnly = True

            Tables(e.Form.Name & "_Table2").SaveExcel(myDialog.FileName, "销售考勤表", myFlag)
            ' After saving, the file is opened with the program the system associates with it.
            Dim myProcess As New Foxtable.Process
            myProcess.File = myDialog.FileName
            myProcess.Start()
        End If
    End Sub

    Public Sub AR8VVdlA7zZiFlKGF(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：屏蔽离职协调员
        If e.Form.Controls("屏蔽离职协调员").checked = True Then
            ' When the box is checked, only rows with 雇佣状态 = '在职' stay. When it is unchecked, the
            ' filter is replaced by a blank string.
            Tables(e.Form.Name & "_Table11").Filter = " 雇佣状态= '在职'"
        Else
            Tables(e.Form.Name & "_Table11").Filter = " "
        End If

    End Sub

    Public Sub Ai6egf8YzS54YXeuL(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：物料直接新增
        ' The id is stored before Show, because the target form's open handler reads it from Vars.
        Vars("窗口传递参数数字") = e.Form.Controls("wId").value
        Forms("物料管理_直接新增入库").Show

    End Sub

    Public Sub AJ4RsXTNLZYCHKnWF(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：调部门
        Vars("通用模块_传递窗口名称") = "管理模块_全国市场人员管理_变更部门"
        Vars("通用模块_传递数据来源字段") = "部门代码"
        Vars("通用模块_传递控件接收字段") = "部门代码"
        Forms("通用模块_组织架构_选择").Open()
    End Sub

    Public Sub A3C86mtZV8eXSqXPe(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：导出excel
        Dim myDialog As New SaveFileDialog()
        myDialog.Filter = "Excel文件|*.xls"
        If myDialog.ShowDialog() = DialogResult.OK Then

            Dim myFlag As New SaveExcelFlags

            myFlag.RowNumber = True
            myFlag.CellStyle = True
            myFlag.VisibleOnly = True

            ' Same export pattern as above, applied to this form's Table3.
            Tables(e.Form.Name & "_Table3").SaveExcel(myDialog.FileName, "月度考勤表", myFlag)
            Dim myProcess As New Foxtable.Process
            myProcess.File = myDialog.FileName
            myProcess.Start()
        End If
    End Sub

    Public Sub AejsEspMpTiqUfGet(e As Foxtable.FormEventArgs)'事件名：打开、函数名：载入前 
        e.Form.Controls("requestId").value = Vars("窗口传递参数数字")

    End Sub

    Public Sub AAhRDL2mGVjmpKbX8(e As Foxtable.ControlEventArgs)'事件名：点击保存、函数名：保存
        Dim strData, strControlName As String

        strData = Vars("通用模块_传递数据来源字段") '控件原始的传递字段拼接
        strControlName = Vars("通用模块_传递控件接收字段")  '控件原始的接收字段拼接

        ' Both lists are split on "|", and entry i of one is paired with entry i of the other. The
        ' control list must have at least as many entries as the data list, or indexing fails.
        Dim resData() As String = strData.Split("|"c)
        Dim resControlName() As String = strControlName.Split("|"c)
        For i As Integer = 0 To resData.Length - 1
            ' GetComboListString returns the column's distinct values joined by "|". Each target
            ' control on the calling form receives that whole string as its text.
            Forms(Vars("通用模块_传递窗口名称")).Controls(resControlName(i)).text = Tables(e.Form.Name & "_Table2").DataTable.GetComboListString(resData(i))
        Next

        ' The picker form closes only after every value has been written back.
        e.Form.Close
    End Sub

    Public Sub A0EGxatYkxejx0RtF(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：入库查询
        ' The personnel form opens only when there is a current row whose 工号 is present and not
        ' blank.
        If Tables("V招聘模块_招聘人才库").Current IsNot Nothing AndAlso (Tables("V招聘模块_招聘人才库").Current("工号") IsNot Nothing And Tables("V招聘模块_招聘人才库").Current("工号") <> "") Then  '有工号直接进入人事关联上岗信息
            Forms("V招聘模块_人事关联上岗信息").Open
        Else
            MessageBox.Show("查无此工号或暂无关联记录.")
        End If

    End Sub

    Dim priorDate As Date
    Public Sub AiucoKtNmsUMBIBXs(e As Foxtable.ControlEventArgs)'事件名：打开、函数名：选项
        Dim curYear=Now.Year
        Dim stryear=""   '记录年范围
        ' Counts down from the current year to 2023, producing something like "|2025|2024|2023"
        ' with a leading separator. If the clock reads a year before 2023, the loop never runs and
        ' the list is empty.
        For i As Integer = Now.Year To 2023 Step -1  '最早从23年开始

            stryear &= "|" & i
        Next
        e.Sender.ComboList = stryear
    End Sub

    Public Sub A1hqSTAEhq2iTeYg8(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：导出excel
        Dim myDialog As New SaveFileDialog()
        myDialog.Filter = "Excel文件|*.xls"
        If myDialog.ShowDialog() = DialogResult.OK Then

            Dim myFlag As New SaveExcelFlags

            myFlag.RowNumber = True
            myFlag.CellStyle = True
            myFlag.VisibleOnly = True

            Tables(e.Form.Name & "_Table1").SaveExcel(myDialog.FileName, "人员档案", myFlag)
            Dim myProcess As New Foxtable.Process
            myProcess.File = myDialog.FileName
            myProcess.Start()
        End If
    End Sub

    Public Sub A41ZIsjg4djoOmocz(e As Foxtable.ControlEventArgs)'事件名：文本框的键按下、函数名：筛选
        ' The filter is rebuilt on every key press. It keeps two fixed conditions and adds a
        ' substring match on realname. Typing O'Neil yields like '%O''Neil%'.
        Tables(e.Form.Name & "_Table1").Filter = "status='正常' and settleType='线上结算' and realname like '%" & Replace(e.Sender.Text, "'", "''") & "%' "
    End Sub

    Public Sub AtXWPKHZ0kL83LB1c(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：显示汇总行
        With Tables(e.Form.Name & "_Table1")
            ' Existing groups are cleared so that repeated clicks do not stack duplicate subtotal
            ' levels.
            .SubtotalGroups.Clear()
            .GroupAboveData = True
            .TreeVisible = True
            .SpillNode = True

            Dim myGroup As Foxtable.SubtotalGroup

            myGroup = New Foxtable.SubtotalGroup
            myGroup.Aggregate = Foxtable.AggregateEnum.Sum
            myGroup.GroupOn = "secondSalor"
            myGroup.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            myGroup.Caption = "{0} 小计"
            .SubtotalGroups.Add(myGroup)

            myGroup = New Foxtable.SubtotalGroup
            myGroup.Aggregate = Foxtable.AggregateEnum.Sum
            myGroup.GroupOn = "firstSalor"
            myGroup.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            myGroup.Caption = "{0} 小计"
            .SubtotalGroups.Add(myGroup)

            myGroup = New Foxtable.SubtotalGroup
            myGroup.Aggregate = Foxtable.AggregateEnum.Sum
            myGroup.GroupOn = "city"
            myGroup.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            myGroup.Caption = "{0} 小计"
            .SubtotalGroups.Add(myGroup)

            myGroup = New Foxtable.SubtotalGroup
            myGroup.Aggregate = Foxtable.AggregateEnum.Sum
            myGroup.GroupOn = "province"
            myGroup.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            myGroup.Caption = "{0} 小计"
            .SubtotalGroups.Add(myGroup)


            myGroup = New Foxtable.SubtotalGroup
            myGroup.Aggregate = Foxtable.AggregateEnum.Sum
            ' GroupOn "*" adds one grand-total level captioned 总计 over the same eight columns.
            myGroup.GroupOn = "*"
            myGroup.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
            myGroup.Caption = "总计"
            .SubtotalGroups.Add(myGroup)

            ' The sort follows the grouping hierarchy, province, city, firstSalor, secondSalor.
            ' This keeps each group's rows contiguous so the subtotals built next are correct.
            .Sort = "province,city,firstSalor,secondSalor,moneyTotal asc"

            .Subtotal(True)

        End With
        e.Form.Controls("label4").visible = True
    End Sub

    Public Sub AbRYDaW3vgn9jWh84(e As Foxtable.ControlEventArgs)'事件名：文本框的键按键弹起、函数名：筛选
        ' Input is trimmed, so text made only of spaces clears the filter. Other text is ORed
        ' across three columns. For example, "广" gives "requestProvince Like '%广%' OR requestCity
        ' Like '%广%' OR requestPlace Like '%广%'".
        Dim value As String = e.Sender.text.trim
        Dim myfilter As String


        Dim cols() As String = {"requestProvince", "requestCity", "requestPlace"}
        Dim filters As New List(Of String)

        If value="" Then
            myfilter ="" 
        Else
            For Each col As String In cols
                filters.Add(col & " Like '%" & value.Replace("'", "''") & "%'")
            Next
            myfilter = String.Join(" OR ", filters.ToArray())
        End If
        Tables(e.Form.Name & "_Table1").Filter = myfilter
    End Sub

    Public Sub AHAWuzCD7uYUoXWaq(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：刷新
        With Tables(e.Form.Name & "_Table1")
            ' Unchecks every row in the table's Rows collection and changes nothing else.
            For Each myrow As Foxtable.Row In .Rows
                myrow.Checked=False
            Next
        End With
    End Sub

    Public Sub AeGIIF5volDDNimXB(e As Foxtable.ControlEventArgs)'事件名：文本框的键弹起、函数名：筛选
        Dim value As String = e.Sender.text.trim
        Dim myFilter As String

        If value = "" Then
            myfilter = ""
        Else
            ' 定义多个字段
            Dim cols() As String = {"sAssetName", "sStyle", "sDeviceNum", "sAssetNum", "sStyleRemarks", "newDeviceNum"}
            Dim filters As New List(Of String)


            For Each col As String In cols
                filters.Add(col & " Like '%" & value.Replace("'", "''") & "%'")
            Next
            myFilter = String.Join(" OR ", filters.ToArray())

        End If
        Tables(e.Form.Name & "_Table1").Filter = myFilter
    End Sub

    Public Sub AL7C1MDuNtclTWqRU(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：删除
        Dim myTable As Foxtable.Table = e.Form.Controls("Table1").Table
        Dim rowFld As String = e.Form.Controls("TextBox1").value
        Dim colFld As String = e.Form.Controls("ComboBox1").value

        ' Both TextBox1 and ComboBox1 must be filled before the current row is deleted. Their
        ' values are used only for this check.
        If rowFld = "" OrElse colFld = "" Then
            Exit Sub
        End If
        If myTable.Current IsNot Nothing Then
            myTable.Current.Delete()
        End If

    End Sub


    Public Sub ATeucSTwECj3cwZGt(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：显示列
        Dim AllFlds$, ShowFlds$, FieldName$, ShowColName$
        Dim FieldNames() As String
        FieldNames = {"工号","姓名","性别","省份","城市","销售总监","销售经理","区域经理","销售组长",
                    "协调代表","职位","销售级别","岗位","入职日期","协调专员","所负责市场","考勤记录","费用使用特点","费用使用点数","积极性","沟通能力","负项","总评","冲击力","传播力","意志力","思辨力"}

        ' Each field name must also be the name of a checkbox on the form. AllFlds collects every
        ' name, while ShowFlds and the caption collect only the checked ones. With 工号 and 姓名
        ' checked, the result is "工号|-1|姓名|-1" and the caption "【工号】【姓名】".
        For Each FieldName In FieldNames
            AllFlds = AllFlds & If(AllFlds <> "", "|", "") & FieldName & "|-1"
            If e.Form.Controls(FieldName).Checked Then
                ShowColName = ShowColName & "【" & FieldName & "】"
                If ShowFlds <> "" Then    '非首个列要加分隔符
                    ShowFlds = ShowFlds & "|" & FieldName & "|-1"
                Else
                    ShowFlds = ShowFlds & FieldName & "|-1"
                End If

            End If

        Next
        e.Form.Controls("TextBox1").text = ShowColName

        ' When nothing is checked, the full list is passed instead, so the table is never given an
        ' empty column list.
        If ShowFlds is nothing or ShowFlds = "" Then
            Tables(e.Form.Name & "_Table1").SetColVisibleWidth(AllFlds)
        Else
            Tables(e.Form.Name & "_Table1").SetColVisibleWidth(ShowFlds)
        End If

    End Sub

    Public Sub AbCETrqP2FLN7oIJi(e As Foxtable.ControlMouseEventArgs)'事件名：鼠标单击、函数名：隐藏菜单
        ' Replaces the control's context menu with an empty one and turns off shortcut keys. This
        ' stops right-click commands and keyboard shortcuts such as copy and paste on the control.
        e.Sender.Basecontrol.ContextMenu = New ContextMenu
        e.Sender.BaseControl.ShortcutsEnabled = False
    End Sub

    Public Sub AOdf7XkkCDZIlItxY(e As Foxtable.ControlEventArgs)'事件名：点击、函数名：搜索
        Dim filter As String
        Dim beginDate,endDate As String

        With Tables(e.Form.Name & "_Table1")
            ' The staff ids come from the rows loaded in Table1, so an empty table aborts the
            ' search.
            If .DataTable.DataRows.Count=0 Then
                MsgBox("左侧没有数据")
                Exit sub
            End If

            beginDate =e.Form.Controls("startDate").Value
            endDate =e.Form.Controls("endDate").Value

            ' The pipe-separated distinct staffIds become a SQL IN list. Quotes are doubled, then
            ' each "|" becomes "','". For example, "101|102" gives a.staffId in ('101','102').
            filter="a.staffId in ('" & .DataTable.GetComboListString("staffId").Replace("'", "''").Replace("|","','") & "')"
            If beginDate="" AND endDate="" Then
                '都为空则不搜索
            Else
                ' Each date bound is appended only when it is given, so an empty pair leaves only
                ' the staff condition.
                If beginDate <> "" Then
                    filter = filter & " and a.relatedDate>='" & beginDate.Replace("'", "''") & "'"
                End If
                If endDate <> "" Then
                    filter = filter & " and a.relatedDate<='" & endDate.Replace("'", "''") & "'"
                End If
            End If


            '该员工对应的上岗记录 
            Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = filter
            ' Table2 and Table3 reload with the same filter, then each is sorted newest first by
            ' createTime.
            Tables(e.Form.Name & "_Table2").DataTable.Load(True)
            Tables(e.Form.Name & "_Table2").Sort = "createTime desc"

            '该员工对应的地图规划   二次梳理表
            Tables(e.Form.Name & "_Table3").DataTable.LoadFilter = filter
            Tables(e.Form.Name & "_Table3").DataTable.Load(True)
            Tables(e.Form.Name & "_Table3").Sort = "createTime desc"
        End With
    End Sub

End Module
