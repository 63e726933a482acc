Option Compare Text
Imports Foxtable
Imports Foxtable.Event
Imports System.Web
Imports System.Data.OleDb
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports belrilin.AES
Imports belrilin.Common
Imports belrilin.Communications


Partial Public Module UserCode

    ''' <summary>
    ''' Builds a sales bulletin from five queries that share one SQL template read from the form's
    ''' "sql" control. Each query swaps the placeholder 条件 for an inclusive date range on
    ''' DispatchList.dDate, sums dailyTotalMoney, and divides by 10000, so a raw total of 1234500 is
    ''' reported as 123.45.
    ''' </summary>
    Public Sub AQMZZ7LXMEoFDCawg(ByVal e As Foxtable.ControlEventArgs)
        Dim 数据, 数据2,数据3 As Foxtable.DataTable
        Dim v日,v月,v年,lastY,totalY  As Double
        Dim _内容,sql,sqlTemplate As String
        Dim date1,date2 As Date
        '-------------------------------------------------------每日推送销量
        date1=Now.Date
        ' For the daily figure both ends of the range are today's date, so the >= / <= pair
        ' selects only rows dated today.
        date2=Now.Date
        ' Replace returns a new string, so sqlTemplate keeps its 条件 placeholder and can be reused
        ' for every later range.
        sqlTemplate=e.Form.Controls("sql").text
        sql=sqlTemplate.Replace("条件","DispatchList.dDate >= '" & date2 & "' and DispatchList.dDate <= '" & date1 & "'")
        数据 = Functions.Execute("DataTableSQLSelect", "用友数据源", sql, false)
        ' When no rows come back the figure is set to 0 and Compute is not called.
        If 数据.DataRows.Count >0 Then
            v日=数据.Compute("sum(dailyTotalMoney)")/10000
        Else
             v日=0
        End If 
        '--------------------------------------------------------本月销量
        date1=Now.Date
        ' Month-to-date runs from day 1 of the current month through today.
        date2=new Date(now.Year,Now.Month,1) '月初
        sql=sqlTemplate.Replace("条件","DispatchList.dDate >= '" & date2 & "' and DispatchList.dDate <= '" & date1 & "'")
        数据 = Functions.Execute("DataTableSQLSelect", "用友数据源", sql, false)
        If 数据.DataRows.Count >0 Then
            v月=数据.Compute("sum(dailyTotalMoney)")/10000
        Else
             v月=0
        End If 
        '--------------------------------------------------------本年销量
        date1=Now.Date
        ' Year-to-date runs from 1 January of the current year through today.
        date2=new Date(Now.Year,1, 1) '年初
        sql=sqlTemplate.Replace("条件","DispatchList.dDate >= '" & date2 & "' and DispatchList.dDate <= '" & date1 & "'")
        数据 = Functions.Execute("DataTableSQLSelect", "用友数据源", sql, false)
        If 数据.DataRows.Count >0 Then
            v年=数据.Compute("sum(dailyTotalMoney)")/10000
        Else
             v年=0
        End If 
        '---------------------------------------------------------去年（同期销量）
        date1=Now.AddYears(-1).Date
        ' The same month last year is taken as a whole month. date1 moves back one year, then
        ' jumps to that month's last day via DaysInMonth, so it covers the full month rather than
        ' stopping at today's day number. In month 2, this gives day 29 when the previous year was
        ' a leap year and day 28 otherwise.
        date1=new Date(date1.Year,date1.Month,Date.DaysInMonth(date1.Year,date1.Month))
        date2=new Date(now.Year-1,Now.Month,1) '月初
        sql=sqlTemplate.Replace("条件","DispatchList.dDate >= '" & date2 & "' and DispatchList.dDate <= '" & date1 & "'")
        数据 = Functions.Execute("DataTableSQLSelect", "用友数据源", sql, false)
        If 数据.DataRows.Count >0 Then
             lastY=数据.Compute("sum(dailyTotalMoney)")/10000
        Else
             lastY=0
        End If 
        '---------------------------------------------------------去年总计
        date1=new Date(Now.Year-1,12,31)
        date2=new Date(now.Year-1,1,1) '年初
        sql=sqlTemplate.Replace("条件","DispatchList.dDate >= '" & date2 & "' and DispatchList.dDate <= '" & date1 & "'")
        数据 = Functions.Execute("DataTableSQLSelect", "用友数据源", sql, false)
        If 数据.DataRows.Count >0 Then
             totalY=数据.Compute("sum(dailyTotalMoney)")/10000
        Else
             totalY=0
        End If 
        '--------------------------------------------------------------输入内容
_内容="您好,以下是销量快报" & vbCrLf & "今天完成销量" & Format(v日,"0.00") & "万元," & vbCrLf & "本月完成销量" & Format(v月,"0.00") & "万元," & vbCrLf & "今年完成销量" & Format(v年,"0.00") & "万元;" _
& vbCrLf & "去年同月销量为" & Format(lastY,"0.00") & "万元," _
& vbCrLf & "去年总销量为" & Format(totalY,"0.00") & "万元;" _
& vbCrLf & "本月已完成去年同期的" & Format(IIf(lastY = 0, 0, v月/lastY),"00.0%") _
& vbCrLf & "今年已完成去年总销量的" & Format(IIf(totalY = 0, 0, v年/totalY),"00.0%") 
          ' The message text is handed to the push function together with the code "00000". In the
          ' two ratio lines, IIf prints 0 when the base figure is 0, and the "00.0%" format
          ' multiplies by 100, so 45/60 appears as 75.0%.
          Functions.Execute("企业微信琅琊阁推送消息", "00000", _内容)
    End Sub
    ''' <summary>
    ''' Items are appended in the table's column order and never cleared first, so running this
    ''' twice would list each column twice.
    ''' </summary>
    Public Sub ANnObjI64kSzs9pfS(ByVal e As Foxtable.FormEventArgs)
        '动态加载考试统计表的字段到列表框
        Dim lb As Foxtable.WinForm.CheckedListBox
        lb =e.Form.Controls("CheckedListBox1")      '获得列表框
        For Each dc As Foxtable.DataCol In Foxtable.DataTables("考试统计表").DataCols '遍历所有列
            If dc.Name <> "GUID" Then                               '过滤某些列
                lb.Items.Add(dc.Name)                               '添加到列表
            End If
        Next
    End Sub
    ''' <summary>
    ''' Points WebBrowser1 at the editor page and turns on the form timer at 500 ms, so timer-driven
    ''' code such as the sync method runs every half second.
    ''' </summary>
    Public Sub AD7m9XPKqSL90WByx(ByVal e As Foxtable.FormEventArgs)
        '加载HTML编辑器
        Dim wb As Foxtable.WinForm.WebBrowser
        wb =e.Form.Controls("WebBrowser1")
        wb.Address ="http://www.editor-host.example/WEB2015/sysfile/editor/examples/default.html"
        e.Form.TimerEnabled=True   '将定时器的Enabled属性设置为True（默认是False)
        e.Form.TimerInterval=500
    End Sub    
    ''' <summary>
    ''' The sync only acts once the editor page has at least one frame. While the flag 编辑器校验 is 0,
    ''' TextBox1's text is pushed into the frame body once and the flag is set to 1. After that,
    ''' every tick copies the frame's HTML back into TextBox1, so edits flow from the editor to the
    ''' text box and not the other way. The seed step runs again only while the flag is 0.
    ''' </summary>
    Public Sub Ai2MlmPKG6KbqHyGk(ByVal e As Foxtable.FormEventArgs)
        '需求提出中的表单定时运行，让编辑器输入框与文本框同步
       if e.Form.ExistControl("WebBrowser1") AndAlso e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count>0 Then   
            If Vars.Var("编辑器校验")=0 Then
                  e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml=e.Form.Controls("TextBox1").text
                  Vars.Var("编辑器校验")=1
            End If
            e.Form.Controls("TextBox1").text=e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml 
        End If
    End Sub  

    Public Sub AbtJw7pgYb4apE4jP(ByVal e As Foxtable.FormEventArgs)
        Dim enterpriseId As String
        enterpriseId=Vars.Var("窗口传递参数文本")
        Dim t As Foxtable.Table
        t = Foxtable.Tables(e.Form.Name & "_Table1")
        ' Single quotes are doubled so a value such as a'b stays one string literal. Only rows
        ' whose staffId equals the passed text are loaded, and they are then shown newest
        ' createTime first.
        T.DataTable.LoadFilter = "staffId = '" & Replace(enterpriseId, "'", "''") & "'"
        t.DataTable.Load()
        t.Sort ="createTime desc"
    End Sub
    Public Sub ASkjTpS1gzJlAPy3r(ByVal e As Foxtable.FormEventArgs)
        '窗体打开是调用
        '连接追溯码数据源窗体公共函数
        Functions.Execute("连接追溯码数据源") 
    End Sub
    Public Sub ASpKR9AGyU8xs4pg0(ByVal e As Foxtable.ControlEventArgs)
        Tables("行政模块_档案管理_table5").Current("在档份数")=Tables("行政模块_档案管理_table5").Current("份数")
    End Sub

    Public Sub APy4lurMC5yhI6KP3(ByVal e As Foxtable.ControlEventArgs)
        ' The year list comes from the named function, with 2019 passed as its starting year.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年",2019) '创建年份选择列表
    End Sub
    Public Sub AzFmhqqjRYl0VCeFo(ByVal e As Foxtable.ControlEventArgs)
        ' The table is loaded only when it is not already present, so repeated clicks do not
        ' reload it before the history form is shown.
        If Not Foxtable.DataTables.Contains("商务模块_商业公司进出存") Then
            Foxtable.DataTables.Load("商务模块_商业公司进出存")
        End If
        Foxtable.Forms("商务模块_流向管理_商业公司历史进出存").Show()
    End Sub

    Public Sub AM6cVH059rutZZgDL(ByVal e As Foxtable.ControlEventArgs)
        '保存此窗体数据源
        Foxtable.Tables(e.Form.Name & "_Table1").Save()
    End Sub

    Public Sub AyBFfZubdxSImd1PA(ByVal e As Foxtable.ControlEventArgs)
        ' A row passes when the search text appears anywhere in the name, mailbox or employee
        ' number. Empty text gives Like '%%', which matches any non-null value.
        Foxtable.Tables(e.Form.Name & "_Table1").Filter ="  员工姓名  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%' " _
        & " or  公司邮箱  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") _
        & "%' or  员工编号  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%'    " 
    End Sub
    Public Sub AUBzYLn7h0hIQUhZw(ByVal e As Foxtable.ControlEventArgs)
        Dim drugType As String
        drugType = e.Sender.text
        ' 畅迪 and 畅皓 enable and show changdi2–5 with their labels and hide Label4–6. 花粉 leaves only
        ' changdi2–3 active and shows Label4–6. Any other value clears, disables and hides
        ' changdi2–5 and hides Label4–6.
        If drugType = "畅迪" Or drugType = "畅皓" Then
            For i As Integer = 2 To 5
                e.Form.Controls("changdi"+i.ToString()).enabled=True
                e.Form.Controls("labelDrug"+i.ToString()).Visible=True
                e.Form.Controls("changdi"+i.ToString()).Visible=True
            Next
            For i As Integer = 4 To 6
                e.Form.Controls("Label"+i.ToString()).Visible=False
            Next
        ElseIf  drugType="花粉" Then
            For i As Integer = 2 To 4
                e.Form.Controls("changdi"+i.ToString()).enabled=True
                e.Form.Controls("labelDrug"+i.ToString()).Visible=True
                e.Form.Controls("changdi"+i.ToString()).Visible=True
            Next
            ' The previous loop also showed changdi4, so this loop turns changdi4 and changdi5
            ' back off and clears their values, leaving only changdi2 and changdi3 active.
            For i As Integer = 4 To 5
                e.Form.Controls("changdi"+i.ToString()).value=Nothing
                e.Form.Controls("changdi"+i.ToString()).enabled=False
                e.Form.Controls("changdi"+i.ToString()).Visible=False
                e.Form.Controls("labelDrug"+i.ToString()).Visible=False
            Next
            For i As Integer = 4 To 6
                e.Form.Controls("Label"+i.ToString()).Visible=True
            Next
        Else
            For i As Integer = 2 To 5
                e.Form.Controls("changdi"+i.ToString()).value=Nothing
                e.Form.Controls("changdi"+i.ToString()).enabled=False
                e.Form.Controls("changdi"+i.ToString()).Visible=False
                e.Form.Controls("labelDrug"+i.ToString()).Visible=False
            Next
            For i As Integer = 4 To 6
                e.Form.Controls("Label"+i.ToString()).Visible=False
            Next
        End If
    End Sub   
    Public Sub AXCkKknmz7a14tiBb(ByVal e As Foxtable.ControlEventArgs)
        Dim year As Integer = Now.Year
        Dim YearList As String=""
        ' The list counts down from the current year to 2023, and each entry is prefixed with "|",
        ' so in year Y the result is "|Y|Y-1|...|2023". If the current year were before 2023 the
        ' loop would not run and the list would be empty.
        For i As Integer = Now.Year To 2023 Step -1
            YearList=YearList & "|" & i
        Next
        e.Sender.ComboList=YearList
    End Sub
    Public Sub Aotutaa7WSlX6cedr(ByVal e As Foxtable.ControlEventArgs)
    Functions.Execute("打开窗口通用方法","开发市场管理_选择市场",1)
        
    End Sub

    Public Sub AeFdiEogSD5AONoro(ByVal e As Foxtable.ControlEventArgs)
    ' Shows only rows with department id 0 and drops the hospital named 测试医院.
    Foxtable.Tables(e.Form.Name & "_Table1").Filter ="JWM_department_id = 0 and JWM_hospital_name <> '测试医院'"       
    End Sub

    Public Sub AIe0Eu7WUDKnhpQgy(ByVal e As Foxtable.ControlEventArgs)
        ' These Vars must be set before Open so the lookup form can read them. The two pipe lists
        ' pair by position: 员工编号 fills 负责人工号, and 员工姓名 fills 部门负责人.
        Vars.Var("通用模块_传递窗口名称")="销售协调销售架构管理增加节点"
        Vars.Var("通用模块_传递数据来源字段")="员工编号|员工姓名"
        Vars.Var("通用模块_传递控件接收字段")="负责人工号|部门负责人"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub ALNYOnpOnjU99Xwol(ByVal e As Foxtable.ControlEventArgs)
' Reject discards unsaved edits on the current row before editing is locked and the form closes.
Foxtable.Tables("V招聘模块_人事管理_岗位管理").Current.Reject()
Foxtable.Tables("V招聘模块_人事管理_岗位管理").AllowEdit =false
e.Form.Close()
    End Sub

    Public Sub AYGVDAraJsCjyPK9S(ByVal e As Foxtable.ControlEventArgs)
' An empty LoadFilter makes the following Load bring in every row of the table.
Foxtable.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""     '过滤显示的行数，防止出现DataView无法编辑的情况
Foxtable.Tables(e.Form.Name & "_table1").DataTable.Load()     '加载表到内存
    End Sub

    Public Sub AtFhU2Z5zgpAasXQN(ByVal e As Foxtable.ControlEventArgs)
Foxtable.Forms("G劳资模块_销售离职流程表_导出设置窗口").Open()
Foxtable.Forms("G劳资模块_销售离职流程表_导出设置窗口").Show()
    End Sub

    Public Sub AhehNg2MtNpjjFl13(ByVal e As Foxtable.ControlEventArgs)
e.Form.Close()
    End Sub

    Public Sub A0t58Owa00njV0WOC(ByVal e As Foxtable.ControlEventArgs)
' The mode text 新增 is stored before the work-order form is shown, so the form can read it when it
' opens.
Vars.Var("窗口传递文本参数")="新增"                          
Foxtable.Forms("系统_日常运维_创建工单").Show()
    End Sub

End Module
