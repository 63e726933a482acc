' Event handlers for Foxtable forms that sync a web editor with a text box, filter, load and
' export each form's table, build a department tree, and hand values to other forms through the
' shared Vars store. Most handlers find their grid by joining the form's name with "_Table1", so
' the form and table names must match. Several handlers only click another button on the same form
' and rely on that button's own code.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode


    ''' <summary>
    ''' Copies the stashed text into the editor frame once, while the 编辑器校验 flag is 0, then on every
    ''' call copies the frame's HTML back into 内容暂存. The write must come first, or the empty editor
    ''' would overwrite the stash. The frame-count check keeps Frames(0) from being read before the
    ''' editor page has loaded.
    ''' </summary>
    Public Sub AIyVaLx2SrIo4Noru(ByVal e As Foxtable.FormEventArgs) '编辑器窗口切换时，同步数据至暂存区
        If e.Form.ExistControl("WebBrowser1") Then
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                If Vars!编辑器校验 = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("内容暂存").text
                    Vars!编辑器校验 = 1
                End If
                e.Form.Controls("内容暂存").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a four-line tooltip while the pointer is over the control; AoEoyrk4VdQagxXyz hides it
    ''' again.
    ''' </summary>
    Public Sub AJlCsokCqtMwK4PcD(ByVal e As Foxtable.ControlEventArgs)
        Dim s As String
        s = "是否前任或下任主任或学组带头人"
        s = s + vbCrLf + "与哪些同事上下级关系特别好或不好"
        s = s + vbCrLf + "与哪些科室外或院外同行关系特别好或者不好"
        s = s + vbCrLf + "有哪些同学同乡亲戚在任重要岗位或重要市场"
        e.Sender.ShowToolTip(s)
    End Sub

    Public Sub AoEoyrk4VdQagxXyz(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Public Sub AJDgfePKPqfrOi5pH(ByVal e As Foxtable.ControlEventArgs) '快递选择商务收件人
        ' Writes every form field into the grid's current row, saves it and closes the form, so
        ' the grid must have a current row when this runs.
        Tables("基础工具快递选择商务收件人_Table1").Current("区域") = e.Form.Controls("区域").text
        Tables("基础工具快递选择商务收件人_Table1").Current("单位名称") = e.Form.Controls("单位名称").text
        Tables("基础工具快递选择商务收件人_Table1").Current("联系人") = e.Form.Controls("联系人").text
        Tables("基础工具快递选择商务收件人_Table1").Current("联系电话") = e.Form.Controls("联系电话").text
        Tables("基础工具快递选择商务收件人_Table1").Current("手机") = e.Form.Controls("手机").text
        Tables("基础工具快递选择商务收件人_Table1").Current("地址") = e.Form.Controls("地址").text
        Tables("基础工具快递选择商务收件人_Table1").Current("备注") = e.Form.Controls("备注").text
        Tables("基础工具快递选择商务收件人_Table1").Current.Save()
        e.Form.Close()
    End Sub

    Public Sub A5acFIj9cEQ3RlUZS(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("查询").PerformClick() '快速查询
    End Sub

    Public Sub ACG5KzwlxsraGeSTY(ByVal e As Foxtable.ControlEventArgs)
        Tables("管理模块_市场安排总览_table1").DataTable.LoadFilter = ""
        Tables("管理模块_市场安排总览_table1").DataTable.Load()
    End Sub

    Public Sub ANEQw4lqvm5M29G30(ByVal e As Foxtable.FormEventArgs) '当前在职
        ' Loads only rows whose 雇佣状态 is 在职 from the data source, not just the rows already in
        ' memory.
        Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = "雇佣状态 = '在职'"
        Tables(e.Form.Name + "_Table1").DataTable.Load()
    End Sub

    ''' <summary>
    ''' Nothing happens unless the user confirms the save dialog. Only visible rows are written,
    ''' with row numbers and cell styles, and the file is then opened with Process.
    ''' </summary>
    Public Sub AgjeBuEhyuqtwtGs2(ByVal e As Foxtable.ControlEventArgs)
        Dim dlgSaveFile As New SaveFileDialog
        dlgSaveFile.Filter = "Excel文件|*.xls"
        If dlgSaveFile.ShowDialog = DialogResult.OK Then
            Dim Flag As New SaveExcelFlags
            Flag.RowNumber = True
            Flag.CellStyle = True
            Flag.VisibleOnly = True
            Tables(e.Form.Name + "_Table1").SaveExcel(dlgSaveFile.FileName, "Sheet1", Flag)
            Dim p As New Foxtable.Process
            p.File = dlgSaveFile.FileName
            p.Start()
        End If
    End Sub

    Public Sub ADWK3ZSHO6x7FR06h(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("筛选").performClick()
    End Sub

    Public Sub AF1dNLVze1CiHCfWJ(ByVal e As Foxtable.ControlEventArgs)
        Dim tbThis As Table = Tables(e.Form.Name + "_Table1")
        ' Fills the drop-down with the company values of the loaded table, so values that were
        ' never loaded do not appear.
        e.Sender.combolist = tbThis.DataTable.GetComboListString("company")
    End Sub

    Public Sub A0SjwnHzDxJlrcH7Y(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the calling form and two "|"-joined field lists through Vars. Both lists hold two
        ' names in the same order.
        Vars!通用模块_传递窗口名称 = e.Form.Name
        Vars!通用模块_传递数据来源字段 = "员工姓名" + "|" + "员工编号"
        Vars!通用模块_传递控件接收字段 = "sFirstDutyName" + "|" + "sFirstDutyStaffId"
        Forms("通用模块_人员信息_快速查询").Show()
    End Sub

    Public Sub Az6s7WaZ48jI4SCxz(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AJ5c3Ufb0RnChTBSS(ByVal e As Foxtable.FormEventArgs)
        ' Runs the header function on the grid, then clicks button1 so the form starts with that
        ' button's result.
        Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")
        e.Form.Controls("button1").performclick()
    End Sub

    Public Sub ACU18jJOnIGNKUoQH(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub A8sQgg69uSH4wSxbj(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("连接精武门最高数据源")
        Forms("薪资模块_社保基础数据管理").Show()
    End Sub

    Public Sub AYlQGdVRza2W85DdK(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Empty text sets the filter to "1=1", so every row shows again.
    ''' </summary>
    Public Sub AO2PNKzIN1PV1waUL(ByVal e As Foxtable.ControlEventArgs) '集成查询
        If e.Sender.Text = "" Then
            Tables(e.Form.Name + "_Table1").Filter = "1=1"
        Else
            ' Doubles single quotes so typed text stays inside the filter's string literal; for
            ' example, O'Neil becomes O''Neil.
            Dim Txt As String = Replace(e.Sender.Text, "'", "''")
            Tables(e.Form.Name + "_Table1").Filter = "staffId like '%" & Txt & "%' or staffName like '%" & Txt & "%' or companyName like '%" & Txt & "%' or familyPerson like '%" & Txt & "%' or no like '%" & Txt & "%' "
        End If
    End Sub

    Public Sub AhqH4caX7PpNjWmeC(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table
        ' The sender's caption picks the mode. 新增 prepares a blank order: today's date, type 线下订单,
        ' an editable grid, the mn1 context menu, button3 enabled and button5 hidden. Any other
        ' caption only disables button1.
        If e.Sender.text = "新增" Then
            e.Form.Controls("orderCreateTime").value = Now.Date
            e.Form.Controls("orderType").text = "线下订单"
            tb = Tables(e.Form.Name + "_Table1")
            tb.AllowEdit = True
            e.Form.Controls("button6").performClick()
            e.Form.Controls("Table1").ContextStrip = e.Form.Strips("mn1")
            e.Form.Controls("button3").Enabled = True
            e.Form.Controls("button5").Visible = False
            e.Form.Controls("orderId").ReadOnly = CType(2, Foxtable.BooleanEnum)
        Else
            e.Form.Controls("button1").Enabled = False
        End If
    End Sub

    Public Sub AtwNDiuFuZ4sSRQxz(ByVal e As Foxtable.TopicLinkEventArgs)
        ' Uses the clicked link's Name as the template detail id.
        e.Form.Controls("templeteDetailId").value = e.Link.Name
    End Sub

    Public Sub ACkekvbltpbg00eR3(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table = Tables(e.Form.Name + "_Table1")
        ' Ticks every row the table holds, so the result depends on the current filter.
        For Each row As Row In tb.Rows
            row.Checked = True
        Next
    End Sub

    Public Sub AZGtJ1iSfT64mT3kd(ByVal e As Foxtable.FormEventArgs)
        Dim tv As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim tbThis As Foxtable.DataTable = DataTables("基础档案_组织架构")
        ' Redraw stays off while the tree is rebuilt, which avoids flicker; ResumeRedraw at the
        ' end turns it back on.
        tv.StopRedraw()
        tv.Nodes.Clear()
        For Each dr As Foxtable.DataRow In tbThis.Select(, "部门代码")
            If Not dr.IsNull("部门代码") Then
                ' Only two-character codes become top-level nodes. For code "03", name A and
                ' leader B the label is "03 A(B)". The sort by 部门代码 keeps the nodes in code order.
                If dr("部门代码").Length = 2 Then
                    Dim n As Foxtable.WinForm.TreeNode
                    If dr("负责人") > "" Then

                        n = tv.Nodes.Add(dr("部门代码"), dr("部门代码").Substring(dr("部门代码").length - 2, 2) & " " & dr("部门名称") & "(" & dr("负责人") & ")")
                    Else
                        n = tv.Nodes.Add(dr("部门代码"), dr("部门代码").Substring(dr("部门代码").length - 2, 2) & " " & dr("部门名称"))

                    End If

                    ' Deeper levels are added under n by the 组织架构目录树 function from the same table.
                    Functions.Execute("组织架构目录树", n, tbThis)
                End If

            End If
        Next

        tv.ResumeRedraw()
        ' Needs at least one two-character department code, otherwise Nodes(0) does not exist.
        tv.Nodes(0).Expand()
    End Sub

    Public Sub AE8qfHxhsKQZBH3Lv(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name + "_table1").DataTable.LoadFilter = "1=1"
        Tables(e.Form.Name + "_table1").DataTable.Load()

    End Sub

    Public Sub AAXqZzTFud6bgWLVd(ByVal e As Foxtable.ControlEventArgs)
        Dim Txt As String = Replace(e.Sender.text, "'", "''")
        Dim s As String
        Dim Fields() As String = {"staffName", "staffId"}
        For Each f As String In Fields
            ' For the text x this builds " or staffName like '%x%' or staffId like '%x%'".
            s = s & " or " & f & " like '%" & Txt & "%'"
        Next
        ' The trims remove the leading spaces and the "o" and "r" of the first " or ". The closing
        ' quote stops the trims at the end, so the filter keeps only the two conditions.
        s = s.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name + "_Table1").Filter = s
    End Sub

    Public Sub AZLjLtDZvI9Th15IL(ByVal e As Foxtable.ControlEventArgs)
        Dim dlgSaveFile As New SaveFileDialog
        dlgSaveFile.Filter = "Excel文件|*.xls"
        If dlgSaveFile.ShowDialog = DialogResult.OK Then
            Dim Flag As New SaveExcelFlags
            Flag.RowNumber = True
            Flag.CellStyle = True
            Flag.VisibleOnly = True
            Tables(e.Form.Name + "_Table1").SaveExcel(dlgSaveFile.FileName, "Sheet1", Flag)
            Dim p As New Foxtable.Process
            p.File = dlgSaveFile.FileName
            p.Start()
        End If
    End Sub

    Public Sub Af94JrG7UHvOIupqM(ByVal e As Foxtable.ControlEventArgs)
        ' Clears the passed master-data number before closing, so the next form does not pick up a
        ' stale value.
        Vars("通用模块_传递主数据编号") = ""
        e.Form.Close()

    End Sub

    Public Sub ADHddjY3QWXK8op9A(ByVal e As Foxtable.ControlEventArgs)
        ' Works like the 集成查询 handler above but does not search the no column.
        If e.Sender.Text = "" Then
            Tables(e.Form.Name + "_Table1").Filter = "1=1"
        Else
            Dim Txt As String = Replace(e.Sender.Text, "'", "''")
            Tables(e.Form.Name + "_Table1").Filter = "staffId like '%" & Txt & "%' or staffName like '%" & Txt & "%' or companyName like '%" & Txt & "%' or familyPerson like '%" & Txt & "%' "
        End If
    End Sub

End Module
