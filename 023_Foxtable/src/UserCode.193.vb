' Event handlers for several Foxtable forms, each bound to a control or form event and locating
' its grid by the convention form name plus "_Table1" or "_Table2". The handlers cover checked-row
' Excel export, keyword filtering, per-month reloading, address splitting, sending HTML mail, and
' form setup on load. They share no state except global Tables, DataTables, Forms, Vars and
' Functions. Some handlers reload a DataTable after saving or filtering, so the grid shows current
' database rows.
Option Compare Text
Imports Foxtable
Imports Foxtable.Font
Imports Foxtable.Web
Imports System.Data.OleDb
Imports System.Math
Imports System.Net.Mail
Imports System.Web.UI

Partial Public Module UserCode
    ''' <summary>
    ''' Exports the checked rows of the form's grid to an Excel file and then opens that file. It
    ''' exits early when no rows are checked, when the count confirmation is cancelled, or when the
    ''' save dialog is cancelled.
    ''' </summary>
    Public Sub An4ugNXtO4qHzOwTC(ByVal e As Foxtable.ControlEventArgs)

        Dim q As Table = Tables(e.Form.Name & "_Table1")

        If q.GetCheckedRows.Count = 0 Then
            MsgBox("未选中数据")
            Exit Sub
        End If

        Dim answer As DialogResult = MessageBox.Show("是否确认导出选中的" & q.GetCheckedRows.Count & "数据?", "确认", MessageBoxButtons.OKCancel)
        If answer = DialogResult.OK Then
        Else
            Exit Sub
        End If
        Dim sf As New SaveFileDialog
        sf.Filter = "Excel文件|*.xls;*.xlsx"
        If sf.ShowDialog() = DialogResult.OK Then
        Else
            Exit Sub
        End If

        ' Row 0 gets all 23 headings (indexes 0 through 22). Data rows fill only columns 1, 5, 6
        ' and 11 and leave every other column blank.
        Dim Heads As String() = New String(22) {}
        Heads(0) = "简历来源"
        Heads(1) = "招聘地点"
        Heads(2) = "校招方式"
        Heads(3) = "简历状态"
        Heads(4) = "职位"
        Heads(5) = "姓名"
        Heads(6) = "性别"
        Heads(7) = "电话沟通人"
        Heads(8) = "沟通日期"
        Heads(9) = "视频负责人"
        Heads(10) = "面试日期"
        Heads(11) = "联系电话"
        Heads(12) = "毕业时间"
        Heads(13) = "最终毕业学校"
        Heads(14) = "专业"
        Heads(15) = "最高学历"
        Heads(16) = "籍贯"
        Heads(17) = "个人邮箱"
        Heads(18) = "测试得分"
        Heads(19) = "评价"
        Heads(20) = "电话沟通记录"
        Heads(21) = "视频面试记录"
        Heads(22) = "薪资"

        Dim xls As New Foxtable.XLS.Book
        xls.Build()
        Dim sheet As Foxtable.XLS.Sheet = xls.Sheets(0)

        For i As Integer = 0 To Heads.Length - 1
            sheet(0, i).Value = Heads(i)
        Next

        ' Data starts at sheet row 1 because row 0 holds the headings. Three checked rows
        ' therefore land in rows 1, 2 and 3.
        Dim trow As Integer = 1
        For Each row As Row In q.GetCheckedRows
            sheet(trow, 1).Value = row.Item("招聘地点")
            sheet(trow, 5).Value = row.Item("姓名")
            ' The column headed "联系电话" (index 11) takes its value from the source column "手机".
            sheet(trow, 11).Value = row.Item("手机")
            sheet(trow, 6).Value = row.Item("性别")

            trow += 1
        Next

        xls.Save(sf.FileName)
        Dim p As New Foxtable.Process()
        p.File = sf.FileName
        p.Start()
    End Sub

    Public Sub AaCMrTPSrfw8ock4x(ByVal e As Foxtable.ControlEventArgs)

        ' Doubling single quotes keeps the typed text inside the quoted LIKE literal. Empty text
        ' sets the always-true filter "1=1", which shows every row.
        If e.Sender.Text <> "" Then
            Tables(e.Form.Name & "_Table1").Filter = "员工姓名 like '%" & e.Sender.Text.Replace("'", "''") & "%'"
        Else
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If

    End Sub

    Public Sub AbME0mZBr8NKdxnZw(ByVal e As Foxtable.FormEventArgs)

        ' The refresh button is clicked before the styles are added and the header function runs,
        ' so those steps apply to the freshly loaded grid.
        e.Form.Controls("刷新").performClick
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        tb.DataTable.AddUserStyle("已审核", Color.Lime, Color.Black)
        tb.DataTable.AddUserStyle("提交", Color.Orange, Color.Black)
        tb.DataTable.AddUserStyle("已作废", Color.Gray, Color.Black)
        tb.DataTable.AddUserStyle("已停用", Color.Red, Color.Black)

        Functions.Execute("表头中文化函数", tb.Name)
        e.Form.Controls("status").text = "提交,已审核"

    End Sub

    ''' <summary>
    ''' Performs the same export of checked rows as the handler above: the same 23 headings and the
    ''' same four filled columns.
    ''' </summary>
    Public Sub ApkpkQe4QIjtigo9z(ByVal e As Foxtable.ControlEventArgs)

        Dim q As Table = Tables(e.Form.Name & "_Table1")

        If q.GetCheckedRows.Count = 0 Then
            MsgBox("未选中数据")
            Exit Sub
        End If

        Dim answer As DialogResult = MessageBox.Show("是否确认导出选中的" & q.GetCheckedRows.Count & "数据?", "确认", MessageBoxButtons.OKCancel)
        If answer = DialogResult.OK Then
        Else
            Exit Sub
        End If
        Dim sf As New SaveFileDialog
        sf.Filter = "Excel文件|*.xls;*.xlsx"
        If sf.ShowDialog() = DialogResult.OK Then
        Else
            Exit Sub
        End If

        Dim Heads As String() = New String(22) {}
        Heads(0) = "简历来源"
        Heads(1) = "招聘地点"
        Heads(2) = "校招方式"
        Heads(3) = "简历状态"
        Heads(4) = "职位"
        Heads(5) = "姓名"
        Heads(6) = "性别"
        Heads(7) = "电话沟通人"
        Heads(8) = "沟通日期"
        Heads(9) = "视频负责人"
        Heads(10) = "面试日期"
        Heads(11) = "联系电话"
        Heads(12) = "毕业时间"
        Heads(13) = "最终毕业学校"
        Heads(14) = "专业"
        Heads(15) = "最高学历"
        Heads(16) = "籍贯"
        Heads(17) = "个人邮箱"
        Heads(18) = "测试得分"
        Heads(19) = "评价"
        Heads(20) = "电话沟通记录"
        Heads(21) = "视频面试记录"
        Heads(22) = "薪资"

        Dim xls As New Foxtable.XLS.Book
        xls.Build()
        Dim sheet As Foxtable.XLS.Sheet = xls.Sheets(0)

        For i As Integer = 0 To Heads.Length - 1
            sheet(0, i).Value = Heads(i)
        Next

        Dim trow As Integer = 1
        For Each row As Row In q.GetCheckedRows
            sheet(trow, 1).Value = row.Item("招聘地点")
            sheet(trow, 5).Value = row.Item("姓名")
            sheet(trow, 11).Value = row.Item("手机")
            sheet(trow, 6).Value = row.Item("性别")

            trow += 1
        Next

        xls.Save(sf.FileName)
        Dim p As New Foxtable.Process()
        p.File = sf.FileName
        p.Start()
    End Sub

    Public Sub AC5mYnpenKihoDkWc(ByVal e As Foxtable.ControlEventArgs)

        ' Fills the combo with the years from 2023 up to the year returned by "返回当前薪资年月". For 2025
        ' the loop builds "|2023|2024|2025", and Trim("|") turns it into "2023|2024|2025".
        Dim nowDate As Date = Functions.Execute("返回当前薪资年月")
        Dim yearStr As String
        For i As Integer = 2023 To nowDate.Year
            yearStr = yearStr & "|" & i
        Next

        e.Sender.ComboList = yearStr.Trim("|")
    End Sub

    Public Sub AMK8aqoNYfRe67xiW(ByVal e As Foxtable.ControlEventArgs)

        ' Works on the current row of a fixed table, not on the form's own grid, and refuses to
        ' act when no row is current.
        If Tables("劳资模块_人员离职_离职管理_table1").Current Is Nothing Then
            MessageBox.Show("必须选中一条姓名记录!")
        Else
            Dim ds As DialogResult
            ds = MessageBox.Show("确认删除该" & Tables("劳资模块_人员离职_离职管理_table1").Current("姓名") & "吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If ds = DialogResult.Yes Then
                ' After the confirmed delete, Save writes it to the database and Load(True)
                ' reloads the table so the grid matches stored data.
                Tables("劳资模块_人员离职_离职管理_table1").Current.Delete()
                Tables("劳资模块_人员离职_离职管理_table1").Save
                Tables("劳资模块_人员离职_离职管理_table1").DataTable.Load(True)
            End If
        End If

    End Sub

    Public Sub AZj9H1u207A5iDYvb(ByVal e As Foxtable.ControlEventArgs)

        Dim table As Table = Tables(e.Form.Name & "_Table1")
        ' Keeps only rows whose storageRowType is one of the two listed values.
        table.Filter = "storageRowType in ('月底值','当月数据不变')"
    End Sub

    Public Sub AqqEADdvK2vJfiT8W(ByVal e As Foxtable.ControlEventArgs)
        '此代码在专利类型下拉改动时触发
        e.Form.Controls("patentType1").text = e.Sender.text
        ' Both controls are made visible first, so each type switch starts from the shown state.
        ' "PCT专利" and any unlisted value leave them shown.
        e.Form.Controls("label04").Visible = True
        e.Form.Controls("enterStatus").Visible = True

        If e.Sender.text = "PCT专利" Then
        ElseIf e.Sender.text = "国际专利" Then
            e.Form.Controls("label04").Visible = False
            e.Form.Controls("enterStatus").text = ""
            e.Form.Controls("enterStatus").Visible = False
        ElseIf e.Sender.text = "国内专利" Then
            e.Form.Controls("label04").Visible = False
            e.Form.Controls("enterStatus").text = ""
            e.Form.Controls("enterStatus").Visible = False
        End If

    End Sub

    Public Sub AWDDSDmCjpBHDk2la(ByVal e As Foxtable.ControlEventArgs)

        ' Splits a recipient address into province, city and district boxes. Boxes for parts that
        ' are not found keep their old text.
        Dim s As String = e.Form.Controls("收件地址").text
        If s.Contains("@") Then
            ' "A@B@C" fills province A, city B and district C. "A@B" fills only province and city.
            Dim splitStr As String() = s.Split("@")
            e.Form.Controls("收件省").text = splitStr(0)
            If splitStr.Length > 1 Then e.Form.Controls("收件市").text = splitStr(1)
            If splitStr.Length > 2 Then e.Form.Controls("收件区").text = splitStr(2)

        ElseIf s.Contains("省") And s.Contains("市") And s.Contains("区") Then
            ' Expects 省, then 市, then 区 in that order. "X省Y市Z区W" gives X, Y and Z.
            e.Form.Controls("收件省").text = s.Substring(0, s.IndexOf("省"))
            e.Form.Controls("收件市").text = s.Substring(s.IndexOf("省") + 1, s.IndexOf("市") - s.IndexOf("省") - 1)
            e.Form.Controls("收件区").text = s.Substring(s.IndexOf("市") + 1, s.IndexOf("区") - s.IndexOf("市") - 1)
        ElseIf s.Contains("市") And s.IndexOf("区", s.IndexOf("市") + 1) > 0 Then
            e.Form.Controls("收件市").text = s.Substring(0, s.IndexOf("市"))
            e.Form.Controls("收件区").text = s.Substring(s.IndexOf("市") + 1, s.IndexOf("区", s.IndexOf("市") + 1) - s.IndexOf("市") - 1)
        End If

    End Sub

    Public Sub AEQAV3l1BpzXBXDUR(ByVal e As Foxtable.ControlEventArgs)

        ' Builds one OR filter across the three columns from the typed text.
        Dim celValue As String = e.Sender.text().Replace("'", "''")

        Dim str, col, filterStr As String
        Dim cols As String() = {"staffId", "staffName", "公司邮箱"}

        For Each col In cols
            str = str & " or " & col & " like '%" & celValue & "%'"
        Next
        ' For "li", the loop yields " or staffId like '%li%' or …'". Trim() drops the spaces,
        ' Trim("o") and Trim("r") drop the leading "or", and the string ends in a quote, so
        ' nothing at the end is removed.
        filterStr = str.Trim().Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = filterStr


    End Sub

    Public Sub AmBRs3tYFBddTG5Az(ByVal e As Foxtable.ControlEventArgs)
        '发送邮件

        Dim strReceiver As String = e.Form.Controls("TextBox2").Text

        Dim Client As New SmtpClient(companyMailHost)
        Dim Message As New MailMessage("msg@company.example", strReceiver)
        Message.From = New MailAddress("msg@company.example", "通知")
        Message.Subject = e.Form.Controls("TextBox1").Text
        Message.IsBodyHtml = True
        ' The HTML body is read from the document of the first frame inside the WebBrowser
        ' control, so that frame must exist and be loaded.
        Message.Body = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml

        Client.UseDefaultCredentials = False
        Client.Credentials = New System.Net.NetworkCredential("sender@company.example", "YOUR_PASSWORD")
        ' Finally disposes the message and client even when Send throws. The exception still
        ' propagates, so the completion message appears only after a successful send.
        Try
            Client.Send(Message)
        Finally
            Message.Dispose()
            Client.Dispose()
        End Try
        MessageBox.Show("发送完毕")
    End Sub

    Public Sub AiqkAI1jK5FdDdkdV(ByVal e As Foxtable.ControlEventArgs)
        '四个收录数任务，此代码都一样，只是按钮的value不同。
        e.Form.Controls("button11").text = "自动同步" & e.Sender.value & "相同物流单号"

    End Sub

    Public Sub Ahtd3TLCYmKceUXRb(ByVal e As Foxtable.ControlEventArgs)

        ' Loads the table only when it is not already present, so an existing loaded copy is
        ' reused.
        If Not DataTables.Contains("商务模块_品名矫正") Then
            DataTables.Load("商务模块_品名矫正")
        End If
        Forms("商务模块_品名矫正_管理").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub Ac2be0DsKvHxBU2ct(ByVal e As Foxtable.ControlEventArgs)

        ' Reloads the grid with the payments of one month. The year must be positive and the month
        ' must be from 1 through 12.
        Dim yearInt As Integer = e.Form.Controls("belongedYear").value
        Dim monthInt As Integer = e.Form.Controls("belongedMonth").value

        If yearInt <= 0 Then
            MsgBox("归属年必填")
            Exit Sub
        End If

        If monthInt <= 0 Or monthInt > 12 Then
            MsgBox("归属月错误")
            Exit Sub
        End If

        Dim startDate As Date = New Date(yearInt, monthInt, 1)
        ' The half-open range [start, start plus one month) covers the whole month. December 2024
        ' gives 2024-12-01 up to 2025-01-01.
        Dim endDate As Date = startDate.AddMonths(1)

        Dim pTable As Table = Tables(e.Form.Name & "_Table1")
        ' Dates are joined as text in the default Date string format. Only rows with enable = 1
        ' are loaded.
        Dim loadFilter As String = "付款时间 >= '" & startDate & "' and 付款时间 < '" & endDate & "' and enable = 1"
        If e.Form.Controls("checkBox1").checked Then
            ' When the checkbox is ticked, an SQL subquery limits the result to doctor_id values
            ' listed in yyw_doctor_check.
            loadFilter &= " and doctor_id in (select doctor_id from yyw_doctor_check)"
        End If

        pTable.DataTable.LoadFilter = loadFilter
        pTable.DataTable.Load(True)


    End Sub

    Public Sub AQxiThk1BC2Bu8OwI(ByVal e As Foxtable.ControlEventArgs)

        Dim s2 As String = ""
        ' Joins each row with a non-empty "证照名称" as "name|expiry", separated by commas. Removing
        ' "00:00:00" strips the time text from the expiry values.
        For Each r2 In Tables("商务模块_客户管理_新增客户_Table1").Rows
            If r2.Item("证照名称") <> "" Then
                If s2 <> "" Then
                    s2 = s2 & "," & r2.Item("证照名称") & "|" & r2.Item("有效期")
                Else
                    s2 = r2.Item("证照名称") & "|" & r2.Item("有效期")
                End If
            End If
        Next
        ' The text is written and saved only when the customer grid has a current row. The form
        ' closes in either case.
        If Tables("商务模块_客户管理_Table1").Current IsNot Nothing Then
            Tables("商务模块_客户管理_Table1").Current.Item("证照") = s2.Replace("00:00:00", "")
            Tables("商务模块_客户管理_Table1").Current.Save()
        End If
        e.Form.Close()

    End Sub

    Public Sub ABYNJhvcVlXzZgHuc(ByVal e As Foxtable.FormEventArgs)
        Dim ToFields(), FromFields() As String
        FromFields = {"sAssetName", "sAssetNum", "sDeviceNum", "sKeeper", "dStartDate"}
        ToFields = {"资产名称", "固定资产编号", "设备编号", "保管人", "开始日期"}
        Dim Table As Table = Tables(e.Form.Name & "_Table2")
        ' Renames the captions pair by pair, so FromFields and ToFields must have the same length
        ' and order. BuildHeader then rebuilds the header from the new captions.
        For i As Integer = 0 To FromFields.Length - 1
            Tables(e.Form.Name & "_Table2").Cols(FromFields(i)).Caption = ToFields(i)
        Next
        Tables(e.Form.Name & "_Table2").DataTable.BuildHeader()
        ' Copies into the textbox the global variable that the opening form passes.
        e.Form.Controls("窗口传递参数文本").text = Vars("窗口传递参数文本")
    End Sub

    Public Sub AP9jMoFX3Xd1SIpS1(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Close()

    End Sub

End Module
