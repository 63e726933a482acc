' Event handlers for Foxtable forms and controls: buttons, form load and close events, and
' tooltips. Forms pass parameters to each other through the shared Vars collection: a caller sets
' keys and then shows a form, that form's load handler reads them, and its close handler resets
' them. Most handlers find their grid as the form name plus "_Table1". Option Compare Text makes
' the = and > string comparisons in this module ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Font
Imports Foxtable.Data
Imports C1.C1Excel
Imports C1.C1Zip
Imports Foxtable.Check
Imports Foxtable.Event
Imports System.Net.Mail
Imports System.Web
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports Foxtable.WinForm
Imports Foxtable.Web
Imports Newtonsoft.Json
Imports PDFView
Imports AesForJwm
Imports Microsoft.Office.Interop

Partial Public Module UserCode
    ''' <summary>
    ''' Fills every Vars key for the generic staff query form before calling Show, so the values are
    ''' already in place when that form opens. The filter condition is a SQL-style expression that
    ''' also admits any staffId listed in lyg_hr_sales_special_resign.
    ''' </summary>
    Public Sub AyWlrMrak5CbTUKDF(ByVal e As Foxtable.ControlEventArgs)
        '窗口传递人员信息自定义：员工姓名，员工编号，部门分组

        '找到传递人员的接收字段,如果多个就,隔开
        Vars("窗口传递人员字段") = "员工姓名,员工编号,部门分组"
        '窗口传递人员字段显示标题和宽度
        Vars("窗口传递人员字段表头") = "员工姓名|100|员工编号|80|部门分组|100"
        '窗口传递人员列过滤条件。以下输入到【窗口传递人员字段条件】的值，为个人转移可以传递的人员--通过逻辑能限制选取到的人员
        Vars("窗口传递人员字段条件") = "(moneyBeClear = 0 and (职员身份 = '销售' or  ( 职员身份 ='非销售' and 协调人员<> '' and 协调人员 is not null ))) or 员工编号 in (select staffId from lyg_hr_sales_special_resign)   "
        '通用哪个窗口调用；这里要写窗口名称，只能这么写
        Vars("通用模块_传递窗口名称") = e.Form.Name
        '将要传递的数据源字段设置
        Vars("通用模块_传递数据来源字段") = "员工编号"
        '控件接收字段
        Vars("通用模块_传递控件接收字段") = "staffId"


        '打开窗口【通用模块_人员信息_全自定义查询】
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub

    Public Sub AoSv17eThFnqGnKyU(ByVal e As Foxtable.ControlEventArgs)
        ' This is the same key that AihL0RGfjycF6A2mT reads into the operate control and
        ' A8twQEw5Y0phY6GD2 resets to an empty string.
        Vars("窗口传递参数文本") = "销售"
        Forms("假期管理_年假管理").Show()
    End Sub

    Public Sub AKQX0XMZ6FBCkyHWm(ByVal e As Foxtable.ControlEventArgs)
        ' Clears the name box and the employee-number box together so they stay paired.
        e.Form.Controls("部门档案员").text = ""
        e.Form.Controls("部门档案员工号").text = ""
    End Sub
    Public Sub A5vzg5pMVu9Iy1WEp(ByVal e As Foxtable.ControlEventArgs)
        Dim id As Integer

        '校验用户权限
        If Not CBool(Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理")) Then
            MsgBox("你没有权限")
            Exit Sub
        End If

        Dim tt As Table = Tables(e.Form.Name & "_Table1")
        ' This check only requires a current row to exist; the loops below then process every row
        ' in the table, not just the selected one.
        If tt.Current Is Nothing Then
            MsgBox("先选中要处理的行")
            Exit Sub
        End If
        Dim msg As String
        '先执行所有的减员操作，再执行所有的加员操作
        For Each dr As Row In tt.Rows
            ' The row id is the only argument passed to each named function.
            id = dr("id")
            '社保减员处理
            If dr("statusSS") = "待处理" Then
                If dr("changeType").contains("减员") Then
                    msg = Functions.Execute("社保减员", id)
                End If
            End If
            '公积金减员
            If dr("statusAF") = "待处理" Then
                If dr("changeType").contains("减员") Then
                    msg = Functions.Execute("公积金减员", id)
                End If
            End If
        Next

        For Each dr As Row In tt.Rows
            id = dr("id")
            '社保增员处理
            If dr("statusSS") = "待处理" Then
                ' Because this is If/ElseIf, a changeType that contains both 增员 and 基数调整 runs only
                ' the addition.
                If dr("changeType").contains("增员") Then
                    msg = Functions.Execute("社保增员", id)
                ElseIf dr("changeType").contains("基数调整") Then
                    msg = Functions.Execute("社保基数调整", id)
                End If
            End If

            '公积金增员处理
            If dr("statusAF") = "待处理" Then
                If dr("changeType").contains("增员") Then
                    msg = Functions.Execute("公积金增员", id)
                ElseIf dr("changeType").contains("基数调整") Then
                    msg = Functions.Execute("公积金基数调整", id)
                End If
            End If
        Next
    End Sub

    Public Sub A1CF2plwZDy7nMflo(ByVal e As Foxtable.ControlEventArgs)
        Dim year As Integer
        Dim mon As Integer
        year = e.Form.Controls("年").value
        mon = e.Form.Controls("月").value

        ' The filter matches on the year only. For example, year 2023 gives " year(离职日期)  = 2023
        ' and  离职类别 is null", which loads that year's leavers who have no leave category yet.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(离职日期)  = " & year & " and  离职类别 is null"
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AU6waDw1maUbx8ak1(ByVal e As Foxtable.ControlEventArgs)
        '解除校验
        Vars("编辑器校验") = 0
        e.Form.Controls("中介").text = e.Form.Controls("模版").text
    End Sub

    Public Sub AU7iybuDhRVUfhXhX(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table = Tables("物料管理子表")

        ' Without a current row, Current.datarow would fail, so the method exits before attempting
        ' the delete.
        If dt.Current Is Nothing Then
            MsgBox("请先选择要删除的数据")
            Exit Sub
        End If
        dt.Current.datarow.Delete()
    End Sub

    Public Sub Azt8NdOlcYx1Sjkxf(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_工作台_提交有问必答").Open()
    End Sub

    Public Sub AvMLtTUwgIGUp9UIJ(ByVal e As Foxtable.ControlEventArgs)
        Dim t11 As Table = Tables(e.Form.Name() & "_Table1")
        Dim clname As String
        For Each dr As Row In t11.Rows
            ' Each row appends its name and width, so rows (a,100) and (b,80) give "a|100|b|80|",
            ' which ends with a separator.
            clname = clname & dr("字段英文名") & "|" & dr("字段宽度") & "|"
        Next

        e.Form.Controls("clname").text = clname
    End Sub

    Public Sub ABC7kiUtbJGB6fdjo(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("获取下拉有效年", 2024)
    End Sub

    Public Sub AgMax2N5RRh2CdGJm(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub AgAJyzl6RtklabZKp(ByVal e As FormEventArgs)
        '''表头中文化函数 默认表头，这里把表头替换函数放入测试
        Dim t1 As Table = Tables(e.Form.Name & "_Table1")
        ' Header localization runs before button1 is clicked, so the filtering triggered by that
        ' click works on the renamed headers.
        Functions.Execute("表头中文化函数", t1.Name)
        '点播模索窗口;判断表头过滤
        e.Form.Controls("button1").performClick()

        t1.DataTable.AddUserStyle("设备拓展信息", System.Drawing.Color.Gainsboro, System.Drawing.Color.Black)

    End Sub

    Public Sub ACiBRlOyxpiWLbFuZ(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 职员身份 ='销售'  "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub Ak3F5Y1I0b62xWdf2(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("归零").performClick()

    End Sub

    Public Sub ATZ1RXzJifelhaH51(ByVal e As Foxtable.ControlEventArgs)
        Dim tip As String
        ' The lines are joined with vbCrLf, so the tooltip shows one prompt per line;
        ' AIaPc7RMgpKqV1T3b hides it again.
        tip = "是否前任或下任主任或学组带头人"
        tip = tip & vbCrLf & "与哪些同事上下级关系特别好或不好"
        tip = tip & vbCrLf & "与哪些科室外或院外同行关系特别好或者不好"
        tip = tip & vbCrLf & "有哪些同学同乡亲戚在任重要岗位或重要市场"

        e.Sender.ShowToolTip(tip)

    End Sub

    Public Sub AIaPc7RMgpKqV1T3b(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Public Sub Ao3W8YKSrmRsQwE6O(ByVal e As Foxtable.ControlEventArgs)
        Forms("证券模块_专利数据_选择优先权申请").Show()
    End Sub

    Public Sub AihL0RGfjycF6A2mT(ByVal e As FormEventArgs)
        ' A value of 0, which A8twQEw5Y0phY6GD2 writes on close, leaves the id control untouched.
        If Vars("窗口传递参数数字") > 0 Then
            e.Form.Controls("id").Value = Vars("窗口传递参数数字")
        End If
        e.Form.Controls("operate").Value = Vars("窗口传递参数文本")
    End Sub

    Public Sub A8twQEw5Y0phY6GD2(ByVal e As FormEventArgs)

        ' Resetting both parameters on close stops the next opening of this form from picking up
        ' stale values.
        Vars("窗口传递参数数字") = 0
        Vars("窗口传递参数文本") = ""
    End Sub

    Public Sub AFP644lW1r526VsWw(ByVal e As FormEventArgs)
        Tables(e.Form.Name & "_Table1").Sort = "填写日期 desc"
    End Sub

    Public Sub ABgu0KyliDRdo1ZNy(ByVal e As Foxtable.ControlEventArgs)
        Forms("内勤模块_费用计算_提成计算").Show()
    End Sub

    Public Sub ANHDrNwPcl4e2yGxw(ByVal e As Foxtable.ControlEventArgs)
        Dim txt As String = e.Sender.text

        Dim view As Foxtable.WinForm.TreeView = Forms("基础档案_行政区域_下拉树").Controls("TreeView1")
        ' An empty search skips the loop. Otherwise the first node whose text contains the input
        ' is selected and scrolled into view, and redraw is paused around the change.
        If txt > "" Then
            Dim t1 As Foxtable.WinForm.TreeNode

            For Each t1 In view.AllNodes
                If t1.Text.IndexOf(txt) >= 0 Then
                    view.StopRedraw()
                    view.SelectedNode = t1
                    t1.EnsureVisible()
                    view.ResumeRedraw()
                    Exit For
                End If
            Next
        End If
    End Sub

    Public Sub AlyoRHyklHOEjQ47c(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("筛选").PerformClick()
    End Sub

    Public Sub AtZRZGpcaxz9VepFG(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' Clearing the old groups first stops repeated clicks from stacking duplicate subtotal
        ' levels.
        t.SubtotalGroups.Clear()
        t.GroupAboveData = True  '组小计显示在表体上面
        t.TreeVisible = True  '折叠显示
        t.SpillNode = True    '外泄节点(分组汇总的)
        Dim subGroup As New SubtotalGroup
        subGroup.Aggregate = AggregateEnum.Count
        subGroup.GroupOn = "logistics"  '按物流分组
        subGroup.TotalOn = "logistics"  '统计物流列
        subGroup.Caption = "{0} 小计"   '小计标题
        t.SubtotalGroups.Add(subGroup)
        t.Subtotal(False)
        Dim r As Row
        Dim loName As String
        ' Count(True) and Rows(i, True) include the subtotal rows, which ordinary indexing skips.
        For i As Integer = 0 To t.Rows.Count(True) - 1
            r = t.Rows(i, True)
            If r.IsGroup Then   '如果是组
                ' The group caption is "{0} 小计". Stripping 小计 and trimming recovers the logistics
                ' name: for "顺丰 小计", loName is "顺丰".
                loName = r(t.Cols(0).Name).replace("小计", "").trim
                ' The count cell is replaced by text. For example, a group of 5 rows in which 3
                ' distinct non-empty trackingNo values exist for that logistics becomes
                ' "合计行数:5,有效运单数:3"; GetValues returns distinct values, so a repeated tracking
                ' number counts once.
                r("logistics") = "合计行数:" & r("logistics") & ",有效运单数:" & t.DataTable.GetValues("trackingNo", "trackingNo <>'' and logistics ='" & loName & "'", "").Count
            End If
        Next
        t.Cols("logistics").Width = 200
        ' Selecting the first cell only when rows exist avoids selecting into an empty grid.
        If Tables(e.Form.Name & "_Table1").Rows.Count > 0 Then Tables(e.Form.Name & "_Table1").Select(0, 0)
    End Sub

    Public Sub Aed9mKT0BhK3HspJw(ByVal e As FormEventArgs)
        With Tables(e.Form.Name & "_table1")
            Exit Sub
        End With
    End Sub

    Public Sub AyTrfc1ZVTrkSm9wU(ByVal e As FormEventArgs)
        '官网招聘——进入编辑页面时，需要的ID号加载到编辑器窗口上的对象
        If Not Forms("官网招聘模块").Opened Then
            MsgBox("参数错误,请联系管理员")
            e.Form.Close()
            Exit Sub

        End If
        e.Form.Controls("Label1").text = Vars("官网招聘编辑传递ID")
        e.Form.Controls("Label2").text = Vars("官网招聘编辑传递表名")

        ''加载时  --------------
        Dim view As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        view.Address = ProjectPath & "Attachments/editor/examples/simple.html"
        Dim cmd As SQLCommand = New SQLCommand
        cmd.ConnectionName = "官网数据源"
        Dim id As Integer = Vars("官网招聘编辑传递ID")
        ' The record is read from the 官网数据源 connection by its _Identify column, using the table
        ' name and id passed in Vars.
        cmd.CommandText = "Select * from " & Vars("官网招聘编辑传递表名") & " where _Identify = " & id & ""
        Dim dt As Foxtable.DataTable = cmd.ExecuteReader
        Dim bodyCol As String
        ' CMS_NEWS keeps its body text in ABOUT; any other table uses 岗位介绍.
        If Vars("官网招聘编辑传递表名") = "CMS_NEWS" Then
            bodyCol = "ABOUT"
        Else
            bodyCol = "岗位介绍"
        End If
        e.Form.Controls("TextBox1").text = dt.DataRows(0).Item(bodyCol)
        If dt.DataRows(0).Item("启用") = True Then
            e.Form.Controls("启用").checked = True
        End If
        e.Form.Controls("部门").text = dt.DataRows(0).Item("部门")
        e.Form.Controls("职位").text = dt.DataRows(0).Item("职位")
        e.Form.Controls("发布时间").text = dt.DataRows(0).Item("发布时间")

        ' Starts the form timer, which ticks every 500 ms once the record has been copied into the
        ' controls.
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 500
    End Sub

    Public Sub A4vq9VyCw5ZbF9Hoq(ByVal e As FormEventArgs)
        '解除校验
        Vars("编辑器校验") = 0
        '清空旧代码
        Vars("官网招聘编辑传递ID") = ""
        ' Clearing the id and table name on close means the next opening must receive fresh values
        ' from the caller.
        Vars("官网招聘编辑传递表名") = ""
    End Sub
End Module
