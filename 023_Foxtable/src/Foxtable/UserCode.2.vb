' Event handlers for Foxtable forms. Most of them filter, sort, load or subtotal the grid named
' after the form plus "_Table1"; the rest open forms, validate and save an evaluation, or prepare
' an archive folder on an FTP server. The handlers keep no state of their own and work only
' through the global Tables, Forms, DataTables and Vars collections, so each table or form they
' name must already exist under that exact name. Wherever user text goes into a quoted filter
' literal, single quotes are doubled first.
Option Compare Text
Namespace Foxtable
Partial Public Module UserCode
    Public Sub AgVAodiHoTRiErS58(ByVal e As Foxtable.ControlEventArgs)
        ' An empty value resets the filter to the always-true "1=1". Otherwise the text is
        ' embedded with quotes doubled, so O'Neil becomes 'O''Neil' and the filter stays valid.
        If e.Sender.Value <> "" Then
            Tables(e.Form.Name & "_Table1").Filter = "logistics = '" & CStr(e.Sender.Value).Replace("'", "''") & "'"
        Else
            Tables(e.Form.Name & "_Table1").Filter = "1=1 "
        End If
    End Sub

    Public Sub AaKebgOFhqwiTLfEd(ByVal e As Foxtable.ControlEventArgs)
        Forms("流向_品名矫正").Open()
        Forms("流向_品名矫正").Show()

    End Sub
    Public Sub A9yvADe8kr4vZvY98(ByVal e As Foxtable.ControlEventArgs)
        ' Deletes the row at the grid's current position. When nothing is selected, Current is
        ' Nothing, so the handler warns and returns before touching DataRow.
        Dim Table As Table = Tables("物料管理子表")
        If Table.Current Is Nothing Then
            MsgBox("请先选择要删除的数据")
            Return
        End If
        Table.Current.DataRow.Delete()
    End Sub
    Public Sub AOVjRYyFDbUdZ32Nu(ByVal e As Foxtable.ControlEventArgs)
        ' Matches the typed text anywhere inside either the employee number or the employee name,
        ' because of the '%...%' wildcards on both sides.
        Dim name As String = e.Form.Controls("filter").Text
        If name = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else
            Dim table As Table = Tables(e.Form.Name & "_Table1")
            table.Filter = "员工编号 like '%" & name.Replace("'", "''") & "%' or 员工姓名 like '%" & name.Replace("'", "''") & "%'"
        End If
    End Sub

    Public Sub AavT1GmjMagVIi8J8(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("TextBox1").text = ""
    End Sub

    Public Sub AejTxDxGpv2pWF9gl(ByVal e As Foxtable.ControlEventArgs)
        ' Runs Button1's click handler, so this control behaves exactly like that button without
        ' copying its code.
        e.Form.Controls("Button1").PerformClick()
    End Sub

    Public Sub AfdZvX3ipsKfNND1Y(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "销量模块_畅皓销量申报_特殊费用管理", 1)
    End Sub

    Public Sub AZ49yrtKkulPqYSmv(ByVal e As Foxtable.ControlEventArgs)
        ' The y and m control values are converted to Integer. The range passed on runs from day 1
        ' to DaysInMonth, so month 2 of a leap year ends on day 29. The resulting working-day
        ' count d then bounds the filter below.
        Dim year As Integer = e.Form.Controls("y").value
        Dim month As Integer = e.Form.Controls("m").value
        Dim d As Integer = Functions.Execute("工作日天数计算", New DateTime(year, month, 1), New DateTime(year, month, DateTime.DaysInMonth(year, month)))
        ' Keeps rows whose pay days fall below the month's working days. Rows holding exactly
        ' 20.83 are left out even when that value is below d.
        Tables(e.Form.Name & "_Table1").Filter = "计薪天数 < " & d & " and 计薪天数 <> 20.83"
    End Sub

    Public Sub Agrq27XJhEgiGq3dj(ByVal e As Foxtable.FormEventArgs)
        Dim table As Table = Tables(e.Form.Name & "_Table1")
        ' Shows updateTime down to the second in the grid.
        table.DataTable.DataCols("updateTime").SetDateTimeFormat(DateTimeFormatEnum.yyyyMMddHHmmss)
    End Sub

    Public Sub A3W5nvhlq6brTZ67S(ByVal e As Foxtable.ControlEventArgs)
        ' All six rating boxes must be non-empty before anything is written. The first box is
        ' tested in this If, and the rest leave with Exit Sub, so only the first missing field is
        ' reported.
        If e.Form.Controls("积极性1").text = "" Then
            MessageBox.Show("尚未填写工作积极性")
        Else
            If e.Form.Controls("学习能力1").text = "" Then
                MessageBox.Show("尚未填写学习能力")
                Exit Sub
            End If
            If e.Form.Controls("沟通能力1").text = "" Then
                MessageBox.Show("尚未填写沟通能力")
                Exit Sub
            End If
            If e.Form.Controls("执行力1").text = "" Then
                MessageBox.Show("尚未填写执行力")
                Exit Sub
            End If
            If e.Form.Controls("并发能力1").text = "" Then
                MessageBox.Show("尚未填写并发能力")
                Exit Sub
            End If
            If e.Form.Controls("特殊关注1").text = "" Then
                MessageBox.Show("尚未填写特殊关注")
                Exit Sub
            End If

            ' Copies the six texts into the current row of Table2 and saves it. Then a status
            ' column of Table1 is set to 4; that column's name is the stage variable plus "状态", so
            ' a stage value X targets column "X状态".
            Tables("MK006_新员工胜任度评估_Table2").Current("积极性1") = e.Form.Controls("积极性1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("学习能力1") = e.Form.Controls("学习能力1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("沟通能力1") = e.Form.Controls("沟通能力1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("执行力1") = e.Form.Controls("执行力1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("并发能力1") = e.Form.Controls("并发能力1").text
            Tables("MK006_新员工胜任度评估_Table2").Current("特殊关注1") = e.Form.Controls("特殊关注1").text
            Tables("MK006_新员工胜任度评估_Table2").Current.Save()
            Tables("MK006_新员工胜任度评估_Table1").Current.Item(Vars.Var("MK006_阶段") & "状态") = 4
            Tables("MK006_新员工胜任度评估_Table1").Current.Save()

            MessageBox.Show("提交成功")

            ' The form closes only after both saves above have run.
            e.Form.Close()
        End If

    End Sub

    Public Sub AWsCQEuK6L43yfURO(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AA7mlCnyPQEAfYOL1(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables(e.Form.Name & "_Table1")
        ' Ticks every row in the table's Rows collection.
        For Each row As Row In table.Rows
            row.Checked = True
        Next
    End Sub
    '关闭按钮
    Public Sub ASGxOCjAGAQZCXFSJ(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub At0OWIQXLA8EmjcyA(ByVal e As Foxtable.ControlEventArgs)
        ' Appends a blank row to the customer editing grid.
        Tables("商务模块_客户管理_编辑客户_Table1").AddNew()
    End Sub

    Public Sub AYj6baOwOIkUrwMCw(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else
            ' Works like the employee filter above but uses the staffId and staffName columns.
            ' Quotes in the typed text are doubled in both places.
            Tables(e.Form.Name & "_Table1").Filter = "staffId like '%" & e.Sender.Text.Replace("'", "''") & "%' or staffName like '%" & e.Sender.Text.Replace("'", "''") & "%' "
        End If
    End Sub

    Public Sub ADgtlZ9OHdVIwim8W(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("numericcombobox1").value = "123"
    End Sub

    Public Sub A3blEgV4J3HK0X3vd(ByVal e As Foxtable.ControlEventArgs)
        Dim ftp As New FTPClient
        ftp.Host = "192.168.2.9"
        ftp.Account = "archive_user"
        ftp.Password = "<FTP_PASSWORD>"
        ftp.Port = 21
        ftp.RenameEnabled = False

        ' Each path extends the previous one by one field of the current archive record: category,
        ' then the first, second and third class names, then the file name. dir_five is therefore
        ' the full folder chain.
        Dim dir_one As String = "\档案室\" & Tables("档案模块_常规档案").Current("类名")                                                                                                                         '一级目录
        Dim dir_two As String = "\档案室\" & Tables("档案模块_常规档案").Current("类名") & "\" & Tables("档案模块_常规档案").Current("一类名称")                                                                                 '二级目录
        Dim dir_three As String = "\档案室\" & Tables("档案模块_常规档案").Current("类名") & "\" & Tables("档案模块_常规档案").Current("一类名称") & "\" & Tables("档案模块_常规档案").Current("二类名称")                         '三级目录
        Dim dir_four As String = "\档案室\" & Tables("档案模块_常规档案").Current("类名") & "\" & Tables("档案模块_常规档案").Current("一类名称") & "\" & Tables("档案模块_常规档案").Current("二类名称") & "\" & Tables("档案模块_常规档案").Current("三类名称")          '四级目录
        Dim dir_five As String = "\档案室\" & Tables("档案模块_常规档案").Current("类名") & "\" & Tables("档案模块_常规档案").Current("一类名称") & "\" & Tables("档案模块_常规档案").Current("二类名称") & "\" & Tables("档案模块_常规档案").Current("三类名称") & "\" & Tables("档案模块_常规档案").Current("文件名称")           '五级目录
        ' The deepest path is stored in 电子文件 and saved before any folder is created on the server.
        Tables("档案模块_常规档案").Current("电子文件") = dir_five
        Tables("档案模块_常规档案").Current.Save()
        '创建不存在的目录
        If Not ftp.DirExists(dir_one) Then
            ftp.MakeDir(dir_one)
        End If
        If Not ftp.DirExists(dir_two) Then
            ftp.MakeDir(dir_two)
        End If
        If Not ftp.DirExists(dir_three) Then
            ftp.MakeDir(dir_three)
        End If
        If Not ftp.DirExists(dir_four) Then
            ftp.MakeDir(dir_four)
        End If
        If Not ftp.DirExists(dir_five) Then
            ftp.MakeDir(dir_five)
        End If

        ' RootDir gets forward slashes, so for example \档案室\A\B becomes /档案室/A/B. The file manager
        ' then opens rooted at the record's own folder.
        ftp.RootDir = dir_five.Replace("\", "/")
        ftp.OpenManager()
    End Sub

    Public Sub AhzDRbJ8XDk32KE9E(ByVal e As Foxtable.FormEventArgs)
        ' When this form event fires, it runs button3's click handler.
        e.Form.Controls("button3").performClick()
    End Sub

    Public Sub ASfLkxENmxjemm2VB(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables(e.Form.Name & "_Table1")
        ' Existing groups are cleared first so that repeated clicks do not stack duplicate
        ' subtotal levels. Groups are then added from the finest key, secondSalor, to the
        ' coarsest, province.
        table.SubtotalGroups.Clear()
        table.GroupAboveData = True
        table.TreeVisible = True
        table.SpillNode = True
        Dim group As SubtotalGroup = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        group.GroupOn = "secondSalor"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        ' {0} is replaced by each group's key value, so a city group reads "<city> 小计".
        group.Caption = "{0} 小计"
        table.SubtotalGroups.Add(group)
        group = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        group.GroupOn = "firstSalor"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        group.Caption = "{0} 小计"
        table.SubtotalGroups.Add(group)
        group = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        group.GroupOn = "city"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        group.Caption = "{0} 小计"
        table.SubtotalGroups.Add(group)
        group = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        group.GroupOn = "province"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        group.Caption = "{0} 小计"
        table.SubtotalGroups.Add(group)
        group = New SubtotalGroup()
        group.Aggregate = AggregateEnum.Sum
        ' "*" groups every row into one grand-total line captioned 总计, summing the same eight
        ' columns.
        group.GroupOn = "*"
        group.TotalOn = "cd1Num,cd2Num,cd3Num,cd4Num,cd5Num,moneyTotal,backMoneyTotal,moneyTotalFinal"
        group.Caption = "总计"
        table.SubtotalGroups.Add(group)
        ' The sort keys match the grouping order, province down to secondSalor, so rows that share
        ' a key sit next to each other before Subtotal runs.
        table.Sort = "province,city,firstSalor,secondSalor,moneyTotal asc"
        table.Subtotal(True)
        e.Form.Controls("label4").visible = True
    End Sub

    Public Sub AtpVG0ri56QRTFVNT(ByVal e As Foxtable.ControlEventArgs)
        ' Reloads from the data source only the rows whose _Identify is not null.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub Akot1jsdI0Dp73rS4(ByVal e As Foxtable.FormEventArgs)
        ' The shared variable must hold "year|drugType", such as "N|T". Index 1 of the split
        ' requires at least one "|" in the text.
        Dim str As String = Vars.Var("窗口传递参数文本")
        e.Form.Controls("planYear").value = str.Split("|")(0)
        e.Form.Controls("drugType").text = str.Split("|")(1)
        Dim planyear As Integer = e.Form.Controls("planYear").value
        Dim drugtype As String = e.Form.Controls("drugType").text
        ' planYear is compared as a quoted string. drugType has its quotes doubled before it goes
        ' into the literal.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "planYear = '" & planyear & "' and drugType = '" & drugtype.Replace("'", "''") & "'"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Dim olds() As String = {"planYear", "province", "formerTotalPlanSales", "formerTotalActualSales", "planTotalSales"}
        Dim news() As String = {"制订年", "省份", "上年计划汇总", "上年预估实际", "今年计划汇总"}
        ' olds and news are parallel arrays: the column at each index gets the caption at the same
        ' index, so both arrays must stay the same length and in matching order.
        For index As Integer = 0 To olds.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(olds(index)).Caption = news(index)
        Next
        ' The header is rebuilt after the captions change, and the two growth columns are then
        ' shown as percentages with two decimals.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
        Tables(e.Form.Name & "_Table1").DataTable.DataCols("同比计划增长").SetFormat("0.00%")
        Tables(e.Form.Name & "_Table1").DataTable.DataCols("同比预估增长").SetFormat("0.00%")
    End Sub

    Public Sub AQuJPIa2jdjtUQBSO(ByVal e As Foxtable.ControlEventArgs)
        ' Loads the flow-rule table only if it is not already in memory, then shows the rule form,
        ' which relies on that table.
        If Not DataTables.Contains("内部表_内勤计算_一级流向") Then
            DataTables.Load("内部表_内勤计算_一级流向")
        End If
        Forms("商务模块_流向管理_一级到二级流向规则").Show()
    End Sub

    Public Sub ABWR38PoJijszyxjU(ByVal e As Foxtable.ControlEventArgs)
        If Not DataTables.Contains("招聘培训_岗位名称") Then
            DataTables.Load("招聘培训_岗位名称")
        End If
    End Sub

    Public Sub A0yuqandnAKekiLNd(ByVal e As Foxtable.ControlEventArgs)
        ' Caps the entered value at 52. Values above 52 are overwritten, and there is no lower
        ' bound.
        Dim value As Integer = e.Sender.value
        If value > 52 Then
            e.Sender.value = 52
        End If
    End Sub

    Public Sub AVEv47dETYNdHwQHv(ByVal e As Foxtable.ControlEventArgs)
        Dim year As Integer = e.Form.Controls("年度").value
        Dim month As Integer = e.Form.Controls("月份").value
        ' Shows one attribution year and month. Rows are sorted newest period first, then by
        ' employee number and start date ascending.
        Tables(e.Form.Name & "_Table1").Filter = "归属年 = " & year & " and 归属月 = " & month
        Tables(e.Form.Name & "_Table1").Sort = "归属年 desc,归属月 desc,员工编号 asc,开始日期 asc"
    End Sub
End Module
End Namespace
