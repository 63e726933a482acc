' Event handlers for Foxtable forms. They fill region-name boxes from a code's prefixes, show or
' hide a rejection-reason box, move items between two list boxes, load and save table rows, and
' prepare fields when a form opens. Several handlers find their table by appending "_Table1" to
' the form's name, so they act on whichever form raised the event. Option Compare Text makes every
' string comparison here case-insensitive.
Option Compare Text

Partial Public Module UserCode

    ''' <summary>
    ''' Treats the sender's text as a code whose 2-, 4-, 6- and 8-character prefixes are successive
    ''' levels. It passes each prefix to RegionName, one per text box, and blanks the deeper boxes.
    ''' For example, "110105" fills TextBox1 from "11", TextBox2 from "1101" and TextBox3 from
    ''' "110105", and clears TextBox4. Any other length, including odd lengths, zero and more than
    ''' eight, leaves all four boxes unchanged.
    ''' </summary>
    Public Sub AP2kOOQxMsHP7vfTp(ByVal e As Foxtable.ControlEventArgs)

        If e.Sender.text.length = 2 Then
            e.Form.Controls("TextBox1").text = RegionName(e.Sender.text.Substring(0, 2))
            e.Form.Controls("TextBox2").text = ""
            e.Form.Controls("TextBox3").text = ""
            e.Form.Controls("TextBox4").text = ""
        ElseIf e.Sender.text.length = 4 Then
            e.Form.Controls("TextBox1").text = RegionName(e.Sender.text.Substring(0, 2))
            e.Form.Controls("TextBox2").text = RegionName(e.Sender.text.Substring(0, 4))
            e.Form.Controls("TextBox3").text = ""
            e.Form.Controls("TextBox4").text = ""

        ElseIf e.Sender.text.length = 6 Then
            e.Form.Controls("TextBox1").text = RegionName(e.Sender.text.Substring(0, 2))
            e.Form.Controls("TextBox2").text = RegionName(e.Sender.text.Substring(0, 4))
            e.Form.Controls("TextBox3").text = RegionName(e.Sender.text.Substring(0, 6))
            e.Form.Controls("TextBox4").text = ""
        ElseIf e.Sender.text.length = 8 Then
            e.Form.Controls("TextBox1").text = RegionName(e.Sender.text.Substring(0, 2))
            e.Form.Controls("TextBox2").text = RegionName(e.Sender.text.Substring(0, 4))
            e.Form.Controls("TextBox3").text = RegionName(e.Sender.text.Substring(0, 6))
            e.Form.Controls("TextBox4").text = RegionName(e.Sender.text.Substring(0, 8))
        End If

    End Sub

    ''' <summary>
    ''' The reason box is shown and editable only for an empty value, 暂缓 or 不同意转正; any other value
    ''' hides and locks it.
    ''' </summary>
    Public Sub AQzwDTFDUpQNBrKwy(ByVal e As Foxtable.ControlEventArgs)

        '检查控件的值是否与指定的值不相同
        If e.Sender.Value <> "" And e.Sender.Value <> "暂缓" And e.Sender.Value <> "不同意转正" Then
            e.Form.Controls("驳回理由").Visible = False
            e.Form.Controls("驳回理由").ReadOnly = Foxtable.BooleanEnum.True '锁定不可修改
        Else
            e.Form.Controls("驳回理由").Visible = True
            e.Form.Controls("驳回理由").ReadOnly = Foxtable.BooleanEnum.False  '解除锁定
        End If

    End Sub

    ''' <summary>
    ''' Moves the selected entry of ListBox1 into ListBox2. The add must come before the removal,
    ''' because RemoveAt discards the item and changes the selection. With nothing selected,
    ''' SelectedIndex is -1 and both blocks are skipped.
    ''' </summary>
    Public Sub Ax3ewHSPjjNq60ArF(ByVal e As Foxtable.ControlEventArgs)

        Dim 费用所属人员列表框 = CType(e.Form.Controls("ListBox2"), Foxtable.WinForm.ListBox)
        Dim 全员列表框 = CType(e.Form.Controls("ListBox1"), Foxtable.WinForm.ListBox)

        '向费用所属人员列表框增加项目
        If 全员列表框.SelectedIndex >= 0 Then
            费用所属人员列表框.Items.Add(全员列表框.Items(全员列表框.SelectedIndex))
            '选取列表项目
            费用所属人员列表框.Select()
        End If

        '从全员列表框删除选中的项目
        If 全员列表框.SelectedIndex >= 0 Then
            全员列表框.Items.RemoveAt(全员列表框.SelectedIndex)
            '选取列表项目
            全员列表框.Select()
        End If

    End Sub

    ''' <summary>
    ''' Loads the data of the form's own "_Table1", so the same handler serves any form that follows
    ''' this naming.
    ''' </summary>
    Public Sub A4IPPhQN3QZAIf4kA(ByVal e As Foxtable.ControlEventArgs)

        Dim 表 As Foxtable.Table
        表 = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        表.DataTable.Load()

    End Sub

    ''' <summary>
    ''' Writes the four text boxes into the current row of a fixed table. The form closes only after
    ''' Save returns, so the edits are stored first.
    ''' </summary>
    Public Sub A3wfMAvwVgdmLm1R3(ByVal e As Foxtable.ControlEventArgs)

        Foxtable.OO_00oOO.Tables("个人模块_年终总结表编辑_table2").Current.Item("项目名称") = e.Form.Controls("TextBox1").value
        Foxtable.OO_00oOO.Tables("个人模块_年终总结表编辑_table2").Current.Item("项目目标") = e.Form.Controls("TextBox2").value
        Foxtable.OO_00oOO.Tables("个人模块_年终总结表编辑_table2").Current.Item("目标达成或进展情况") = e.Form.Controls("TextBox3").value
        Foxtable.OO_00oOO.Tables("个人模块_年终总结表编辑_table2").Current.Item("角色内容及贡献") = e.Form.Controls("TextBox4").value
        Foxtable.OO_00oOO.Tables("个人模块_年终总结表编辑_table2").Save()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Reads the shared variable 窗口传递参数数字 on form load, so the caller must set it before opening
    ''' this form.
    ''' </summary>
    Public Sub A1wzqyoUu0lClXlGV(ByVal e As Foxtable.FormEventArgs)

        e.Form.Controls("id").value = Foxtable.OO_00oOO.Vars("窗口传递参数数字")

    End Sub

    ''' <summary>
    ''' Sets year and month from 返回当前薪资年月 before clicking button6, so whatever that button's handler
    ''' does sees the current period. The row styles are registered after the click.
    ''' </summary>
    Public Sub AviSNj92jvvzIkmgk(ByVal e As Foxtable.FormEventArgs)

        Dim date1 As Date = Foxtable.OO_00oOO.Functions.Execute("返回当前薪资年月")
        e.Form.Controls("year").value = date1.Year
        e.Form.Controls("month").value = date1.Month
        Foxtable.OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1", "薪资模块_薪资变更管理_Table1")
        e.Form.Controls("button6").performClick()

        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已作废", Color.Gray, Color.Black)
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已生效", Color.Lime, Color.Black)
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("变更", Color.Orange, Color.Black)
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("重复", Color.Red, Color.Black)

    End Sub

    Public Sub Aro5Iu21iKQ4lqMZ0(ByVal e As Foxtable.ControlEventArgs)

        ' Only Nothing triggers the cancel; an empty string passes.
        If e.Sender.Value Is Nothing Then
            ' 不允许活动单元格离开该单元格
            e.Cancel = True
        End If

    End Sub

    Public Sub A2faRm3djDdWhc5s0(ByVal e As Foxtable.ControlEventArgs)

        Dim table As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        Dim row As Foxtable.Row

        row = table.Current

        ' Moves the current row up by one place, to Position - 1, and then saves it to keep the
        ' new order.
        row.Move(table.Position - 1)
        row.Save()

    End Sub

    Public Sub AZgMrgejUvnT6eNh1(ByVal e As Foxtable.ControlEventArgs)

        ' Only the current employee row is saved before the form closes.
        Foxtable.OO_00oOO.Tables("基础档案_员工").Current.Save()
        e.Form.Close()
        Exit Sub

    End Sub

    Public Sub AMhjlx5Gfh9hxfMcM(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Controls("收件人工号").Value = ""
        e.Form.Controls("收件人姓名").Value = ""

    End Sub


End Module
