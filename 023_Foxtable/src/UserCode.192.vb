' Event handlers for Foxtable forms. Most of them load, filter or clear a table named after the
' form plus "_Table1", or import rows from Excel and export them back to Excel. Handlers share
' state through the global Vars dictionary: a button writes a text that a form-open handler later
' puts into its "查询" control. Some handlers drive others by calling performClick on a button, so
' what they load depends on control values set just before. Option Compare Text makes every "="
' and "<>" string test in this module ignore case.
Option Compare Text
Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Util
Imports System.Web
Imports System.Web.HttpUtility
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices

Partial Public Module UserCode


    Public Sub A7nXKJOCDjTBvl8Nc(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件
        Vars("窗口传递参数文本") = "0|新增"
        Select Case Vars("窗口传递参数文本").split("|")(1)
            Case "新增"

        End Select
    End Sub

    Public Sub AmwoG1vPRb5HXcQzg(ByVal e As Foxtable.ControlEventArgs)

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel = 0"
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)

    End Sub

    Public Sub ABNu8Ld0BdSQEVtWJ(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件
        DataTables("客户返利价格导入内部表").DeleteFor("  ")
        ' The table is reloaded before the import so that the merge appends to freshly loaded
        ' rows.
        DataTables("客户返利价格导入内部表").Load(True)

        Dim sOpenFileDlg As New OpenFileDialog
        sOpenFileDlg.Filter = "Excel文件|*.xls|Excel2007|*.XLSX" '如果是office2007则设置为|*.xlsx
        sOpenFileDlg.Multiselect = True  '可以选择多文件，不设置则是单文件

        If sOpenFileDlg.ShowDialog = DialogResult.OK Then
            For Each sisFilename As String In sOpenFileDlg.FileNames    '遍历每一个选中的文件，开始导入
                Dim sMerger As New Merger      '创建Merger对象

                sMerger.SourcePath = sisFilename       '设置源文件
                ' Any name containing ".xlsx", in any case, is read as Excel2007 and every other
                ' file as the older Excel format.
                If sisFilename.ToLower().Contains(".xlsx") Then '判断文件类型，如果是office2007，则设置格式
                    sMerger.Format = "Excel2007"
                Else '如果不是office2007，则设置普通Excel格式
                    sMerger.Format = "Excel"
                End If
                ' Only the sheet named Sheet1 is merged from each file; other sheets in the
                ' workbook are ignored.
                sMerger.SourceTableName = "Sheet1$"  '设置源表名，如果有多个表，则要遍历执行
                sMerger.DataTableName = "客户返利价格导入内部表"      '设置目标内部表名

                sMerger.Merge()      '开始导入
            Next

        End If

        '终止编辑并保存
        DataTables("客户返利价格导入内部表").Save()

    End Sub

    Public Sub APiA9z04dTPZ8n113(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件

        Dim myTable As Table = Tables(e.Form.Name & "_Table1")
        ' The target table is rebuilt from scratch: all rows are deleted, then all columns, so the
        ' spreadsheet's header row defines the new layout.
        myTable.DataTable.DeleteFor("")
        ' Column names are copied into a list first because deleting columns while looping over
        ' myTable.Cols would change the collection being walked.
        Dim myColList As New List(Of String)
        For Each moveCol As Col In myTable.Cols
            myColList.Add(moveCol.Name)
        Next
        For Each moveColName As String In myColList
            myTable.DataTable.DataCols.Delete(moveColName)
        Next


        '添加文件选择框对话框
        Dim xlsFileChoose As New OpenFileDialog
        xlsFileChoose.Filter = "Excel文件|*.xls;*.xlsx"
        Dim xlsFileFullPath As String
        If xlsFileChoose.ShowDialog = DialogResult.OK Then  '选择文件
            xlsFileFullPath = xlsFileChoose.FileName
        Else
            Exit Sub
        End If


        ' Upper bounds for the scans below: at most 20000 data rows and columns 0 to 80.
        Dim maxRowsCount As Integer = 20000 '考勤文档一般很少超过20000行
        Const maxColsCount As Integer = 80 '考勤文档一般也不会超过80列。

        Dim myXls As Foxtable.XLS.Book  '创建xls对象
        myXls = New Foxtable.XLS.Book(xlsFileFullPath)
        Dim sheetIndex As Integer = 0 '第一个Sheet
        Dim thisSheet As Foxtable.XLS.Sheet = myXls.Sheets(sheetIndex)
        '-----------创建表头索引列对象
        Dim colHeadersList As New Dictionary(Of Integer, String)
        ' The result column is added before the data columns, so it is always the first column.
        myTable.DataTable.DataCols.Add("导入结果", GetType(String), 50) '写入结果
        Dim colMaxSerial As Integer

        '获得实际列个数并加入标题----------------将第一行的值当作标题
        Dim colHeaderNameTmp As String
        ' The header scan stops at the first blank cell in row 0. With headers in A1:C1 and D1
        ' blank, columns 0 to 2 are added and colMaxSerial becomes 3.
        For columnSerial As Integer = 0 To maxColsCount '最大80列
            colHeaderNameTmp = thisSheet(0, columnSerial).Text.Trim
            If colHeaderNameTmp = "" Then
                colMaxSerial = columnSerial
                Exit For
            End If
            ' A header text that repeats would make both the dictionary Add and the DataCols.Add
            ' fail, so header names must be unique.
            colHeadersList.Add(columnSerial, colHeaderNameTmp)
            myTable.DataTable.DataCols.Add(colHeaderNameTmp, GetType(String), 100)
        Next
        '将结果详细写到每行每列
        Dim maxRowsCountReal As Integer
        ' Column 0 of each row decides where the data ends. If rows 1 to 5 have text and row 6 is
        ' blank, the loop exits with 6. If no blank is found, the For leaves the counter at 20001.
        For maxRowsCountReal = 1 To maxRowsCount '先循环行，比如1000行以后表格已到最后，则终止读取，否则继续
            If thisSheet(maxRowsCountReal, 0).Text = "" Then
                Exit For
            End If
        Next
        ' A value of 1 means only the header row exists, so no rows are added; the columns created
        ' above stay in place.
        If maxRowsCountReal > 1 Then
            myTable.AddNew(maxRowsCountReal - 1)
        Else
            Exit Sub
        End If
        For rowSerial As Integer = 1 To maxRowsCountReal - 1    '行范围是1到N，但不包括1，因为首行是标题
            ' Sheet row n is written to table row n-1 because sheet row 0 holds the headers.
            Dim currXLS_NummerRow As Row = myTable.Rows(rowSerial - 1)
            ' Only columns that had a header are copied; cells to the right of the first blank
            ' header are skipped.
            For Each columnSerial As Integer In colHeadersList.Keys   '列范围是0到N，包括0，因为列的起始是从0开始计数
                currXLS_NummerRow(colHeadersList.Item(columnSerial)) = thisSheet(rowSerial, columnSerial).Text.Trim    '第一个参数是行号，第二个参数是列号，调用列内容的方法type.Text，
            Next
        Next

        e.Form.Controls("当前数据").text = "明细表"


    End Sub

    Public Sub AFuCRMLbDClsFmI67(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 比对结果 = '异常' "
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

    Public Sub AWB4PWihnkK3GUNnq(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件
        e.Form.Close()
    End Sub

    Public Sub AhsivukaNCDb2QkOI(ByVal e As Foxtable.ControlEventArgs)
        '这个时间敏感操作

        Dim sender As WinForm.Control = e.Sender
        If TypeOf sender Is Foxtable.WinForm.Button Then
            ' Static keeps lastRefreshTime between clicks. On the first click it is
            ' DateTime.MinValue, so the span is very large.
            Static lastRefreshTime As DateTime
            Dim nowTime As DateTime = DateTime.Now
            Dim span As TimeSpan = nowTime - lastRefreshTime

            lastRefreshTime = DateTime.Now
            If span.TotalMilliseconds < 1000 Then

            End If
        End If
    End Sub

    Public Sub ASX8znK4HHWMClRBU(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件
        Forms("薪资模块_基础数据导入").Show()
    End Sub

    Public Sub A8OuMzS4crQGA26LH(ByVal e As Foxtable.FormEventArgs)
        '窗口打开事件

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "moneyBeClear = 0"
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
        ' Shows the text the button handler above stored in Vars("窗口传递参数文本"). It is empty if that
        ' global has not been set yet.
        e.Form.Controls("查询").text = Vars("窗口传递参数文本")

    End Sub

    Public Sub A7xauM1SsiB3WvKnk(ByVal e As Foxtable.ControlEventArgs)


    End Sub

    Public Sub AF13AcPSB17z1gpC2(ByVal e As Foxtable.FormEventArgs)
        '窗口打开事件
        e.Form.Controls("belongedYear").value = Now.AddMonths(-1).Year
        e.Form.Controls("belongedMonth").value = Now.AddMonths(-1).Month
        ' Clicking button1 runs its load handler with the defaults just set, so the form opens
        ' with data already shown.
        e.Form.Controls("button1").performClick

    End Sub

    Public Sub AebUcHGu1bmVSDfl1(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件

        Dim sSaveDlg As New SaveFileDialog
        '设置文件对话框格式，这里是Excel
        sSaveDlg.Filter = "Excel文件|*.xls"

        If sSaveDlg.ShowDialog = DialogResult.OK Then  '如果选择文件并点击了“保存",则执行导出 
            ' Only visible columns are exported, with row numbers and cell styles kept.
            Dim sExportFlag As New SaveExcelFlags  '创建导出标志对象
            sExportFlag.RowNumber = True     '设置行号
            sExportFlag.CellStyle = True  '设置单元格格式
            sExportFlag.VisibleOnly = True  '可见列
            Tables(e.Form.Name & "_Table1").SaveExcel(sSaveDlg.FileName, "Sheet1", sExportFlag)

            '创建并启动进程，打开导出的Excel文件
            Dim sProcess As New Foxtable.Process
            sProcess.File = sSaveDlg.FileName
            ' Opens the saved file with the program registered for .xls files.
            sProcess.Start()

        End If
    End Sub

    Public Sub ATaYjxbVwLHuDcnXD(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件
        Forms("劳资模块_人员离职_新增离职").Open()
    End Sub

    Public Sub Am252JOMTaE0cFYeC(ByVal e As Foxtable.ControlEventArgs)


        Dim y As String = CStr(e.Form.Controls("y").Value)
        Dim m As String = CStr(e.Form.Controls("m").Value)
        Dim parm As String = CStr(e.Form.Controls("parm").Text)
        ' The prefixes a, d, h and o are table aliases that must exist in the query behind this
        ' table, because LoadFilter becomes part of its WHERE clause.
        Dim filter As String = "a.beDel=0 and a.belongedYear='" & e.Form.Controls("y").Value & "' and a.belongedMonth='" & e.Form.Controls.Item("m").Value & "' "
        If parm <> "" Then
            ' Doubling single quotes keeps a name such as O'Neil inside the SQL string literal.
            Dim safeParm As String = parm.Replace("'", "''")
            filter = filter & " and (d.realname like '%" & safeParm & "%' or h.fullName like '%" & safeParm & "%' or o.officeName like '%" & safeParm & "%' ) "
        End If
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

    Public Sub ASXNYUrYreFlXkfzC(ByVal e As Foxtable.ControlEventArgs)
        '单选框值改变事件
        If e.Sender.value = 1 Then
            If Forms("V招聘模块_简历查看new").Opened Then
                Tables("V招聘模块_简历查看new_Table1").DataTable.Load(True)
            End If
            ' Setting the value back to 0 makes the radio act as a one-shot refresh trigger. The
            ' value = 1 test stops the change event that this reset fires from reloading again.
            e.Sender.value = 0
        End If

    End Sub

    Public Sub AJ9l5QpQ5EgddUHr4(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件

        Dim Coordinator As String = e.Form.Controls("oldPerson").Value
        Dim Province As String = e.Form.Controls("province").Value
        Dim City As String = e.Form.Controls("city").Value
        Dim searchWord As String = e.Form.Controls("nameOrNo").Text
        Dim person_status As String = e.Form.Controls("status").Value

        ' "1=1 " gives a base that every optional condition can extend with "and ...". With no
        ' inputs, the filter matches all rows.
        Dim filterStr As String = "1=1 "
        If Coordinator <> "" Then
            filterStr &= "and [协调人员]='" & Coordinator.Replace("'", "''") & "' "
        End If
        If Province <> "" Then
            filterStr &= "and [省份]='" & Province.Replace("'", "''") & "' "
        End If
        If City <> "" Then
            filterStr &= "and [城市]='" & City.Replace("'", "''") & "' "
        End If
        If searchWord <> "" Then
            Dim searchWordLiteral As String = searchWord.Replace("'", "''")
            filterStr &= "and (员工姓名 like '%" & searchWordLiteral & "%' or 员工编号 like '%" & searchWordLiteral & "%' ) "
        End If
        If person_status <> "" Then
            filterStr &= "and [雇佣状态]='" & person_status.Replace("'", "''") & "' "
        End If

        ' Filter works only on rows already loaded, unlike LoadFilter, which reloads from the
        ' source.
        Tables(e.Form.Name & "_Table1").Filter = filterStr

    End Sub

    Public Sub AjC8BFBVy1QlxOMOa(ByVal e As Foxtable.ControlEventArgs)
        '文本框值改变事件
        Dim keyword As String = e.Sender.text
        Dim keywordLiteral As String = If(keyword, "").Replace("'", "''")
        Dim filterStr As String

        Dim filterColumns As String() = {"cInvName", "cInvStd", "alias", "place"}
        For Each thisCol As String In filterColumns
            ' filterStr starts as Nothing, so the first pass yields " or cInvName like '%k%'",
            ' followed by three more " or ..." clauses.
            filterStr &= " or " & thisCol & " like '%" & keywordLiteral & "%'"
        Next

        ' Strips the leading " or ". Trim removes the outer spaces, then the leading "o" and "r"
        ' go, leaving " cInvName like ...". This works only because the first column name does not
        ' start with o or r.
        filterStr = filterStr.Trim.Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = filterStr
    End Sub

    Public Sub AtKa8Sj6rhm5TgtXi(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
        ' Removes the row from the table only; nothing is saved here.
        Tables(e.Form.Name & "_Table1").Current.Delete()
    End Sub

    Public Sub ALYIXyxgC9Tp3guXX(ByVal e As Foxtable.ControlEventArgs)
        Dim ftp As New FTPClient
        ftp.Host = "203.0.113.10"
        ftp.Account = "ftp_user"
        ftp.Password = "<FTP_PASSWORD>"
        ftp.Port = 22

        ' Each customer has its own remote folder named after the 客户编号 of the current row in
        ' 商务模块_客户档案. A current row must exist.
        ftp.RootDir = "/files.example/web2015/sysfile/客户档案/" & Tables("商务模块_客户档案").Current.Item("客户编号") & "/"

        If CType(e.Form.Controls("ListBox1"), WinForm.ListBox).SelectedIndex < 0 Then
            Exit Sub
        End If
        ' The remote file is deleted only if it exists, but the list entry is removed either way.
        If ftp.FileExists(e.Form.Controls("ListBox1").Selecteditem) Then
            ftp.Delete(e.Form.Controls("ListBox1").Selecteditem)
        End If
        With CType(e.Form.Controls("ListBox1"), WinForm.ListBox)
            Dim mySelectedIndex As Integer = .SelectedIndex
            .Items.RemoveAt(mySelectedIndex)
        End With
        ' 附件 is rebuilt from the remaining list items, joined with "|". Items A and B give "A|B",
        ' and an empty list leaves "".
        Tables("商务模块_客户档案").Current.Item("附件") = ""
        With CType(e.Form.Controls("ListBox1"), WinForm.ListBox)
            For i As Integer = 0 To .Items.Count - 1
                If Tables("商务模块_客户档案").Current.Item("附件") = "" Then
                    Tables("商务模块_客户档案").Current.Item("附件") = .Items(i)

                Else
                    Tables("商务模块_客户档案").Current.Item("附件") = Tables("商务模块_客户档案").Current.Item("附件") & "|" & .Items(i)

                End If
            Next
        End With

    End Sub

    Public Sub AIg9pcGEOrusdIqVX(ByVal e As Foxtable.FormEventArgs)

        ' The header-renaming function runs before button2 is clicked, so the data loaded by that
        ' click shows the new column captions.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        e.Form.Controls("button2").performClick


        Dim mainTable As Table
        mainTable = Tables(e.Form.Name & "_Table1")
        With mainTable
            ' Registers a style named 停用 with red and white colours. Rows show it only where other
            ' code assigns that style name.
            .DataTable.AddUserStyle("停用", Color.Red, Color.White)
        End With

    End Sub

    Public Sub Ao0fkU335RAJYYsuX(ByVal e As Foxtable.ControlEventArgs)
        '按钮按下的事件
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_修改职位") Then
            '执行
        Else
            MsgBox("你没有这个权限,请找人事主管开通该权限")
            Exit Sub
        End If
        e.Form.Controls("职位").ReadOnly = BooleanEnum.False
        MsgBox("已解锁")
        ' The unlock button hides itself, so 职位 stays editable until the form is reopened.
        e.Sender.Visible = False
    End Sub

    Public Sub AcblDLMTiIgaTpcCs(ByVal e As Foxtable.ControlEventArgs)

        Dim colName As String
        Dim sumGroup() As String
        Dim sub_t As Table
        sub_t = Tables(e.Form.Name & "_Table1")

        Dim selected_year As Integer = e.Form.Controls("belongedYear").value

        Dim where As New List(Of String)

        ' With month 全部, the load filter is only "belongedYear =Y". Otherwise it is "belongedYear
        ' =Y AND belongedMonth =M".
        where.Add("belongedYear =" & selected_year)
        If e.Form.Controls("belongedMonth").text = "全部" Then
        Else
            where.Add("belongedMonth =" & e.Form.Controls("belongedMonth").value)
        End If
        sub_t.DataTable.LoadFilter = String.Join(" AND ", where.ToArray)
        sub_t.DataTable.Load(True)

        sumGroup = {"rent", "deposit", "otherFee", "moneyTotal"}
        For Each colName In sumGroup
            ' Grand totals are shown for the four money columns of the loaded rows.
            sub_t.Cols.Item(colName).GrandTotal = True
        Next
        sub_t.GrandTotal = True

        If e.Form.Controls("belongedMonth").text = "全部" Then
            Exit Sub
        End If

        ' GetValues returns the distinct staffId values. Ten rows with eight distinct IDs fail the
        ' test and report 2 duplicates. The check is skipped for 全部, where the same person appears
        ' once per month.
        If sub_t.DataTable.GetValues("staffId", "", "").count = sub_t.DataTable.DataRows.Count Then
            Exit Sub
        Else
            MsgBox("存在" & sub_t.DataTable.DataRows.Count - sub_t.DataTable.GetValues("staffId", "", "").count & "条重复的人员数据,请检查")
        End If

    End Sub

End Module
