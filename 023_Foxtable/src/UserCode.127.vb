' Event handlers for several Foxtable forms: they filter, load and sort each form's bound tables,
' confirm pending mall orders one by one behind a progress window, import and export Excel files,
' split delivery addresses and run a closing countdown. Many handlers only click another control,
' so the real work sits in that control's handler. Tables are found by the form name plus
' "_Table1" or "_Table2". Option Compare Text makes every string = and <> test here
' case-insensitive.
Option Compare Text
Imports Foxtable
Imports System.IO
Imports C1.C1Excel
Imports Foxtable.Public
Public Partial Module UserCode

    Public Sub ABSVEUKRbzRmUo0uF(ByVal e As Foxtable.ControlEventArgs)
        ' Choosing the second entry (index 1) runs whatever button2 does; other entries do
        ' nothing.
        If e.Sender.SelectedIndex = 1 Then
            e.Form.Controls("button2").performClick
        End If

    End Sub

    Public Sub ABot8S3mbJ5ii1VDf(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table = Tables(e.Form.Name & "_Table1")
        Dim pb As Foxtable.WinForm.ProgressBar
        Dim num As Integer = 0
        Dim MaxValue As Integer = 20000
        Dim max As Integer = dt.Rows.Count
        Forms("进度条").Open(Integer.MaxValue, Integer.MaxValue)
        pb = Forms("进度条").Controls("ProgressBar1")
        ' Caps the bar at 20000 or the row count, whichever is smaller; with 50 rows the maximum
        ' is 50.
        pb.Maximum = Math.Min(MaxValue, max)
        pb.Minimum = 0
        pb.Value = 0
        For Each row As Row In dt.Rows
            ' Advances once per row up to its maximum, skipped rows included, so the bar follows rows
            ' scanned rather than orders confirmed.
            If pb.Value < pb.Maximum Then pb.Value += 1
            If row("receive_tag") <> "待处理" Then Continue For
            If row("订单状态") = "已退款" Then Continue For
            Dim dh As String = row("订单号")
            ' Because comparison is case-insensitive, order numbers starting with "t" are skipped
            ' too.
            If dh.Substring(0, 1) = "T" Then Continue For
            Functions.Execute("医易网确认商城收货", dh)
            ' Reloads the row from the database after the external confirmation, so the grid shows
            ' what that function changed.
            row.DataRow.Load()
            num = num + 1
            ' DoEvents lets the progress window repaint between calls; the 200 ms pause spaces out
            ' confirmations, so 100 orders take at least 20 seconds.
            Application.DoEvents()
            Threading.Thread.Sleep(200)
            ' Leaves the loop once the confirmed count passes MaxValue, before the title is
            ' updated.
            If num > MaxValue Then Exit For
            Forms("进度条").Text = "进度条|" & CStr(num)
        Next
        Forms("进度条").Close()
    End Sub


    Public Sub Ad8EhWrwTqJ68nlQS(ByVal e As Foxtable.FormEventArgs)
        ' Shows the value the opening code left in the shared variable.
        e.Form.Controls("idNum").text = Vars.var("窗口传递参数文本")
    End Sub

    Public Sub AG5SWaViBpSZbra2E(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text <> "" Then
            ' Doubling single quotes keeps a value such as a'b inside the LIKE literal; the same
            ' text is matched against both columns.
            Dim txt As String = Replace(e.Sender.Text & "", "'", "''")
            Tables(e.Form.Name & "_Table1").Filter = "thirdSalor like '%" & txt & "%' or endName like '%" & txt & "%' "
        Else
            ' "1=1" is true for every row, so an empty box shows the whole table.
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If
    End Sub

    Public Sub AIf2ZabteFsiQd42c(ByVal e As Foxtable.ControlMouseEventArgs)
        ' An empty context menu replaces the default one, and turning off shortcuts blocks the
        ' copy and paste keys as well.
        e.Sender.Basecontrol.ContextMenu = New ContextMenu()
        e.Sender.BaseControl.ShortcutsEnabled = False
    End Sub

    Public Sub AF08TgpoMkMDNViSi(ByVal e As Foxtable.FormEventArgs)
        ' Refreshes first, then sets captions on both tables, then sorts Table2 newest first.
        e.Form.Controls("刷新").PerformClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table2")
        Tables(e.Form.Name & "_Table2").Sort = "createTime desc"
    End Sub

    Public Sub Aojqyt6f3GmtGoldX(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub Au5miWdfGN2xIn3uN(ByVal e As Foxtable.ControlEventArgs)
        '点击下属姓名时在窗口中展示所选下属姓名的待审核明细

        Tables("销售模块_工作台_Table1").DataTable.LoadFilter = " 员工姓名='" & Replace(e.Form.Controls("下属姓名").value & "", "'", "''") & "'and  状态  ='待审' "

        Tables("销售模块_工作台_Table1").DataTable.Load()

        ' Button9 becomes usable only after a subordinate's rows have been loaded.
        e.Form.Controls("Button9").Enabled = True
    End Sub

    ''' <summary>
    ''' Splits the delivery address into province, city and district. With "@" the parts are taken
    ''' in order; missing ones leave their boxes as they were.
    ''' </summary>
    Public Sub AG2vs2qaH5WtYUwT2(ByVal e As Foxtable.ControlEventArgs)
        Dim address As String = e.Form.Controls("收件地址").text
        ' With "a@b" the province box gets a and the city box b; the district box keeps its old
        ' text.
        If address.Contains("@") Then
            Dim ads() As String = address.Split("@")
            e.Form.Controls("收件省").text = ads(0)
            If ads.Length > 1 Then e.Form.Controls("收件市").text = ads(1)
            If ads.Length > 2 Then e.Form.Controls("收件区").text = ads(2)
        Else
            ' Cuts at the first 省, the first 市 after it and the first 区 after that. For example, 广东省深圳市南山区 gives 广东, 深圳 and 南山.
            Dim p As Integer = address.IndexOf("省")
            ' When there is no 省, p is -1, so the search for 市 starts at position 0.
            Dim c As Integer = address.IndexOf("市", p + 1)
            Dim d As Integer = address.IndexOf("区", c + 1)
            If p >= 0 And c > p And d > c Then
                e.Form.Controls("收件省").text = address.Substring(0, p)
                e.Form.Controls("收件市").text = address.Substring(p + 1, c - p - 1)
                e.Form.Controls("收件区").text = address.Substring(c + 1, d - c - 1)
            Else
                ' Fallback for addresses without a province, e.g. 北京市朝阳区 gives city 北京 and
                ' district 朝阳; the province box is left unchanged.
                c = address.IndexOf("市")
                d = address.IndexOf("区", c + 1)
                If c >= 0 And d > c Then
                    e.Form.Controls("收件市").text = address.Substring(0, c)
                    e.Form.Controls("收件区").text = address.Substring(c + 1, d - c - 1)

                End If

            End If
        End If

    End Sub

    Public Sub A4ynuSTucqrrUj5I4(ByVal e As Foxtable.ControlEventArgs)
        ' The search handler reads its text from the 查询 control.
        e.Form.Controls("查询").PerformClick()
    End Sub

    Public Sub AhxZU3snfMCPsK8aM(ByVal e As Foxtable.ControlEventArgs)
        Dim q As String = Replace(e.Form.Controls("查询").text & "", "'", "''")
        ' A row shows if the search text appears in any of the seven columns.
        Tables("内勤模块_销售通讯录管理_table1").Filter = " 员工姓名  like '%" & q & "%' or  上级编号  like '%" & q & "%' or  上级姓名 Like '%" & q & "%' or 员工编号  like '%" & q & "%'  Or  公司邮箱 Like '%" & q & "%'  OR  部门分组 Like '%" & q & "%' OR  公司电话 Like '%" & q & "%' "
    End Sub

    Public Sub A7Dv1LhWRnm4g1zEV(ByVal e As Foxtable.ControlEventArgs)
        ' The load filter tests whether the identity column is null.
        DataTables("招聘人才库").LoadFilter = " [_identify] is null "
        DataTables("招聘人才库").Load()
        DataTables("人事系统_校招导入内部表").DeleteFor("  ")

        DataTables("人事系统_校招导入内部表").Load()

        Dim fdOpen As System.Windows.Forms.OpenFileDialog
        fdOpen = New System.Windows.Forms.OpenFileDialog
        fdOpen.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        '可以多选
        fdOpen.Multiselect = True
        Dim strfile As String
        '显示"打开文件"对话框
        If fdOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then


            ' Each chosen file's Sheet1 is appended to the same import table; a path containing
            ' ".xlsx" in any case is read as Excel 2007.
            For Each strfile In fdOpen.FileNames

                Dim mg As Merger = New Merger
                '输入要合并的外部数据表的路径和名称
                mg.SourcePath = strfile
                If strfile.ToLower().Contains(".xlsx") Then
                    mg.Format = "Excel2007"
                Else
                    mg.Format = "Excel"
                End If
                mg.SourceTableName = "Sheet1$"

                '设置要合并到的数据表的名称
                mg.DataTableName = "人事系统_校招导入内部表"

                '合并数据到数据表中
                mg.Merge()

            Next strfile
        End If

        ' The import window opens whether or not a file was picked.
        Forms("校招导入专用窗口").Open(Integer.MaxValue, Integer.MaxValue)


    End Sub

    Public Sub A1o3jmD3OI9JB3Dtg(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New System.Windows.Forms.SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog() = DialogResult.OK Then
            ' Only visible rows are written, with row numbers and cell styles, and the saved file
            ' is then opened with its associated program.
            Dim args As New SaveExcelFlags
            args.RowNumber = True
            args.CellStyle = True
            args.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "", args)
            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            p.Start()
        End If
    End Sub

    Public Sub Aupo2tcdOJUl5hzHX(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button12").performClick

    End Sub

    Public Sub AQL9TxmKSPTfFdH8w(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AhMR7lVOakmV81W1R(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("数据源").text = "示例医药集团"
    End Sub

    Public Sub AHz7XggZBdMFwAR37(ByVal e As Foxtable.FormEventArgs)
        ' A one-second tick drives the countdown handler below.
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 1000
    End Sub

    Public Sub AGvMuRyZJ7GmDr7Gj(ByVal e As Foxtable.FormEventArgs)
        ' Each tick shows the current value and then lowers it; starting from 3 the button reads
        ' 3, 2, 1, 0, and the project exits on the fourth tick.
        Dim djs_int As Integer = e.Form.Controls("倒计时").value
        e.Form.Controls("button1").text = "确认(" & djs_int & ")"
        If e.Form.Controls("倒计时").value <> 0 Then
            e.Form.Controls("倒计时").value = djs_int - 1
        Else
            Syscmd.Project.Exit()
        End If
    End Sub

    Public Sub A7GdO3i0rcjUIH94B(ByVal e As Foxtable.ControlEventArgs)
        ' strFilter starts as Nothing, which VB compares as "", so the first condition gets no
        ' leading And.
        Dim strFilter As String
        With e.Form.Controls("开始时间")
            If .Value IsNot Nothing Then
                If strFilter > "" Then strFilter += " And "
                ' Dates are compared as quoted text. With only a start date and region 华南 set, the
                ' result is " 录入日期 >= '…'  And  区域 = '华南'".
                strFilter += " 录入日期 >= '" & Replace(.Value & "", "'", "''") & "' "
            End If
        End With
        With e.Form.Controls("结束时间")
            If .Value IsNot Nothing Then
                If strFilter > "" Then strFilter += " And "
                strFilter += " 录入日期 <= '" & Replace(.Value & "", "'", "''") & "' "
            End If
        End With

        With e.Form.Controls("区域")
            If .Value IsNot Nothing Then
                If strFilter > "" Then strFilter += " And "
                strFilter += " 区域 = '" & Replace(.Value & "", "'", "''") & "'"
            End If
        End With

        With e.Form.Controls("城市")
            If .Value IsNot Nothing Then
                If strFilter > "" Then strFilter += " And "
                strFilter += " 城市 = '" & Replace(.Value & "", "'", "''") & "'"
            End If
        End With

        With e.Form.Controls("负责人姓名")
            If .Value IsNot Nothing Then
                If strFilter > "" Then strFilter += " And "
                strFilter += " 负责人姓名 = '" & Replace(.Value & "", "'", "''") & "'"
            End If
        End With

        With e.Form.Controls("协调专员")
            If .Value IsNot Nothing Then
                If strFilter > "" Then strFilter += " And "
                strFilter += " 录入人姓名 = '" & Replace(.Value & "", "'", "''") & "'"
            End If
        End With

        With e.Form.Controls("公司名称")
            If .Value IsNot Nothing Then
                If strFilter > "" Then strFilter += " And "
                ' The 公司名称 control filters the 劳动合同类型 column.
                strFilter += " 劳动合同类型 = '" & Replace(.Value & "", "'", "''") & "'"
            End If
        End With

        If strFilter = "" Then
            ' With no criteria, the load uses a condition on the identity column instead of an
            ' empty filter.
            strFilter = "_Identify is null"
        End If

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = strFilter
        Tables(e.Form.Name & "_Table1").DataTable.Load()

        ' The sort is applied after the load so the new rows show newest entry first.
        Tables(e.Form.Name & "_Table1").Sort = "录入日期 DESC"

    End Sub

    Public Sub AtfksMSorDEJjQfA7(ByVal e As Foxtable.ControlEventArgs)
        ' Leaves edit mode: the grid becomes read-only and every action button is re-enabled
        ' except the exit-edit button itself.
        Tables(e.Form.Name & "_Table1").AllowEdit = False
        e.Form.Controls("清除未归档数据").Enabled = True
        e.Form.Controls("导入数据").Enabled = True
        e.Form.Controls("导出数据").Enabled = True
        e.Form.Controls("归档").Enabled = True
        e.Form.Controls("撤销归档").Enabled = True
        e.Form.Controls("增加").Enabled = True
        e.Form.Controls("删除").Enabled = True
        e.Form.Controls("进入编辑模式").Enabled = True
        e.Form.Controls("退出编辑模式").Enabled = False
    End Sub

    Public Sub AZ0paPsHPgKX920zS(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("Button2").PerformClick
    End Sub

End Module
