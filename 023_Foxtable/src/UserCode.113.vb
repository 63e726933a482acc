' Form and control event handlers for a Foxtable project, mostly acting on a table named after the
' form plus "_Table1". They set column captions and widths, load and filter rows, switch controls
' between view and edit states, build grouped counts with subtotals, export to Excel, and send an
' authorised JSON request. Handlers share state through Vars entries and through text controls
' that other code reads later. Several handlers only click another button, so what they do depends
' on that button's handler.
Option Compare Text

Imports Foxtable
Imports Newtonsoft.Json.Linq

Partial Public Module UserCode

    ''' <summary>
    ''' Captions are matched to fields by index, so both arrays must keep the same length and order:
    ''' if names is shorter the loop fails, and if an entry is out of order the column gets the
    ''' wrong caption.
    ''' </summary>
    Sub AELaMlwhuW54jWQfP(ByVal e As Foxtable.FormEventArgs)
        '更改列名
        Dim fields As String() = {
                "province",
                "backType",
                "matchType",
                "firstSalor",
                "secondSalor",
                "thirdSalor",
                "way",
                "timeType",
                "drugType",
                "back1",
                "back2",
                "back3",
                "back4",
                "back5",
                "startTime",
                "endTime",
                "remark",
                "cCusCode",
                "createTime"
        }
        Dim names As String() = {
                "省份",
                "返利类型",
                "匹配类型",
                "一级分销",
                "二级分销",
                "三级分销",
                "方式",
                "时间类型",
                "药品类型",
                "返利_1号",
                "返利_2号",
                "返利_3号",
                "返利_4号",
                "返利_5号",
                "开始日期",
                "结束日期",
                "备注",
                "客户编号",
                "创建日期"
        }
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        For i As Integer = 0 To fields.Length - 1
            t.Cols(fields(i)).Caption = names(i)
        Next
        ' The header is rebuilt after every caption is set, so the grid shows the new captions.
        t.DataTable.BuildHeader()

        ' The string alternates column name and width, each followed by "|"; it sets which columns
        ' are visible and how wide they are.
        t.SetColVisibleWidth("province|62|backType|81|matchType|87|firstSalor|250|secondSalor|250|thirdSalor|250|way|44|" &
                             "timeType|60|drugType|70|back1|60|back2|60|back3|60|back4|60|back5|60|startTime|70|endTime|70|" &
                             "remark|333|cCusCode|70|createTime|70|")
        ' LoadFilter is set before Load, so only rows with beDel = 0 are fetched. Filter on the
        ' next lines then narrows the loaded rows to the two statuses.
        t.DataTable.LoadFilter = "beDel = 0"
        t.DataTable.Load()
        t.Filter = "status = '生效中' or status = '待审核'"
        ' The status control is set to show the same two statuses that the filter above applies.
        e.Form.Controls("status").value = "待审核,生效中"
        t.AutoSizeRows()

        ' These are named styles (back colour, fore colour) registered on the DataTable so that
        ' rows can be drawn with them by name.
        t.DataTable.AddUserStyle("到期", Color.Red, Color.Black)
        t.DataTable.AddUserStyle("已停止", Color.Red, Color.White)


        t.DataTable.AddUserStyle("待审核", Color.Cyan, Color.Black)
        t.DataTable.AddUserStyle("畅皓", Color.Orange, Color.Black)
        t.DataTable.AddUserStyle("其他产品", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("不明显", Color.White, Color.LightGray)
        t.DataTable.AddUserStyle("花粉", Color.Cyan, Color.Black)

    End Sub

    Sub AZm3qM4edgW1pG6Xb(ByVal e As Foxtable.ControlEventArgs)
        ' Writes the text box into the current row of the fixed table and saves that row before
        ' the dialog closes, so a current row must exist.
        Tables("管理模块_全国市场人员管理_Table4").Current("市场备注") = e.Form.Controls("TextBox1").text
        Tables("管理模块_全国市场人员管理_Table4").Current.Save()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Keeps an embedded editor frame and the text control "中介" in step. While Vars("编辑器校验") is 0,
    ''' the stored HTML is pushed into the frame once and the flag is set to 1. From then on, each
    ''' call only copies the frame's HTML back into the text control. The frame-count check waits
    ''' until the frame document exists.
    ''' </summary>
    Sub AmuqWnhp0dAmVBags(ByVal e As Foxtable.FormEventArgs)
        If e.Form.ExistControl("WebBrowser1") Then
            If (e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0) Then
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("中介").text
                    Vars("编辑器校验") = 1
                End If
                e.Form.Controls("中介").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub

    Sub AxCKjiBzRZwFdWEJh(ByVal e As Foxtable.ControlEventArgs)
        ' An empty keyword sets a blank filter, which shows every row.
        If e.Form.Controls("TextBox1").text = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "  "
        Else
            ' Single quotes are doubled so the keyword fits inside the like literal. For example,
            ' O'Neil becomes '%O''Neil%', and the filter matches province, city or coordinator.
            Dim keyword As String = CStr(e.Form.Controls("TextBox1").text).Replace("'", "''")
            Tables(e.Form.Name & "_Table1").Filter = "  省份 like '%" & keyword & "%' or  城市  like '%" _
            & keyword & "%'    or  协调人员  like '%" & keyword & "%'       "
        End If
    End Sub

    Sub AtchPZDO7pV1M9Aep(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Shows the current row as white on black in both tables and switches both tables to list
    ''' mode.
    ''' </summary>
    Sub A3xYBTzxiot9ncdFm(ByVal e As Foxtable.FormEventArgs)
        Tables("内勤模块_进出存管理_table2").DataTable.SysStyles("CurrentRow").BackColor = Color.Black
        Tables("内勤模块_进出存管理_table2").DataTable.SysStyles("CurrentRow").ForeColor = Color.White
        Tables("内勤模块_进出存管理_table2").ListMode = True

        Tables("内勤模块_进出存管理_table1").DataTable.SysStyles("CurrentRow").BackColor = Color.Black
        Tables("内勤模块_进出存管理_table1").DataTable.SysStyles("CurrentRow").ForeColor = Color.White
        Tables("内勤模块_进出存管理_table1").ListMode = True
    End Sub

    ''' <summary>
    ''' Switches the form to edit mode by enabling each listed input. Button3 is disabled and
    ''' Button1 enabled so only one of the two actions is available. Every name must exist as a
    ''' control or the lookup fails.
    ''' </summary>
    Sub ABxuxo5oq3jb5Py4r(ByVal e As Foxtable.ControlEventArgs)
        Dim lable As String() = {"二级分销", "库存_畅迪1号", "库存_畅迪2号", "库存_畅迪3号", "库存_畅迪4号", "库存_畅迪5号", "年",
                "配送商业", "三级分销", "省", "市", "医院代码", "月", "终端医院名称", "审核人", "审核人工号", "审核日期", "录入人工号",
                "录入人姓名", "录入日期"}
        For Each lbe As String In lable
            e.Form.Controls(lbe).Enabled = True
        Next
        e.Form.Controls("Button3").Enabled = False
        e.Form.Controls("Button1").Enabled = True
    End Sub

    Sub At24798ThY4a5Wqwq(ByVal e As Foxtable.ControlEventArgs)
        Dim sqlstr, sql, str3 As String
        Dim stg5 As SubtotalGroup

        sqlstr = e.Form.Controls("sqlBasic").text

        ' The text in sqlBasic must be a query with no where clause whose main table has the alias
        ' a. In month 3, the added clause reads a.belongedMonth = 3, plus the current year and the
        ' two company names.
        sql = sqlstr & " where a.belongedYear =" & Now.Year & " and a.belongedMonth = " & Now.Month & " and (a.belongedCompany = '示例公司甲' or a.belongedCompany = '示例公司乙') "

        ' Wraps that query as a subquery and counts rows for each department category and age
        ' bucket.
        str3 = "select f.部门大类,f.年龄统计,count(*) as 人数 from (" & sql & ") f group by f.部门大类,f.年龄统计"

        Tables(e.Form.Name & "_table1").Fill(str3, "精武门最高数据源", True)
        Tables(e.Form.Name & "_table1").Sort = "部门大类"
        Dim stg As String = "部门大类|60|年龄统计|80|人数|40|"

        Tables(e.Form.Name & "_table1").SetColVisibleWidth(stg)


        ' Merges adjacent cells that hold the same department category; MergeSort keeps equal
        ' values next to each other so they can merge.
        With Tables(e.Form.Name & "_table1")
            .MergeMode = MergeModeEnum.Free
            .MergeCols.Clear()
            .MergeCols.Add("部门大类")
            .MergeSort = "部门大类"
            .AllowMerge = True
        End With
        ' Subtotals go to a table fixed by name, not one derived from the form. Each department
        ' category gets a sum of 人数 with a caption like "X 小计". GroupAboveData = False places each
        ' total below its group.
        With Tables("薪资模块_统计_Table1")
            .SubtotalGroups.Clear()
            .GroupAboveData = False
            .TreeVisible = True
            .SpillNode = True
            stg5 = New SubtotalGroup
            stg5.Aggregate = AggregateEnum.Sum
            stg5.GroupOn = "部门大类"
            stg5.TotalOn = "人数"
            stg5.Caption = "{0} 小计"
            .SubtotalGroups.Add(stg5)
            .Subtotal()
        End With
    End Sub

    Sub AEhiQQBIvq9y4qAWD(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xlsx"
        If sfd.ShowDialog = DialogResult.OK Then
            ' Copies the import template from the project's Attachments folder to the chosen path,
            ' overwriting any existing file, then opens it with the system's default program.
            FileSys.CopyFile(ProjectPath & "Attachments\流向明细导入模板.xlsx", sfd.FileName, True)

            ' 启动系统程序打开该Excel文件
            Dim pro As New Process
            pro.File = sfd.FileName
            pro.Start()
        End If
    End Sub

    Sub ANTJKbtGAYIPQAHtV(ByVal e As Foxtable.ControlEventArgs)
        ' Once the overall progress reads 确认完成, editing is blocked and the transfer form is not
        ' opened.
        If e.Form.Controls("整体进度").text = "确认完成" Then
            MsgBox("已最终完成,无法修改")
        Else
            Forms("销量计划数_移入市场").Show()
        End If
    End Sub

    Sub Aedcfq6P5sTAHgZG4(ByVal e As Foxtable.FormEventArgs)
        DataTables(e.Form.Name & "_Table1").AddUserStyle("结束月不同开始月", Color.Red, Color.Black)
        DataTables(e.Form.Name & "_Table1").AddUserStyle("已确认", Color.Lime, Color.Black)
        DataTables(e.Form.Name & "_Table1").AddUserStyle("已删除", Color.Gray, Color.Black)
        ' The styles are registered before button10 is clicked, so they already exist when that
        ' button's handler runs during form opening.
        e.Form.Controls("button10").PerformClick()
    End Sub

    ''' <summary>
    ''' 显示列名 holds one "name|-1|" entry per checked item. When an item is unchecked, "|" is put in
    ''' front of the text so the first entry also matches "|name|". The index found then points at
    ''' the name itself in the original text. For example, in "A|-1|B|-1|", unchecking B gives
    ''' startIndex 5. The search for "|" from 5+1+2=8 finds 9, so Remove(5,5) deletes "B|-1|". The
    ''' +2 relies on the width always being "-1".
    ''' </summary>
    Sub AQejpbf2W1ElRtvjp(ByVal e As Foxtable.ItemCheckEventArgs)
        Dim listBox As Foxtable.WinForm.CheckedListBox = CType(e.Form.Controls("显示列表"), Foxtable.WinForm.CheckedListBox)
        If e.Checked Then
            e.Form.Controls("显示列名").text = e.Form.Controls("显示列名").text & listBox.Items(e.Index) & "|-1|"
        Else
            Dim startIndex As Integer = ("|" & e.Form.Controls("显示列名").text).IndexOf("|" & listBox.Items(e.Index) & "|")
            If startIndex <> -1 Then
                Dim endIndex As Integer = e.Form.Controls("显示列名").text.IndexOf("|", startIndex + listBox.Items(e.Index).length + 2)
                e.Form.Controls("显示列名").text = e.Form.Controls("显示列名").text.remove(startIndex, endIndex - startIndex + 1)
            End If
        End If
    End Sub

    Sub AdFxT3rN9RADZk7Dt(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button3").PerformClick()
    End Sub

    Sub AGEoiU3RmD25TtGHG(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button3").PerformClick()
    End Sub

    ''' <summary>
    ''' Resets paging to the first page.
    ''' </summary>
    Sub Arm2Aa9ABuWlJu74V(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("page").Value = 1
    End Sub

    Sub At4BeIwpJ6n6W8mAS(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("归零").PerformClick()
    End Sub

    Sub AzxWJ8hYzezXfZnqg(ByVal e As Foxtable.ControlEventArgs)
        ' The target table name is stored before Show, so the filter form can read it when it
        ' opens.
        Vars("窗口传递参数文本") = e.Form.Name & "_Table1"
        Forms("高级筛选_不加载筛选").Show()
    End Sub

    Sub AvS896F9zEuXo6eJI(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Sub AUjLOqlbwqgcNJBrQ(ByVal e As Foxtable.ControlMouseEventArgs)
        ' An empty ContextMenu hides the right-click menu, and ShortcutsEnabled = False turns off
        ' keyboard shortcuts such as copy and paste in the control.
        e.Sender.Basecontrol.ContextMenu = New ContextMenu
        e.Sender.BaseControl.ShortcutsEnabled = False
    End Sub

    Sub AwyqDPILei5AS2nhB(ByVal e As Foxtable.ControlEventArgs)
        Dim lable As String() = {"备注", "纯销_畅迪1号", "纯销_畅迪2号", "纯销_畅迪3号", "纯销_畅迪4号", "纯销_畅迪5号", "汇报日期",
                "科室", "渠道", "日期", "省", "市", "医生姓名", "医院编码", "员工编号", "员工姓名", "终端医院名称", "状态", "录入人工号",
                "录入人姓名", "录入日期", "审核人", "审核人工号", "审核日期"}
        For Each lbe As String In lable
            e.Form.Controls(lbe).Enabled = True
        Next
        e.Form.Controls("Button3").Enabled = False
        e.Form.Controls("Button1").Enabled = True
    End Sub

    Sub AWuGwPmydwCr4uPJO(ByVal e As Foxtable.ControlEventArgs)
        '此事件对应的按钮被点击时执行。
        '导出Excel文件时保留数据行的单元格样式
        If Tables(e.Form.Name & "_Table1").Rows.Count = 0 Then
            MsgBox("当前没有数据")
        Else
            Dim sfd As New SaveFileDialog
            sfd.Filter = "Excel文件|*.xls"
            If sfd.ShowDialog = DialogResult.OK Then
                Dim sf As New SaveExcelFlags
                sf.RowNumber = True
                sf.CellStyle = True
                sf.VisibleOnly = True
                Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "销售人员办事处房租", sf)
                ' 启动系统程序打开该Excel文件
                Dim pro As New Process
                pro.File = sfd.FileName
                pro.Start()
            End If
        End If
    End Sub

    Sub AqQNY8h7jn5Y4uB23(ByVal e As Foxtable.ControlEventArgs)
        Dim tokenStr As String = Functions.Execute("获取新琅琊阁token")
        Output.Show(tokenStr)
        ' The function's result must be JSON with access_token and token_type; these form the
        ' Authorization header value "type token".
        Dim tokenOb As JObject = JObject.Parse(tokenStr)
        Dim token As String = tokenOb("access_token")
        Dim [type] As String = tokenOb("token_type")
        Output.Show(token)

        Dim id As Integer = 1

        Dim paramOb As New JObject

        paramOb("groupId") = id

        paramOb("name") = "测试部门12"
        paramOb("parentId") = 1

        ' CExp puts the group id into {0}, so the same id appears in both the path and the body's
        ' groupId.
        Dim url As String = CExp("http://172.29.1.61:8080/organization/department/{0}/create", id.ToString)

        Output.Show(url)
        Dim c As New HttpClient(url)
        c.Content = paramOb.ToString()
        Output.Show(paramOb.ToString())
        c.ContentType = "application/json"
        c.Headers.Add("Authorization", [type] & " " & token)
        c.Timeout = 10

        ' GetData sends the request with the JSON body and headers set above, and the response
        ' text is shown as it is.
        Dim str As String = c.GetData.ToString()
        MsgBox(str)
    End Sub

End Module
