Option Compare Text
Namespace Foxtable
Partial Public Module UserCode


    Sub Form_AfterLoad(e As FormEventArgs)   '窗体加载后事件
        For Each ctl As WinForm.Control In e.Form.Controls
            ctl.Font = New System.Drawing.Font("微软雅黑", 9)
        Next
        Dim builder As DataTableBuilder
        '创建表格筛选数据表
        builder = New DataTableBuilder("统计")
        builder.AddDef("来源字段", GetType(System.String), 32)
        builder.AddDef("接收字段", GetType(System.String), 32)
        '用BuildDataSource方法返回的数据表获取当Table的数据源用
        e.Form.Controls("Table1").Table.datasource = builder.BuildDataSource     '设置数据源      
        e.Form.Controls("Table1").Table.allowedit = True    '设置Table的AllowEdit == True
        e.Form.Controls("Table1").Table.AllowResizeRow = False
        e.Form.Controls("Table1").Table.DataTable.SysStyles("EmptyArea").BackColor = System.Drawing.Color.WhiteSmoke    '设置默认风格表格的表格的其他区域
        e.Form.Controls("Table1").Table.DataTable.SysStyles("Alternate").BackColor = System.Drawing.Color.LightCyan   '设置默认风格表格的行隔色
    End Sub
    Sub button3_Click(e As ControlEventArgs)   '按钮单击事件
        e.Form.Controls("button3").text = String.Concat(New String() {"提交", e.Form.Controls("sYear").value, "年",
        e.Form.Controls("sMonth").value, "月销量数据明细"})
    End Sub

    Sub 供应商复制和模板2_Click(e As ControlEventArgs)
        OO_00oOO.Forms("MK201_选择收款人").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub sYear_BeforeShowDropList(e As ControlEventArgs)   '控件下拉事件
        e.Sender.ComboList = OO_00oOO.Functions.Execute("获取下拉有效年", {2025})
    End Sub

    Sub 面试通知书模板_Click(e As ControlEventArgs)
        If OO_00oOO.Functions.Execute("ZMQX", {"招聘_人才中心_简历库_录用通知模板编辑"}) Then
            OO_00oOO.Vars.Var("窗口传递参数文本") = "四型性格测试模板"
            OO_00oOO.Forms("通用邮件模板新").Show(Integer.MaxValue, Integer.MaxValue)
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub
    Sub Command1_Click(e As ControlEventArgs)                 '销售考勤记录查询
        Dim staffTable As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        If staffTable.GetCheckedRows.Count = 0 Then
            MsgBox("没有选中员工")
            Return
        End If
        ' The start date is required, but the end date may be left empty and then defaults to
        ' today; both are read as dates before any query runs.
        Dim startDate = CDate(e.Form.Controls("startDate").value)
        If e.Form.Controls("startDate").value Is Nothing Then
            MsgBox("请选择开始日期")
            Return
        End If

        Dim endDate = CDate(e.Form.Controls("endDate").value)
        If e.Form.Controls("endDate").value Is Nothing Then
            endDate = Now.Date
        End If

        ' The whole span in days decides how many days are exported, with both ends counted: a
        ' span of 3 gives the start day plus three more days, so four days in all.
        Dim totalDays As System.TimeSpan = endDate - startDate

        ' One checked employee may export up to 30 days, and more than one up to 10, because the
        ' multi-employee branch writes one sheet per day. For example, the 1st to the 11th is 10
        ' days and is allowed, while the 1st to the 12th is rejected. An end date before the start
        ' date is always rejected.
        If staffTable.GetCheckedRows.Count = 1 Then
            If (totalDays.TotalDays < 0) Or totalDays.TotalDays > 30 Then
                MsgBox("日期设置有误,或者日期间隔不能超过30天")
                Return
            End If
        Else
            If (totalDays.TotalDays < 0) Or totalDays.TotalDays > 10 Then
                MsgBox("日期设置有误,或者日期间隔不能超过10天")
                Return
            End If
        End If

        ' These are the 13 header captions. Their order fixes the column index of each value: 5
        ' and 6 hold the sign-in and sign-out times, and 9 and 11 hold the photos.
        Dim colItem As String() = {"考勤日期", "员工编号", "员工姓名", "性别", "所属部门", "签到时间", "签退时间",
            "签到医院", "签到距离", "签到照片", "签到备注", "签退照片", "签退备注"}
        ' The query text comes from the form's sql control. Its 筛选条件 placeholder is replaced once
        ' with an IN list built from the staffsId text, and each day later replaces 选择日期 with that
        ' day's date.
        Dim sql As String = e.Form.Controls("sql").text
        Dim sqlCondition As String = " 基础档案_员工.员工编号 in (" & e.Form.Controls("staffsId").text & ")"
        sql = sql.Replace("筛选条件", sqlCondition)
        Dim dlg As SaveFileDialog
        '指定筛选器为“Excel文件|*.xls”，这样就可以过滤掉非Excel类型文件了
        dlg = New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        ' If the save dialog is cancelled, the method returns before any workbook or progress form
        ' is created.
        If dlg.ShowDialog() = DialogResult.OK Then
        Else : Exit Sub
        End If
        Dim buk As New XLS.Book
        Dim styl As XLS.Style
        styl = buk.NewStyle
        styl.WordWrap = True
        ' The progress form stays open for the whole export and is closed only after the file is
        ' saved and launched.
        OO_00oOO.Forms("进度条").Open(Integer.MaxValue, Integer.MaxValue)
        Dim ProgressBar1 As WinForm.ProgressBar = OO_00oOO.Forms("进度条").Controls("ProgressBar1")
        Dim i, r As Integer
        If staffTable.GetCheckedRows.Count > 1 Then
            ' This adds totalDays minus the current sheet count, plus one, sheets, so the book
            ' ends with one sheet per day. For example, with a span of 3 and one existing sheet,
            ' four passes of i from 0 to 2 add three sheets, giving four.
            For i = 0 To CInt(totalDays.TotalDays - buk.Sheets.Count)
                buk.Sheets.Add()
            Next
            Dim shet As XLS.Sheet
            For r = 0 To CInt(totalDays.TotalDays)
                shet = buk.Sheets(r)
                Dim nowDay As Date = startDate.AddDays(r) '获取当前日期和时间  
                ' Each sheet is named after its day in yyyy-MM-dd form, and row 0 of it gets the
                ' header captions.
                shet.Name = Format(nowDay, "yyyy-MM-dd")

                For c As Integer = 0 To colItem.Length - 1
                    shet(0, c).Value = colItem(c)
                Next
                Dim sqlReplace = sql.Replace("选择日期", Format(nowDay, "yyyy-MM-dd"))
                Dim dayTable As DataTable = OO_00oOO.Functions.Execute("SQLExecuteReader", {sqlReplace})
                OO_00oOO.Forms("进度条").Text = "正在导出" & Format(nowDay, "yyyy-MM-dd") & "的考勤数据"
                ' In this branch the bar is reset for each day and counts that day's result rows,
                ' so it restarts for every sheet.
                ProgressBar1.Maximum = dayTable.DataRows.Count
                ProgressBar1.Minimum = 0
                ProgressBar1.Value = 0
                ' Column 9 is 100 wide and each data row is 100 high, which fits the 100 by 100
                ' photo cells. The word-wrap style is applied to every data row.
                shet.Cols(9).Width = 100
                For i = 0 To dayTable.DataRows.Count - 1
                    ProgressBar1.Value += 1
                    shet.Rows(i + 1).Height = 100
                    shet.Rows(i + 1).Style = styl
                    shet(i + 1, 0).value = Format(nowDay, "yyyy-MM-dd")
                    ' The employee number is padded to five digits, so 42 becomes 00042.
                    shet(i + 1, 1).value = Format(CInt(dayTable.DataRows(i).Item("员工编号")), "00000")
                    shet(i + 1, 2).value = dayTable.DataRows(i).Item("员工姓名")
                    shet(i + 1, 3).value = dayTable.DataRows(i).Item("性别")
                    shet(i + 1, 4).value = dayTable.DataRows(i).Item("部门分组")

                    ' The sign-in time, hospital, address, photo and remark are filled only when
                    ' the row has a non-empty sign-in image path; otherwise those cells stay
                    ' blank.
                    If Not (dayTable.DataRows(i).Item("inImgPath") Is Nothing) And dayTable.DataRows(i).Item("inImgPath") <> "" Then
                        shet(i + 1, 5).value = Format(dayTable.DataRows(i).Item("inCreateTime"), "HH:mm")
                        shet(i + 1, 7).value = dayTable.DataRows(i).Item("inHospitalName")
                        shet(i + 1, 8).value = dayTable.DataRows(i).Item("inAddress")
                        Dim imagePath As String = dayTable.DataRows(i).Item("inImgPath")

                        Try
                            ' If the path mapping, the download or the image load throws, the
                            ' photo cell is left empty and the export goes on with the next cell.
                            Dim localPath As String = GetRemoteFilePath(imagePath)
                            ShareLibriay.Network.DownloadFile(imagePath, localPath, "",
                                              "", False, 100000, True)
                            shet(i + 1, 9).value = New XLS.Picture(OO_00oOO.GetImage(localPath), 0, 0, 100, 100)
                        Catch ex As Exception

                        End Try
                        ' DoEvents lets the progress form repaint between slow photo downloads.
                        Application.DoEvents()
                        shet(i + 1, 10).Value = dayTable.DataRows(i).Item("inRemark")
                    End If
                    ' Sign-out data is handled the same way: the time in column 6 and the remark
                    ' in column 12 are written only when an out image path exists.
                    If Not (dayTable.DataRows(i).Item("outImgPath") Is Nothing) And dayTable.DataRows(i).Item("outImgPath") <> "" Then
                        Dim imagePath As String = dayTable.DataRows(i).Item("outImgPath")
                        Try
                            Dim localPath As String = GetRemoteFilePath(imagePath)
                            ShareLibriay.Network.DownloadFile(imagePath, localPath, "",
                                              "", False, 100000, True)
                            shet(i + 1, 11).value = New XLS.Picture(OO_00oOO.GetImage(localPath), 0, 0, 100, 100)
                        Catch ex As Exception

                        End Try
                        shet(i + 1, 6).value = Format(dayTable.DataRows(i).Item("outCreateTime"), "HH:mm")
                        shet(i + 1, 12).Value = dayTable.DataRows(i).Item("outRemark")
                    End If
                Next
            Next
        Else
            ' A single employee gets one sheet with one row per day, so the bar counts days
            ' instead of rows.
            Dim shet = buk.Sheets(0)
            For c As Integer = 0 To colItem.Length - 1
                shet(0, c).Value = colItem(c)
            Next
            shet.Name = "销售考勤表"
            shet.Cols(9).Width = 100
            ProgressBar1.Maximum = CInt(totalDays.TotalDays + 1)
            ProgressBar1.Minimum = 0
            ProgressBar1.Value = 0

            Dim row As DataRow

            For r = 0 To CInt(totalDays.TotalDays)
                ProgressBar1.Value += 1

                Dim nowDay As Date = startDate.AddDays(r) '获取当前日期和时间
                Dim sqlReplace = sql.Replace("选择日期", Format(nowDay, "yyyy-MM-dd"))
                Dim dayTable As DataTable = OO_00oOO.Functions.Execute("SQLExecuteReader", {sqlReplace})
                ' Only the first row of each day's result is used, one sheet row per day at row r
                ' + 1 beneath the header.
                row = dayTable.DataRows(0)
                shet.Rows(r + 1).Height = 100
                shet.Rows(r + 1).Style = styl
                shet(r + 1, 0).value = Format(nowDay, "yyyy-MM-dd")
                shet(r + 1, 1).value = Format(CInt(row.Item("员工编号")), "00000")
                shet(r + 1, 2).value = row.Item("员工姓名")
                shet(r + 1, 3).value = row.Item("性别")
                shet(r + 1, 4).value = row.Item("部门分组")

                If Not (row.Item("inImgPath") Is Nothing) And row.Item("inImgPath") <> "" Then
                    shet(r + 1, 5).value = Format(row.Item("inCreateTime"), "HH:mm")
                    shet(r + 1, 7).value = row.Item("inHospitalName")
                    shet(r + 1, 8).value = row.Item("inAddress")
                    Dim imagePath As String = row.Item("inImgPath")

                    Try
                        Dim localPath As String = GetRemoteFilePath(imagePath)
                        ShareLibriay.Network.DownloadFile(imagePath, localPath, "",
                                              "", False, 100000, True)
                        shet(r + 1, 9).value = New XLS.Picture(OO_00oOO.GetImage(localPath), 0, 0, 100, 100)
                    Catch ex As Exception

                    End Try
                    Application.DoEvents()
                    shet(r + 1, 10).Value = row.Item("inRemark")
                End If
                If Not (row.Item("outImgPath") Is Nothing) And row.Item("outImgPath") <> "" Then
                    Dim imagePath As String = row.Item("outImgPath")
                    Try
                        Dim localPath As String = GetRemoteFilePath(imagePath)
                        ShareLibriay.Network.DownloadFile(imagePath, localPath, "",
                                              "", False, 100000, True)
                        shet(r + 1, 11).value = New XLS.Picture(OO_00oOO.GetImage(localPath), 0, 0, 100, 100)
                    Catch ex As Exception

                    End Try
                    shet(r + 1, 6).value = Format(row.Item("outCreateTime"), "HH:mm")
                    shet(r + 1, 12).Value = row.Item("outRemark")
                End If
            Next
        End If
        ' The workbook is saved to the chosen path and then opened through Process, which starts
        ' the program the system links to that file type.
        buk.Save(dlg.FileName)
        Dim pr As New Process
        pr.File = dlg.FileName
        pr.Start()
        OO_00oOO.Forms("进度条").Close()
    End Sub

    Sub btnStatisImportOrder_Click(e As ControlEventArgs)
        ' The ZMQX function's result decides whether the import form may open; when it is false,
        ' the method shows a message and stops.
        If OO_00oOO.Functions.Execute("ZMQX", {"商务_销售_商务销售管理_商务组权限"}) Then
        Else
            MsgBox("你没有权限")
            Return
        End If
        OO_00oOO.Forms("商务模块_流向管理新_导入发货订单").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub TreeView1_AfterSelect(ByVal e As Foxtable.TreeViewEventArgs)
        ' This finds the first 基础档案_组织架构 row whose 部门代码 equals the node's Name and moves the
        ' table's current position to it. If no row matches, the position is left as it was.
        Dim dep As String = CType(e.Node, CustomTreeNodeProperty).Name
        Dim orgTable = OO_00oOO.Tables("基础档案_组织架构")
        Dim i As Integer
        For i = 0 To orgTable.Rows.Count - 1
            If orgTable.Rows(i)("部门代码") = dep Then
                orgTable.Position = i
                Exit For
            End If
        Next
    End Sub
    Sub 树控件1_AfterSelect(e As TreeViewEventArgs)
        ' The like '%…%' filter matches any 部门代码 that contains the node name, so a parent code
        ' also brings in its child codes; only rows marked 在职 are kept. Load() must follow so the
        ' table actually reloads with the new filter.
        OO_00oOO.Tables.Item(CType(e, ControlEventArgs).Form.Name & "_Table1").DataTable.LoadFilter = " 部门代码 like '%" & CType(e.Node, CustomTreeNodeProperty).Name & "%'  and 雇佣状态='在职'  "
        OO_00oOO.Tables.Item(CType(e, ControlEventArgs).Form.Name & "_Table1").DataTable.Load()
    End Sub

    ''' <summary>
    ''' This maps a photo URL to a local file: it swaps the fixed host prefix for salesSign and
    ''' places the result under ProjectPath\RemoteFiles\.
    ''' </summary>
    Private Function GetRemoteFilePath(imageUrl As String) As String
        Dim baseDir As String = System.IO.Path.GetFullPath(OO_00oOO.ProjectPath & "RemoteFiles\")
        Dim target As String = System.IO.Path.GetFullPath(baseDir & imageUrl.Replace("https://files.salesapp.example", "salesSign"))
        ' GetFullPath resolves any .. segments before the StartsWith check, so a URL that would
        ' end up outside RemoteFiles throws. The callers catch that exception and leave the photo
        ' cell empty.
        If Not target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("Image path is outside the RemoteFiles folder: " & imageUrl)
        End If
        Return target
    End Function
End Module
End Namespace
