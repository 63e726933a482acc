Option Compare Text
Imports System.Windows.Forms
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' A mailbox can only be opened while 公司邮箱 is still empty; otherwise a message says it is
    ''' already opened. The employee number is stored in the shared variable 窗口传递参数文本 before the
    ''' form is shown, so that form can read it when it opens.
    ''' </summary>
    Public Sub A3SxfbDa7xzH2hRFA(e As Foxtable.ControlEventArgs)
        If e.Form.Controls("公司邮箱").text = "" Then
            ' The empty Then branch lets the 销售 identity fall through to the opening steps, and
            ' any other identity gets a message and exits.
            If e.Form.Controls("职员身份").text = "销售" Then
            Else
                MsgBox("仅支持销售开通系统")
                Exit Sub
            End If
            Foxtable.Vars("窗口传递参数文本") = e.Form.Controls("员工编号").text
            Forms("劳资模块_人员档案_开通邮箱").Show(Integer.MaxValue, Integer.MaxValue)
        Else
            MsgBox("已开通公司邮箱,无需重复开通,如开通错误,请联系IT管理员")
        End If
    End Sub

    ''' <summary>
    ''' Points the browser at the editor page and copies the current 终端医院 row's 医院介绍 into TextBox1.
    ''' It then starts a 500 ms timer, which the timer handler below uses to keep the editor and
    ''' TextBox1 in step.
    ''' </summary>
    Public Sub AaENugCoqiqd8xwbR(e As Foxtable.FormEventArgs)
        Dim web As WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        web.Address = "http://editor.example/mysystem/editor/examples/default.html"
        e.Form.controls("TextBox1").text = Tables("基础档案_终端医院").Current("医院介绍")
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 500
    End Sub

    Public Sub Ab8ei3XRo8jrBuLKH(e As Foxtable.FormEventArgs)
        ' 表单定时器事件
        If e.Form.ExistControl("WebBrowser1") Then
            ' Nothing happens until the editor page has at least one frame, so early ticks before
            ' the page loads are skipped.
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                ' With 编辑器校验 at 0, the stored intro is pushed into the editor once. Setting the
                ' flag to 1 stops later ticks from overwriting the user's edits, and the close
                ' handler resets it to 0 for the next opening.
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = Tables("基础档案_终端医院").Current("医院介绍")
                    Vars("编辑器校验") = 1
                End If
                ' On every tick after the frame exists, the editor's current HTML is copied back
                ' into TextBox1.
                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub

    Public Sub ABaySL9ShnsGB0Iav(e As Foxtable.ControlEventArgs)
        Dim keyword As String = e.Form.Controls("keyWord").text.trim()
        Dim filter As String
        Dim field() As String = {"cInvCode", "cInvName", "cInvStd"}
        Dim flist As New List(Of String)
        If keyword <> "" Then
            For Each f1 As String In field
                ' The keyword is quote-escaped, and each column adds an " or … like" clause. For
                ' keyword ab the result is " or cInvCode like '%ab%' or cInvName like '%ab%' or
                ' cInvStd like '%ab%'".
                filter += " or " + f1 + " like '%" + keyword.Replace("'", "''") + "%'"
            Next
            ' Trim drops the outer spaces, Trim("o") and then Trim("r") remove the leading "or",
            ' and the rest is wrapped in parentheses so it combines with the and-clauses below.
            filter = "(" + filter.Trim().Trim("o").Trim("r") + ")"
            flist.Add(filter)
        End If
        If e.Form.Controls("CompanyName").text = "全部" Then
        Else
            flist.Add("companyName = '" & e.Form.Controls("CompanyName").text & "'")
        End If
        If e.Form.Controls("cWhName").text = "全部" Then
        Else
            flist.Add("cWhName = '" & e.Form.Controls("cWhName").text & "'")
        End If
        ' Each active condition is joined with and. With an empty keyword and both boxes on 全部,
        ' the list is empty and Join gives "", which clears the filter.
        Tables(e.Form.Name & "_Table1").Filter = String.Join(" and ", flist.ToArray())
    End Sub

    Public Sub AWWBAVZSicIkhRp5l(e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        ' The range defaults to the last 30 days, and it is set before 获取数据 is clicked
        ' programmatically on the next lines.
        e.Form.Controls("st").Value = Now.AddDays(-30)
        e.Form.Controls("et").Value = Now
        e.Form.Controls("获取数据").PerformClick
        Tables(e.Form.Name & "_Table1").DefaultRowHeight = 24
    End Sub

    Public Sub AleDlBLAjuZEmeqWM(e As Foxtable.TreeViewEventArgs)
        ' 树节点单击事件
        ' 参数说明
        ' e.Node      : 当前的节点(CustomTreeNode )
        ' e.Node.DataRow  :  节点绑定的记录(DataRow)
        Dim dr As Foxtable.DataRow = e.Node.DataRow  '节点绑定的行
        Dim filter As String
        ' A level-0 node loads every unsettled row (moneyBeClear = 0) whose project appears in
        ' lyg_hr_payment_project. Level 1 narrows this to the node's projectGroup, and deeper
        ' levels match the node's single projectName.
        If e.Node.Level = 0 Then
            '一级节点
            filter = "moneyBeClear = 0 and " + "paymentProject in (select projectName from lyg_hr_payment_project)"
        ElseIf e.Node.Level = 1 Then
            Dim f1 As String = dr("projectGroup")
            filter = "moneyBeClear = 0 and " + "paymentProject in (select projectName from lyg_hr_payment_project where projectGroup = '" + f1.Replace("'", "''") + "')"
        Else
            Dim f1 As String = dr("projectName")
            filter = "paymentProject = '" + f1.Replace("'", "''") + "'" + " and " + "moneyBeClear = 0"
        End If
        ' LoadFilter followed by Load refetches rows from the data source, rather than filtering
        ' only the rows already loaded.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub AnMnJVG1BYmBQ9I15(e As Foxtable.TreeViewEventArgs)
        Dim id As Integer = e.Node.DataRow("id")
        ' The node's id is passed through 窗口传递参数数字 before the editor form is shown.
        Vars("窗口传递参数数字") = id
        Forms("薪资模块_工资项目管理_项目编辑").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AOb4JOvtMPKlFBoUS(e As Foxtable.ControlEventArgs)
        ' Reject discards the current 终端科室 row's uncommitted changes before the form closes.
        Tables("基础档案_终端科室").Current.Reject
        e.Form.Close
    End Sub

    Public Sub A92mot6cxm9R4YAG7(e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub A7FqHY3rnxOrO0GSH(e As Foxtable.ControlEventArgs)
        ' 按钮单击事件
        e.Form.Controls("City").value = ""  
        e.Form.Controls("District").value = "" 
    End Sub

    Public Sub AKl16hUag4hnJmri4(e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub Ab5Rn207ROWav8fJv(e As Foxtable.ControlEventArgs)
        Forms("薪资模块_查看销售考勤数据").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AdbWyc1rbEE64v0tW(e As Foxtable.ControlEventArgs)
        e.Form.Close
    End Sub

    Public Sub ACdnNiZaZiVdMP1mn(e As Foxtable.ControlEventArgs)
        e.Form.Close
    End Sub

    Public Sub ATuNJuEuKpprGd3n7(e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled once up front, and the same or-join and trim pattern as above
        ' is built over 省 and 市. Empty text is not special-cased here.
        Dim keyword As String = Replace(e.Sender.text, "'", "''")
        Dim filter As String
        Dim field() As String = {"省", "市"}
        For Each f1 As String In field
            filter += " or " + f1 + " like '%" + keyword + "%'"
        Next
        filter = filter.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub AKpOWZHppdcu61uwV(e As Foxtable.ControlEventArgs)
        Dim templateId As Long = CLng(e.Form.Controls("templateId").Value)
        ' templateId is converted with CLng and concatenated as a number, so no quoting is needed.
        ' Sorting is applied after the reload.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "formId=" & templateId
        Tables(e.Form.Name & "_Table1").DataTable.Load
        Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
    End Sub

    Public Sub Auyhru7Y1h3XYzwCj(e As Foxtable.ControlEventArgs)
        Dim num As Double = e.Sender.value
        ' Rewrites the value rounded to two decimals, for example 3.456 becomes "3.46".
        e.Sender.value = Format(num, "0.00")
    End Sub

    Public Sub AVcc2Mgnc2SwuhgyP(e As Foxtable.ControlEventArgs)
        Tables("劳资人事_市场分配_Table1").Filter = " 市场负责员工 like '%" & Replace(e.Sender.text, "'", "''") & "%' "
    End Sub

    Public Sub Ay3rmeGcKme6H1Mpv(e As Foxtable.ControlEventArgs)
        e.Form.Controls("工号").text = ""
        e.Form.Controls("区域").text = ""
        e.Form.Controls("医院").text = ""
    End Sub

    Public Sub AmTxwpnahYeS5hh7L(e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法","代表管理_预上岗人员管理",1)
    End Sub

    Public Sub AwJzKI1yjSDUtjsCs(e As Foxtable.ControlEventArgs)
    ' 按钮单击事件
        MsgBox("功能关闭")
    End Sub

    Public Sub AQFyPqXCaqEpLnCw5(e As Foxtable.ControlEventArgs)
        Dim tb As Table = Tables(e.Form.Name & "_Table2")
            ' Reloads Table2 with whatever LoadFilter its DataTable already holds.
            tb.DataTable.Load()
    End Sub

    Public Sub ALx28EugzccHB71zW(e As Foxtable.ControlEventArgs)
        ' Without a selected file there is no path to build, so the handler exits.
        if e.Form.Controls("ListBox1").SelectedItem is Nothing Then 
            exit sub
        End If
        Dim p As New Foxtable.Process()
        ' The path is built from the current 客户档案 row's 客户编号 plus the selected file name, and
        ' Process opens it.
        p.File = "http://www.company.example/WEB2015/sysfile/客户档案/" & Tables("商务模块_客户档案").Current("客户编号") & "/" & e.Form.Controls("ListBox1").SelectedItem 
        p.Start
    End Sub

    Public Sub AixX31PnOpIBLzUtU(e As Foxtable.ControlEventArgs)
        Dim tb As Table = Tables(e.Form.Name & "_Table3")
            ' Reloads Table3 with whatever LoadFilter its DataTable already holds.
            tb.DataTable.Load()
    End Sub

    Public Sub Asf7alUSuJYIf8Jem(e As Foxtable.ControlEventArgs)
        ' The new row is added first, so it already exists when the edit form opens.
        Tables("基础档案_全景菜单").AddNew
        Forms("基础档案_导航编辑").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AwefeOM8kmyPwGDFh(e As Foxtable.FormEventArgs)
        ' Fills _Identify from the numeric value that other handlers store in 窗口传递参数数字 before
        ' opening a form.
        e.Form.Controls("_Identify").value = Vars("窗口传递参数数字")
    End Sub

    Public Sub A4Flqq8oJs0Ohp6dQ(e As Foxtable.ControlEventArgs)
        Dim save As New SaveFileDialog()
        save.Filter = "Excel文件|*.xls"
        ' Nothing is exported unless the user confirms the dialog.
        If save.ShowDialog() = DialogResult.OK Then
            Dim flag As New SaveExcelFlags()
            flag.RowNumber = True
            flag.CellStyle = True
            flag.VisibleOnly = True 
            ' The sheet is named 人员档案 and keeps row numbers and cell styles but only visible
            ' columns. The saved file is then opened with Process.
            Tables(e.Form.Name & "_Table1").SaveExcel(save.FileName, "人员档案", flag)
            Dim p1 As New Foxtable.Process()
            p1.File = save.FileName
            p1.Start()
        End If
    End Sub

    Public Sub AznvCxgcDplTqGxV0(e As Foxtable.ControlEventArgs)
        ' Non-empty text filters by a substring of 姓名, and empty text clears the filter entirely.
        If e.Sender.Text <> "" Then
            Tables(e.Form.Name & "_Table1").Filter = "姓名 like '%" & Replace(CStr(e.Sender.Text), "'", "''") & "%'"
        Else
            Tables(e.Form.Name & "_Table1").Filter = ""
        End If
    End Sub

    Public Sub AQwK0ZI2bYxyTT71v(e As Foxtable.ControlEventArgs)
        ' ZMQX is checked with the permission key, and only a truthy result opens the window
        ' through the common opening function.
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_打开") Then
            Functions.Execute("打开窗口通用方法", "劳资模块_人员档案_员工管理", 1)
        Else
            MessageBox.Show("您好,您没有员工管理的权限,请联系管理员!")
        End If
    End Sub

    Public Sub AVZVXzv92xrA6Xfth(e As Foxtable.ControlEventArgs)
        ' 按钮单击事件
        Vars("编辑器校验") = 0
        e.Form.Close
    End Sub

    Public Sub ALxjDpA9rmkfXF7RW(e As Foxtable.ControlEventArgs)
        Dim keyword As String = e.Sender.text
        Dim filter As String
        Dim field() As String = {"applyNum", "belongedCompany", "inventor", "publishNum", "authNum", "patentName", "priorApplyNum"}
        For Each f1 As String In field
            ' The same or-join and trim pattern as above is applied across seven patent columns,
            ' with the keyword quote-escaped inside the loop.
            filter += " or " + f1 + " like '%" + keyword.Replace("'", "''") + "%'"
        Next
        filter = filter.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub AGKlVZPTSddom3g3M(e As Foxtable.ControlEventArgs)
        ' 按钮单击事件
        e.Sender.ShowToolTip("该数据自动计算,为当年计划数同比上年计划数增长率", 1500)
        
    End Sub

    Public Sub AbZpjgF0mNEB1qdoJ(e As Foxtable.ControlEventArgs)
        Forms("劳资人事_工资说明").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AilfaMWlBKLuqC97m(e As Foxtable.TreeViewEventArgs)
        Dim clickName As String = e.Node.Name
        ' The node name picks the LoadFilter. 其他 loads states that are neither 停用 nor 正常, and any
        ' other name leaves the table unchanged.
        Select Case clickName
            Case "全部"
                DataTables("直销系统_办事处管理").LoadFilter = ""
                DataTables("直销系统_办事处管理").Load()
            Case "正常"
                DataTables("直销系统_办事处管理").LoadFilter = "状态 ='正常'"
                DataTables("直销系统_办事处管理").Load()
            Case "停用"
                DataTables("直销系统_办事处管理").LoadFilter = "状态 ='停用'"
                DataTables("直销系统_办事处管理").Load()
            Case "其他"
                DataTables("直销系统_办事处管理").LoadFilter = "状态 <>'停用' and 状态 <>'正常'"
                DataTables("直销系统_办事处管理").Load()
        End Select
    End Sub

    Public Sub AVbEhQDCPt8egtxg9(e As Foxtable.ControlEventArgs)
        ' Three shared variables configure the generic lookup form: the target form, the
        ' |-separated source fields, and the receiving controls, listed in the same order (员工编号
        ' with 工号, and so on).
        Vars("通用模块_传递窗口名称") = "内勤模块_手机及卡号管理_编辑卡号"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|部门分组"  
        Vars("通用模块_传递控件接收字段") = "工号|使用者|省份"             
        Forms("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

End Module
