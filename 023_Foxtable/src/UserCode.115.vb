Option Compare Text
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports C1.C1Excel
Imports Foxtable
Imports Foxtable.Number
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.HttpUtility
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.IO.MemoryStream
Imports System.Net.Mail
Partial Public Module UserCode
    ''' <summary>
    ''' Functions.Execute is called with ZMQX and a permission label, and its result decides access.
    ''' A False result shows a message and exits before any table or form is touched.
    ''' </summary>
    Public Sub AIPsQ8nUvDG3sLGSm(ByVal e As Foxtable.ControlEventArgs)
        If Not Functions.Execute("ZMQX", "【销售协调_人员_代表管理_编辑入职邮件】") Then
            MsgBox("你没有权限,请找协调主管开通权限")
            Exit Sub
        End If
        ' Unloading and then loading the template table makes the form read the table again,
        ' rather than reuse rows loaded earlier.
        Foxtable.OO_00oOO.DataTables.Unload("ZM_基础档案_邮件模版")
        Foxtable.OO_00oOO.DataTables.Load("ZM_基础档案_邮件模版")
        Dim dt As Foxtable.Table = Foxtable.OO_00oOO.Tables("ZM_基础档案_邮件模版")
        ' Find returns the index of the first row whose 分类 column is 销售开通协作系统, or -1 when no row
        ' matches. Only a match moves the current position.
        Dim rindex As Integer = dt.Find("销售开通协作系统", 0, "分类", False, True, False)
        If rindex > -1 Then
            dt.Position = rindex
        End If
        ' The opened form receives its inputs through the shared Vars collection: the row index
        ' (which may be -1) and 编辑权限 = 是. Both are set before Open so the form can read them when
        ' it starts.
        Foxtable.OO_00oOO.Vars("r") = rindex
        dt = Nothing
        Foxtable.OO_00oOO.Vars("编辑权限") = "是"
        Foxtable.OO_00oOO.Forms("通用邮件模板").Open()
    End Sub

    Public Sub AbHNTXNjt8fEwseGL(ByVal e As Foxtable.ControlEventArgs)
        ' This is the same permission gate as the template editor. Without the 薪资管理 permission
        ' nothing is loaded or shown.
        If Not Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            MsgBox("你没有权限")
            Exit Sub
        End If
        Dim dt As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        Dim drow As Foxtable.Row
        If dt.Current Is Nothing Then
            MsgBox("先选中要处理的行")
        Else
            drow = dt.Current
            ' Only rows whose statusAF is 待处理 can be processed. Any other status, including one
            ' already handled, stops here with a message.
            If drow("statusAF") = "待处理" Then
            Else
                MsgBox("当前的数据已处理")
                Exit Sub
            End If
            ' The selected row's id reaches the 公积金处理 form through Vars, so it must be set before
            ' Show.
            Foxtable.OO_00oOO.Vars("窗口传递参数数字") = drow("id")
            Foxtable.OO_00oOO.Forms("薪资模块_公积金处理").Show()
        End If
    End Sub


    Public Sub AyglBbo4xWwzuE0uw(ByVal e As Foxtable.ControlEventArgs)
        ' The sender's text names the data source. It is passed to the connection function first,
        ' and then used as the source name in Fill together with the SQL typed into the sql
        ' control.
        Dim text As String = e.Sender.text
        Functions.Execute("连接用友数据源全部", text)
        Dim sql As String = e.Form.Controls("sql").text
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Fill(sql, text, True)
        ' After the fill, the load filter keeps only rows that have a cVenCode. Load then applies
        ' that filter to the table.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "cVenCode is not null"
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub Acs49Cykc6GyMQhWf(ByVal e As Foxtable.ControlEventArgs)
        Dim sql As String
        sql = "select distinct status from lyg_finance_bill"
        ' SQLExecuteReader returns the result as a DataTable. Because of distinct, each status
        ' appears once in the combo list built for the sender.
        Dim dt = CType(Foxtable.OO_00oOO.Functions.Execute("SQLExecuteReader", sql), Foxtable.DataTable)
        e.Sender.ComboList = dt.GetComboListString("status")
    End Sub

    Public Sub AAsXb9hLa9uNQAzhb(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        dlg.FileName = "进出存上传模板"
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The bundled template in the project's Attachments folder is copied to the chosen
            ' path, overwriting any file already there, and is then opened. Cancelling the dialog
            ' does nothing.
            Foxtable.OO_00oOO.FileSys.CopyFile(Foxtable.OO_00oOO.ProjectPath & "Attachments\进出存上传模板.xls", dlg.FileName, True)
            Dim ps As New Foxtable.Process
            ps.File = dlg.FileName
            ps.Start()
        End If
    End Sub

    ''' <summary>
    ''' Quotes are doubled so the text stays inside the string literal; for example O'Neil becomes
    ''' O''Neil. Empty text gives like '%%', which matches any hospital name.
    ''' </summary>
    Public Sub AHo0BbEdYg3lBPFEx(ByVal e As Foxtable.ControlEventArgs)
        '按医院搜索
        Foxtable.OO_00oOO.Tables("销售模块_周计划管理_Table1").Filter = " 医院 like '%" & Replace(CStr(e.Sender.text), "'", "''") & "%' "
    End Sub

    Public Sub AVise8xLEfi1dF1ER(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()

    End Sub

    Public Sub AQXMchnM5fNTEROYM(ByVal e As Foxtable.ControlEventArgs)
        ' Only non-empty text triggers button1's click. Clearing the box leaves the current
        ' results in place.
        If e.Sender.Text <> "" Then
            e.Form.Controls("button1").PerformClick()
        End If
    End Sub

    Public Sub ARKrTfXIhz0tdJwZK(ByVal e As Foxtable.ControlEventArgs)
        '主ID
        Dim id As Integer
        ' The value is converted to Integer. An empty value becomes 0 and loads the rows with
        ' mainId =0, while non-numeric text fails the conversion.
        id = e.Sender.value
        With Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
            .DataTable.LoadFilter = "mainId =" & id
            .DataTable.Load()
        End With

    End Sub

    Public Sub AoDxSNc6XPvq0J8Eo(ByVal e As Foxtable.ControlEventArgs)
        Dim savefile As New System.Windows.Forms.SaveFileDialog
        savefile.Filter = "Excel文件|*.xls"
        If savefile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Only visible rows are written, with row numbers and cell styles, to Sheet1. The new
            ' file is then opened.
            Dim Flags As New Foxtable.SaveExcelFlags
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(savefile.FileName, "Sheet1", Flags)
            Dim ps As New Foxtable.Process
            ps.File = savefile.FileName
            ps.Start()
        End If
    End Sub

    Public Sub ASrw2OFlNP8thlQLq(ByVal e As Foxtable.ControlEventArgs)
        ' Reject discards unsaved edits to the current customer row, so closing through this
        ' control acts as a cancel. A current row must exist.
        Foxtable.OO_00oOO.Tables("商务模块_客户管理_Table1").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub AVHpwNcaYWXJ5mVB8(ByVal e As Foxtable.ControlEventArgs)
        '代表姓名筛选
        Dim staffStr As String
        staffStr = e.Sender.text
        ' Quotes are doubled before the text enters the filter. The same text is then matched
        ' against both staffId and staffName, so either an ID or a name finds the staff member.
        staffStr = Replace(staffStr, "'", "''")
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "staffId like '%" & staffStr & "%' or staffName like '%" & staffStr & "%'"

    End Sub

    Public Sub A2VTQpStOh9NpYmDZ(ByVal e As Foxtable.ControlEventArgs)
        ' textBox2 receives the name of the control that fired the event, which lets several
        ' controls share this handler and record which one was used.
        e.Form.Controls("textBox2").Value = e.Sender.Name
    End Sub

    Public Sub AAUIFv07Ahj5yg8PK(ByVal e As Foxtable.ControlEventArgs)
        Dim Condition As String
        ' The status control holds a comma-separated selection. For example, 待审核,已通过 becomes
        ' b.status in ('待审核','已通过'); quotes are escaped before commas are expanded. An empty
        ' selection loads all rows through 1=1.
        Dim returnStr As String = e.Form.Controls("status").text
        '判断是否选择状态
        If returnStr = "" Then
            Condition = "1=1"
        Else
            '拼接sql语句的状态字符串
            Condition = "b.status in ('" & returnStr.Replace("'", "''").Replace(",", "','") & "')"
        End If
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = Condition
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
        '排序
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
    End Sub

    Public Sub A9lRvgeoW6X9iWz6D(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("province").text = ""
        e.Form.Controls("province").AllowEditValue = False
    End Sub

    Public Sub ABZrxUSHmOiE1CaeI(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2")

        Dim conditionTotal As String
        Dim condition As String = e.Form.Controls("connectCondition").text
        ' A single condition needs no connector, but several need one. For example, rows a>1 and
        ' b<2 with connector and give a>1 and b<2. With no rows, or several rows and an empty
        ' connector, conditionTotal is left unchanged.
        If tb.Rows.Count = 1 Or (tb.Rows.Count > 1 And condition <> "") Then
            Dim listCondition As New List(Of String)
            For Each dr As Foxtable.Row In tb.Rows
                listCondition.Add(dr("condition"))
            Next
            conditionTotal = String.Join(" " & condition & " ", listCondition.ToArray)
            e.Form.Controls("conditionTotal").text = conditionTotal
        Else
            conditionTotal = ""
            Exit Sub
        End If
    End Sub

    Public Sub Ay2UV7hs2onJIafnF(ByVal e As Foxtable.ControlEventArgs)
        Dim drs As List(Of Foxtable.Row) = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").GetCheckedRows()
        If drs.Count = 0 Then
            MessageBox.Show("请先选择要导出的行数据!")
            Exit Sub
        End If
        Dim listOaID As New List(Of String)
        For Each dr As Foxtable.Row In Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").GetCheckedRows()
            listOaID.Add(dr("OA_mainId"))
        Next
        ' The OA_mainId values are joined without quotes. For example, checked rows 12 and 15 give
        ' OA_mainId in (12,15). Table2 is loaded before the save dialog, so cancelling still
        ' leaves it reloaded.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "OA_mainId in (" & String.Join(",", listOaID.ToArray) & ")"
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").DataTable.Load()
        Dim savefile As New SaveFileDialog
        savefile.Filter = "Excel文件|*.xls"
        If savefile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Flags As New Foxtable.SaveExcelFlags
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").SaveExcel(savefile.FileName, "Sheet1", Flags)
            Dim ps As New Foxtable.Process
            ps.File = savefile.FileName
            ps.Start()
        End If
    End Sub

    Public Sub ARXx6wI4cU0jQfTKZ(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        Dim returnStr As String = e.Form.Controls("状态").text
        ' 全部 and any value not listed clear the filter. 未签到 and 未签退 select rows where the sign-in
        ' or sign-out time is missing.
        Select Case returnStr
            Case "全部"
                tb.Filter = ""
            Case "迟到"
                tb.Filter = "inCreateTime > '8:01'"
            Case "未签到"
                tb.Filter = "inCreateTime is null"
            Case "早退"
                tb.Filter = "outCreateTime < '18:01'"
            Case "未签退"
                tb.Filter = "outCreateTime is null"
            Case Else
                tb.Filter = ""
        End Select
    End Sub

    Public Sub Ap1Y2zDA1aT4IyT3E(ByVal e As Foxtable.ControlEventArgs)
        Dim savefile As New System.Windows.Forms.SaveFileDialog
        savefile.Filter = "Excel文件|*.xls"
        If savefile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim Flags As New Foxtable.SaveExcelFlags
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            ' The same export is used here with an empty sheet name, again writing only visible
            ' rows and then opening the file.
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(savefile.FileName, "", Flags)
            Dim ps As New Foxtable.Process
            ps.File = savefile.FileName
            ps.Start()
        End If
    End Sub

    Public Sub ADdBSMfYKPDDTKoLH(ByVal e As Foxtable.ControlEventArgs)
        '基础档案_全景菜单
        Foxtable.OO_00oOO.Tables("基础档案_全景菜单").Sort = "分组排序 asc,菜单排序 asc"
    End Sub

    Public Sub AcxE4bWjQyCE8eZ0j(ByVal e As Foxtable.ControlEventArgs)
        ' The 编辑器校验 flag is reset to 0 both before the send and after it succeeds.
        Foxtable.OO_00oOO.Vars("编辑器校验") = 0
        ' The recipient is the 公司邮箱 of the current row in 协作系统开通_Table2. Subject and HTML body
        ' come from the form's controls, and a copy goes to the sender.
        Dim email As String = Foxtable.OO_00oOO.Tables("协作系统开通_Table2").Current("公司邮箱")
        Dim mailinstance As New SmtpClient(companyMailHost)
        Dim maildetail As New MailMessage("sender@company.example", email)
        maildetail.From = New MailAddress("sender@company.example", "系统开通通知")
        maildetail.Subject = e.Form.Controls("邮件标题").text
        maildetail.CC.Add("sender@company.example")
        maildetail.IsBodyHtml = True
        maildetail.Body = e.Form.Controls("TextBox1").text

        mailinstance.UseDefaultCredentials = False
        mailinstance.Credentials = New NetworkCredential("mailer@company.example", companyMailerPassword)
        ' Finally disposes the message and the client whether or not Send succeeds. A failed send
        ' throws past the success message, so the form stays open.
        Try
            mailinstance.Send(maildetail)
        Finally
            maildetail.Dispose()
            mailinstance.Dispose()
        End Try

        MessageBox.Show("协作系统开通通知发送成功!")
        Foxtable.OO_00oOO.Vars("编辑器校验") = 0
        e.Form.Close()

    End Sub

    Public Sub AHMMkWb2EoYQAMKGg(ByVal e As Foxtable.ControlEventArgs)
        '内勤模块_终端客户管理_全国地图
        Foxtable.OO_00oOO.Forms("内勤模块_终端客户管理_全国地图").Open()

    End Sub

    Public Sub AMLiTOHNuq8uYezyr(ByVal e As Foxtable.ControlEventArgs)
        '不同权限筛选不同数据 
        If Functions.Execute("ZMQX", "【财务_出纳_银行卡_协调部权限】") Then
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "b.职员身份 ='销售'"
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
        ElseIf Functions.Execute("ZMQX", "【财务_出纳_银行卡_劳资权限】") Then
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "b.职员身份 ='非销售' "
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
        Else
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "1=1 "
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If
    End Sub

    Public Sub Acduut5p7kGry4bNn(ByVal e As Foxtable.FormEventArgs)
        '劳资模块_薪资管理_汇总表_修改列标题
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Cols("accumulateFund").Caption = "公积金类型"
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").BuildHeader()
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").Cols("socialSecurity").Caption = "社保类型"
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").BuildHeader()
    End Sub

    Public Sub AnBWfox8cqlzcUJL0(ByVal e As Foxtable.ControlEventArgs)
        ' Only the MAC column of the current row is written, and only that row is saved.
        Foxtable.OO_00oOO.Tables("行政模块_协作系统开通_table1").Current("MAC") = e.Form.Controls("MAC").text
        Foxtable.OO_00oOO.Tables("行政模块_协作系统开通_table1").Current.Save()
        MessageBox.Show("保存成功")
        e.Form.Close()
    End Sub

    Public Sub A5pdXPL16sxXd8RZ3(ByVal e As Foxtable.ControlEventArgs)
        If Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").Current Is Nothing Then
            MessageBox.Show("必须选中一条客户记录!")
            Exit Sub
        End If
        ' Nothing is deleted unless the user confirms. After Delete, Save writes the removal to
        ' the data source and Load refreshes the grid.
        Dim result As DialogResult = MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").Current.Delete
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").Save
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()
        End If
    End Sub

    Public Sub A2xIPtYXKEpFSpmIs(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("patentType1").text = e.Sender.text
        ' The label and enterStatus are shown by default and stay visible for PCT专利 or any other
        ' value. 国际专利 and 国内专利 clear enterStatus and hide both controls.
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

    Public Sub Av5AbL9oKT998wfff(ByVal e As Foxtable.ControlEventArgs)
        ' Only active sales staff are loaded, listed with the highest employee number first.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = _
           "雇佣状态='在职' and 职员身份='销售'"
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = _
             " 员工编号 desc "
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AHwZ9UDc0rZei6dA2(ByVal e As Foxtable.ControlEventArgs)
        ' The page size and zero margins must be set before GernatePrintDoc so the generated
        ' document uses them. The document is then printed and the form closes.
        e.Form.Page.Width = 233
        e.Form.Page.Height = 128
        e.Form.Page.LeftMargin = 0
        e.Form.Page.RightMargin = 0
        e.Form.Page.TopMargin = 0
        e.Form.Page.BottomMargin = 0
        Dim doc As Foxtable.PrintDoc = e.Form.GernatePrintDoc()
        doc.Print()
        e.Form.Close()

    End Sub

    Public Sub AP0A1VyRRdIgMPbVI(ByVal e As Foxtable.ControlEventArgs)
        Dim id As String
        With Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
            If .Current Is Nothing Then
                MsgBox("未选中数据")
                Exit Sub
            End If
            id = .Current("订单号")
            ' The current order number is passed to the confirm-receipt function. The current row
            ' is then reloaded so the grid shows the values after confirmation.
            Foxtable.OO_00oOO.Functions.Execute("医易网确认收货", id)
            .Current.DataRow.Load(True)
        End With

    End Sub

    Public Sub ArBEGimq7EN80rWiU(ByVal e As Foxtable.ControlEventArgs)
        Dim file As String = "https://erp.company.example/erp-pc-pro/nologin/ShareFilePreview?id=711&shareToken=<share-token>"
        Dim ps As New Foxtable.Process
        ' Starting a Process with a web address hands it to the system's default handler, which
        ' opens the shared preview.
        ps.File = file
        ps.Start()
    End Sub

End Module
