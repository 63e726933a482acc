' Event handlers for Foxtable forms, each bound to a control click, form load or item-check event.
' They act on the calling form through e.Form, its controls and the table named after the form
' plus "_Table1". Several handlers pass state through the shared Vars store, such as a row index
' or a template name read by another form. Others trigger a button's click handler to reuse its
' logic, so that button's code runs at that point. Permission checks are delegated to the ZMQX
' function and must pass before the guarded action runs.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
    '添加自定义代码,函数等
    Public Sub AgjSMjnmlEIgmxhKi(ByVal e as Foxtable.ControlEventArgs)
        Vars.Var("编辑器校验") = 0

        ' Vars("r") holds the row index within the template table, so it must be set before this
        ' form opens.
        Dim intLineCount As Integer = Vars("r")
        Dim drTemplate as Foxtable.DataRow = DataTables("ZM_基础档案_邮件模版").DataRows(intLineCount)

        ' The saved content is the body HTML of the first frame inside the browser control's
        ' document, so the editor page must contain that frame.
        drTemplate("内容") = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
        drTemplate("标题") = e.Form.Controls("邮件标题").text
        drTemplate.Save()
        e.Form.Close()

    End Sub

    Public Sub ADvJBa7g96qBLOmqe(ByVal e as Foxtable.ControlEventArgs)
        For Each r As Row In Tables(e.Form.Name & "_Table1").Rows
            r.Item("结果")=r.Item("第三列")
        Next
    End Sub

    Public Sub AJ3lE0UsukdkWsvOu(ByVal e as Foxtable.ControlEventArgs)
    If e.Form.Controls("省份").text = "上海" Then
        e.Form.Controls("中国建设银行").text=""
        e.Form.Controls("建行卡号").enabled =False
        e.Form.Controls("建行_开户行").enabled =False
        e.Form.Controls("建行_卡号").enabled =False
        e.Form.Controls("建行办理类型").enabled =False
    End If
    End Sub

    Public Sub ADTg8DT6066kh6o4r(ByVal e as Foxtable.ControlEventArgs)
        Forms("权限管理中心").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AI10fQN2J9prgGNlT(ByVal e as Foxtable.ControlEventArgs)
        ' Single quotes are doubled so a typed keyword cannot end the quoted literal in the LIKE
        ' filter.
        Dim strKeyword As String = Replace(e.Form.Controls("TextBox2").text, "'", "''")
        ' The same keyword filter is applied to both tables, matching either the user name or its
        ' pinyin column as a substring.
        Tables("内勤模块_手机及卡号管理_Table1").Filter = "  使用者  like '%" & strKeyword & "%' or 姓名拼音  like '%" & strKeyword & "%' "
        Tables("内勤模块_手机及卡号管理_Table2").Filter = "  使用者  like '%" & strKeyword & "%' or 姓名拼音  like '%" & strKeyword & "%' "
    
    End Sub

    Public Sub AqkyQBsg9xBSDYjsQ(ByVal e as Foxtable.ControlEventArgs)
        e.Form.Controls("recordStaffId").Value = ""
        e.Form.Controls("recordStaffName").Value = ""
    End Sub

    Public Sub AqYB6Mz8mZEyyqGe9(ByVal e as Foxtable.ControlEventArgs)
        ' Rows are walked from the last index down because deleting an Added row removes it from
        ' the collection, which would shift the indexes still to be visited.
        For intRowIndex As Integer = DataTables("V招聘模块_校招导入内部表").DataRows.Count - 1 To 0 Step -1
            Dim drTemplateDetail As Foxtable.DataRow = DataTables("V招聘模块_校招导入内部表").DataRows(intRowIndex)
            If drTemplateDetail.RowState = Foxtable.DataRowState.Added Then
                drTemplateDetail.Delete()
            End If
        Next
    End Sub

    Public Sub AJEl9J7ouX2S1driD(ByVal e as Foxtable.ControlEventArgs)
        Dim strResult As String
        ' The list runs from 2019 through the year two months ahead, so in November 2024 the upper
        ' bound is 2025. Each year is prefixed with "|", so the list starts with a separator.
        For year As Integer = 2019 To Now.AddMonths(2).Year
        strResult = strResult & "|" & year
        Next
        e.Sender.ComboList = strResult
    End Sub

    Public Sub AuUnkuWlJlvsfKSqy(ByVal e as Foxtable.ControlEventArgs)
        ' Or evaluates all three ZMQX permission checks, and any single one grants access.
        Dim excuteResult = Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") _
        OR Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") _
        OR Functions.Execute("ZMQX", "商务_销售_商务销售管理_协调主管")
        If excuteResult Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        ' ZM禁止连击 returning true ends the handler before an FTP session is opened.
        If Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If
        Dim sftp As New FtpClient
        sftp.Host="ftp.company.example"
        sftp.Account="ftp_user"
        sftp.Password="<FTP_PASSWORD>"
        ' Port 22 is used, and only upload and download are enabled, while rename, delete, open
        ' and make-directory stay off.
        sftp.Port=22
        sftp.RenameEnabled=False
        sftp.UploadEnabled=True
        sftp.DownloadEnabled=True
        sftp.DeleteEnabled=False
        sftp.OpenFileEnabled=False
        sftp.MakerDirEnabled=False
        sftp.UTF8=True
        sftp.RootDir="/"
        ' The file manager opens only after a fresh successful connect, and a failed connect shows
        ' a notice instead.
        If Not sftp.Connected Then
            If sftp.Connect Then
                sftp.OpenManager()
            Else
                MessageBox.Show("连接FTP失败!","提示",MessageBoxButtons.OK,MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Public Sub AXuwZxBHFKE7XJRq0(ByVal e as Foxtable.ControlEventArgs)
        ' The load filter and order are set before Load, so only rows with status 在职 are fetched,
        ' oldest hire date first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter=" 劳资雇佣状态  = '在职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder=" 入职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AdM0051REdnn5JaaQ(ByVal e as Foxtable.FormEventArgs)
        Dim datNow As DateTime = System.DateTime.Now
        ' Day 1 of the current year and month gives the first day of this month as the default
        ' start date.
        Dim datStart As New DateTime(datNow.Year, Datetime.Now.Month, 1)

        e.Form.Controls("beginDate").Value = datStart
    End Sub

    Public Sub A6foaq3PVc3K8aoHl(ByVal e as Foxtable.FormEventArgs)
        ' Every "project" substring is removed from ProjectPath to get the target folder for the
        ' DLL. The DLL is copied there from Attachments only if it is not already present.
        Dim sNewCopyFile As String = ProjectPath.Replace("project", "") & "gsdll32.dll"

        If FileSys.FileExists(sNewCopyFile) Then
        Else
            Dim sCopyFile As String = ProjectPath & "Attachments\gsdll32.dll"
            FileSys.CopyFile(sCopyFile, sNewCopyFile)

        End If
        ' The tree refresh runs through that button's click handler before the table is opened for
        ' adding and editing.
        e.Form.Controls("树刷新").PerformClick()
        Tables(e.Form.Name & "_Table1").AllowAddNew = True
        Tables(e.Form.Name & "_Table1").AllowEdit = True
    End Sub

    Public Sub AT51WgrFHOCWWjbNx(ByVal e as Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            ' The template name travels through Vars to the shared email template form opened
            ' next.
            Vars.Var("窗口传递参数文本")="非应届生非销录用模板"
            Forms("通用邮件模板新").Show(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub

    Public Sub Ao5wVOirK0IWCvo4y(ByVal e as Foxtable.ControlEventArgs)
        Forms("医彩_拆分助手").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AY4m0dpUZeWPOGzzQ(ByVal e as Foxtable.ControlEventArgs)
        For Each r as Row In Tables(e.Form.Name & "_Table1").Rows
            r.Checked  = False
        Next
    End Sub

    Public Sub AEzIzaFMWTOku5Gjo(ByVal e as Foxtable.ControlEventArgs)
        Dim dblTable As Table = Tables(e.Form.Name & "_Table1")
        Dim dblTabs() As [Double] = { 5.81754, 7.87635, 4.15466, 3.34659 }
        Dim dblTabm() As [Double] = { 5.099982, 5.792963, 2.783665, 2.566457 }

        Dim dbla As Double = 0

        For i As Integer = 1 To 4
            ' For each group i from 1 to 4, the sums of 第一列 and 第二列 over rows with 第三列 = i are
            ' subtracted from the fixed values at index i-1, and both squared differences are
            ' added to the total. The separate n and m squares are shown in controls n1 to n4 and
            ' m1 to m4.
            dbla = dbla + (dblTabs(i - 1) - dblTable.Compute("sum(第一列)", "第三列 =" & i))^2 + (dblTabm(i - 1) - dblTable.Compute("sum(第二列)", "第三列 =" & i))^2
            e.Form.Controls("n" & i).value = (dblTabs(i - 1) - dblTable.Compute("sum(第一列)", "第三列 =" & i))^2
            e.Form.Controls("m" & i).value = (dblTabm(i - 1) - dblTable.Compute("sum(第二列)", "第三列 =" & i))^2
        Next

        e.Form.Controls("a").value = dbla
    End Sub

    Public Sub AsuH1O7UavJbd8h1i(ByVal e as Foxtable.ControlEventArgs)
        ' A patient record needs both a hospital and a department on the current 我的市场 row, so an
        ' empty value in either blocks the form.
        If Tables("销售模块_工作台_我的市场").Current("终端医院名称") = "" OR Tables("销售模块_工作台_我的市场").Current("科室名称") = "" Then
            MessageBox.Show("添加患者档案必须先选择对应的科室!")
        Else
            Forms("销售模块_工作台_新增患者档案").Open(Int32.MaxValue,Int32.MaxValue)
        End If
    End Sub

    Public Sub ADIgtsY8hmDUI0jlk(ByVal e as Foxtable.FormEventArgs)
        ' AddMonths(-1) handles the year rollover, so in January this sets December of the
        ' previous year before button1 loads the data.
        e.Form.Controls("belongedYear").value = Now.AddMonths(-1).Year
        e.Form.Controls("belongedMonth").value = Now.AddMonths(-1).Month
        e.Form.Controls("button1").performClick()
    End Sub

    Public Sub AELpO8pJOPDHfaXeX(ByVal e as Foxtable.ItemCheckEventArgs)
        Dim clb As WinForm.CheckedListBox = e.Form.Controls("显示列表")
        If e.Checked Then
            ' Each checked item is appended as "name|-1|", so the text is a run of name and value
            ' pairs.
            e.Form.Controls("显示列名").text = e.Form.Controls("显示列名").text & clb.Items(e.Index) & "|-1|"
        Else
            ' Prefixing "|" lets the first entry match too, and the match position equals the
            ' name's start in the original text. For "A|-1|B|-1|", removing B gives index 5.
            Dim index As Integer = ("|" & e.Form.Controls("显示列名").text).IndexOf("|" & clb.Items(e.Index) & "|")
            If index <> -1 Then
                ' The next "|" is searched from past the name, its separator and one more
                ' character. For B that is index 8, which finds 9, so Remove(5, 5) deletes
                ' "B|-1|".
                Dim nextIndex As Integer = e.Form.Controls("显示列名").text.IndexOf("|", index + clb.Items(e.Index).length + 2)
                e.Form.Controls("显示列名").text=e.Form.Controls("显示列名").text.remove(index, nextIndex - index + 1)
            End If
        End If
    End Sub

    Public Sub AgvaCDNih6vnJhamV(ByVal e as Foxtable.ControlEventArgs)
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2025)
    End Sub

    Public Sub AHDAiz5sl9Cmqx6Y0(ByVal e as Foxtable.ControlEventArgs)
        e.Form.Controls("文件类型").text = "受理通知书"
        Dim button6 As WinForm.Button = e.Form.Controls("button6")
        ' Setting 文件类型 before clicking lets button6's handler work with the 受理通知书 type.
        button6.PerformClick()
    End Sub

    Public Sub AWkJhtwxDBPWiuE1h(ByVal e as Foxtable.ControlEventArgs)
        Dim objSaveFileDialog As New SaveFileDialog()
        objSaveFileDialog.Filter = "Excel文件|*.xls"
        If objSaveFileDialog.ShowDialog() = DialogResult.OK Then
            Dim objSet As New SaveExcelFlags()
            objSet.RowNumber = True
            objSet.CellStyle = True
            objSet.VisibleOnly = True
            ' The export includes row numbers and cell styles and only visible columns, and the
            ' saved file is then opened with its associated program.
            Tables(e.Form.Name & "_Table1").SaveExcel(objSaveFileDialog.FileName, "Sheet1", objSet)
            Dim objProcess As New Foxtable.Process()
            objProcess.File = objSaveFileDialog.FileName
            objProcess.Start()
        End If
    End Sub

    Public Sub AgRyLUVu2aYZ12Vxn(ByVal e as Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Save()
    End Sub

    Public Sub AXC6v3HAuqq02Dj53(ByVal e as Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        e.Form.Controls("刷新").PerformClick()
    End Sub

    Public Sub AJVXvri6f1lUoXbdL(ByVal e as Foxtable.ControlEventArgs)
        Dim curTable As Table = Tables(e.Form.Name & "_Table1")
        If curTable.Current Is Nothing Then
            Exit Sub
        End If
        Dim resumeId As Integer = curTable.Current("id")
        Dim strSQL As String
        Dim datRow As Foxtable.DataRow
        ' The work-table row is joined to the talent pool on resumeId, and the lookup uses the
        ' current row's id.
        strSQL = "Select a.*,b.姓名,b.状态,b.最高学历,b.学校,b.职位,b.四型结果,b.电话沟通人,b.视频负责人,b.日期,b.最近操作日期,b.最近操作人 from lyg_workTable a left join V招聘模块_招聘人才库 b on a.resumeId = b._Identify where a.id =" & resumeId
        datRow = Functions.Execute("DataTableSQLSelect", "hrnew",strSQL).DataRows(0)
        ' Each grid column is overwritten from the same-named field of the first returned row, so
        ' the query must return every column name the grid has.
        For each col As Col In curTable.Cols
            curTable.Current(col.Name) = datRow(col.Name)
        Next
    End Sub
End Module
