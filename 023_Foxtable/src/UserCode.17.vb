' Event handlers for Foxtable forms, each reached through the ControlEventArgs or FormEventArgs
' that the framework passes in. Most handlers find their grid by joining the form name with a
' suffix such as "_Table1", so a form must own a table with that name. Several actions are gated
' on Functions.Execute("ZMQX", key) returning True. Other Functions.Execute calls return arrays or
' lists that the handlers copy into form controls.
Option Compare Text

Imports System.Windows.Forms
Imports System.Math
Imports Foxtable
Imports System.Data.Oledb

Partial Public Module UserCode


Sub AbOYqGt1EUuXRRnhJ(ByVal e As Foxtable.ControlEventArgs)
        Dim str(3) As String
        str = Functions.Execute("PeopleInfoDirectFromDep", e.Form.Controls("所属部门代码").value)
        e.Form.Controls("职员身份").value = str(0)
        e.Form.Controls("部门名称").value = str(1)
        e.Form.Controls("部门分组").text = str(2)

        Dim str2(13) As String
        ' The second lookup takes the department code and the employee number. Index 0 is the
        ' superior's name and index 1 the superior's number, so the order differs from the
        ' controls that follow.
        str2 = Functions.Execute("PeopleInfoUndirectFromDep", e.Form.Controls("所属部门代码").value, e.Form.Controls("员工编号").value)
        e.Form.Controls("上级编号").text = str2(1)
        e.Form.Controls("上级姓名").text = str2(0)
        e.Form.Controls("架构").text = str2(2)
        e.Form.Controls("销售总监").text = str2(3)
        e.Form.Controls("销售总监编号").text = str2(4)
        e.Form.Controls("销售经理").text = str2(5)
        e.Form.Controls("销售经理编号").text = str2(6)
        e.Form.Controls("区域经理").text = str2(7)
        e.Form.Controls("区域经理编号").text = str2(8)
        e.Form.Controls("销售组长").text = str2(9)
        e.Form.Controls("销售组长编号").text = str2(10)
        e.Form.Controls("协调代表").text = str2(11)
        e.Form.Controls("协调代表编号").text = str2(12)


        ' TabPages is zero-based, so index 4 is the fifth tab. It is shown only for sales staff.
        Dim tb As Foxtable.WinForm.TabPage = e.Form.Controls("TabControl1").TabPages(4)
        If e.Form.Controls("职员身份").value = "销售" Then
            tb.Visible = True
        Else
            tb.Visible = False
        End If
End Sub

Sub AL0yqpdu1TBj9NvFL(ByVal e As Foxtable.ControlEventArgs)
    e.Form.Close()
End Sub


Sub AvfXmfbLsOrgBUr1w(ByVal e As Foxtable.ControlEventArgs)
        ' Appending "" turns a Nothing text into an empty string, and doubling single quotes keeps
        ' input such as O'Neil inside the quoted literal. An empty box gives like '%%', which
        ' matches every non-null value.
        Dim text As String = Replace(e.Form.Controls("筛选").text & "", "'", "''")
        Tables(e.Form.Name & "_Table1").Filter = "员工编号 like '%" & text & "%' or 员工姓名 like '%" & text & "%'"

End Sub

Sub AEgPdWevqpQwvcRjU(ByVal e As Foxtable.ControlEventArgs)
    Forms("销售模块_授权卡管理").Show(Int32.MaxValue, Int32.MaxValue)
End Sub


Sub AjlZCsW6s4l6yvcgc(ByVal e As Foxtable.ControlEventArgs)
    MessageBox.Show("暂无权限添加,请在有问必答提交")

End Sub

Sub AOXu1elWG6Tg2TDMU(ByVal e As Foxtable.ControlEventArgs)
        ' The empty Then branch means the method continues only when the permission check returns
        ' True.
        If Functions.Execute("ZMQX", "【销售协调_人员_办事处_编辑】") Then
        Else
            MsgBox("你没有权限")
            Return
        End If

        Dim res As DialogResult
    ' A current row is required. The handler then sets the state, saves that row, and reloads the
    ' DataTable so the grid matches the stored data.
    If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
        MsgBox("请选中行")
    Else
            res = MessageBox.Show("是否确认已遗失?", "提示", MessageBoxButtons.OKCancel)
            If res = DialogResult.OK Then
            Else
                Return
            End If
            Tables(e.Form.Name & "_Table1").Current.Item("state") = "遗失"
            Tables(e.Form.Name & "_Table1").Current.Save()
            Tables(e.Form.Name & "_Table1").DataTable.Load()
    End If
End Sub


Sub AyPb3LVjppthpVXGw(ByVal e As Foxtable.ControlEventArgs)
    e.Form.Controls("button13").performClick()
End Sub

Sub AtFv39DMWadKS7R20(ByVal e As Foxtable.ControlEventArgs)
    Functions.Execute("打开窗口通用方法","代表管理_考勤签到管理_距离",1)
End Sub


Sub A3BJkNyy3dKYQ6Y4n(ByVal e As Foxtable.FormEventArgs)

    Dim sql As String
    sql = "Select a.interviewee_id , b.姓名, b.手机,b.开始时间"
    ' Adds columns q1 to q55, one per question. Questions 23 to 25 read option_ids, and the others
    ' read option_id.
    For x As Integer = 1 To 55
        If x = 23 Or x = 24 Or x = 25 Then
            sql = sql & ",qt" &x & ".option_ids as q" & x
        Else
            sql = sql & ",qt" &x & ".option_id as q" & x
        End If
    Next
    ' DISTINCT gives one base row per interviewee. The left joins keep interviewees who have no
    ' person record or no answer, leaving those columns null.
    sql = sql & " from (Select DISTINCT interviewee_id from ralrinor_hr_interview_observe_answer) a  left join 测试结果 b on a.interviewee_id = b._Identify"
    For x As Integer = 1 To 55
        ' Each question gets its own subquery, aliased qtN, so the answers become columns of a
        ' single row.
        sql = sql & vbCrLf & " left join (Select * from ralrinor_hr_interview_observe_answer where question_id = " & x & ") qt" & x & "  on qt" & x & ".interviewee_id = a.interviewee_id"
    Next


    Dim t1 As Table
    t1 = Tables(e.Form.Name & "_Table1")
    t1.Fill(sql, "测评结果数据源", True)

End Sub

Sub AEUx5QTfN91RHEcNd(ByVal e As Foxtable.ControlEventArgs)
    ' Loads only pending rows for the province of table1's current row, with quotes doubled as in
    ' the filter above.
    Tables("内勤模块_代表计划管理_table3").DataTable.LoadFilter = "审核状态='待审' and 省份='" & Replace(Tables("内勤模块_代表计划管理_table1").Current.Item("省份") & "", "'", "''") & "'"
    Tables("内勤模块_代表计划管理_table3").DataTable.Load()
End Sub

Sub AzXYwBaiMqZFzAc2q(ByVal e As Foxtable.ControlEventArgs)
    ' Leaves edit mode by locking the grid and switching the buttons back to the state that is the
    ' reverse of entering edit mode.
    Tables(e.Form.Name & "_Table1").AllowEdit = False
    e.Form.Controls("导出数据").Enabled = True
    e.Form.Controls("进入编辑模式").Enabled = True
    e.Form.Controls("退出编辑模式").Enabled = False
    e.Form.Controls("刷新显示全部").Enabled = True
    e.Form.Controls("刷新显示在职").Enabled = True

End Sub

Sub AlCZqk91PrifSn59z(ByVal e As Foxtable.FormEventArgs)
    Dim t1 As Table = Tables(e.Form.Name & "_Table1")

    ' Sorts by storageCode and then by id.
    t1.Sort = "storageCode,id asc"


End Sub

Sub A4EBXjetaoWTOyTUP(ByVal e As Foxtable.ControlEventArgs)
    Dim dlg As New SaveFileDialog
    dlg.Filter = "Excel文件|*.xls"
    If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

        Dim flag As New SaveExcelFlags
        flag.RowNumber = True                    '添加行号
        flag.CellStyle = True                  '添加样式
        flag.VisibleOnly = True              '只添加显示的列

        ' Writes a sheet named 返利表 using the flags above.
        Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "返利表", flag)

        '打开这个Excel
        Dim p As New Process
        ' Opens the saved file with the program the system associates with it.
        p.File = dlg.FileName
        p.Start()
    End If
End Sub

Sub AZh7NugwCqzBYqlzI(ByVal e As Foxtable.ControlEventArgs)

End Sub

Sub AJ6tRT6kMviKpBQdF(ByVal e As Foxtable.ControlEventArgs)
    ' Choosing the second entry (index 1) runs button2's click handler.
    If e.Sender.SelectedIndex = 1 Then
        e.Form.Controls("button2").performClick()
    End If
End Sub

''' <summary>
''' Editing is allowed at DataTable level, not only on the grid.
''' </summary>
Sub Ar1PyGrdSbSqwqiqw(ByVal e As Foxtable.ControlEventArgs)

    Tables(e.Form.name & "_table1").DataTable.AllowEdit = True
End Sub

Sub AdLXXCJV8r2I6u91i(ByVal e As Foxtable.ControlEventArgs)
    Dim str1 As String
    Dim year1 As Integer
    ' An attendance clerk sees only 非销售 staff. A supervisor, or anyone else, gets the always-true
    ' 1=1, so there is no staff-type restriction.
    If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤专员") Then
        str1 = "staffType = '非销售'"
    ElseIf Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_劳资主管") Then
        str1 = "1=1"
    Else
        str1 = "1=1"
    End If

    ' The staff condition is combined with the fixed start-date limit before loading.
    Tables(e.Form.name & "_Table1").DataTable.LoadFilter = str1 & " and startDate >= '2024-01-01'"
    Tables(e.Form.name & "_Table1").DataTable.Load()
    Tables(e.Form.name & "_Table1").Sort = "开始日期 desc,员工编号"
    year1 = Now.Year
    ' Blocking direct typing makes the column accept only the combo entries. If Now.Year is N, the
    ' list is "N|N-1".
    Tables(e.Form.name & "_Table1").Cols("年假统计年").AllowDirectType = False
    Tables(e.Form.name & "_Table1").Cols("年假统计年").ComboList = year1 & "|" & (year1 - 1)


End Sub

Sub A5utjPFpe1EUyI7yI(ByVal e As Foxtable.ControlEventArgs)
    Dim id1 As Integer
    ' The record id is converted to Integer and passed to the password-permission check.
    id1 = e.Form.Controls("id").value
    If Functions.Execute("是否有修改密码权限", id1) Then
    Else
        MsgBox("您没有权限")
        Return
    End If
    e.Sender.Enabled = False
    e.Form.Controls("保存").Enabled = True
    Dim strs() As String = {"accountType", "shortName", "accountInstruction", "accountLink", "isOpen", "remarks", "belongedProject", "remarks", "remindTime"}
    Dim str1 As String

    ' Each listed control is unlocked for editing, and 保存 is enabled so the changes can be stored.
    For Each str1 In strs
        e.Form.Controls(str1).readonly = BooleanEnum.False
    Next
    e.Form.Controls("button4").enabled = True
    e.Form.Controls("button5").enabled = True

End Sub


Sub A6ktQUu946P4saic1(ByVal e As Foxtable.ControlEventArgs)
    ' The employee number is handed to the print form through a global Vars entry that the opened
    ' form can read.
    Vars.Var("窗口传递参数文本") = e.Form.Controls("员工编号").text
    Forms("劳资模块_人员档案_工卡打印").Show(Int32.MaxValue, Int32.MaxValue)
End Sub

Sub AdxarknT7tb3tPMsY(ByVal e As Foxtable.ControlEventArgs)
    ' The combo choices come from a lookup called with the field name and table name.
    e.Sender.ComboList = Functions.Execute("查询公共列表数据值","deviceType","fa_cards")

End Sub

Sub AVSWR0fZ68KXqJ4bp(ByVal e As Foxtable.FormEventArgs)
    ' Only rows with beDel equal to 0 are loaded.
    Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0 "
    Tables(e.Form.Name & "_Table1").DataTable.Load()
End Sub


Sub AQah7747C7TbpOIRI(ByVal e As Foxtable.ControlEventArgs)
    e.Form.Close()
End Sub


Sub A9OqNdm6K49rfmV7Z(ByVal e As Foxtable.ControlEventArgs)
        ' The caption reflects the chosen period. For example, year Y and month M give
        ' "提交Y年M月销量数据明细".
        e.Form.Controls("button3").text = "提交" & e.Form.Controls("sYear").value & "年" & e.Form.Controls("sMonth").value & "月销量数据明细"
End Sub

Sub AaYFPeNVzJSAwmdG3(ByVal e As Foxtable.ControlEventArgs)
    ' The filter refers to alias a., so the table's loading query must define that alias.
    Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = " a.状态 = '已审核' "
    Tables(e.Form.Name & "_Table2").DataTable.load()
End Sub

Sub AiKE3jMXsbY4duLfX(ByVal e As Foxtable.ControlEventArgs)
    ' Without permission the Else branch is empty, so nothing happens and no message is shown.
    If Functions.Execute("ZMQX", "销售协调_市场_销量数据管理_打开") Then
        '调用公共函数打开窗体
        Functions.Execute("打开窗口通用方法","销售模块_授权卡管理",1)
    Else
    End If
End Sub

Sub Al36NQNOwjduWdehP(ByVal e As Foxtable.ControlEventArgs)
    Dim dlg As New SaveFileDialog
    dlg.Filter = "Excel文件|*.xls"
    If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

        Dim flag As New SaveExcelFlags
        flag.RowNumber = True                    '添加行号
        flag.CellStyle = True                  '添加样式
        flag.VisibleOnly = True              '只添加显示的列

        ' Both tables go into the same file as Sheet1 and Sheet2.
        Tables(e.Form.Name & "_Table2").SaveExcel(dlg.FileName, "Sheet1", flag)
        Tables(e.Form.Name & "_Table3").SaveExcel(dlg.FileName, "Sheet2", flag)

        '打开这个Excel
        Dim p As New Process
        p.File = dlg.FileName
        p.Start()
    End If
End Sub


Sub AOgQnFJUFcYaEyqMj(ByVal e As Foxtable.ControlEventArgs)
    Dim table1, table2 As Foxtable.Table
    Dim fieldName As String
    table2 = Tables(e.Form.Name & "_Table2")
    If table2.Current Is Nothing Then
        MsgBox("未选中要添加的列")
        Return
    End If
    table1 = Tables(e.Form.Name & "_Table1")
    fieldName = table2.Current.Item("fieldName")
    ' FindRow returns -1 when no row has this English field name, which keeps the same field from
    ' being added twice. New rows start with width 70.
    If table1.FindRow("字段英文名 ='" & fieldName & "'") = -1 Then
        table1.AddNew()
        table1.Current.Item("字段名") = table2.Current.Item("fieldNameChs")
        table1.Current.Item("字段英文名") = fieldName
        table1.Current.Item("字段宽度") = 70
    Else
        MsgBox("要添加的行已存在")
        Return
    End If

    ' The source row is marked as existing only after a new row has actually been added.
    table2.Current.Item("是否已存在") = "是"
End Sub

Sub AqbUD474WEi70GJuq(ByVal e As Foxtable.ControlEventArgs)
    Dim text1 As String
    text1 = e.Form.Controls("content").text
    ' String.Replace swaps every occurrence of both placeholders. Clicking again changes nothing
    ' once they are gone.
    text1 = text1.Replace("*员工姓名*", e.Form.Controls("staffName").text).Replace("*公司简称*", e.Form.Controls("belongedCompanyShort").text)
    e.Form.Controls("content").text = text1
End Sub


End Module
