' Handles events for several Foxtable forms: clicks, value changes and form-load handlers that
' fill and shape tables, check input before computing derived values, gate forms behind permission
' checks run through Functions.Execute, and drive a browser-based editor. The editor handlers
' share state through the global Vars store: an ID and a table name pick one database row, and the
' 编辑器校验 flag records whether that row's content has already been pushed into the browser frame.
' Option Compare Text makes the string equality tests below compare case-insensitively.
Option Compare Text

Imports Foxtable
Imports System.Text.RegularExpressions

Partial Public Module UserCode

    ''' 统计	
    Public Sub Al5P3S2rsizv3nE1k(ByVal e As Foxtable.ControlEventArgs)
        '统计公司人员的数目
        Dim sqlBasic As String = e.Form.Controls("sqlBasic").text
        ' Limits the base query to the current year and month and to two fixed company names;
        ' sqlBasic must be a query that a WHERE clause can follow and that exposes the alias a.
        Dim newsql = sqlBasic & " where a.belongedYear =" & Now.Year & " and a.belongedMonth = " & Now.Month & " and (a.belongedCompany = '示例科技有限公司' or a.belongedCompany = '示例科技有限公司上海分公司') "
        ' Wraps the filtered query as subquery f and counts people per department category and
        ' contract type, giving one row per pair.
        newsql = "select f.部门大类,f.合同类型,count(*) as 人数 from (" & newsql & ") f group by f.部门大类,f.合同类型"
        Tables(e.Form.Name & "_table1").Fill(newsql, "精武门最高数据源", True)
        ' Sorting by category keeps a category's rows adjacent, which the overlap merge and the
        ' category subtotals below work on.
        Tables(e.Form.Name & "_table1").Sort = "部门大类"
        '设置表格 1 的隐藏和列宽
        Dim showCols = "部门大类|60|合同类型|60|人数|40|"
        ' showCols holds name and width pairs separated by |.
        Tables(e.Form.Name & "_table1").SetColVisibleWidth(showCols)

        With Tables(e.Form.Name & "_table1")
            ' Overlap mode joins consecutive equal 部门大类 cells into one visual cell.
            .MergeMode = MergeModeEnum.Overlap
            .MergeCols.Clear()
            .MergeCols.Add("部门大类")
            .MergeSort = "部门大类"
            .AllowMerge = True
        End With
        '进行分组的数据
        Dim t = Tables("薪资模块_统计_Table1")
        t.SubtotalGroups.Clear()
        t.GroupAboveData = False
        t.TreeVisible = True
        t.SpillNode = True

        '分组
        Dim group = New SubtotalGroup()

        ' Sums 人数 per 部门大类: a category with rows of 10 and 5 gets a "<category> 小计" row of 15,
        ' with {0} replaced by the group value.
        group.Aggregate = AggregateEnum.Sum
        group.GroupOn = "部门大类"
        group.TotalOn = "人数"
        group.Caption = "{0} 小计"
        t.SubtotalGroups.Add(group)

        ' 开始分类汇总
        t.Subtotal()
    End Sub

    ''' 性别	值更改时
    Public Sub A2DaOu02auVzsczFo(ByVal e As Foxtable.ControlEventArgs)
        Dim sex As String = e.Form.Controls("性别").text
        ' Any other text stops here, so retiredDate keeps its previous value.
        If (sex = "男") Or (sex = "女") Then
        Else
            MsgBox("性别异常")
            Exit Sub
        End If
        Dim Birthday As Date = e.Form.Controls("出生日期").value
        ' Only birth dates after the literal cutoff pass; equal or earlier dates are rejected.
        If Birthday > #1/1/1930# Then
        Else
            MsgBox("出生日期异常")
            Exit Sub
        End If
        e.Form.Controls("retiredDate").value = Functions.Execute("计算退休日期", sex, Birthday)
    End Sub

    ''' 新增	单击时
    Public Sub As9EvPCOv5pmd027X(ByVal e As Foxtable.ControlEventArgs)
        ' ZMQX is asked about the named permission; a false result shows a message and the form is
        ' not opened.
        If Functions.Execute("ZMQX", "销售协调_市场_市场管理_编辑") Then
        Else
            MsgBox("对不起,您没有新增医院的权限")
            Exit Sub
        End If
        Forms("市场管理_引入医院").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub


    ''' 关闭	单击时	
    Public Sub ATqZCOxlfLl3s3wd1(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub


    ''' 全选	单击时	
    Public Sub ASLYG7AmnAuCHpqS6(ByVal e As Foxtable.ControlEventArgs)
        Dim t = Tables(e.Form.Name & "_Table1")
        ' Marks every row of Table1 as checked, including rows that already were.
        For Each r As Foxtable.Row In t.Rows
            r.Checked = True
        Next
    End Sub


    ''' 表格 1	单击时	
    Public Sub ARbiO17iyJbrwfULX(ByVal e As Foxtable.ControlEventArgs)
    End Sub


    ''' 范围内推广已销售的品种，如果缺货，请跟进协调草拟调货计划及分销渠道建议，分类试剂、设备为了降低管理成本这边建议按照招标一致的报价去填写。建议其他区域推广时参考我们以下建议。	获得焦点时	
    Public Sub A6UlBRlHQZ1D6aGgd(ByVal e As Foxtable.ControlEventArgs)
        ' The tooltip stays for 1500 ms.
        e.Sender.ShowToolTip("此处协调填写", 1500)
    End Sub


    ''' 编辑器校验	单击时	
    Public Sub AjkAyp1jPGhCepdFO(ByVal e As Foxtable.ControlEventArgs)
        ' Resetting the flag makes the next editor session push the row content into the frame
        ' again.
        Vars("编辑器校验") = 0
        e.Form.Close()
    End Sub


    ''' 筛选	单击时	
    Public Sub AiM57hPLPUCS6GHxT(ByVal e As Foxtable.ControlEventArgs)
        ' Raises the click handler of the control named 筛选.
        e.Form.Controls("筛选").performClick()
    End Sub


    ''' 初始化	完成时	
    Public Sub Adot8ODuITGim2UoT(ByVal e As Foxtable.FormEventArgs)
    End Sub


    ''' e	单击时	
    Public Sub AiRW2jYYTlBfEch4D(ByVal e As Foxtable.ControlEventArgs)
        ' Clearing LoadFilter before Load brings in the whole table, so the grid filter below
        ' works on all rows, not a previously loaded subset.
        DataTables("商务模块_商业公司进出存").LoadFilter = ""
        DataTables("商务模块_商业公司进出存").Load(True)
        ' Shows rows where any of the five stock columns is negative.
        Tables("商务模块_流向管理_商业公司历史进出存_Table1").Filter = " 库存1号<0 Or 库存2号<0 Or 库存3号<0 Or 库存4号<0 Or 库存5号<0"
    End Sub


    ''' 初始化	完成时	
    Public Sub ABMb5yDJmAJprccVP(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("Label1").text = Vars("官网招聘编辑传递ID")
        e.Form.Controls("Label2").text = Vars("官网招聘编辑传递表名")
        Dim web As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        web.Address = "http://www.company.example/WEB2015/sysfile/editor/examples/default.html"
        Dim Cmd As New Foxtable.SQLCommand
        Cmd.ConnectionName = "官网数据源"
        Dim newsID As Integer = Vars("官网招聘编辑传递ID")
        ' The table name is concatenated into the SQL text, so only word characters are accepted;
        ' otherwise the form keeps its labels and address but gets no content.
        If Not Regex.IsMatch(CStr(Vars("官网招聘编辑传递表名")), "^\w+$") Then Exit Sub
        Cmd.CommandText = "Select * from " & Vars("官网招聘编辑传递表名") & " where _Identify = " & newsID & ""
        Dim dt As Foxtable.DataTable = Cmd.ExecuteReader(False)
        Dim contentCol As String
        ' CMS_NEWS rows keep their text in ABOUT; any other table is read from 岗位介绍.
        If Vars("官网招聘编辑传递表名") = "CMS_NEWS" Then
            contentCol = "ABOUT"
        Else
            contentCol = "岗位介绍"
        End If
        e.Form.Controls("TextBox1").text = dt.DataRows(0).Item(contentCol)
        ' Starts the form timer at 500 ms.
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 500
    End Sub


    ''' 初始化	完成时	
    Public Sub A6oG2dmnoR7UoguDM(ByVal e As Foxtable.FormEventArgs)
        ' Clears the shared editor state so a later editor form starts without a stale ID, table
        ' name or flag.
        Vars("编辑器校验") = 0
        Vars("官网招聘编辑传递ID") = ""
        Vars("官网招聘编辑传递表名") = ""
    End Sub


    ''' CreateImageUrl	完成时	
    Public Sub ANQ9wRv2XbyFrXb8V(ByVal e As Foxtable.FormEventArgs)
        Dim Cmd As New Foxtable.SQLCommand
        Cmd.ConnectionName = "官网数据源"
        Dim newsID As String = Vars("官网招聘编辑传递ID")
        ' Both the table name and the ID must pass their patterns before they go into the SQL
        ' text.
        If Not Regex.IsMatch(CStr(Vars("官网招聘编辑传递表名")), "^\w+$") OrElse Not Regex.IsMatch(newsID, "^\d+$") Then Exit Sub
        Cmd.CommandText = "Select * from " & Vars("官网招聘编辑传递表名") & " where _Identify = " & newsID & ""
        Dim dt As Foxtable.DataTable = Cmd.ExecuteReader(False)
        Dim contentCol As String
        If Vars("官网招聘编辑传递表名") = "CMS_NEWS" Then
            contentCol = "ABOUT"
        Else
            contentCol = "岗位介绍"
        End If

        If e.Form.ExistControl("WebBrowser1") Then '控件是否存在,不存在执行会报错的
            ' Frames exist only once the page has built its editor; until then nothing is copied,
            ' and a later run of this handler tries again.
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                ' One-shot step: content goes into the frame only while the flag is 0, then the
                ' flag is set so later runs never overwrite the user's edits.
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = dt.DataRows(0).Item(contentCol)
                    Vars("编辑器校验") = 1
                End If
                ' Runs on every pass so TextBox1 mirrors the current editor HTML.
                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub


    ''' 招聘状态	单击时	
    Public Sub AKBYhQs7TIBbuPPHy(ByVal e As Foxtable.ControlEventArgs)
        Forms("V招聘模块_招聘状态流").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub


    ''' 创建匹配	单击时	
    Public Sub AbBuso1g3Xu3XwaLA(ByVal e As Foxtable.ControlEventArgs)
        ' Any one of the three permissions is enough.
        If Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_协调主管") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        ' A true result ends the handler before the form is shown.
        If Functions.Execute("ZM禁止连击") Then Exit Sub
        Forms("商务模块_流向管理新_三级分销匹配").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub


    ''' 初始化	完成时	
    Public Sub A8LqjjPZ20s8Uw9Kh(ByVal e As Foxtable.FormEventArgs)
        ' The account fields show masked placeholder text instead of stored values.
        e.Form.Controls("accountLoginName").text = "******"
        e.Form.Controls("accountLoginPassword").text = "******"
        e.Form.Controls("accountLoginRemarks").text = "******"
        e.Form.TimerEnabled = False
    End Sub


    ''' 单击时	
    Public Sub AIQELIkTzJNtDbXNu(ByVal e As Foxtable.ControlEventArgs)
        MsgBox("提示:只能选择一个文件,多个文件请先压缩成包")
        Dim oFD As New OpenFileDialog
        If oFD.ShowDialog = DialogResult.OK Then
            Dim FL As New Foxtable.FileInfo(oFD.FileName)
            ' 1024 * 1024 * 50 = 52,428,800 bytes; larger files are refused and the path field is
            ' left unchanged.
            If FL.Length > 1024 * 1024 * 50 Then
                MsgBox("无法选择大于50MB的文件作为附件")
                Exit Sub
            End If
            e.Form.Controls("附件路径").text = oFD.FileName
        End If
    End Sub


    ''' 初始化	完成时	
    Public Sub Ae2iZyAJ2n1fNzpMC(ByVal e As Foxtable.FormEventArgs)
        Dim t = Tables(e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", t.Name)
        t.DataTable.AddUserStyle("已完成", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("部分完成", Color.Green, Color.Black)
        e.Form.Controls("belongedYear").value = Now.Year
        ' The year is set first so button1's click handler runs with the current year.
        e.Form.Controls("button1").performClick()
        t.DataTable.AddUserStyle("设备拓展信息", Color.Gainsboro, Color.Black)
    End Sub


    ''' 单击时	
    Public Sub AUuV1fpUkVs5Stc3O(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Filter = "enabled = 1"
    End Sub


    ''' 人员选择	值更改时	
    Public Sub A2ryfx02h459c1Bqv(ByVal e As Foxtable.ControlEventArgs)
        Dim name As String = e.Sender.text
        Dim filter As String
        ' For name 张 each pass appends " or firstSalor Like '%张%'" and so on; quotes in the name
        ' are doubled to stay inside the literal.
        For Each i In {"firstSalor", "secondSalor", "thirdSalor", "endName"}
            filter = filter & " or " & i & " Like '%" & name.Replace("'", "''") & "%'"
        Next
        ' Removes the leading " or": Trim drops the space, then the o, then the r, leaving
        ' "firstSalor Like ... or secondSalor Like ...".
        filter = filter.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub


    ''' 初始化	完成时	
    Public Sub AHn7mRbJe6N1PqSRi(ByVal e As Foxtable.FormEventArgs)
        ' Highlights the current row and turns on list mode for the history grid.
        Tables("商务模块_流向管理_商业公司历史进出存_table1").DataTable.SysStyles("CurrentRow").BackColor = Color.Beige
        Tables("商务模块_流向管理_商业公司历史进出存_table1").ListMode = True
        '设置表格 1 的列不能编辑
        Dim allColsNotEdit = {"年", "月", "区域", "购货单位", "进货1号", "进货2号", "进货3号", "进货4号", "进货5号", "销量1号", "销量2号", "销量3号", "销量4号", "销量5号", "库存1号", "库存2号", "库存3号", "库存4号", "库存5号"}
        ' Locks every listed column against editing in Table1.
        For Each s In allColsNotEdit
            Tables(e.Form.Name & "_Table1").Cols(s).AllowEdit = False
        Next
    End Sub


    ''' 重置显示列	单击时	
    Public Sub A1Jg58eILjdxVHDpj(ByVal e As Foxtable.ControlEventArgs)

        ' Pairs of column name and width, separated by |.
        Dim showCols = "员工编号|50|员工姓名|70|职员身份|40|状态|50|发放情况|40|基本工资|40|计薪天数|40|缺勤应扣|60|病假天数|40|病假工资|40|考勤罚扣|40|工资调整|40|平时加班小时|40|周末加班小时|40|国定加班小时|40|加班工资|60|计件工资|40|考核工资|60|奖金|40|其他|40|补贴|40|工资总额|40|社保|60|公积金|60|其他扣款|40|个调税|40|其他代扣|40|其他补贴|40|实发工资|40|发放银行|100|银行卡号|100|邮箱|120|SJ|70|工资部门|70|项目|70|合同类型|60|职务|60|社保类型|70|公积金类型|70|入职日期|70|所属公司|80|开始日期|-1|结束日期|-1"
        Tables(e.Form.Name & "_Table1").SetColVisibleWidth(showCols)

    End Sub

End Module
