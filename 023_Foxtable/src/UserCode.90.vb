' Event handlers for Foxtable forms, each working on tables named after the calling form plus a
' suffix such as "_Table1" or "_Table2". One handler writes Table1 into an Excel workbook row by
' row, downloading each sign-in and sign-out photo to a local folder and embedding it. Others
' build filter or SQL text from control values and load or filter tables, export a table to Excel
' and open it, open a remote video, or add count subtotals whose caption rows are rewritten with
' order counts and price totals. Option Compare Text makes string comparisons such as condition >
' "" and <> "" case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 更多/销售考勤
    ''' </summary>
    Public Sub AOu36OqjHb2KImz2J(ByVal e As Foxtable.ControlEventArgs)
        ' Writes one sheet: headers go in sheet row 0, and table row i goes in sheet row i + 1, so
        ' the header order must match the column indexes used below.
        Dim sfd As New SaveFileDialog '定义保存路径
        sfd.Filter = "Excel文件|*.xls"
        ' Leaves before any dialog when Table1 has no rows; n is also the loop bound.
        Dim n As Integer = Tables(e.Form.Name & "_Table1").Rows.Count
        If n = 0 Then
            MsgBox("没有数据")
            Exit Sub
        End If
        Dim tbl As Table = Tables(e.Form.Name & "_Table1")
        Dim strTitle As String = "销售考勤报表"

        sfd.FileName = Format(e.Form.Controls("表单日期").value, "yyyy-MM-dd") & "--" & Tables(e.Form.Name & "_Table2").Current("协调人员") & "负责销售人员打卡情况"
        ' Any result other than OK exits before the progress form opens.
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then Else Exit Sub
        Forms("进度条").Open(Int32.MaxValue, Int32.MaxValue)
        Dim pgbStock As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
        ' The progress bar's maximum is the row count, and it advances one step per row.
        pgbStock.Maximum = tbl.Rows.Count
        pgbStock.Minimum = 0
        pgbStock.Value = 0
        Dim objDoc As XLS.Book  '操作Excel文件的对象
        Dim Header() As String = {"考勤日期", "员工编号", "员工姓名", "性别", "所属部门", "签到时间", "签退时间", "签到医院", "签到距离", "签到照片", "签到备注", "签退照片", "签退备注"}
        Dim sht As XLS.Sheet
        Dim Path As String
        Dim style As XLS.Style
        Dim dtmBeginDate As Date = e.Form.Controls("表单日期").value
        '创建文档和主题
        objDoc = New XLS.Book
        style = objDoc.NewStyle
        style.WordWrap = True
        '将默认页的名称改为主题名称
        sht = objDoc.Sheets(0)
        sht.Name = strTitle
        '将第一行的标题填入

        For i As Integer = 0 To Header.Length - 1
            sht(0, i).Value = Header(i)
        Next
        ' The column width of 100 and the row height of 100 fit the 100x100 pictures placed in
        ' columns 9 and 11.
        sht.Cols(9).Width = 100
        For i As Integer = 0 To n - 1
            pgbStock.Value += 1
            sht.Rows(i + 1).Height = 100
            sht.Rows(i + 1).Style = style
            sht(i + 1, 0).Value = Format(dtmBeginDate, "yyyy-MM-dd")
            ' Pads the employee number to five digits, so 42 becomes "00042".
            sht(i + 1, 1).Value = Format(CInt(tbl.Rows(i)("员工编号")), "00000")
            sht(i + 1, 2).Value = tbl.Rows(i)("员工姓名")
            sht(i + 1, 3).Value = tbl.Rows(i)("性别")
            sht(i + 1, 4).Value = tbl.Rows(i)("部门分组")
            ' Sign-in time, hospital, distance, photo and remark (columns 5, 7, 8, 9, 10) are
            ' written only when inImgPath is non-empty, and stay blank otherwise.
            If (tbl.Rows(i)("inImgPath") Is Nothing = False) And (tbl.Rows(i)("inImgPath") <> "") Then
                sht(i + 1, 5).Value = Format(tbl.Rows(i)("inCreateTime"), "HH:mm")
                sht(i + 1, 7).Value = tbl.Rows(i)("inHospitalName")
                sht(i + 1, 8).Value = tbl.Rows(i)("inAddress")
                Path = tbl.Rows(i)("inImgPath")
                Try
                    ' The local path is the RemoteFiles folder plus the image URL with its host
                    ' prefix replaced by "salesSign". The same expression is used to save and to
                    ' read back, so both must change together. Download errors are swallowed.
                    ShareLibriay.Network.DownloadFile(Path, ProjectPath & "RemoteFiles\" & tbl.Rows(i).Item("inImgPath").replace("https://files.sales-portal.example", "salesSign"), "", "", False, 100000, True)

                Catch ex As Exception

                End Try
                Try
                    ' This separate Try means a missing or unreadable file leaves column 9 empty,
                    ' while the remark in column 10 is still written.
                    sht(i + 1, 9).Value = New XLS.Picture(GetImage(ProjectPath & "RemoteFiles\" & tbl.Rows(i).Item("inImgPath").replace("https://files.sales-portal.example", "salesSign")), 0, 0, 100, 100)
                Catch ex As Exception
                End Try
                ' Lets the progress form repaint between the per-row downloads.
                Application.DoEvents()

                sht(i + 1, 10).Value = tbl.Rows(i)("inRemark")
            End If
            ' For sign-out, the download and the picture share one Try, so a failed download also
            ' skips the picture. The time and remark in columns 6 and 12 are still written.
            If (tbl.Rows(i)("outImgPath") Is Nothing = False) And (tbl.Rows(i)("outImgPath") <> "") Then
                Path = tbl.Rows(i)("outImgPath")
                Try
                    ShareLibriay.Network.DownloadFile(Path, ProjectPath & "RemoteFiles\" & tbl.Rows(i).Item("outImgPath").replace("https://files.sales-portal.example", "salesSign"), "", "", False, 100000, True)
                    sht(i + 1, 11).Value = New XLS.Picture(GetImage(ProjectPath & "RemoteFiles\" & tbl.Rows(i).Item("outImgPath").replace("https://files.sales-portal.example", "salesSign")), 0, 0, 100, 100)
                Catch ex As Exception
                End Try

                sht(i + 1, 6).Value = Format(tbl.Rows(i)("outCreateTime"), "HH:mm")
                sht(i + 1, 12).Value = tbl.Rows(i)("outRemark")
            End If
        Next
        '保存文件
        objDoc.Save(sfd.FileName)
        ' Opens the saved workbook with its associated program, then closes the progress form.
        Dim m As New Foxtable.Process
        m.File = sfd.FileName
        m.Start()
        Forms("进度条").Close()
    End Sub


    Public Sub A8Jvz7R2tcvVldtE9(ByVal e As Foxtable.ControlEventArgs)
        Dim p As New Foxtable.Process()
        ' Starting a process with a web address hands it to the system's default handler.
        p.File = "www.sales-portal.example/training/呼吸道过敏性疾病的综合治疗完整版.avi"
        p.Start()
    End Sub

    Public Sub ARaUox42YRmyWtWLc(ByVal e As Foxtable.ControlEventArgs)

        Dim sql As String
        Dim newsql As String
        ' masters(i) pairs with detail(i). Each non-empty control adds a clause such as
        ' PurBillVouch.cPBVMaker = 'a''b' for the value a'b, with single quotes doubled.
        Dim masters(4) As String
        Dim detail(4) As String
        Dim condition As String
        Dim paramname As String
        Dim i As Integer
        Dim table As Table
        Dim ctl As Object
        table = Tables("行政模块_采购_用友入库单_Table1")
        '从作单头
        masters(0) = "cPBVstart"
        masters(1) = "cPBVend"
        masters(2) = "cPBVMaker"
        '作单体
        masters(3) = "dDateStart"
        masters(4) = "dDateEnd"
        condition = ""
        detail(0) = "PurBillVouch.dPBVDate >="
        detail(1) = "PurBillVouch.dPBVDate <="
        detail(2) = "PurBillVouch.cPBVMaker ="
        detail(3) = "rdrecord01.dDate >="
        detail(4) = "rdrecord01.dDate <="
        For i = 0 To masters.Length - 1
            ctl = e.Form.Controls(masters(i))
            If ctl.Value IsNot Nothing Then
                ' condition > "" is true only for a non-empty string, so " And " goes between
                ' clauses and never before the first one.
                If condition > "" Then condition = condition & " And "
                condition = condition & detail(i) & " '" & Replace(CStr(ctl.Value), "'", "''") & "' "
            End If
            ctl = Nothing
        Next

        '增加供应商高级过滤二次根据中文匹配大致查询
        ctl = e.Form.Controls("cVenName")
        If ctl.Value IsNot Nothing Then
            If condition > "" Then condition = condition & " And "
            ' The vendor name is matched as a substring anywhere in vendor.cVenName.
            condition = condition & "vendor.cVenName like '%" & Replace(CStr(ctl.Value), "'", "''") & "%' "
        End If
        ctl = Nothing
        '_________________________________________________________________________________________________

        paramname = Forms("行政模块_采购_用友入库单").Controls("数据源").text

        '验收人保管人
        Dim r As String
        ' The data-source text is passed to the user function. Its result replaces the *验收人保管人*
        ' placeholder in the SQL text.
        r = Functions.Execute("用友入库单验收人保管人", paramname)

        '执行查询
        newsql = Forms("行政模块_采购_用友入库单").Controls("sql").text.replace("*条件*", IIf(condition > "", condition & " And ", "") & "rdrecord01.cbustype = '普通采购'").replace("*验收人保管人*", r)

        ' The *条件* placeholder gets the user conditions followed by " And " when there are any,
        ' and then the fixed cbustype clause, so the WHERE part is never empty.
        sql = newsql

        table.Fill(sql, paramname, True)

        ' The same condition, without the business-type clause, becomes the load filter before
        ' reloading.
        table.DataTable.LoadFilter = condition
        table.DataTable.Load(True)

    End Sub

    Public Sub AP85bjB3DnCmV9SgP(ByVal e As Foxtable.ControlEventArgs)
        '添加分组小计
        '-----------------
        Dim tbl As Table
        tbl = Tables(e.Form.Name & "_Table1")
        Dim p As Row, strValue As String
        Dim amount As Decimal
        '设置默认省份

        For rowIndex As Integer = 0 To tbl.Rows.Count - 1
            ' A blank or null province becomes "-", so those rows form a "-" group that the later
            ' province lookup still matches.
            If tbl.Rows(rowIndex).Item("province") = "" OrElse tbl.Rows(rowIndex).IsNull("province") Then
                tbl.Rows(rowIndex).Item("province") = "-"
            End If
        Next

        ' Clearing first keeps repeated clicks from stacking duplicate groups.
        tbl.SubtotalGroups.Clear()
        tbl.GroupAboveData = True
        tbl.TreeVisible = True
        tbl.SpillNode = True
        '添加分组小计
        Dim m_ColName() As String = {"province", "city", "hospitalName"}    '定义省份，城市，市场的列名
        ' Name(d) pairs with m_ColName(d): 0 is province, 1 is city, 2 is hospitalName. The loop
        ' below relies on this pairing.
        Dim Name() As String = {"省份小计", "城市小计", "市场小计"}   ' 定义分组的小计的标题
        Dim sbg As Foxtable.SubtotalGroup = New Foxtable.SubtotalGroup
        sbg.Aggregate = Global.Foxtable.AggregateEnum.Count
        sbg.GroupOn = "hospitalName"
        sbg.TotalOn = "hospitalName"
        ' {0} is filled with the group value, so a caption reads, for example, "X 市场小计". The loop
        ' recovers X by removing the suffix and trimming.
        sbg.Caption = "{0} " & Name(2)
        '市场小计
        Dim sbg2 As Foxtable.SubtotalGroup = New Foxtable.SubtotalGroup
        sbg2.Aggregate = Global.Foxtable.AggregateEnum.Count
        sbg2.GroupOn = "city"
        sbg2.TotalOn = "city"
        sbg2.Caption = "{0} " & Name(1)
        '城市小计
        Dim sbg3 As Foxtable.SubtotalGroup = New Foxtable.SubtotalGroup
        sbg3.Aggregate = Global.Foxtable.AggregateEnum.Count
        sbg3.GroupOn = "province"
        sbg3.TotalOn = "province"
        sbg3.Caption = "{0} " & Name(0)
        '省份小计
        tbl.SubtotalGroups.Add(sbg)
        tbl.SubtotalGroups.Add(sbg2)
        tbl.SubtotalGroups.Add(sbg3)
        tbl.Subtotal(False)

        Dim rows As New List(Of Foxtable.DataRow)

        For d As Integer = 0 To 2
            ' Count(True) and Rows(i, True) include group rows. Each pass d rescans every row but
            ' rewrites only captions that contain Name(d).
            For i As Integer = 0 To tbl.Rows.Count(True) - 1
                p = tbl.Rows(i, True)
                amount = 0  '金额（商品价格求和）
                If p.IsGroup Then '判断行是不是分组行
                    '检查分组行，如果是当前层级的小计，就进行处理
                    If p(tbl.Cols(0).Name).Contains(Name(d)) Then
                        ' For the caption "X 城市小计", strValue is "X". That selects rows with city =
                        ' 'X' and a non-empty 订单号. Only this one column is filtered, so equal
                        ' names under different parents are totalled together.
                        strValue = p(tbl.Cols(0).Name).replace(Name(d), "").trim
                        rows = tbl.DataTable.Select("订单号 <>'' and " & m_ColName(d) & " ='" & strValue & "'")
                        '然后得到金额的合计
                        For Each row As Foxtable.DataRow In rows
                            ' amount sums price over the selected rows. The order count written
                            ' below comes from GetValues on 订单号 with the same filter.
                            amount += row.Item("price")   '订单金额
                        Next
                        '将 订单数、订单金额、合计计算
                        p(m_ColName(d)) = "订单量：" & tbl.DataTable.GetValues("订单号", "订单号 <>'' and " & m_ColName(d) & " ='" & strValue & "'").Count & "；总计金额：" & amount
                    End If
                End If
            Next
            ' Widens the column that receives the rewritten caption text.
            tbl.Cols(m_ColName(d)).Width = 200
        Next

        If Tables(e.Form.Name & "_Table1").Rows.Count > 0 Then
            Tables(e.Form.Name & "_Table1").Select()
        End If
    End Sub

    Public Sub AAouioLmpsQgTEOYu(ByVal e As Foxtable.ControlEventArgs)
        ' Shows only non-sales staff, then lists the visible columns, each paired with -1 as its
        ' width.
        Tables(e.Form.Name & "_Table1").Filter = "职员身份 = '非销售'"
        Tables(e.Form.Name & "_Table1").SetColVisibleWidth("一级|-1|二级|-1|三级|-1|四级|-1|员工姓名|-1|员工编号|-1|部门名称|-1|岗位|-1|职位|-1|上级姓名|-1|学历|-1|入职日期|-1|学校|-1|所学专业|-1")

    End Sub

    Public Sub A3jjok149LZq45wlY(ByVal e As Foxtable.FormEventArgs)
        ' Loads only rows whose _Identify is not null, then sorts the newest TIME first.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "_Identify is not null"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "TIME DESC"

    End Sub


    Public Sub AAJZkyTdNLSXgrZXm(ByVal e As Foxtable.FormEventArgs)
        '绩效
        e.Form.Controls("年月").text = Today.Year & "年" & Today.Month & "月"

        ' All three tables use the same filter on alias a. In month 3 of year Y it reads "a.年度= Y
        ' and a.月份 = 3", with no zero padding.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "a.年度= " & Today.Year & " and a.月份 = " & Today.Month
        Tables(e.Form.Name & "_Table2").DataTable.Load()

        Tables(e.Form.Name & "_Table3").DataTable.LoadFilter = "a.年度= " & Today.Year & " and a.月份 = " & Today.Month
        Tables(e.Form.Name & "_Table3").DataTable.Load()

        Tables(e.Form.Name & "_Table4").DataTable.LoadFilter = "a.年度= " & Today.Year & " and a.月份 = " & Today.Month
        Tables(e.Form.Name & "_Table4").DataTable.Load()
    End Sub

    Public Sub AjrKj5wPz2rhABUGD(ByVal e As Foxtable.ControlEventArgs)
        Dim s As New SaveFileDialog
        Dim sf As SaveExcelFlags

        s.Filter = "Excel文件|*.xls"
        If s.ShowDialog() = DialogResult.OK Then
            ' Exports only visible rows, with row numbers and cell styles, then opens the file.
            sf = New Foxtable.SaveExcelFlags
            sf.RowNumber = True
            sf.CellStyle = True
            sf.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(s.FileName, "Sheet1", sf)
            Dim p As New Foxtable.Process
            p.File = s.FileName
            p.Start()
        End If

    End Sub

    Public Sub A9EZc5AS0hT8mSkg4(ByVal e As Foxtable.ControlEventArgs)
        Dim input As String
        Dim filter As String
        Dim field As String()
        input = e.Sender.text
        field = {"name", "realname", "patient_id_str"}
        For Each f In field
            ' filter starts as Nothing, which concatenates as empty. The input "ab" yields " or
            ' name like '%ab%' or realname like '%ab%' or patient_id_str like '%ab%'".
            filter += " or " & f & " like '%" & Replace(input, "'", "''") & "%'"
        Next
        ' Trim drops the outer spaces, Trim("o") drops the leading "o" and Trim("r") the "r",
        ' leaving " name like ...". The text ends in "%'", so its end is untouched.
        filter = filter.Trim.Trim("o").Trim("r")
        '过滤
        Tables(e.Form.Name & "_Table2").Filter = filter
    End Sub

    Public Sub AXXqy44yO63rnmkUX(ByVal e As Foxtable.ControlEventArgs)
        ' Appends a new empty row to Table1.
        Tables(e.Form.Name & "_Table1").AddNew()

    End Sub

End Module
