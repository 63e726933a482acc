' Option Compare Text makes string "=" comparisons in these handlers case-insensitive, such as the
' "查看" check and the empty test on Foxtable.Vars. The module holds Foxtable form and control event
' handlers that build load filters from form controls, reload or clear grid tables, open other
' forms, toggle controls and write to current rows. Most handlers reach their grid as the form
' name plus a suffix such as "_Table1", so they depend on that naming. Some pass values to other
' forms through shared Foxtable.Vars keys, and some drive another button's handler by calling
' performClick on it.
Option Compare Text

Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Events
Imports Foxtable.Sys




Partial Public Module UserCode

    Public Sub AoSTleveTu0Hcj2UM(ByVal e As Foxtable.ControlEventArgs)


        Dim WhereString As String = ""
        ''''''''''''''''''''''''''''''''''
        '创建数组，存控件名, 用于循环遍历操作
        ''''''''''''''''''''''''''''''''''
        Dim arrControlName() As String = {"dPBVstart", "dPBVend", "cPBVMaker"}
        ''''''''''''''''''''''''''''''''''
        '创建数组，存过滤的列名, 
        ''''''''''''''''''''''''''''''''''
        Dim arrColName() As String = {"PurBillVouch.dPBVDate >=", "PurBillVouch.dPBVDate <=", "PurBillVouch.cPBVMaker ="}
        Dim ctl As Object
        ''''''''''''''''''''''''''''''''''
        '循环遍历非空 的值给数组
        ''''''''''''''''''''''''''''''''''
        For i As Int32 = 0 To arrControlName.Length - 1
            '赋值对象
            ctl = e.Form.Controls(arrControlName(i))
            ' The two arrays pair by index, so control i feeds column-and-operator i. A control is
            ' skipped only when its value is Nothing. Example: if only cPBVMaker holds ab'c, the
            ' clause is PurBillVouch.cPBVMaker = 'ab''c' with the quote doubled.
            If ctl.Value IsNot Nothing Then
                If WhereString <> "" Then WhereString &= " And "
                WhereString &= arrColName(i) & " '" & CStr(ctl.Value & "").Replace("'", "''") & "' "
            End If
            ctl = Nothing
        Next
        ''''''''''''''''''''''''''''
        '把数据源 和 SQL 字符串赋值变量
        ''''''''''''''''''''''''''''''
        Dim L_SourceName As String = (e.Form.Controls("数据源")).text
        Dim L_SourceSql As String = (e.Form.Controls("sql")).text
        ' The result of the named global function replaces the *验收人保管人* placeholder in the SQL
        ' typed into the "sql" control. The *条件* placeholder always becomes the fixed
        ' rdrecords01.autoId is null condition.
        Dim staff As String = Foxtable.Functions.Execute("用友入库单验收人保管人", L_SourceName)
        L_SourceSql = L_SourceSql.Replace("*验收人保管人*", staff).Replace("*条件*", "rdrecords01.autoId is null ")
        ''''''''''''''''''''''''''''
        '表格填充 
        ''''''''''''''''''''''''''''
        Foxtable.Tables(e.Form.Name & "_Table1").Fill(L_SourceSql, L_SourceName, True)
        ''''''''''''''''''''''
        '设置载入过滤器，载入
        ''''''''''''''''''''''
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = IIf(WhereString <> "", WhereString & " and ", "") & "rdrecord01.cbustype = '普通采购' And len(PurBillVouch.cPBVCode) >5"
        '不可见行也适用载入过滤器，载入数据
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)

    End Sub

    Public Sub ASriZ3KyMwuNdqLA9(ByVal e As Foxtable.ControlEventArgs)

        Dim t As Table = Tables(e.Form.Name & "_Table1")
        '清空表
        t.DataTable.DataRows.Clear(True)
        ' Column names are copied into a list first, so the deletes do not change the Cols
        ' collection while it is being enumerated.
        Dim cols = New List(Of String)
        For Each c As Col In t.Cols
            cols.Add(c.Name)
        Next
        For Each name As String In cols
            t.DataTable.DataCols.Delete(name)
        Next

    End Sub

    Public Sub A2R0vkf74kPiFYgWt(ByVal e As Foxtable.FormEventArgs)
        ' The start date is set to one month before now, and button1's handler then runs with that
        ' date.
        e.Form.Controls("startDate").value = Now.AddMonths(-1)
        e.Form.Controls("button1").performClick
    End Sub


    Public Sub AoTFjmxE8WcUbrEHq(ByVal e As Foxtable.FormEventArgs)
        ' If no parameter text was passed through Vars, the form is closed right after the
        ' message.
        If Foxtable.Vars("窗口传递参数文本") = "" Then
            MessageBox.Show("参数错误！")
            e.Form.Close()
        End If

    End Sub

    Public Sub A8NdZlZNv4UoiBG9w(ByVal e As Foxtable.FormEventArgs)
        Foxtable.Tables.Item(e.Form.Name & "_Table1").Cols("开单医生").AllowDirectType = False
        ' The doctor list is limited to 基础档案_终端客户 rows that match the hospital and department of
        ' the current row in 销售模块_销售工作台_Table1, so that table needs a current row. Quotes in both
        ' values are doubled.
        Foxtable.Tables.Item(e.Form.Name & "_Table1").Cols("开单医生").ComboList = Foxtable.DataTables("基础档案_终端客户").SQLGetComboListString("医生名称", " 终端医院名称 ='" & CStr(Foxtable.Tables.Item("销售模块_销售工作台_Table1").Current.Item("终端医院名称") & "").Replace("'", "''") & "' and  科室名称 ='" & CStr(Foxtable.Tables.Item("销售模块_销售工作台_Table1").Current.Item("科室名称") & "").Replace("'", "''") & "' ", "")
        Foxtable.Tables.Item(e.Form.Name & "_Table1").SetHeaderRowHeight(New Integer() {70}) '表头行高
    End Sub

    Public Sub AT2SFAkuxeArej7Du(ByVal e As Foxtable.ControlEventArgs)
        ' The clicked control's name is recorded in the status control.
        e.Form.Controls("status").Value = e.Sender.Name
    End Sub

    Public Sub Axz52tE9WlBwjqaQI(ByVal e As Foxtable.TreeViewEventArgs)
        ' Contains receives each digit 0 to 9 as text. The load repeats once for every distinct
        ' digit in the node name, so "A12" loads twice with the same filter, and a name with no
        ' digits loads nothing.
        For i As Integer = 0 To 9
            If e.Node.Name.Contains(i) Then
                Foxtable.Tables(e.Form.Name & "_" & "市场").DataTable.LoadFilter = " [市场负责员工编号]  = '" & e.Node.Name.Replace("'", "''") & "'"
                Foxtable.Tables(e.Form.Name & "_" & "市场").DataTable.LoadOrder = "市场负责员工 desc "
                Foxtable.Tables(e.Form.Name & "_" & "市场").DataTable.Load(True, Nothing)
            End If
        Next
    End Sub
    Public Sub A5zMINhLevI2A97qa(ByVal e As Foxtable.ControlEventArgs)
        ' Without a selected file nothing is opened. Otherwise the path is built from the current
        ' customer's 客户编号 and the selected file name, and then started.
        If e.Form.Controls("ListBox1").SelectedItem Is Nothing Then Exit Sub
        Dim p As New Foxtable.Process
        p.File = "http://files.example/WEB2015/sysfile/客户档案/" & Tables("商务模块_客户档案").Current("客户编号") & "/" & e.Form.Controls("ListBox1").SelectedItem
        p.Start()
    End Sub
    Public Sub AVsktg2qHRgJmUOfg(ByVal e As Foxtable.ControlEventArgs)
        ' Only the current row of Table4 is set to 待分配 and saved.
        Tables(e.Form.Name & "_Table4").Current("分配状态") = "待分配"
        Tables(e.Form.Name & "_Table4").Current.Save()
    End Sub

    Public Sub AujQnjHLhcdaA2yal(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDefault = 1"
        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)
    End Sub
    Public Sub AZTWJTNKK9Z2XUR1n(ByVal e As Foxtable.ControlEventArgs)
        ' The combo list comes from the shared list function, keyed by the sender's name.
        e.Sender.combolist = Foxtable.Functions.Execute("查询公共列表数据值", e.Sender.name)
    End Sub

    Public Sub AO1nViLeUCE8Tj7Rr(ByVal e As Foxtable.ControlEventArgs)
        Dim t As String = e.Sender.text
        Dim Buttons As String()
        Buttons = New String() {"button3", "button1"}
        ' 查看 disables both buttons, and any other text enables them again.
        If t = "查看" Then
            For Each Button As String In Buttons
                e.Form.Controls(Button).Enabled = False
            Next
        Else
            For Each Button As String In Buttons
                e.Form.Controls(Button).Enabled = True
            Next
        End If
    End Sub

    Public Sub AXhOZWyXMlO8nAM4W(ByVal e As Foxtable.FormEventArgs)

        ' The passed text is put into formNum before button1 is clicked, so the load uses it.
        ' groupbox1 is disabled when the ZMQX permission check fails.
        e.Form.Controls("formNum").text = Foxtable.Vars("窗口传递参数文本")
        e.Form.Controls("button1").performClick
        If Foxtable.Functions.Execute("ZMQX", New Object() {"销售协调_市场_销量数据管理_财务人员"}) Then
        Else
            e.Form.Controls("groupbox1").Enabled = False
        End If
    End Sub

    Public Sub A9cU2DjpNjDEOc6OI(ByVal e As Foxtable.ControlEventArgs)

        If Foxtable.Functions.Execute("ZMQX", New Object() {"劳资_日常工作_薪资模块_薪资管理"}) Then
            ' The data source connection function runs before the salary form opens, and only for
            ' users who pass the permission check.
            Foxtable.Functions.Execute("连接精武门最高数据源")
            Foxtable.Forms.Item("薪资模块_生成薪资").Show()
        Else
            MsgBox("你没有权限")
        End If
    End Sub

    Public Sub A5KNHDUGN3WWyXq9f(ByVal e As Foxtable.ControlEventArgs)

        Foxtable.Tables(e.Form.Name & "_Table1").Filter = "是否已导入='否'"
    End Sub

    Public Sub AApxQsEBf85b9l9EM(ByVal e As Foxtable.ControlEventArgs)
        ' Rows whose 状态 is 未处理, 待处理 or null are loaded.
        Foxtable.Tables(e.Form.Name & "_table2").DataTable.LoadFilter = " 状态  = '未处理' or  状态  = '待处理'  or 状态 is null "
        Foxtable.Tables(e.Form.Name & "_table2").DataTable.Load(True, Nothing)
    End Sub

    Public Sub AdDuV0k0GjVn3Xlx8(ByVal e As Foxtable.ControlEventArgs)

        ' The three Vars must be set before Open so the quick-search form can read them. The field
        ' and control lists are pipe-separated and in matching order.
        Foxtable.Vars("通用模块_传递窗口名称") = e.Form.Name  '传递窗口名称的变量，提供给目前窗口的变量
        Foxtable.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"  '传递数据源的字段，传递到人员信息快速查询窗口
        Foxtable.Vars("通用模块_传递控件接收字段") = "staffId|staffName"  '传递控件名称的字符串数组
        Foxtable.Forms("通用模块_人员信息_快速查询").Open()

    End Sub

    Public Sub Aay0Pdsf5Un8WzNcR(ByVal e As Foxtable.ControlEventArgs)

        Dim txt As String = EscapeLikeFilterText(e.Sender.text)

        Dim strFilter As String
        For Each str As String In New String() {"员工姓名", "员工编号", "公司邮箱"}
            ' Every term is prefixed with " or ". strFilter starts as Nothing, and &= treats it as
            ' empty.
            strFilter &= " or " & str & " like '%" & txt & "%'"
        Next
        ' Trimming strips the leading "or". " or A like '%x%' or B…" becomes "or A…", then "r A…",
        ' then " A…". The filter ends with "%'", so nothing is lost at the end.
        strFilter = strFilter.Trim().Trim("o"c).Trim("r"c)

        Foxtable.Tables(e.Form.Name & "_Table1").Filter = strFilter

    End Sub

    Public Sub AFO6jukElDpKQXyWC(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        Dim iCount As Integer = 0
        ' Only rows visible in the table are counted, and a single 已归档 row blocks the whole clear.
        For Each dr As Row In Foxtable.Tables(e.Form.Name & "_Table1").Rows
            If dr.Item("状态") = "已归档" Then
                iCount += 1
            End If
        Next
        If iCount > 0 Then
            MessageBox.Show("当前存在已归档数据,无法执行清除操作!")

        Else
            result = MessageBox.Show("确认删除吗?点击是将删除当前显示的所有数据!", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If (result = DialogResult.Yes) Then

                ' DeleteFor uses the table's current Filter expression, and Save then writes the
                ' deletions back.
                Foxtable.Tables(e.Form.Name & "_Table1").DataTable.DeleteFor(Foxtable.Tables(e.Form.Name & "_Table1").Filter)

                Foxtable.Tables(e.Form.Name & "_Table1").Save()

                MessageBox.Show("已删除")
            Else
                MessageBox.Show("已取消")
            End If
        End If

    End Sub

    Public Sub A2JyW6qjA3ZKEPbYw(ByVal e As Foxtable.ControlEventArgs)

        Foxtable.Forms("销售模块_银行卡管理_日记账管理").show()

    End Sub

    Public Sub AeXR7g4gY790LaiDX(ByVal e As Foxtable.ControlEventArgs)

        ' The 归零 button's handler is reused by clicking it.
        e.Form.Controls("归零").performClick()

    End Sub
    Public Sub ALa6LuUuR7wXXXoiD(ByVal e As Foxtable.ControlEventArgs)

        ' The text length sets the region level. A length of 2 clears both fields. A length of 4
        ' sets the province from the 4-character prefix. Lengths of 6 and 8 set the province from
        ' the first 4 characters and the city from the first 6. Any other length changes nothing
        ' and shows no message.
        If e.Sender.text.length = 2 Then '省份一级
            MessageBox.Show("成功安排地点")
            Tables("招聘培训_简历库").Current("安排省份") = ""
            Tables("招聘培训_简历库").Current("安排城市") = ""

        ElseIf e.Sender.text.length = 4 Then '如果是市一级
            MessageBox.Show("成功安排地点")
            Tables("招聘培训_简历库").Current("安排省份") = RegionName(e.Sender.text.Substring(0, 4))
            Tables("招聘培训_简历库").Current("安排城市") = ""
        ElseIf e.Sender.text.length = 6 Then
            MessageBox.Show("成功安排地点")
            Tables("招聘培训_简历库").Current("安排省份") = RegionName(e.Sender.text.Substring(0, 4))
            Tables("招聘培训_简历库").Current("安排城市") = RegionName(e.Sender.text.Substring(0, 6))
        ElseIf e.Sender.text.length = 8 Then
            MessageBox.Show("成功安排地点")
            Tables("招聘培训_简历库").Current("安排省份") = RegionName(e.Sender.text.Substring(0, 4))
            Tables("招聘培训_简历库").Current("安排城市") = RegionName(e.Sender.text.Substring(0, 6))
        End If

    End Sub

    Public Sub AFEigHgrOrep9jysG(ByVal e As Foxtable.ControlEventArgs)

        ' The 归零 button's handler is reused by clicking it.
        e.Form.Controls("归零").performClick()

    End Sub

    Public Sub Af4BcdXkHJKcn5uVk(ByVal e As Foxtable.ControlEventArgs)

        Dim btns() As String = {
            "button3", '保养再次绑定
    "keepPlan", '保养计划
    "beSameKeepStaff", '是否与筛选设备的人员一致
    "keepFreq", '保养频率
    "startDate", '开始时间
    "recentDate", '最近保养日期
    "remarks", '备注
    "button1"} '问题描述与录入

        For Each btn As String In btns
            e.Form.Controls(btn).Enabled = True
        Next

        ' The sender is disabled after the listed controls are enabled, so this action cannot be
        ' repeated until something enables it again.
        e.Sender.Enabled = False

        ' This check must come after the loop, because the loop has just enabled button3.
        If e.Form.Controls("beSameKeepStaff").checked Then
            e.Form.Controls("button3").Enabled = False
        End If

    End Sub

End Module
