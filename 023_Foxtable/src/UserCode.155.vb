' Event handlers for Foxtable forms and their controls, nearly all of which find a form's grid by
' joining the form name with "_Table1". They reload data by setting LoadFilter and then calling
' Load, filter visible rows from typed text, open other forms, and set up grid styles when a form
' loads. Handlers hand work to one another through performClick on named buttons, and pass values
' to the forms they open through global Vars entries set just before the open call. Option Compare
' Text makes the string comparisons here ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    Public Sub Ap1sR7hMWTOPVG61v(ByVal e As ControlEventArgs)
        Dim year As Integer = e.Form.Controls("year").value
        Dim month As Integer = e.Form.Controls("month").value
        ' When the checkbox is ticked, only rows of the chosen year and month are loaded;
        ' otherwise every row with beDel = 0 is loaded. Year and month are converted to Integer
        ' first, so only numbers reach the filter text.
        If e.Form.Controls("CheckBox1").checked = True Then
            Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.beDel = 0 and a.belongedYear = " & year & " and a.belongedMonth = " & month
        Else
            Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.beDel = 0"
        End If
        Tables.Item(e.Form.Name & "_Table1").DataTable.Load()


        ' The empty Then branch means the column is added only when it is missing, so running this
        ' handler again does not try to add a second 数量 column.
        If Tables(e.Form.Name & "_Table1").Cols.Contains("数量") Then
        Else
            Tables(e.Form.Name & "_Table1").DataTable.DataCols.Add("数量", GetType(Integer))
        End If


        Dim r As Row
        ' Each row gets the count of rows in this table that share its staffId, leaving out rows
        ' whose status is 已作废. For example, three rows for one staffId with one of them voided
        ' would each get 2.
        For Each r In Tables(e.Form.Name & "_Table1").Rows
            r("数量") = Tables(e.Form.Name & "_Table1").Compute("count(staffId)", "staffId ='" & r("staffId") & "' and status<> '已作废'")
        Next

        ' The combo lists are rebuilt from the data just loaded, with 全部 added as the first
        ' choice.
        e.Form.Controls("formerCompany").comboList = "全部|" & Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("formerCompany", "", "")
        e.Form.Controls("company").comboList = "全部|" & Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("company", "", "")
        ' Runs whatever button13 does, after the reload and the count column are ready.
        e.Form.Controls("button13").performClick()
    End Sub
    Public Sub AEuaUznsMPjesqui9(ByVal e As ControlEventArgs)
        '判断控件的值
        If e.Form.Controls("员工编号").text = "" Then
            MessageBox.Show("员工编号不可为空!")
            Exit Sub
        End If


        If e.Form.Controls("员工姓名").text = "" Then
            MessageBox.Show("员工姓名不可为空!")
            Exit Sub
        End If

        ' The three Vars entries are written before the query form opens, so they are already in
        ' place when it starts; the two field lists pair up by position, separated by "|".
        Vars("通用模块_传递窗口名称") = "劳资模块_人员档案_新增员工"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "上级编号|上级姓名"
        Forms("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub AtSW0KRvA0m7VyR34(ByVal e As ControlEventArgs)
        ' Loads the detail table only when it is not already loaded, so an existing copy and any
        ' unsaved changes in it are not reloaded.
        If not Datatables.Contains("内勤模块_纯销明细") then Datatables.Load("内勤模块_纯销明细")
        Forms("销售模块_销售工作台_纯销填报").Open(Integer.MaxValue,Integer.MaxValue)
    End Sub

    Public Sub A6Tw8X8MWyw3yWxPk(ByVal e As ControlEventArgs)
        ' Single quotes are doubled so typed text cannot break the quoted Like pattern; a row
        ' matches when either column contains the text.
        Tables("劳资模块_人员离职_离职管理_table1").Filter = "  工号  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%' or 姓名  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%'   "
    End Sub
    Public Sub ADqfAqT0fKuMt6qAJ(ByVal e As ControlEventArgs)
        Dim 开工时间 As Date
        开工时间 = e.Sender.value
        ' Dates before 2000-1-1 are cleared. A value exactly equal to 2000-1-1 is left unchanged
        ' here and also in the next handler.
        If 开工时间 < #2000-1-1# Then
            e.Sender.value = nothing
        End If
    End Sub
    Public Sub ARfe0pmhAbWsNGgyX(ByVal e As ControlEventArgs)
        Dim 开工时间 As Date
        开工时间 = e.Sender.value
        ' Later dates are moved to the first day of their month, so 2024-03-17 becomes 2024-03-01.
        If 开工时间 > #2000-1-1# Then
            e.Sender.value = new Date(开工时间.Year,开工时间.Month,1)
        End If
    End Sub


    Public Sub AJQSFEe5RNtIm6VQc(ByVal e As ControlEventArgs)
        e.Sender.ShowToolTip("此处填写本月计划销量总金额,单位万!")
    End Sub


    Public Sub Anved6e430WKJN9yd(ByVal e As ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub
    Public Sub AdQWBm0PqA7w03ntA(ByVal e As ControlEventArgs)
        '获取文本框的值
        Dim t As String = e.Sender.text


        '过滤
        Tables(e.Form.Name & "_Table1").Filter = "员工编号 like '%" & t.Replace("'", "''") & "%' or 员工姓名 like '%" & t.Replace("'", "''") & "%'"
    End Sub
    Public Sub AhsVc2AhgC9WZHRJP(ByVal e As ControlEventArgs)
        With e.Sender
            ' The button's own text holds the on/off state, so each click flips both the text and
            ' the form timer.
            If .text = "已开启自动刷新" Then
                .text = "已关闭自动刷新"
                e.Form.TimerEnabled = false
            Else
                .text = "已开启自动刷新"
                e.Form.TimerEnabled = True
            End If
        End With
    End Sub
    Public Sub A1nJkCpKvtE6rXtmy(ByVal e As FormEventArgs)
        '表格合并
        With Tables(e.Form.Name & "_Table1")
            .MergeMode = 1
            .MergeCols.Clear()
            .MergeCols.Add("省份")
            .MergeCols.Add("区域")
            .MergeCols.Add("经理")
            .AllowMerge = True
        End With

      ' Registers named styles on the grid's data table, each one made bold straight after it is
      ' added.
      DataTables(e.Form.Name & "_Table1").AddUserStyle("岗前人员", Color.Green, Color.White)
        DataTables(e.Form.Name & "_Table1").Styles("岗前人员").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("异常", Color.Pink, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("异常").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("粉色", Color.Pink, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("粉色").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("黄色", Color.Yellow, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("黄色").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("灰色", Color.Silver, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("灰色").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("绿色", Color.Green, Color.White)
        DataTables(e.Form.Name & "_Table1").Styles("绿色").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("蓝色", Color.CornflowerBlue, Color.White)
        DataTables(e.Form.Name & "_Table1").Styles("蓝色").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("橙红", Color.Tomato, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("橙红").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("大红", Color.Red, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("大红").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("整行橙", Color.Orange, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("整行橙").FontBold = true
        DataTables(e.Form.Name & "_Table1").AddUserStyle("整行深黄", Color.Gold, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("整行深黄").FontBold = true
        Tables(e.Form.Name & "_Table1").Cols("促销市场").width = 300
        Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
        ' Clears any sort that is in effect.
        Syscmd.Sort.UnSort()
    End Sub
    Public Sub A0M7W56WUIkpOxepI(ByVal e As ControlEventArgs)
        Vars("窗口传递参数文本") = "新增"
        Forms("销售模块_个体工商户管理_流转记录").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub
    Public Sub AsHVKMwUQOKtNAXjm(ByVal e As ControlEventArgs)
        With Tables(e.Form.name & "_Table1")
            dim 行 as row
            ' Ticks every row in the grid.
            for each 行 in .rows
                行.checked = True
            next
        End with
    End sub

    Public Sub Ajd0UkSVHWzDu8xGw(ByVal e As ControlEventArgs)
        Vars("窗口传递参数文本") = "新增"

        Functions.Execute("打开窗口通用方法", "招聘模块_销售招聘需求_详情", 1)
    End Sub

    Public Sub AE2638F5fzkpb9Dg9(ByVal e As ControlEventArgs)
        dim list as string = ""
        ' Counts down from the current year to 2023, and each year is added after a "|", so the
        ' list starts with a separator: in 2025 it is "|2025|2024|2023". If the current year were
        ' before 2023, the list would stay empty.
        for i as integer = Now.Year to 2023 step -1
            list = list & "|" & i
        next
        e.Sender.ComboList = list
    End sub

    Public Sub ATWHEslgj4KBipLJV(ByVal e As ControlEventArgs)
        Dim str As String = "是否前任或下任主任或学组带头人"
        str += vbcrlf & "与哪些同事上下级关系特别好或不好"
        str += vbcrlf & "与哪些科室外或院外同行关系特别好或者不好"
        str += vbcrlf & "有哪些同学同乡亲戚在任重要岗位或重要市场"

        e.Sender.ShowToolTip(str)

    End sub

    Public Sub AYKoZczexiO08UH40(ByVal e As ControlEventArgs)
        e.Sender.HideToolTip()
    End sub
    Public Sub AfFJ9EwgfrE5jG2ID(ByVal e As ControlEventArgs)
        Forms("快递地址管理").Show(Integer.MaxValue, Integer.MaxValue)
    End sub

    Public Sub AMPBO7i8DjYx3jMMh(ByVal e As ControlEventArgs)
        e.Form.Controls("引入表格").performClick()
    End sub

    Public Sub AQmUXSKKDCCCMUK2A(ByVal e As ControlEventArgs)
        e.Form.Close()
    End sub

    Public Sub A1nTXv8TWoyjBhClO(ByVal e As FormEventArgs)
        Dim b as Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        ' Points the browser control at a fixed local PDF path.
        b.Address = "D:\Program Files\企业微信\数据\WXWork\1000000000000001\Cache\File\2024-12\2024-12-13-08-57-28_000001.pdf"
    End sub

    Public Sub AjsgaXYk4kOlT07R2(ByVal e As ControlEventArgs)
        ' Throws away the unsaved edits on the current row of the maintenance-fee grid, then
        ' closes this form.
        Tables("内勤模块_费用计算_维护费管理_Table1").Current.Reject
        e.Form.Close
    End sub

    Public Sub AxgQJdWPGcgfvvHGe(ByVal e As ControlEventArgs)
        ' The combo is filled from the main form's table only while that form is open; otherwise
        ' the user is told and this form closes.
        If forms("固定资产管理").opened = True then
            ' The control's name is used as the column name to list.
            e.sender.ComboList = tables("固定资产管理_Table1").DataTable.GetComboListString(e.sender.name, "", "")
        else
            MsgBox("主窗口已关闭")
            e.Form.Close()
        End if
    End sub
    Public Sub AscjTGwrIGZ9xHdpN(ByVal e As ControlEventArgs)
        e.Form.Controls("button13").performClick()
    End Sub

    Public Sub A5AQy7nvDOqYYlEu1(ByVal e As ControlEventArgs)
        ' Reloads only rows with beDel=0, then shows the newest updateTime first.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "updateTime desc"
    End Sub

    Public Sub AvPzN6bGp8yBzmPT3(ByVal e As FormEventArgs)
        '设置控件字体
        For Each c As Foxtable.WinForm.Control In e.Form.Controls
            c.Font = New Font("微软雅黑", 9)
        Next

        ' Builds an in-memory table named 统计 with two string columns of length 32 and binds it to
        ' the Table1 control so it can be edited.
        Dim tb As New DataTableBuilder("统计")
        tb.AddDef("来源字段", GetType(String), 32)
        tb.AddDef("接收字段", GetType(String), 32)

        With e.Form.Controls("Table1").Table
            .datasource = tb.BuildDataSource
            .allowedit = True
            .AllowResizeRow = False
            '为空区域显示设置
            .DataTable.SysStyles("EmptyArea").BackColor = Color.WhiteSmoke
            '隔行显示设置
            .DataTable.SysStyles("Alternate").BackColor = Color.LightCyan
        End With
    End Sub

    Public Sub AwaLEyQu2PJU2zeMm(ByVal e As FormEventArgs)
        '获取当前周几,0-6
        Dim 周几 As Integer = Now.DayOfWeek
        If 周几 = 0 Then 周几 = 7
        e.Form.Controls("interviewDateStart").value = Now.Date.AddDays(-周几 + 1)

        e.Form.Controls("interviewDateEnd").value = Now.Date.AddDays(7 - 周几)

        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' Column headers are processed before the refresh button is clicked, and the styles are
        ' added afterwards.
        Functions.Execute("表头中文化函数", t.Name)
        e.Form.Controls("刷新").performClick


        t.DataTable.AddUserStyle("不合适", Color.LightGray, Color.Black)
        t.DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        t.DataTable.AddUserStyle("录用", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("已完成面试", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("姓名", Color.Cyan, Color.Black)
    End Sub

    Public Sub A8hL4CPNsw7t2M9rc(ByVal e As ControlEventArgs)
        Vars("窗口传递参数文本") = "rule_tc"
        Forms("点刺_特殊费用规则_快速生成").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AMGOlotPKZSOvEkSi(ByVal e As ControlEventArgs)
        Dim t As string = e.sender.text
        Dim str As string
        Dim strList() as string = new string(){"storageName","hName","staffName","staffId"}
        Dim Col as string
        For Each Col In strList
            ' Each pass adds " or " in front, so the text begins with a stray " or ".
            str = str   & " or " & Col & " like '%" & t.Replace("'", "''") & "%'"
        Next
        ' Tracing the trim: Trim drops the leading space, Trim("o") drops the leading o, and
        ' Trim("r") drops the r, leaving " storageName like ...". The text always ends with "%'",
        ' so the end of the string is not touched.
        str = str.Trim().Trim("o").Trim("r")
        Tables(e.Form.name & "_Table1").Filter = str

    End Sub

    Public Sub AGKLqg7DPGEfjN8dE(ByVal e As ControlEventArgs)
        ' An empty LoadFilter loads every row, sorted by 入职日期 from earliest to latest.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()

    End Sub
End Module
