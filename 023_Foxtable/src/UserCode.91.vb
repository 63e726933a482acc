Option Compare Text
Imports System.IO
Imports Foxtable.WinForm
Imports Foxtable
Imports System.Reflection.Emit
Imports System.Security.Cryptography
Imports Foxtable.Com
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Transactions
Imports System.Net.Mail
Imports System.Net.Security
Imports System.Data.OleDb

Partial Public Module UserCode

    ''' <summary>
    ''' Sets the year and month controls from the "返回当前薪资年月" result before clicking button5, so
    ''' whatever button5 does sees them. Header localisation and the named user styles follow, and
    ''' those style names ("明显", "增员" and so on) carry the listed back and fore colours for the
    ''' table's DataTable.
    ''' </summary>
    Sub A8nD2jmEQfpvagc9F(ByVal e As Foxtable.FormEventArgs) '窗口加载事件
        Dim t1 As Table = Tables(e.Form.Name & "_Table1")
        Dim d As Date = CDate(Functions.Execute("返回当前薪资年月"))
        e.Form.Controls("belongedYear").value = d.Year
        e.Form.Controls("belongedMonth").value = d.Month
        e.Form.Controls("button5").performClick
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        t1.DataTable.AddUserStyle("明显", Color.Orange, Color.Black)
        t1.DataTable.AddUserStyle("不明显", Color.White, Color.LightGray)
        t1.DataTable.AddUserStyle("增员", Color.Lime, Color.Black)
        t1.DataTable.AddUserStyle("减员", Color.Red, Color.Black)
        t1.DataTable.AddUserStyle("已操作", Color.Lime, Color.Black)
    End Sub

    Sub AcXO41AmZq71jCFWf(ByVal e As Foxtable.ControlEventArgs) '全选
        Dim mTable As Table = Tables(e.Form.Name & "_Table1")
        ' Copies the sender's checked state onto every row of the form's Table1, so unchecking
        ' clears all row checks.
        If e.Sender.Checked Then
            For Each r As Row In mTable.Rows
                r.Checked = True
            Next
        Else
            For Each r As Row In mTable.Rows
                r.Checked = False
            Next
        End If
    End Sub

    Sub ATTNlt4We7X4P7e87(ByVal e As Foxtable.ControlEventArgs) '人事操作
        ' With no current row in Table1, the operation form is not opened.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MessageBox.Show("当前没有选择任何员工!")
            Exit Sub
        End If
        Forms("劳资模块_人员档案_人事操作单").Open
    End Sub

    Sub ALiz0w2VSAsbum756(ByVal e As Foxtable.ControlEventArgs) '选择员工
        ' Shares the caller form name and two pipe-separated lists through Vars. The lists pair up
        ' by position: 员工编号 goes with staffId, and 员工姓名 goes with staffName.
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "staffId|staffName"
        Forms("通用模块_人员信息_快速查询").Open
    End Sub

    Sub AHLYjh9d8I0ldVFDR(ByVal e As Foxtable.FormEventArgs) '窗口加载事件
        ' An empty shared text var leaves templateId untouched and only shows a message.
        If Vars("窗口传递参数文本") <> "" Then
            e.Form.Controls("templateId").Value = Vars("窗口传递参数文本")
        Else
            MessageBox.Show("缺少必要参数！")
        End If
    End Sub

    Sub ADKwKFbjZXXPzTLKU(ByVal e As Foxtable.ControlEventArgs) '获取有效年
        ' The year list function receives 2024 as its argument.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)
    End Sub

    Sub AbBkx6wkiurJVkTtG(ByVal e As Foxtable.ControlEventArgs) '清除
        ' Clearing sets endDate to a far-future value rather than leaving it empty.
        e.Form.Controls("endDate").value = "2099-12-31"

    End Sub

    Sub AsDFFf1xpoxbqUIf7(ByVal e As Foxtable.ControlEventArgs) '导入
        ' 订单 is loaded only if it is not already in DataTables, so the clear and merge below
        ' always have a table.
        If DataTables.Contains("订单") Then
        Else
            DataTables.Load("订单")
        End If
        Dim ofd As New OpenFileDialog()
        ofd.Filter = "Excel文件|*.xls;*.xlsx"
        If ofd.ShowDialog() = DialogResult.OK Then
            Dim filepath As String = ofd.FileName
            Dim m As New Merger
            m.SourcePath = filepath
            ' The Merger format is chosen from the path: any path containing ".xlsx" after
            ' lowercasing uses Excel2007, and everything else, including .xls, uses Excel.
            If filepath.ToLower().Contains(".xlsx") Then
                m.format = "Excel2007"
            Else
                m.format = "Excel"
            End If
            m.SourceTableName = "Sheet1$"
            m.DataTableName = "订单"
            ' Existing rows are cleared before the merge, so the rows from Sheet1 replace the old
            ' rows instead of being added to them.
            DataTables("订单").DataRows.Clear(True)
            m.Merge
        End If
    End Sub

    Sub Ahc5v8ZAoVcYWcUAZ(ByVal e As Foxtable.ControlEventArgs) '获取有效年
        ' Lists the years from 2019 through the year two months ahead, so in November or December
        ' the list already includes next year. arr starts as Nothing, which & treats as empty, so
        ' the result begins with "|".
        Const minYear As Integer = 2019
        Dim arr As String
        Dim maxY As Integer = Now.AddMonths(2).Year

        For y As Integer = minYear To maxY
            arr &= "|" & y
        Next

        e.Sender.ComboList = arr
    End Sub

    Sub Al5nwyihaXeC2Ww4o(ByVal e As Foxtable.ControlEventArgs) '系统升级
        Dim url As String = "http://www.update.example/jingwumen/update/update2.zip"
        ' Starting a Process whose File is a URL hands it to the shell, which opens it with the
        ' default handler.
        Dim p As New Process
        p.File = url
        p.Start
    End Sub

    Sub AkdJOTBIvfavT0r31(ByVal e As Foxtable.ControlEventArgs) '同步成长历程

    End Sub

    Sub AivUidieXZFYzt7pu(ByVal e As Foxtable.FormEventArgs) '窗口加载事件
        ' Vars("r") is the row index into ZM_基础档案_邮件模版. Without it, nothing is set up and the
        ' timer is never enabled.
        If Vars("r") Is Nothing Then
            MessageBox.Show("错误的参数传递!")
            Exit Sub
        End If
        Dim combo As ComboBox
        Dim str1 As String
        Dim Web1 As WebBrowser
        ' The 编辑 control is made visible only when 编辑权限 equals "是". Nothing or any other value
        ' leaves it in its design state.
        If Vars("编辑权限") Is Nothing Or Vars("编辑权限") <> "是" Then
            str1 = "否"
        Else
            str1 = "是"
        End If
        If str1 = "是" Then e.Form.Controls("编辑").visible = True
        Dim rowid As Integer = Vars("r")
        Dim r1 As DataRow
        r1 = DataTables("ZM_基础档案_邮件模版").DataRows(rowid)
        e.Form.Controls("邮件标题").text = r1("标题")
        Web1 = e.Form.Controls("WebBrowser1")
        ' The browser loads an editor page under the project folder. The template body is written
        ' later by the timer handler, once the page has a frame to receive it.
        Web1.Address = ProjectPath & "Attachments\editor\examples\default.html"
        combo = e.Form.Controls("ComboBox1")
        combo.ComboList = r1("邮件参数")

        e.Form.Controls("保存").enabled = False
        e.Form.Controls("邮件标题").enabled = False
        ' The flag is reset to 0 before the one-second timer starts. The timer keeps polling until
        ' the editor frame exists, fills it once, then sets the flag to 1 so later ticks do
        ' nothing.
        Vars("编辑器校验") = 0
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 1000
    End Sub

    Sub AWGxo2rewfvraFUeH(ByVal e As Foxtable.FormEventArgs) '窗口关闭
        ' Resetting the flag on close lets the next opening fill the editor again, because the
        ' timer acts only while the flag is 0.
        Vars("编辑器校验") = 0
    End Sub

    Sub ArvARr3qUO77uXsN5(ByVal e As Foxtable.FormEventArgs) '窗口定时器事件
        ' AndAlso short-circuits, so the browser's Document is touched only after the control is
        ' known to exist. Writing needs at least one frame and a flag still at 0.
        If e.Form.ExistControl("WebBrowser1") AndAlso e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 AndAlso Vars("编辑器校验") = 0 Then
            Dim rowid As Integer = Vars("r")
            Dim r1 As DataRow
            r1 = DataTables("ZM_基础档案_邮件模版").DataRows(rowid)
            ' Writes the stored 内容 HTML into the first frame's body, then disables the browser so
            ' the content cannot be changed here.
            e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = r1("内容")
            e.Form.Controls("WebBrowser1").enabled = False
            Vars("编辑器校验") = 1
        End If
    End Sub

    Sub AYLrbO6s0xRUlSiCn(ByVal e As Foxtable.ControlEventArgs) '档案查询
        Forms("行政模块_档案管理_查询").Open
    End Sub

    Sub AyJWEHQgPewhwfdqr(ByVal e As Foxtable.FormEventArgs) '窗口加载事件
        ' Both tables get the same white-on-black current row and list mode.
        Tables("内勤模块_费用管理_table2").DataTable.SysStyles("CurrentRow").BackColor = Color.Black
        Tables("内勤模块_费用管理_table2").DataTable.SysStyles("CurrentRow").ForeColor = Color.White
        Tables("内勤模块_费用管理_table2").ListMode = True

        Tables("内勤模块_费用管理_table1").DataTable.SysStyles("CurrentRow").BackColor = Color.Black
        Tables("内勤模块_费用管理_table1").DataTable.SysStyles("CurrentRow").ForeColor = Color.White
        Tables("内勤模块_费用管理_table1").ListMode = True

    End Sub

    Sub AkLCggqJVKEJyu8tg(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the control's own name to the lookup, so one handler can serve several combos,
        ' each getting the list keyed by its name.
        e.Sender.combolist = Functions.Execute("查询公共列表数据值", e.Sender.name)
    End Sub

    Sub A6yxK8AUCGgZhtL7h(ByVal e As Foxtable.ControlEventArgs) '加载

        Dim y As Integer = e.Form.Controls("y").Value
        Dim m As Integer = e.Form.Controls("m").Value
        ' The filter covers a half-open range from the first of the month up to, but not
        ' including, the first of the next month. For example, m=12 makes d.AddMonths(1) roll over
        ' to January of y+1. Rows with 订单状态 '已退款' are excluded.
        Dim d As Date = New Date(y, m, 1)
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "付款时间>='" & d & "' and 付款时间<'" & d.AddMonths(1) & "'  and b.订单状态 <> '已退款'"
        Tables(e.Form.Name & "_Table1").DataTable.Load
    End Sub

    Sub AjeEz0C2xazwkvdX7(ByVal e As Foxtable.ControlEventArgs) '刷新按钮
        ' Loads every row whose a.id is not null.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "a.id is not null"
        Tables(e.Form.Name & "_Table2").DataTable.load
    End Sub

    Sub A6Qe9GovtNzTBr7oZ(ByVal e As Foxtable.ControlEventArgs) '姓名检索函数
        ' Empty text is left alone; otherwise the value is replaced by the 姓名预处理 result.
        If e.Sender.text = "" Then
        Else
            e.Sender.value = Functions.Execute("姓名预处理", e.Sender.value)
        End If
    End Sub

    Sub AyQWlDRrnm9eoaqsl(ByVal e As Foxtable.ControlEventArgs) '上一条
        ' The Static lastClick keeps its value between calls. Because it is updated before the 500
        ' ms check, a burst of rapid clicks stays ignored until there is a 500 ms gap.
        Static lastClick As Date
        Dim ts As TimeSpan = Date.Now - lastClick
        lastClick = Date.Now
        If ts.TotalMilliseconds < 500 Then Return

        Dim dtn, sourceWindow As String
        ' The two text boxes name the source form and its table; this handler moves that table's
        ' position.
        sourceWindow = e.Form.Controls("sourceWindow").text
        dtn = e.Form.Controls("sourceTable").text
        'sourceWindow 停用检测，源窗口已关闭
        If Forms(sourceWindow).Opened = False Then
            MsgBox("源窗口已关闭,当前窗口失效,请关闭")
            Exit Sub
        End If
        Dim t As Table = Tables(dtn)
        ' Index 0 has no previous row, so the handler stops there. Otherwise it steps Position
        ' back by one, copies that row's staffId and clicks button1.
        If t.Current.Index = 0 Then
            MsgBox("已经是最后一个了")
            Exit Sub
        Else
            t.Position -= 1
            e.Form.Controls("staffId").text = t.Current("staffId")
            e.Form.Controls("button1").performClick
        End If

    End Sub

    Sub AGYLLp6EnA6nNcagm(ByVal e As Foxtable.ControlEventArgs)
        ' Splits the picked date into the year and month text boxes.
        Dim d As Date = e.Sender.value
        e.Form.Controls("归属年").text = d.Year
        e.Form.Controls("归属月").text = d.Month
    End Sub

    Sub AwD2ZWYf8Ht2uSdNY(ByVal e As Foxtable.ControlEventArgs) '数据清洗
        Vars("窗口传递参数") = e.Form.Name & "|" & e.Form.Name & "_Table1"
        Dim dc As DataCol
        Dim s As String = ""
        ' Columns whose names occur in this string are left out. Contains is a substring test, so
        ' a column named 电话 would be excluded too. The kept names end with a trailing "|", for
        ' example "id|姓名|".
        Dim str As String = "权限|密码|联系电话"
        For Each dc In Tables(e.Form.Name & "_Table1").DataTable.DataCols
            If str.Contains(dc.Name) Then

            Else
                s = s & dc.Name & "|"
            End If
        Next
        Vars("数据列") = s
        Functions.Execute("打开窗口通用方法", "通用窗口显示", 1)
    End Sub

    Sub AxC6yhr0VHW4d3CuK(ByVal e As Foxtable.FormEventArgs) '窗口加载事件
        e.Form.Controls("startDate").value = New Date(Now.Year, Now.Month, 1)
        e.Form.Controls("endDate").value = Now.Date
    End Sub

    Sub A6qRz2haxHMx3RuQy(ByVal e As Foxtable.ControlEventArgs) '选择时自动筛选
        ' Finds the unbroken block of rows around the current one that share its 经理 value. Each
        ' scan checks at most 201 rows, stops at the first different manager and steps back one.
        ' For example, with the current index at 5 and rows 3 to 7 matching, s ends at 3, e1 ends
        ' at 7, and the text reads "批量:涉及5行".
        If e.Sender.checked Then
            Dim row As Row = Tables("市场安排总览_Table1").Current
            Dim s1 As String = row("经理")
            Dim i As Integer = row.Index
            Dim s As Integer = i
            For j As Integer = 0 To 200
                s -= 1
                If s >= 0 Then
                    If Tables("市场安排总览_Table1").Rows(s)("经理") = s1 Then Continue For
                    s += 1
                    Exit For
                Else
                    s = 0
                    Exit For
                End If
            Next

            Dim e1 As Integer = i
            For x As Integer = 0 To 200
                e1 += 1
                If e1 < Tables("市场安排总览_Table1").Rows.Count Then
                    If Tables("市场安排总览_Table1").Rows(e1)("经理") = s1 Then Continue For
                    e1 -= 1
                    Exit For
                Else
                    e1 -= 1
                    Exit For
                End If
            Next
            e.Sender.text = "批量:涉及" & e1 - s + 1 & "行"
        Else
            e.Sender.text = "批量"
        End If


    End Sub

    Sub ACCA7pF9ghmorvtNc(ByVal e As Foxtable.ControlEventArgs) '快速生成

        ' Passes "rule" through the same shared text var that a load handler in this module copies
        ' into templateId.
        Vars("窗口传递参数文本") = "rule"
        Forms("点刺_特殊费用规则_快速生成").Show

    End Sub

    Sub Au5tXYuwhnbyFSUY2(ByVal e As Foxtable.ControlEventArgs) '医院查询
        ' The target form name is fixed rather than taken from the current form. The three source
        ' fields map by position to 医院, 科室 and 客户名称.
        Vars("通用模块_传递窗口名称") = "商务模块_畅迪领料_新增领料"
        Vars("通用模块_传递数据来源字段") = "终端医院名称|科室名称|医生名称"
        Vars("通用模块_传递控件接收字段") = "医院|科室|客户名称"
        Forms("商务模块_终端客户查询").Open
    End Sub

    Sub Awx6yeTfDxeISiNfY(ByVal e As Foxtable.ControlEventArgs) '选择事件
        ' Selecting an item runs the 归零 button's click handler.
        e.Form.Controls("归零").performClick
    End Sub

    Sub A9VUKnyczYtQ33vyP(ByVal e As Foxtable.ControlEventArgs) '实时查看预览效果
        ' Copies the sender's value into the form title as a live preview.
        e.Form.Text = e.Sender.Value
    End Sub

    Sub AJQyh4fOyvG0T8Ww9(ByVal e As Foxtable.ControlEventArgs) '弹窗 +"|图片二"
    End Sub

End Module
