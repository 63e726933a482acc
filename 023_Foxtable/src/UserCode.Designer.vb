Option Compare Text
Imports Foxtable

Partial Module UserCode

    Public Sub A2cZ4zPtHduqzWlkR(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("部门").Enabled = True
        e.Form.Controls("单位地址").Enabled = True
        e.Form.Controls("单位名称").Enabled = True
        e.Form.Controls("单位邮政编码").Enabled = True
        e.Form.Controls("法定代表人").Enabled = True
        e.Form.Controls("法定联系人电话").Enabled = True
        e.Form.Controls("法定通讯地址").Enabled = True
        e.Form.Controls("岗位津贴").Enabled = True
        e.Form.Controls("工号").Enabled = True
        e.Form.Controls("工作地点").Enabled = True
        e.Form.Controls("合同编号").Enabled = True
        e.Form.Controls("合同到期日期").Enabled = True
        e.Form.Controls("合同开始日期").Enabled = True
        e.Form.Controls("合同类型").Enabled = True
        e.Form.Controls("合同期限").Enabled = True
        e.Form.Controls("合同签订日期").Enabled = True
        e.Form.Controls("基本工资").Enabled = True
        e.Form.Controls("甲方类别").Enabled = True
        e.Form.Controls("紧急联系人地址").Enabled = True
        e.Form.Controls("紧急联系人电话").Enabled = True
        e.Form.Controls("紧急联系人姓名").Enabled = True
        e.Form.Controls("劳动合同期限类别").Enabled = False
        e.Form.Controls("劳动合同签订类别").Enabled = True
        e.Form.Controls("劳动合同续签次数").Enabled = True
        e.Form.Controls("试用到期日期").Enabled = True
        e.Form.Controls("试用期工资").Enabled = True
        e.Form.Controls("试用期限").Enabled = True
        e.Form.Controls("姓名").Enabled = True
        e.Form.Controls("性别").Enabled = True
        e.Form.Controls("邮编号码").Enabled = True
        e.Form.Controls("证件号码").Enabled = True
        e.Form.Controls("职位").Enabled = True
        e.Form.Controls("劳动合同期限类别").Enabled = True
        e.Form.Controls("证件类型").Enabled = True
    End Sub

    Public Sub A1qDIHrCo8OqM53sS(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "商务模块_医院返利表", 1)
    End Sub

    Public Sub Ak7uAq5OqhGwGjcx8(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("TabControl1").SelectedIndex = 1

        Dim year As String = Today.Year
        Dim month As String = Today.Month
        Dim firstDay As New Date(year, month, 1)
        Dim firstDayNextMonth As Date = firstDay.AddMonths(3)
        Dim CurrentTable As Table = Tables(e.Form.Name & "_Table1")
        CurrentTable.DataTable.LoadFilter = "a.雇佣状态='在职' and a.职员身份 ='销售' and a.人员类别= '劳务合同' and a.劳务实习协议到期日期 < '" & firstDayNextMonth & "'"
        CurrentTable.DataTable.Load()
        CurrentTable.SetColVisibleWidth("员工编号|-1|员工姓名|-1|劳务实习协议到期日期|-1|人员类别|-1")
    End Sub

    Public Sub A0zn9JdAbAEzrYUyo(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)
    End Sub

    Public Sub A2HML2amNwwYwzZTd(ByVal e As Foxtable.ControlEventArgs)
        Dim loadfilter As String
        If e.Sender.Value = "" Then
            loadfilter = "1!=1"
        Else
            loadfilter = "book.archiveName ='" & CStr(e.Sender.Value & "").Replace("'", "''") & "' and book.beDel=0 and book.status = '归档'"
        End If

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = loadfilter
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
        Tables(e.Form.Name & "_Table1").Sort = "orderNo desc,no desc"
    End Sub

    Public Sub AlkSlxvawxAKa3RR5(ByVal e As Foxtable.ControlEventArgs)
        Dim lastDay As Date = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month))
        Dim comSql As String = e.Form.Controls("sqlBasic").text.replace("*截止日期*", "'" & lastDay & "'")
        Dim mysql As String = comSql & " where a.belongedYear =" & Now.Year & " and a.belongedMonth = " & Now.Month & " and a.belongedCompany = '示例医药公司华东分部' and a.socialSecurityType = '上海'"
        mysql = "select f.统计工资部门,count(*) as 人数 from (" & mysql & ") f group by f.统计工资部门"

        Tables(e.Form.Name & "_table1").Fill(mysql, "精武门最高数据源")
        Tables(e.Form.Name & "_table1").Sort = "统计工资部门"
        Dim myCol As String = "统计工资部门|100|人数|40|"
        Tables(e.Form.Name & "_table1").SetColVisibleWidth(myCol)
    End Sub

    Public Sub AnO91cCjs41yTCrH7(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")

        If t.Current Is Nothing = True Then
            Exit Sub
        End If

        t.Current.Load()

    End Sub

    Public Sub ADL00I58zGbEncmxU(ByVal e As Foxtable.ControlEventArgs)
        Dim year As Integer = e.Form.Controls("年").value
        Dim month As Integer = e.Form.Controls("月").value
        Dim firstDay = New Date(year, month, 1)
        Dim lastDay As Date = New Date(year, month, Date.DaysInMonth(year, month))


        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "b.endDate >='" & firstDay & "' and b.endDate <= '" & lastDay & "'"
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "

        Tables(e.Form.Name & "_table1").DataTable.Load()

    End Sub

    Public Sub Auo5wfYBvQxZQTXG9(ByVal e As Foxtable.ControlEventArgs)
        With e.Form
            Dim myOpenDialog1 As New System.Windows.Forms.OpenFileDialog

            myOpenDialog1.Filter = "Excel 97-2003文件(*.xls)|*.xls|Excel 2007文件(*.xlsx)|*.xlsx"

            If myOpenDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                .Controls("TextBox1").value = myOpenDialog1.FileName
                .Controls("ComboBox1").Value = ""
                .Controls("Table1").Table.DataTable.DataRows.clear()
                .controls("ComboBox1").Select()

            End If
        End With
    End Sub

    Public Sub AZ0GP0tsj1rcH6fW4(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("离职类别").text = "主动" Then
            Dim o As Foxtable.WinForm.ComboBox = CType(Forms("劳资模块_人员离职_新增离职").Controls("离职原因"), Foxtable.WinForm.ComboBox)
            o.ComboList = "招聘|管理|薪资/发展|其他"
        ElseIf e.Form.Controls("离职类别").text = "被动" Then
            Dim o As Foxtable.WinForm.ComboBox = CType(Forms("劳资模块_人员离职_新增离职").Controls("离职原因"), Foxtable.WinForm.ComboBox)
            o.ComboList = "纪律|业绩|其他"
        Else
            Dim o As Foxtable.WinForm.ComboBox = CType(Forms("劳资模块_人员离职_新增离职").Controls("离职原因"), Foxtable.WinForm.ComboBox)
            o.ComboList = "连续矿工|其他"
        End If
    End Sub

    Public Sub AnxurOPtUEflz3bRP(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            Exit Sub
        End If
        If Tables(e.Form.Name & "_Table1").Current.Item("状态") <> "已归档" Then
            Tables(e.Form.Name & "_Table1").Current.Delete()
            Tables(e.Form.Name & "_Table1").Save()
        Else
            MessageBox.Show("已归档数据无法删除,如需删除请先撤销归档")
        End If

    End Sub

    Public Sub ANLTYQLD04ZKv5EH6(ByVal e As Foxtable.ControlEventArgs)
        Dim mytext As String = CStr(e.Form.Controls("人员选择").text & "").Replace("'", "''")
        Dim staffTable As Foxtable.Table = Tables(e.Form.Name & "_Table3")
        staffTable.Filter = "  员工姓名  Like '%" & mytext & "%'  or  员工编号  Like '%" & mytext & "%' or 公司邮箱  Like '%" & mytext & "%' or 部门分组 like '%" & mytext & "%' or 部门名称 like '%" & mytext & "%' "

    End Sub

    Public Sub At63JXXgswV2Omdcj(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table3").DataTable.Load()
    End Sub

    Public Sub A2gIx12UK76fBxkMg(ByVal e As Foxtable.FormEventArgs)
        If Not Forms("琅琊阁管理员后台").Opened Then
            msgbox("错误")
            Exit Sub
        End If
        Dim sourceTable As Table

        If Vars("窗口传递文本参数") = "需求" Then
            sourceTable = Tables("琅琊阁管理员后台_Table1")
        ElseIf Vars("窗口传递文本参数") = "bug" Then
            sourceTable = Tables("琅琊阁管理员后台_Table2")
        Else
            msgbox("错误")
            Exit Sub
        End If
        Dim controlList As String() = New String(5) {"software", "module", "requirement", "remark", "class", "status"}

        For Each item In controlList
            e.Form.Controls(item).text = sourceTable.Current.Item(item)
        Next
    End Sub

    Public Sub A4v3vcWJsOvoiRuUQ(ByVal e As Foxtable.FormEventArgs)
        If e.Form.Controls("class").text = "需求" Then
            Tables("琅琊阁管理员后台_Table1").Current.Reject()
        ElseIf e.Form.Controls("class").text = "bug" Then
            Tables("琅琊阁管理员后台_Table2").Current.Reject()
        End If

    End Sub

    Public Sub AScKDUUSYNBnuGe0v(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else
            Dim searchText As String = CStr(e.Sender.Text & "").Replace("'", "''")
            Tables(e.Form.Name & "_Table1").Filter = "value like '%" & searchText & "%' or remarks like '%" & searchText & "%' or title like '%" & searchText & "%' or module like '%" & searchText & "%' "
        End If
    End Sub

    Public Sub AApetOrxrda34XpIh(ByVal e As Foxtable.ControlEventArgs)
        '权限

        If Not Functions.Execute("ZMQX", "销售协调_人员_代表管理_查看全部工作汇报") Then

            MsgBox("你没有权限")
            Exit Sub

        End If
        Dim str As String = e.Form.Controls("窗口传递参数").value
        Vars("医院id") = str.Split("|")(1)
        Forms("市场管理_查看医院日汇报").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

End Module
