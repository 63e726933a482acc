Option Compare Text
Imports System.IO
Imports Foxtable
Imports System.Security.Cryptography
Imports C1.C1Preview

Partial Public Module UserCode
    ''' <summary>
    ''' When the checkbox is ticked, this counts the unbroken run of rows around the current row of
    ''' 市场安排总览_Table1 that share its 区域 value and puts the count in the checkbox caption. Each
    ''' direction is scanned at most 201 rows. When unticked, the caption goes back to plain 批量.
    ''' </summary>
    Sub AdJflxYWntdIGFoxE(ByVal e As Foxtable.ControlEventArgs)
        '批量重定义当前行

        If e.Sender.checked Then
            Dim thisRow As Row = Tables("市场安排总览_Table1").Current
            '当前行的区域
            Dim thisArea As String = thisRow("区域")
            Dim thisRowIndex As Integer = thisRow.Index
            Dim maxArea, minArea As Integer
            Dim i, j As Integer
            '找向上第一个不等于此区域的行
            minArea = thisRowIndex
            ' The loop steps one row up at a time. It stops at the first row whose 区域 differs or
            ' at the top of the table, so minArea ends as the index of the first row in the run.
            For i = 0 To 200
                minArea = minArea - 1
                If minArea >= 0 Then
                    If Tables("市场安排总览_Table1").Rows(minArea)("区域") = thisArea Then
                        Continue For
                    Else
                        ' The loop has just stepped onto a row from another area, so it steps back
                        ' one to the last matching row.
                        minArea = minArea + 1
                        Exit For
                    End If
                Else
                    ' The loop ran past the top of the table, so every row above matched and the
                    ' run starts at row 0.
                    minArea = 0
                    Exit For
                End If
            Next

            '向下第一个不等于此区域的行
            maxArea = thisRowIndex
            ' This mirrors the upward scan. maxArea ends as the index of the last row in the run.
            For j = 0 To 200
                maxArea = maxArea + 1
                If maxArea < Tables("市场安排总览_Table1").Rows.Count Then
                    If Tables("市场安排总览_Table1").Rows(maxArea)("区域") = thisArea Then
                        Continue For
                    Else
                        maxArea = maxArea - 1
                        Exit For
                    End If
                Else
                    ' The loop ran past the last row, so the run ends at the final row.
                    maxArea = maxArea - 1
                    Exit For
                End If
            Next
            ' Example: the current row is at index 5, rows 3 to 7 share its area, and rows 2 and 8
            ' differ. minArea becomes 3 and maxArea becomes 7, so the caption reads 批量:涉及5行.
            e.Sender.text = "批量:涉及" & CStr(maxArea - minArea + 1) & "行"

        Else
            e.Sender.text = "批量"
        End If

    End Sub
    Sub AcKMewGkrbhh3VT5E(ByVal e As Foxtable.ControlEventArgs)
        '保存数据
        Tables("基础档案_终端医院").Current.Save()
        ' The save runs before the form closes, so edits to the current 终端医院 record are written
        ' first.
        e.Form.Close()
    End Sub
    ''' <summary>
    ''' On form load, this localizes the grid headers and defaults the year and month controls to
    ''' the previous month. It registers three row styles, then clicks Button1 so its handler runs
    ''' with those defaults.
    ''' </summary>
    Sub A4aZEXXYzBBQ9o2Nk(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")
        ' Both values come from the same AddMonths(-1) date, so January rolls back correctly. For
        ' example, January 2024 gives year 2023 and month 12.
        e.Form.Controls("y").Value = Now.AddMonths(-1).Year
        e.Form.Controls("m").Value = Now.AddMonths(-1).Month
        Dim tb As Foxtable.Table = Tables(e.Form.Name + "_Table1")
        tb.DataTable.AddUserStyle("不结算", Color.Gray, Color.Black)
        tb.DataTable.AddUserStyle("我武线下", Color.Orange, Color.Black)
        tb.DataTable.AddUserStyle("连山线下", Color.Yellow, Color.Black)
        ' This click must come after the defaults and styles are set, because Button1's handler
        ' reads them.
        e.Form.Controls("Button1").PerformClick()

    End Sub
    ''' <summary>
    ''' The box's text becomes a LIKE filter on Table2, ORed across every column in searchCols.
    ''' </summary>
    Sub AfXM6mr38dRajKUCI(ByVal e As Foxtable.ControlEventArgs)
        Dim c As String = e.Sender.text
        Dim searchStr As String
        Dim searchCols As String() = {"sAssetName"}
        For Each scol As String In searchCols
            ' Single quotes are doubled so they can't end the string literal. Each column adds a
            ' clause that begins with " or ".
            searchStr = searchStr & " or " & scol & " like '%" & Replace(c, "'", "''") & "%'"
        Next
        ' With one column the string starts as " or sAssetName like '%x%'". Trim gives "or
        ' sAssetName…", and trimming o then r leaves " sAssetName like '%x%'". The closing quote
        ' stops the end from being trimmed. Empty text gives like '%%'.
        searchStr = searchStr.Trim.Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table2").Filter = searchStr
    End Sub
    Sub AP1QIKBy5IHuhKMFK(ByVal e As Foxtable.ControlEventArgs)
        Dim ofd As New OpenFileDialog()
        ofd.Filter = "pdf文件|*.pdf|图形文件|*.bmp;*.jpg;*.gif|word文件|*.doc;*.docx|ppt文件|*.ppt;*.pptx|excel文件|*.xls;*.xlsx"
        ' Cancelling the dialog leaves the fileLocation text as it was.
        If ofd.ShowDialog = DialogResult.OK Then
            e.Form.Controls("fileLocation").text = ofd.FileName
        End If
    End Sub
    Sub AIkBKzQ2Kbi1gT1s9(ByVal e As Foxtable.ControlEventArgs)

        ' FindRow searches Table2 for the first 员工姓名 that contains the typed text, and the grid
        ' moves its current position to that row.
        Tables("基础档案_工作单_table2").Position = Tables("基础档案_工作单_table2").FindRow(" 员工姓名  like '%" & Replace(e.Form.Controls("TextBox3").text, "'", "''") & "%' ")

        ' The current row is painted red and list mode is turned on, so the found row stands out.
        Tables("基础档案_工作单_table2").DataTable.SysStyles("CurrentRow").BackColor = Color.Red
        Tables("基础档案_工作单_table2").ListMode = True

    End Sub
    Sub AIUNrcciTx3XvmGlN(ByVal e As Foxtable.ControlEventArgs)
        '查询
        e.Form.Controls("status").Value = "全部"
    End Sub
    Sub APaUA1D9zPcQmqqdq(ByVal e As Foxtable.ControlEventArgs)
        'close
        e.Form.Close()

    End Sub
    ''' <summary>
    ''' This builds a print preview of the 基础档案_员工 table using only the six columns in s, in that
    ''' order.
    ''' </summary>
    Sub A8f1ifGfCHWO1PmV4(ByVal e As Foxtable.ControlEventArgs)

        '获取要打印的列

        Dim hzPrintDoc As New PrintDoc
        Dim hzrTable As New RenderTable
        Dim tb As Table = Tables("基础档案_员工")
        Dim i, j As Integer
        Dim s() As String = {"员工编号", "员工姓名", "部门代码", "性别", "雇佣状态", "人员类别"}

        hzrTable.Width = "Auto"
        hzrTable.SplitHorzBehavior = SplitBehaviorEnum.SplitIfNeeded


        hzrTable.Style.Font = tb.Font

        For i = 0 To s.Length - 1


            hzrTable.Cells(0, i).Text = s(i)

            hzrTable.Cells(0, i).Style.TextAlignHorz = AlignHorzEnum.Center
            ' Each printed column takes the print width configured for the same column in the
            ' table.
            hzrTable.Cols(i).Width = tb.Cols(s(i)).PrintWidth


            '主题行列左对齐,其余右对齐
            If tb.Cols(s(i)).IsNumeric OrElse tb.Cols(s(i)).IsDate Then
                hzrTable.Cols(i).Style.TextAlignHorz = AlignHorzEnum.Right
            End If


            For j = 0 To tb.Rows.Count - 1
                ' Data goes in row j + 1 because row 0 holds the header captions.
                hzrTable.Cells(j + 1, i).Text = tb.Rows(j)(s(i))
            Next
        Next

        hzrTable.Style.GridLines.All = New LineDef(Color.Gray)
        hzrTable.CellStyle.Spacing.All = 0.5

        hzrTable.Rows(0).Style.TextAlignHorz = AlignHorzEnum.Center
        '以上设置主表头样式

        hzrTable.RowGroups(0, 1).Header = TableHeaderEnum.All
        ' The row group set just above makes row 0 repeat on every printed page. The table is
        ' added to the body only after all its cells and styles are filled in, and then the
        ' preview opens.
        hzPrintDoc.Body.Children.Add(hzrTable)

        hzPrintDoc.Preview()
    End Sub

    ''' <summary>
    ''' This deletes the current announcement, but only if a row is selected and the ZMQX permission
    ''' function returns True for this operation.
    ''' </summary>
    Sub AIywawfZMpoyd46jS(ByVal e As Foxtable.ControlEventArgs)
        '删除当前记录
        If Not Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            If Functions.Execute("ZMQX", "证券_官网维护_投资者关系_删除公告") Then

                Dim sql As New Foxtable.SQLCommand
                sql.ConnectionName = "测评结果数据源"
                ' 编号 is joined into the SQL unquoted, so it is treated as a numeric _Identify.
                sql.CommandText = "delete from  cms_news where _Identify = " & Tables(e.Form.Name & "_Table1").Current.Item("编号") & ""
                sql.ExecuteNonQuery()

                '声明SQL指令表
                Dim sql2 As New Foxtable.SQLCommand
                'SQL指令表所关联的数据源的名称
                sql2.ConnectionName = "测评结果数据源"
                'SQL指令命令行
                sql2.CommandText = "select  _Identify as 编号,smallid as 分类编号,smallName as 分类名称,title as 公告标题,about as 链接地址,addtime as 发布日期 from  cms_news where smallid>15 and smallid<19 order by addtime desc  "

                'SQL查询命令表结果集合
                Dim dt2 As Foxtable.DataTable = sql2.ExecuteReader(False)

                'SQL表绑定命令返回的集合
                Tables(e.Form.Name & "_Table1").DataSource = dt2

                ' After the delete, the grid is rebuilt from a fresh query of smallid 16 to 18,
                ' newest first, so the removed row disappears.
                MessageBox.Show("删除成功!")
            Else
                MessageBox.Show("您没有执行该项操作的权限!")
            End If
        Else
            MessageBox.Show("没有可删除的行!")
        End If

    End Sub
    Sub AP2kP3dowgo57XUW7(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("thisOAForm").Value = "畅迪领料单"
        ' The column spec alternates field name and display width, separated by |. For example,
        ' staffId|100 shows staffId at width 100.
        Dim colShow As String = "staffId|100|staffName|100|createTime|100|hospitalName|300|officeName|100|product|100|drug1|100|drug2|100|drug3|100|drug4|100|drug5|100|reason|300|remark|300"
        e.Form.Controls("thisColShow").Value = colShow
    End Sub
    ''' <summary>
    ''' This rebuilds Table1's load filter from the date pickers and reloads the rows, newest
    ''' operateDate first.
    ''' </summary>
    Sub AzhqvSM98QqfikdHH(ByVal e As Foxtable.ControlEventArgs)

        With Tables(e.Form.Name & "_Table1")
            '刷新表格
            Dim lfArr As New List(Of String)
            ' The logtype = '3' condition is always included, so the joined filter is never empty.
            lfArr.Add("logtype = '3'")
            e.Form.Controls("startDateTmp").value = e.Form.Controls("startDate").value '备份第一次日期
            e.Form.Controls("endDateTmp").value = e.Form.Controls("endDate").value '备份第二次日期

            ' A date bound is added only if the picker holds a date after 1 January 2019, so an
            ' unset picker adds no bound.
            If e.Form.Controls("startDate").value > #1/1/2019# Then
                lfArr.Add("operateDate >= '" & e.Form.Controls("startDate").value & "'")
            End If

            If e.Form.Controls("endDate").value > #1/1/2019# Then
                lfArr.Add("endDate <= '" & e.Form.Controls("endDate").value & "'")
            End If

            ' Example: with both dates set, lf reads "logtype = '3' AND operateDate >= '…' AND
            ' endDate <= '…'".
            Dim lf As String = String.Join(" AND ", lfArr.ToArray)

            .DataTable.LoadFilter = lf
            .DataTable.Load()
            .Sort = "operateDate desc"

        End With


    End Sub
    Sub AqdIiYiUqggf6QAgc(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.checked Then
            ' When checked, the unit text comes from cInvUnit2; otherwise it comes from cInvUnit1.
            e.Form.Controls("cInvUnit").text = e.Form.Controls("cInvUnit2").text
        Else
            e.Form.Controls("cInvUnit").text = e.Form.Controls("cInvUnit1").text
        End If
    End Sub
    Sub A4z975oZoHeekPo9b(ByVal e As Foxtable.ControlEventArgs)
        '将所选行下移

        With Tables(e.Form.Name & "_Table1")
            If .Current Is Nothing Then
                MsgBox("未选中行")
            ' The last row can't move down, so nothing changes.
            ElseIf .Current.Index = Tables(e.Form.Name & "_Table1").Rows.Count - 1 Then
                MsgBox("该行已经是最下层了")
            Else
                Dim rowIndex As Integer = .Current.Index '当前行顺序
                Dim qChoice As Integer = .Current("qChoice") '取当前行顺序
                ' This swaps the order values of the current row and the row below. For example, 4
                ' and 5 become 5 and 4, and re-sorting on qChoice then swaps their positions. The
                ' swap assumes the row below holds qChoice + 1.
                .Current("qChoice") = qChoice + 1
                .Rows(rowIndex + 1)("qChoice") = qChoice '当前下面行重新赋值
                .Sort = "qChoice"
                ' After the sort, the moved row sits one place lower, so that row is selected
                ' again.
                .Select(rowIndex + 1, 0)

            End If


        End With

    End Sub
    Sub AtIBZbomRLPslgW5Q(ByVal e As Foxtable.ControlEventArgs)
        ' The Contains check makes repeated clicks add the result expression column, cInvNum2
        ' divided by cInvUnit2Num, only once.
        With Tables(e.Form.Name & "_Table1")
            '获取结果列
            If Not .DataTable.DataCols.Contains("result") Then .DataTable.DataCols.Add("result", GetType(Decimal), "[cInvNum2]/[cInvUnit2Num]")
        End With
    End Sub
    Sub A1JNC2649xur867Rc(ByVal e As Foxtable.ControlEventArgs)
        '简历筛选
        Forms("V招聘模块_简历筛选").Open()
    End Sub
    Sub ANPrMHqfnwlneSg0L(ByVal e As Foxtable.ControlEventArgs)
        ' Only rows flagged 强烈缺人 are loaded into Table4.
        Tables(e.Form.Name & "_Table4").DataTable.LoadFilter = " 人员需求 ='强烈缺人'  "
        Tables(e.Form.Name & "_Table4").DataTable.Load()
    End Sub
    Sub A2FimsECLU1fgspGf(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("保存").enabled = True
        e.Form.Controls("邮件标题").enabled = True
        e.Form.Controls("WebBrowser1").enabled = True
    End Sub
    Sub AR4pLavKVsqaXuvse(ByVal e As Foxtable.ControlEventArgs)
        Dim forId As Integer = e.Form.Controls("formId").Value
        Dim mainId As Integer = e.Form.Controls("mainId").Value
        ' Rows load only when both formId and mainId match the form's hidden controls.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "formId=" & forId & " and mainId=" & mainId
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub
    Sub AkuaSXllkwTTCYtTa(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_导入历史数据").Show()
    End Sub
    Sub AgWlxruLrLOEoAmGS(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_月度考勤情况统计").Show()
    End Sub
    Sub AnmbH24CrzaMKUTuZ(ByVal e As Foxtable.ControlEventArgs)
        ' Single quotes in the typed name are doubled before the name is used in the LIKE filter.
        Tables(e.Form.Name & "_table2").Filter = " 姓名  like '%" & Replace(e.Form.Controls("textbox2").text, "'", "''") & "%' "

    End Sub
    Sub AMdKzGObPrxziue6J(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Excel文件|*.xlsx"
        If sfd.ShowDialog = DialogResult.OK Then
            ' The project's template is copied to the chosen path, overwriting any existing file,
            ' and then opened with its associated program.
            FileSys.CopyFile(ProjectPath + "Attachments\销售导入考核工资模板.xlsx", sfd.FileName, True)

            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            p.Start()
        End If
    End Sub
    Sub AE4JbKnkTSHU0IcF0(ByVal e As Foxtable.ControlEventArgs)

        ' Appending "" turns a null hospital or department value into an empty string before
        ' quotes are doubled. The weekly plan then loads only rows for the current customer's
        ' hospital and department.
        DataTables("销售模块_周计划明细表").LoadFilter = " 医院 ='" & Replace(Tables("销售模块_客户信息_Table3").Current.Item("终端医院名称") & "", "'", "''") & "' and 科室  = '" & Replace(Tables("销售模块_客户信息_Table3").Current.Item("科室名称") & "", "'", "''") & "'  "
        DataTables("销售模块_周计划明细表").Load()

    End Sub
    ''' <summary>
    ''' This refreshes the current row from the database. It appends a book.id condition to the SQL
    ''' text in the sql control, runs it, and copies each grid column's value from the first
    ''' returned row.
    ''' </summary>
    Sub AofYZWp7YwIglUnkJ(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            If .Current Is Nothing Then Return
            Dim row As Row = .Current
            Dim id As Integer = .Current("id")
            Dim str As String = e.Form.Controls("sql").text & "  where book.id = " & id
            ' The query must return at least one row, and it must have a field for every grid
            ' column name.
            Dim dr As Foxtable.DataRow = Functions.Execute("SQLExecuteReader", str).DataRows(0)
            For Each Col As Col In .Cols
                row(Col.Name) = dr(Col.Name)
            Next
        End With
    End Sub

End Module
