Option Compare Text
Imports Foxtable
Imports Foxtable.Sys
Imports System.Windows.Forms
Imports Foxtable.Web
Imports System.IO
Imports Foxtable.Web.Control
Imports System.Web

Partial Public Module UserCode


    '在这里可以添加窗体、报表、打印模块、数据表的事件及自定义函数，以及控件事件


    Public Sub AvQwsFrmgQotSbaHZ(e As Foxtable.FormEventArgs)
        '在此处创建窗体事件:窗体打开

        '在此处创建窗体事件:窗体打开

        Functions.Execute("连接用友数据库")

        ' Assumes the connection routine run just above has registered the data source used here;
        ' the grid is refilled from the query text held in the form's "sql" control, and the final
        ' True argument is passed to Fill on every open.
        Dim dtd As Table = Tables(e.Form.Name & "_Table1")
        dtd.Fill(e.Form.Controls("sql").text, "用友数据源", True)

        ' The two arrays are paired by index, so each column name takes the caption at the same
        ' position; both must stay the same length, or the loop below reads past the end of the
        ' shorter one.
        Dim overrideCols = {"cCusCode", "cCusName", "cInvCode", "cInvName", "iPrice", "dstartdate"}
        Dim overrideCays = {"客户编码", "客户名称", "存货编码", "存货名称", "价格", "生效日期"}


        'Caption 设置
        For i As Integer = 0 To overrideCols.Length - 1
            dtd.Cols(overrideCols(i)).Caption = overrideCays(i)
        Next
        ' Runs after all captions are assigned, so the grid header is built from the new captions.
        dtd.DataTable.BuildHeader()

        ' The argument alternates column name and width in pixels, so "cCusCode|71" shows that
        ' column 71 pixels wide; columns left out of the list are not in this visible-width
        ' setting.
        dtd.SetColVisibleWidth("cCusCode|71|cCusName|236|cInvCode|73|cInvName|125|iPrice|84|dstartdate|102")

    End Sub

    Public Sub ANOjy8oY4BSkRUWkg(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:获得焦点

        '在此处创建控件事件:获得焦点
        Dim a As String
        ' Counts down from three years past the current year to 1995, so the newest years come
        ' first; because the string starts empty, every year is prefixed with "|".
        For i As Integer = Now.Year + 3 To 1995 Step -1
            a = a & "|" & i.ToString
        Next
        e.sender.ComboList = a

    End Sub

    Public Sub Ah15sJqOLGRlmYABn(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击

        '在此处创建控件事件:鼠标单击

        Forms("财务模块_商务回款").Show()

    End Sub

    Public Sub AiBYim0dq7ndjOx9M(e As Foxtable.FormEventArgs)
        '在此处创建窗体事件:窗体打开

        '在此处创建窗体事件:窗体打开
        Dim web As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        web.Address = "http://editor.example/mysystem/editor/examples/default.html"
    End Sub

    Public Sub ALsZk9mLj9pQbxaG0(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:获得焦点
        Dim tblstl As Table = Tables(e.Form.Name & "_Table1")
        ' Fills the dropdown from the distinct values of the "device_type" column in this form's
        ' first table.
        e.Sender.ComboList = tblstl.DataTable.GetComboListString("device_type", "", "")
    End Sub

    Public Sub AVbhVqbHlSZbEBL03(e As Foxtable.FormEventArgs)
        '在此处创建窗体事件:窗体打开

        '在此处创建窗体事件:窗体打开
        Dim s As String = Vars("窗口传递参数文本")
        ' Opening the form simulates a click on button3, so that button's handler runs
        ' automatically each time.
        e.Form.Controls("button3").performClick()
    End Sub

    Public Sub AxKtyCkGUiLnFnQZb(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击

        '在此处创建控件事件:鼠标单击

        e.form.Close()

    End Sub

    Public Sub As2qjFtlcBLxjc0Jo(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击
        Tables(e.form.name & "_Table1").DataTable.Load()
    End Sub

    Public Sub Awal4aRfGzw7qtFCT(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击

        '在此处创建控件事件:鼠标单击
        Functions.Execute("从kettle同步医生信息")

    End Sub

    Public Sub AqtK4uI4ypiUKTqYc(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:获得焦点

        '在此处创建控件事件:获得焦点
        e.Sender.ComboList = Functions.Execute("查询公共列表数据值", e.Sender.name, "office")
    End Sub

    Public Sub AmG6omZts9IGjfB2I(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击
        Vars("通用模块_传递窗口名称") = "行政模块_档案管理_操作登记"
        ' The source fields here and the receiving fields on the next line pair by position:
        ' "员工编号" goes to "审批人工号" and "员工姓名" goes to "审批人姓名"; the lookup form reads these three
        ' variables when it opens.
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "审批人工号|审批人姓名"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub AKH6VuLkUlP8IOlH3(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击

        '在此处创建控件事件:鼠标单击

        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            ' Loads the template table only if it is not already in memory, so the Tables lookup
            ' below finds it.
            If DataTables.Contains("ZM_基础档案_邮件模版") = False Then
                DataTables.Load("ZM_基础档案_邮件模版")
            End If
            With Tables("ZM_基础档案_邮件模版")
                ' Find returns -1 when no row has this category, so the position is moved only on
                ' a match; Vars("r") receives the index either way, including -1.
                Dim i As Integer = .Find("九型性格测试模板", 0, "分类")
                If i > -1 Then .Position = i
                Vars("r") = i
            End With

            Vars("编辑权限") = "是"
            Forms("通用邮件模板").Open()
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub


    Public Sub AsFnmHu8cQekegNMt(e As Foxtable.FormEventArgs)
        '在此处创建窗体事件:窗体打开

        '在此处创建窗体事件:窗体打开
        If Vars("窗口传递参数文本") Is Nothing Then Vars("窗口传递参数文本") = "编辑|1"
        ' The parameter is "mode|id"; when no caller set it, the default "编辑|1" opens in edit mode
        ' with id 1.
        Dim bj As String = (Vars("窗口传递参数文本").split("|"))(0)
        e.Form.Controls("操作").text = bj
        If bj = "新增" Then
            e.Form.Controls("解锁").performClick()
        Else
            ' In any mode other than "新增", the second part of the parameter becomes the record id,
            ' and button2 is disabled.
            e.Form.Controls("id").value = (Vars("窗口传递参数文本").split("|"))(1)
            e.Form.Controls("button2").Enabled = False
        End If

    End Sub

    Public Sub AuxjKWzUqH9b5WhOE(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:数据修改

        '在此处创建控件事件:数据修改
        If e.Sender.value = 1 Then
            Dim tbl As Table = Tables(e.form.name & "_Table6")
            ' The key is joined in without quotes, so the value in "主表编号" must be numeric for the
            ' load filter to parse; the detail rows load only when the control's value becomes 1.
            tbl.DataTable.LoadFilter = "evaluationId = " & e.Form.Controls("主表编号").value
            tbl.DataTable.Load()
            tbl.AutoSizeRows(2)
        End If
    End Sub

    Public Sub AHCemr0UVKCklii5i(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:窗口打开
        Dim tblPrintcg As Table = Tables(e.Form.Name & "_Table1")
        ' Loads only rows that have an id and are not flagged as deleted; sorting happens after
        ' the load, so newest creation time comes first.
        tblPrintcg.DataTable.LoadFilter = "a.id is not null and a.beDel = 0"
        tblPrintcg.DataTable.Load()
        tblPrintcg.Sort = "createTime desc"
    End Sub
    Public Sub AjKLBeuf0mxxacDbT(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:仅显示分组汇总

        '在此处创建控件事件:仅显示分组汇总
        Tables(e.Form.Name & "_Table1").SetSubtotalMode(True)
    End Sub

    Public Sub AiSaShjyCONlIVSyM(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:下一页

        '在此处创建控件事件:下一页
        Dim dt As Foxtable.DataTable = Tables(e.Form.Name & "_table4").DataTable
        ' LoadPage counts from zero, so the last page is TotalPages - 1; with 5 pages and LoadPage
        ' 3, page 4 loads and the label shows "5/5", and after that the button does nothing.
        If dt.LoadPage < dt.TotalPages - 1 Then
            dt.LoadPage += 1
            dt.Load()
            ' Adds 1 to show a one-based page number.
            e.Form.Controls("Label1").Text = dt.loadpage + 1 & "/" & dt.totalpages
        End If
    End Sub

    Public Sub AaPlOFXOpeTPFQX1q(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:数据双击

        '在此处创建控件事件:数据双击
        Dim row As Foxtable.WinForm.ListViewRow = e.Sender.Current
        MessageBox.Show("你双击的是:" & row.Tag)
    End Sub
    Public Sub AW6H9yJpmWT2ZNSe2(e As Foxtable.DropListViewRowEventArgs)
        '在此处创建控件事件:停放列表行

        '在此处创建控件事件:停放列表行
        Dim lv As Foxtable.WinForm.ListView = e.Sender
        ' Rows dragged out of ListView2 are not removed from it, so that list keeps its items.
        If e.Source.Name = "ListView2" Then
            e.Delete = False
        End If
        Dim row = e.Source.Rows(e.OldIndex)
        ' Only a drop from a different list is checked; if a row with the same name is already in
        ' the target, the drop is cancelled and a notice is shown.
        If e.Source.Name <> e.Sender.Name Then
            If e.Sender.Rows.Contains(row.name) Then
                MessageBox.Show("已存在该列!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
            End If
        End If

    End Sub
    Public Sub AGF7rc9CiAFc1vZR8(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击
        Dim lvw As Foxtable.WinForm.ListView = e.Form.Controls("ListView1")
        Dim s As String = ""
        For Each row As Foxtable.WinForm.ListViewRow In lvw.Rows
            ' Builds alternating name and tag entries, each followed by "|"; for rows A/x and B/y
            ' the result is "A|x|B|y|", trailing separator included.
            s = s & row.Name & "|" & row.Tag & "|"
        Next
        e.Form.Controls("列名").text = s

    End Sub
    ''' <summary>
    ''' Single quotes in the input are doubled so they cannot end the LIKE string early.
    ''' </summary>
    Public Sub A4h997BAOhnQH2NaM(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:数据修改
        Tables("劳资人事_市场分配_Table1").Filter = " 市场负责员工编号 like '%" & Replace(e.Sender.text, "'", "''") & "%' "
    End Sub

    Public Sub ARAxjcblobryx7FpB(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击

        '在此处创建控件事件:鼠标单击
        e.Form.Controls("区域").text = ""
        e.Form.Controls("姓名").text = ""
        e.Form.Controls("医院").text = ""

    End Sub

    Public Sub AucOj1eSvpaAg47oT(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:数据修改

        '在此处创建控件事件:数据修改
        If e.Sender.Checked = True Then
            ' When checked, both second-unit fields can be edited; when unchecked, they are
            ' disabled and cleared, so no stale value stays on the form.
            e.Form.Controls("cInvUnit2New").Enabled = True
            e.Form.Controls("cInvUnit2NumNew").Enabled = True
        Else
            e.Form.Controls("cInvUnit2New").Enabled = False
            e.Form.Controls("cInvUnit2New").text = ""
            e.Form.Controls("cInvUnit2NumNew").Enabled = False
            e.Form.Controls("cInvUnit2NumNew").value = Nothing
        End If


    End Sub

    Public Sub AKleBO7yfxBvU5qrZ(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:文本修改

        '在此处创建控件事件:文本修改
        ' 获取用户输入的文本并去除首尾空格
        Dim inputText As String = e.Sender.text.trim

        ' 定义要搜索的字段列表
        Dim fields() As String = {"员工编号", "员工姓名"}

        ' 定义一个空的筛选字符串
        Dim filter As String = ""

        ' 定义一个列表来存储每个字段的筛选条件
        Dim conditions As New List(Of String)

        ' 如果输入的文本为空，则筛选所有数据
        If inputText = "" Then
            ' An empty filter shows every row again.
            filter = ""
        Else
            ' 遍历每个字段，生成筛选条件
            For Each field As String In fields
                ' 使用Like运算符进行模糊匹配，并将每个条件添加到列表中
                conditions.Add(field & " Like '%" & inputText.Replace("'", "''") & "%'")
            Next

            ' 使用String.Join方法将所有条件连接起来，中间用" OR "分隔
            filter = String.Join(" OR ", conditions.ToArray())
        End If


        ' 过滤数据表
        Tables(e.Form.name & "_Table1").Filter = filter
    End Sub

    Public Sub A0EvKCRbEFpjInEmT(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击
        Dim savdlg As New SaveFileDialog()
        savdlg.Filter = "Excel文件|*.xls"
        ' A timestamp down to the second keeps the default names from repeating across exports.
        savdlg.FileName = "销量数据表-" & Format(Now, "yyyyMMddHHmmss")
        If savdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Exports only visible rows and columns, with row numbers and cell styles, then opens
            ' the saved file with its associated program.
            Dim args As New SaveExcelFlags()
            args.RowNumber = True
            args.CellStyle = True
            args.VisibleOnly = True
            Tables(e.Form.name & "_Table1").SaveExcel(savdlg.FileName, "Sheet1", args)
            Dim FileProcess As New Foxtable.Process
            FileProcess.File = savdlg.FileName

            FileProcess.Start()
        End If
    End Sub


    Public Sub AN2b758IOO7MCuQWb(e As Foxtable.FormEventArgs)
        '在此处创建窗体事件:窗体打开
        e.Form.Controls("id").value = Vars("窗口传递参数数字")
    End Sub

    Public Sub AooMcVZ1Y0kKAhAM4(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击

        '在此处创建控件事件:鼠标单击

        e.form.Close()

    End Sub

    Public Sub AMHN1tnQaeVhHrqNK(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击

        '在此处创建控件事件:鼠标单击
        Tables(e.form.name & "_Table1").Save()

    End Sub

    Public Sub AdJuqLMVuY3QQMllG(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:鼠标单击
    End Sub

    Public Sub ADCRTCfqvf4I9wDGu(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:获得焦点

        '在此处创建控件事件:获得焦点

        e.Sender.ShowToolTip("此处填写本月至今新增数,单位个!")

    End Sub

    Public Sub AabFNDc3KS4V68Een(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:失去焦点

        '在此处创建控件事件:失去焦点
        e.Sender.HideToolTip()
    End Sub

    Public Sub AolzBAxAjSRa0F7Ba(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:文本修改

        '在此处创建控件事件:文本修改
        Dim whereC, fd As String 'where语句 where语句字段
        ' Each field adds " or field like '%text%'", so the string starts with a redundant " or ".
        Dim strfd() As String = {"员工姓名", "员工编号"}
        Dim strresult As String = e.Sender.text '输入文本
        For Each rs As String In strfd
            whereC &= " or " & rs & " like '%" & strresult.Replace("'", "''") & "%'"
        Next
        ' Trim removes the outer spaces, then the leading "o" and "r" are trimmed; " or 员工姓名 like
        ' '%a%'" becomes " 员工姓名 like '%a%'". The text ends in "'", so its tail is untouched.
        whereC = whereC.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table2").Filter = whereC

    End Sub

    Public Sub AZFoA2qbzJtvZcK3Q(e As Foxtable.ControlEventArgs)
        '在此处创建控件事件:数据修改

        '在此处创建控件事件:数据修改

        Dim type As String = e.Form.Controls("type").Value
        ' Checking this box sets the type to "BUG"; unchecking it checks the "demand" box instead,
        ' so one of the two always ends up checked.
        If e.Sender.Checked = True Then
            e.Form.Controls("type").Value = "BUG"
        Else
            e.Form.Controls("demand").Checked = True
        End If

    End Sub
End Module
