' Event handlers for Foxtable forms, wired to button clicks, tree node selection, input validation
' and form loading. Most handlers find their grid by the form's name plus "_Table1" or "_table1",
' so they depend on each form's tables following that naming. They work by changing a table's
' LoadFilter and reloading it, setting a view Filter, moving, deleting or saving rows, copying
' values between controls and rows, or sending an SMTP mail. Some handlers press other buttons
' with PerformClick, so their final effect also depends on those buttons' handlers.
Option Compare Text
Imports Foxtable
Imports Foxtable.Com
Imports System.Net.Mail
Imports System.Net
Imports System.Web
Imports Newtonsoft.Json
Imports System.Windows.Forms

Partial Public Module UserCode

    ''' <summary>
    ''' Reads the grid's current position, then moves the current row to the slot one index further
    ''' and saves that row.
    ''' </summary>
    Public Sub AHosAIBm0MfsIR9xp(ByVal e As Foxtable.ControlEventArgs)
        Dim _table_index = OO_00oOO.Tables(e.Form.Name & "_Table1").Position
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Move(_table_index + 1)
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub

    ''' <summary>
    ''' Builds a one-column date table, binds it to the grid, then adds one checked row per day from
    ''' the start date to the end date inclusive. For example, start on the 1st and end on the 3rd
    ''' gives TotalDays 2, so i runs 0 to 2 and three rows are added. If the end comes before the
    ''' start, the range is negative and no rows are added.
    ''' </summary>
    Public Sub AnVYYZrshb4Zh3Vjm(ByVal e As Foxtable.ControlEventArgs)
        Dim builder As New DataTableBuilder("MZ_日期选择")
        builder.AddDef("日期", GetType(DateTime))
        builder.Build()
        OO_00oOO.DataTables("MZ_日期选择").DataCols("日期").SetDateTimeFormat(DateTimeFormatEnum.WithDate)
        OO_00oOO.Tables(e.Form.Name & "_table1").DataSource = OO_00oOO.DataTables("MZ_日期选择")


        Dim i As Integer
        Dim maxdaterange As Integer
        Dim daterangecount As Integer
        Dim startdate As Date = CDate(e.Form.Controls("开始时间").value)
        Dim enddate As Date = CDate(e.Form.Controls("结束时间").value)
        ' CInt rounds fractional days from time parts to the nearest even integer, so 1.5 becomes
        ' 2 and 2.5 also becomes 2.
        maxdaterange = CInt((enddate - startdate).TotalDays)
        daterangecount = maxdaterange + 1
        For i = 0 To maxdaterange
            OO_00oOO.Tables(e.Form.Name & "_table1").AddNew()
            OO_00oOO.Tables(e.Form.Name & "_table1").Current("日期") = startdate.AddDays(i)
            OO_00oOO.Tables(e.Form.Name & "_table1").Current.Checked = True
        Next
    End Sub

    Public Sub Ap8vWyIlgbhyJYRWk(ByVal e As Foxtable.ControlEventArgs)
        '输入验证 
        If e.Sender.Value Is Nothing Then

            ' Setting Cancel rejects the empty value in this validation event.
            e.Cancel = True
            Return
        End If

    End Sub

    ''' <summary>
    ''' A level 0 node is a province and a level 1 node is a city. Single quotes are doubled so
    ''' names containing apostrophes stay valid string literals. Appending "" turns a null cell into
    ''' an empty string. For a deeper node the filter is left as it was, but Load still reloads with
    ''' it.
    ''' </summary>
    Public Sub AEkSZTDHXMTX3ijDk(ByVal e As Foxtable.TreeViewEventArgs)
        If e.Node.Level = 0 Then
            OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "province ='" & Replace(e.Node.DataRow("省") & "", "'", "''") & "' and beDel =0"
        ElseIf e.Node.Level = 1 Then
            OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel = 0 and province ='" & Replace(e.Node.DataRow("省") & "", "'", "''") & "' and city ='" & Replace(e.Node.DataRow("市") & "", "'", "''") & "'"
        End If
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub A0psFTGVRzbYQhhOO(ByVal e As Foxtable.TreeViewEventArgs)
        If e.Form.Controls("TreeView1").SelectedNode.name = "全部市场" Then
            ' An empty LoadFilter loads every row and drops the beDel condition that the tree
            ' handler adds.
            OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = ""
            OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If

    End Sub

    Public Sub AkUvm5u9VN6LermAu(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = OO_00oOO.Tables(e.Form.Name & "_Table2")

        ' "1=1" is true for every row, so this shows all loaded rows.
        t.Filter = "1=1"

    End Sub

    Public Sub Au9f1gQnKQRrm26Vi(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("使用者").TEXT = ""
        e.Form.Controls("省份").TEXT = ""
        e.Form.Controls("工号").TEXT = ""
    End Sub

    Public Sub AQWDuPnhxNmjPxUXy(ByVal e As Foxtable.ControlEventArgs)
        ' The current status is copied into 流程退回状态 before it is overwritten, so the earlier state
        ' is kept for a return. Swapping these two steps would store the new status instead.
        OO_00oOO.Tables("G劳资模块_销售离职流程表_Table2").Current("流程退回状态") = OO_00oOO.Tables("G劳资模块_销售离职流程表_Table2").Current("当前状态")

        OO_00oOO.Tables("G劳资模块_销售离职流程表_Table2").Current("当前状态") = "12协调专员"

        e.Form.Close()
    End Sub

    Public Sub A5THtJo4xZX2CU3gr(ByVal e As Foxtable.ControlEventArgs)
        ' Returns when no row is selected. Otherwise Save runs straight after Delete so the
        ' deletion is written at once.
        If OO_00oOO.Tables(e.Form.Name & "_table1").Current Is Nothing Then Exit Sub
        OO_00oOO.Tables(e.Form.Name & "_table1").Current.Delete()
        OO_00oOO.Tables(e.Form.Name & "_table1").Save()

    End Sub

    Public Sub AKbJNKVhB3QCTyOQd(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "是否已导入='否'"
    End Sub

    Public Sub A5UbZEw5scRkyRBHU(ByVal e As Foxtable.ControlEventArgs)
        Dim _table_index = OO_00oOO.Tables(e.Form.Name & "_Table1").Position
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Move(_table_index + 1)
        OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub

    Public Sub Aj2tbUIZ2SthXJlgh(ByVal e As Foxtable.FormEventArgs)
        ' Fills the form's controls from the current row of 销售协调市场管理_table1, so that table must
        ' have a current row when this form opens. The 市场类型 control takes the 开发类型 column.
        e.Form.Controls("省份").text = OO_00oOO.Tables("销售协调市场管理_table1").Current("省")
        e.Form.Controls("城市").text = OO_00oOO.Tables("销售协调市场管理_table1").Current("市")

        e.Form.Controls("终端医院名称").text = OO_00oOO.Tables("销售协调市场管理_table1").Current("终端医院名称")
        e.Form.Controls("简称").text = OO_00oOO.Tables("销售协调市场管理_table1").Current("简称")
        e.Form.Controls("市场类型").text = OO_00oOO.Tables("销售协调市场管理_table1").Current("开发类型")
    End Sub

    Public Sub ARuoMaRBQc1f4CARz(ByVal e As Foxtable.ControlEventArgs)


        If OO_00oOO.Tables("招聘人才库").Current("QQ号码") <> "" Then
            ' Builds a comma-separated list of two recipients: the trimmed QQ number as a qq.com
            ' address, plus a fixed second address. The MailMessage constructor accepts this list
            ' form.
            Dim Mailtext As String = OO_00oOO.Tables("招聘人才库").Current("QQ号码").trim() & "@qq.com,hr@company.example"

            Dim client As New SmtpClient(companyMailHost)

            Dim message As New System.Net.Mail.MailMessage("msg@company.example", Mailtext)

            ' Replaces the sender so that it carries a display name.
            message.From = New System.Net.Mail.MailAddress("msg@company.example", "通知")

            message.Subject = OO_00oOO.Tables("招聘人才库").Current("姓名") & ",您的我武生物在线测试邀请!"

            message.IsBodyHtml = True

            message.Body = "<p> .</p><p>尊敬的候选人," & OO_00oOO.Tables("招聘人才库").Current("姓名") & ":</p><p>.</p><p>您好! </p><p> .</p><p>感谢您申请我武公司的职位!现邀请你完成公司后续在线测试环节:<a href='http://www.company.example/hrtest.asp' target='_blank'>http://www.company.example/hrtest.asp</a></p><p> .</p><p>1.请尽快完成在线评估测试;</p><p> .</p><p>2.请注意姓名电话与简历中的填写保持一致;</p><p> .</p><p>3.若您的测试结果符合要求, 会在两个工作日内跟您取得联系并安排面试.否则,系统将保留您的测试结果,直到有其它合适您的职位出现</p><p> .</p><p>测试预计完成时间为30分钟,请仔细阅读测试前说明.您的测试结果将会被保密.</a></p>.<p>=========================================================================</p><p>浙江我武生物科技股份有限公司人事部</p><p> .</p><p><strong>联系电话:</strong><strong>021-55550100</strong><strong>转人事部</strong></p><p> .</p><p><strong>传真:</strong><strong>021-55550101</strong></p><p> .</p><p>公司地址:示例省示例县示例路1号</p><p>.</p><p>示例市示例区示例路2号</p><p>.</p><p><strong>公司网址:<a href='http://www.company.example/' target='_blank'>http://www.company.example</a></strong></p><p>.</p><p>=========================================================================</p><p>请勿回复此邮件!浙江我武生物科技股份有限公司祝您身体健康,万事如意!.</p>"

            ''发件

            client.UseDefaultCredentials = False

            client.Credentials = New Net.NetworkCredential("hr@company.example", "<SMTP_PASSWORD>")

            ' Finally disposes the message and client even when Send throws. The exception is not
            ' caught, so the success box appears only when Send returns.
            Try
                client.Send(message)

                MessageBox.Show("测试通知发送成功!")
            Finally
                message.Dispose()
                client.Dispose()
            End Try
        Else
            MessageBox.Show("该人员没有QQ号码!")
        End If

    End Sub

    Public Sub AChASm4rhMR6hLOjo(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("projectName").value = ""
        e.Form.Controls("projectId").value = ""
    End Sub

    Public Sub AwAKzciqre0w06wKS(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub ASSUxyKRfWdnJJiJv(ByVal e As Foxtable.ControlEventArgs)
        ' The timer is stopped before closing so that no tick handler runs while the form closes.
        e.Form.TimerEnabled = False
        e.Form.Close()
    End Sub

    Public Sub AAh8bfZt1bRTNeNwg(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = ""
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub ArDLmlm4QnsnepEL4(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Tables(e.Form.Name & "_table1").AddNew()
    End Sub

    Public Sub Any3t4hXUKBKxv59T(ByVal e As Foxtable.ControlEventArgs)
        ' Example: chief "A" with assistants "B,C" gives "A,B,C", and chief "B" keeps "B,C".
        ' Wrapping both sides in commas means only whole items match, so "A" does not match "AB".
        Dim newstr As String = e.Form.Controls("requestChiefHr").text
        Dim oldstr As String = e.Form.Controls("requestAssitHr").text
        Dim str, returnstr As String
        ' If the chief HR name is already an item of the assistant list, that list is kept as is.
        If ("," & oldstr & ",").Contains("," & newstr & ",") Then
            returnstr = oldstr
        Else
            returnstr = newstr + "," + oldstr
            ' With an empty assistant list or an empty chief name the joined text has a stray comma
            ' at one end, and Trim removes it.
            str = returnstr.Trim(",")
            returnstr = str
        End If
        e.Form.Controls("requestHr").text = returnstr

    End Sub

    ''' <summary>
    ''' Builds a filter that matches the typed text anywhere in any string column, joined with OR.
    ''' </summary>
    Public Sub AZX9uLNOwfiiLOAHK(ByVal e As Foxtable.ControlEventArgs)
        Dim s As String
        Dim dt As Table
        dt = OO_00oOO.Tables(e.Form.Name & "_Table1")
        Dim strs As New List(Of String)
        ' 筛选出所有的字符串列
        For Each col As Col In dt.Cols
            If col.IsString Then
                strs.Add(col.Name)
            End If
        Next

        ' Doubling single quotes keeps typed apostrophes inside the like literal.
        s = Replace(e.Sender.text, "'", "''")
        Dim str, filter As String
        For Each str In strs
            filter = filter & " or " & str & " like '%" & s & "%'"
        Next
        ' The loop leaves a leading " or ", and three trims remove it in turn: the space, the "o",
        ' then the "r". Example with columns 姓名 and 省 and the text 张: " or 姓名 like '%张%' or 省 like
        ' '%张%'" becomes "姓名 like '%张%' or 省 like '%张%'".
        str = filter.Trim()
        filter = str.Trim("o")
        str = filter.Trim("r")
        '开始过滤
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = str

    End Sub

    Public Sub A0Iz02Y4Zg4OWos8T(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Reloads only the rows whose beDel is 0.
        dt.DataTable.LoadFilter = "beDel = 0"
        dt.DataTable.Load()
    End Sub

    Public Sub AQt3UHZ7caS02lly4(ByVal e As Foxtable.ControlEventArgs)
        ' The other form must already have a call record before its status is set. The status is
        ' the clicked button's name, so each button carries its status in its name.
        If OO_00oOO.Forms("V招聘模块_简历查看new").Controls("电话沟通记录").text = "" Then
            MsgBox("请先添加电话沟通记录")
            Return
        End If
        OO_00oOO.Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
        e.Form.Close()
    End Sub

    Public Sub ALXHUb3e79MVApiBf(ByVal e As Foxtable.ControlEventArgs)
        ' Runs the handler of the form's 归零 button.
        e.Form.Controls("归零").PerformClick
    End Sub

    Public Sub AHdkdaYmuTRJRgBOL(ByVal e As Foxtable.FormEventArgs)
        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

    End Sub

    Public Sub AuGJnPhqPLUZZNZze(ByVal e As Foxtable.FormEventArgs)
        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        Dim today As Date = Date.Now
        Dim firstday As Date
        ' Example: on March 15, firstday is March 1, s becomes February 1 and e becomes the last
        ' day of February. In January, s and e fall in December of the previous year. Both dates
        ' are set before Button1 is pressed so its handler reads them.
        firstday = New Date(today.Year, Date.Now.Month, 1)
        e.Form.Controls("s").Value = firstday.AddMonths(-1)
        e.Form.Controls("e").Value = firstday.AddDays(-1)
        e.Form.Controls("Button1").PerformClick

    End Sub

    Public Sub ARsNPDbLpHRiwiN7i(ByVal e As Foxtable.ControlEventArgs)
        Dim y As Integer = CInt(e.Form.Controls("年").value)
        Dim m As Integer = CInt(e.Form.Controls("月").value)

        ' Loads the staff with the 销售 role who left in the chosen year and month, ordered by 员工编号.
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(离职日期)  = " & y & " and month(离职日期) = " & m & " and  职员身份='销售'"
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

End Module
