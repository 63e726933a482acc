' Event handlers for several Foxtable forms, kept in one module and bound to forms and controls by
' their generated names. Most of them reach their grid as Tables(form name & "_Table1"). Data
' moves between forms through Vars("窗口传递参数文本"): the sales-flow form reads a pipe-delimited text
' from it, and the void handler writes comma-joined ids into it before opening the next form.
' Other handlers build row filters from text boxes, search tree nodes with wrap-around, and
' rebuild a table's columns from an Excel bank statement. Option Compare Text makes the = and <>
' string comparisons here case-insensitive.
Option Compare Text
Imports System.Net.Mail
Imports System.Web.HttpUtility
Imports System.Web
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Foxtable
Imports Foxtable.Web
Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

Imports C1.C1Zip

Partial Public Module UserCode

    Public Sub AovSR46rtmsVLRoY5(ByVal e As Foxtable.FormEventArgs)
        '窗口初始化事件中编写代码
        '此事件在窗口打开时首先发生，可在此初始化窗口等
        '窗口传递参数|年|月|一级|二级|三级
        Dim str As String = Vars("窗口传递参数文本")
        ' The parameter text is expected as year|month|first|second|third; a text with fewer than
        ' five pipe-separated parts makes the indexing below throw.
        Dim belongedYear, belongedMonth, firstSalor, secondSalor, thirdSalor As String
        belongedYear = str.Split("|")(0)
        belongedMonth = str.Split("|")(1)
        firstSalor = str.Split("|")(2)
        secondSalor = str.Split("|")(3)
        thirdSalor = str.Split("|")(4)

        Dim newexpr As String

        ' Each single quote is doubled so a value like O'Neil becomes 'O''Neil' and stays inside
        ' its literal; beUsed = 1 keeps only used rows.
        newexpr = "beUsed = 1 and belongedYear = '" & belongedYear.Replace("'", "''") & "' " & "and belongedMonth = '" & belongedMonth.Replace("'", "''") & "' " & "and firstSalor = '" & firstSalor.Replace("'", "''") & "' " & "and secondSalor ='" & secondSalor.Replace("'", "''") & "' " & "and thirdSalor ='" & thirdSalor.Replace("'", "''") & "'"

        ' LoadFilter must be set before Load, because Load fetches only the rows that match the
        ' current LoadFilter; the sort then puts the newest directionDate first.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = newexpr
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "directionDate desc"

        ' The two arrays are paired by index, so they must keep the same length and order; each
        ' name in colNames must exist in the table or the Cols lookup fails.
        Dim strNames As String() = {"配送商业", "二级分销", "三级分销", "规格", "数量", "匹配规格", "省份", "年", "月", "流向日期"}
        Dim colNames As String() = {"firstSalor", "secondSalor", "thirdSalor", "drugNameOrigin", "cNum", "drugName", "province", "belongedYear", "belongedMonth", "directionDate"}

        For colindex As Integer = 0 To strNames.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(colNames(colindex)).Caption = strNames(colindex)
        Next
        ' Rebuilds the grid header from the captions set just above.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()


    End Sub

    Public Sub AnpcB2HuTZEMwxeCZ(ByVal e As Foxtable.ControlEventArgs)
        '按钮的单击事件中编写代码
        '在页面中，此事件在单击按钮后发生（在代码释放模式下，点击此按钮会运行此事件，如果没有编写代码，则点击按钮没有任何反映）
        '在表格的工具条上的按钮单击事件中编写代码
        e.Form.Close()
    End Sub

    Public Sub APfWpbrlNfZi9bpFh(ByVal e As Foxtable.ControlEventArgs)
        '按钮的单击事件中编写代码
        '在页面中，此事件在单击按钮后发生（在代码释放模式下，点击此按钮会运行此事件，如果没有编写代码，则点击按钮没有任何反映）
        '在表格的工具条上的按钮单击事件中编写代码
        e.Form.Close()
    End Sub

    Public Sub AlSDLoJAFPp6w6F2t(ByVal e As Foxtable.ControlEventArgs)
        '控件文本值改变时发生
        '在 TextChanged事件中编写代码
        If e.Sender.Text <> "" Then
            ' Matches the typed text anywhere in employee number, name or department, with quotes
            ' doubled as in the load filter.
            Tables(e.Form.Name & "_Table2").Filter = "员工编号 like '%" & e.Sender.Text.Replace("'", "''") & "%' or 员工姓名 like '%" & e.Sender.Text.Replace("'", "''") & "%' or 部门名称 like '%" & e.Sender.Text.Replace("'", "''") & "%' "
        Else
            ' An always-true expression shows every row again once the box is cleared.
            Tables(e.Form.Name & "_Table2").Filter = "1=1"
        End If


    End Sub

    ''' <summary>
    ''' The second pipe-separated part of the parameter control names the table whose visible
    ''' columns are set from the text of 显示列名.
    ''' </summary>
    Public Sub AHvsMmnJvD9PNIV8D(ByVal e As Foxtable.ControlEventArgs)
        '按钮的单击事件中编写代码
        '在页面中，此事件在单击按钮后发生（在代码释放模式下，点击此按钮会运行此事件，如果没有编写代码，则点击按钮没有任何反映）
        '在表格的工具条上的按钮单击事件中编写代码
        Dim Tname As String = e.Form.Controls("窗口传递参数").text.split("|")(1)


        Tables(Tname).SetColVisibleWidth(e.Form.Controls("显示列名").text)

        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Forwards the click so this button runs the same handler as button3.
    ''' </summary>
    Public Sub AjFAdXR8E9KeJPgnh(ByVal e As Foxtable.ControlEventArgs)
        '按钮的单击事件中编写代码
        '在页面中，此事件在单击按钮后发生（在代码释放模式下，点击此按钮会运行此事件，如果没有编写代码，则点击按钮没有任何反映）
        '在表格的工具条上的按钮单击事件中编写代码
        e.Form.Controls("button3").performClick
    End Sub

    ''' <summary>
    ''' When the current candidate's status is 正式上岗 or 脱落, every control on the form is disabled, so
    ''' the record opens read-only.
    ''' </summary>
    Public Sub AKf20KXXiJrpzmreq(ByVal e As Foxtable.FormEventArgs)
        '窗口正在加载事件中编写代码
        '此事件在窗口加载过程中发生，可在此判断是否加载
        If Tables("招聘人才库").Current("简历状态") = "正式上岗" Or Tables("招聘人才库").Current("简历状态") = "脱落" Then
            For Each c As Foxtable.WinForm.Control In e.Form.Controls
                c.Enabled = False
            Next
        End If

    End Sub




    Public Sub AIAws61pBECH1BAvH(ByVal e As Foxtable.FormEventArgs)
        '窗口已加载事件中编写代码
        '此事件在窗口加载完成时发生
        Dim sTable = Tables(e.Form.Name & "_Table1")

        ' Headers are localized before the refresh click, so the first load already shows the
        ' translated captions.
        Functions.Execute("表头中文化函数", sTable.Name)

        e.Form.Controls("刷新").performClick

    End Sub

    Public Sub AvR0DSiF31ecEwIas(ByVal e As Foxtable.ControlEventArgs)
        '按钮的单击事件中编写代码
        '在页面中，此事件在单击按钮后发生（在代码释放模式下，点击此按钮会运行此事件，如果没有编写代码，则点击按钮没有任何反映）
        '在表格的工具条上的按钮单击事件中编写代码


    End Sub

    Public Sub AGGgNZTk9S4UpGs0E(ByVal e As Foxtable.ControlEventArgs)
        Dim btable = Tables(e.Form.Name & "_Table1")
        btable.DataTable.DeleteFor("")
        ' Column names are copied into a list first, because deleting columns while enumerating
        ' btable.Cols would change the collection being iterated.
        Dim strList = New List(Of String)
        For Each col In btable.Cols
            strList.Add(col.Name)
        Next
        For Each sj In strList
            btable.DataTable.DataCols.Delete(sj)
        Next

        Dim dialog As New OpenFileDialog
        dialog.Filter = "Excel文件|*.xls;*.xlsx"
        Dim FileName As String
        ' Cancelling the dialog exits after the columns have already been removed, so the table is
        ' left without columns.
        If dialog.ShowDialog = DialogResult.OK Then
            FileName = dialog.FileName
        Else
            Exit Sub
        End If
        ' Data rows are scanned from index 2 up to maxRow; index 0 selects the first sheet.
        Dim maxRow = 20000, index As Integer
        Dim excelbook As New XLS.Book(FileName)
        index = 0

        Dim sheet = excelbook.Sheets(index)
        ' The sheet must start with 查询账号: in cell (0,0), otherwise nothing is imported; (0,1)
        ' holds the account number, (0,3) the company name, row 1 the headers.
        If sheet(0, 0).Text <> "查询账号:" Then Exit Sub

        Dim bankNum = sheet(0, 1).Text
        Dim companyName = sheet(0, 3).Text
        Dim dicColNames As New Dictionary(Of Integer, String)
        Dim newColName As String
        ' Up to 51 header cells are read, stopping at the first blank one.
        For colIndex = 0 To 50
            newColName = sheet(1, colIndex).Text.Trim
            If newColName = "" Then
                Exit For
            End If
            ' A parenthetical suffix, ASCII or full-width, is cut off, so 金额(元) becomes the column
            ' 金额.
            If newColName.Contains("(") Then
                newColName = newColName.Split("(")(0)
            End If
            If newColName.Contains("（") Then
                newColName = newColName.Split("（")(0)
            End If

            dicColNames.Add(colIndex, newColName)
            ' Every imported column is a string column of length 100, whatever the cell type.
            btable.DataTable.DataCols.Add(newColName, GetType(String), 100)
        Next
        ' companyName and bankNum are added only if the header row did not already create them.
        If btable.DataTable.DataCols.Contains("companyName") Then

        Else
            btable.DataTable.DataCols.Add("companyName", GetType(String), 100)
        End If

        If btable.DataTable.DataCols.Contains("bankNum") Then

        Else
            btable.DataTable.DataCols.Add("bankNum", GetType(String), 100)
        End If


        Dim cRow As Row
        Dim dateTime1 As DateTime
        Dim maxNulCnt As Integer = 0
        Dim curNulcnt As Integer = 0
        For rowindex = 2 To maxRow
            ' A row is imported only if its first cell parses as a date; the first row that does
            ' not parse ends the import. Example: dates in rows 2 to 9 and a text cell in row 10
            ' give eight rows.
            If Date.TryParse(sheet(rowindex, 0).Text, dateTime1) Then
                cRow = btable.AddNew
                For Each colIndex In dicColNames.Keys

                    ' Cells are copied by the column index recorded for each header, so header
                    ' order in the sheet decides the mapping.
                    cRow(dicColNames(colIndex)) = sheet(rowindex, colIndex).Text
                Next
                cRow("companyName") = companyName
                cRow("bankNum") = bankNum
            Else
                Exit For
            End If

        Next


    End Sub

    Public Sub AEhMGZHqUxvOBb2iQ(ByVal e As Foxtable.ControlEventArgs)
        '按钮的单击事件中编写代码
        '在页面中，此事件在单击按钮后发生（在代码释放模式下，点击此按钮会运行此事件，如果没有编写代码，则点击按钮没有任何反映）
        '在表格的工具条上的按钮单击事件中编写代码

        Dim selectRows = Tables(e.Form.Name & "_Table1").GetCheckedRows
        Dim selectID As New List(Of String)
        ' Nothing is voided without at least one checked row.
        If selectRows.Count = 0 Then
            MessageBox.Show("请选择需要作废的数据!")
            Exit Sub
        End If

        For Each srow In selectRows
            ' One row whose status is neither 发送失败 nor 未发送 cancels the whole operation, and no ids
            ' are passed on.
            If srow("status") <> "发送失败" And srow("status") <> "未发送" Then
                MessageBox.Show("发送成功的数据无法作废!作废的数据请勿重复作废!")
                Exit Sub
            Else
                selectID.Add(srow("id"))
            End If

        Next

        '弹出对话框
        Dim dig As DialogResult = MessageBox.Show("确认作废选中的" & selectRows.Count & "条数据?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        '获取结果
        If (dig = DialogResult.Yes) Then
            ' Checked ids are joined with commas, for example 12 and 15 become "12,15", and stored
            ' for the form opened next.
            Vars("窗口传递参数文本") = String.Join(",", selectID.ToArray)
            Forms("销售模块_报量邮件作废").Show()
        End If
    End Sub

    Public Sub Afapzfgw3Mfaf8R5h(ByVal e As Foxtable.ControlEventArgs)
        '下拉框的值改变时发生
        '在 SelectedIndexChanged 事件中编写代码
        Dim mstr As String = e.Form.DropDownBox.Text
        If mstr = "" Then
            Exit Sub
        End If
        Dim tvTable As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")

        ' mNowIndex holds the position of the selected node in AllNodes, or -1 when nothing is
        ' selected.
        Dim nowIndex = -1
        Dim mNowIndex As Integer = -1

        If tvTable.SelectedNode IsNot Nothing Then

            Dim mTitle = tvTable.SelectedNode.FullName
            For DataIndex1 As Integer = 0 To tvTable.AllNodes.Count - 1
                If tvTable.AllNodes(DataIndex1).FullName = mTitle Then
                    mNowIndex = DataIndex1
                    Exit For
                End If
            Next
        End If

        ' The search starts after the selected node, so repeated searches step forward to the next
        ' match. With matches at 3 and 8 and node 3 selected, node 8 is chosen.
        For DataIndex As Integer = mNowIndex + 1 To tvTable.AllNodes.Count - 1
            Dim fNode As Foxtable.WinForm.TreeNode = tvTable.AllNodes(DataIndex)
            If fNode.Text.IndexOf(mstr) >= 0 Then
                tvTable.SelectedNode = fNode
                fNode.EnsureVisible()
                nowIndex = DataIndex
                Exit For
            End If
        Next

        ' Without a match after the selection, the nodes before it are searched. With node 8
        ' selected in the example, the search wraps back to 3. When the selected node is the only
        ' match, the selection stays.
        If nowIndex = -1 Then
            For DataIndex As Integer = 0 To mNowIndex - 1
                Dim fNode As Foxtable.WinForm.TreeNode = tvTable.AllNodes(DataIndex)
                If fNode.Text.IndexOf(mstr) >= 0 Then
                    tvTable.SelectedNode = fNode
                    fNode.EnsureVisible()
                    Exit For
                End If
            Next
        End If


        ' Focus returns to the tree so the selected node is shown highlighted.
        tvTable.Select()
    End Sub


    ''' <summary>
    ''' 招聘库_人才信息_信息编辑_新增简历_手动新增_状态安排按钮单击事件
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub A2iKxY8KXenbK9omP(ByVal e As Foxtable.ControlEventArgs)
        '按钮的单击事件中编写代码
        '在页面中，此事件在单击按钮后发生（在代码释放模式下，点击此按钮会运行此事件，如果没有编写代码，则点击按钮没有任何反映）
        '在表格的工具条上的按钮单击事件中编写代码
        Forms("招聘培训_简历库_新增简历_状态安排").Open()
    End Sub

    Public Sub Al8CLnVOE4a2zWSQW(ByVal e As Foxtable.ControlEventArgs)
        ' The editor check flag is reset and pending edits to the current work-order row are
        ' discarded before the form closes.
        Vars("编辑器校验") = 0
        Tables("基础档案_工作单").Current.Reject()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Login form load: saved credentials from ProjectConfig are filled in when a UserID is stored.
    ''' </summary>
    Public Sub Aku5kaQE2wMlBHsZ7(ByVal e As Foxtable.FormEventArgs)
        e.Form.BaseForm.ShowInTaskbar = True

        Dim UserID As Foxtable.WinForm.TextBox = e.Form.Controls("UserID")
        Dim Userpassword As Foxtable.WinForm.TextBox = e.Form.Controls("Userpassword")

        Dim Ck1 As Foxtable.WinForm.CheckBox = e.Form.Controls("CheckBox1")

        '读取配置数据
        If ProjectConfig.GetConfigValue("UserID", "") <> "" Then
            UserID.Value = ProjectConfig.GetConfigValue("UserID", "")
            Userpassword.Value = ProjectConfig.GetConfigValue("Userpassword", "")
        End If


        ' The remember checkbox is ticked exactly when a UserID is stored in the configuration.
        If ProjectConfig.GetConfigValue("UserID", "") <> "" Then
            Ck1.Checked = True
        Else
            Ck1.Checked = False
        End If
    End Sub


    Public Sub AkmtN0xt6eUp48tJN(ByVal e As Foxtable.ControlEventArgs)
        '控件文本值改变时发生
        '在 TextChanged事件中编写代码
        Dim strText As String = e.Sender.text
        Dim allfilter As String
        For Each col In {"companyName", "companyShortName", "legalPerson", "registerAddress", "financialAgency"}
            ' Each column adds " or col like '%text%'"; the first pass appends to an unassigned
            ' string, so the result begins with " or".
            allfilter = allfilter & " or " & col & " like '%" & Replace(strText, "'", "''") & "%'"
        Next
        ' Trim drops the leading space, Trim("o") and Trim("r") strip the leading "or", and the
        ' final quote stops any trailing trim. Example: text ab gives "companyName like '%ab%' or
        ' companyShortName like '%ab%' …". An empty text matches every non-null value.
        allfilter = allfilter.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = allfilter
    End Sub

    Public Sub ADY63p773vB8OcfeN(ByVal e As Foxtable.ControlEventArgs)


        ' Unlocks the category fields and Button2 for editing while locking Button1.
        e.Form.Controls("二类编号").enabled = true
        e.Form.Controls("二类名称").enabled = true
        e.Form.Controls("类名").enabled = true
        e.Form.Controls("一类编号").enabled = true
        e.Form.Controls("一类名称").enabled = true
        e.Form.Controls("Button2").enabled = true
        e.Form.Controls("Button1").enabled = false

    End Sub

    ''' <summary>
    ''' 录入钉钉考勤
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub AAYaTOJR30sclwjMz(ByVal e As Foxtable.ControlEventArgs)

        ' Table1 loads in-service sales staff except those flagged open_daily=0 in
        ' lyg_basic_staff_expand; Table2 loads the in-service sales staff with open_daily=0.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "员工编号 not in (select staffId from lyg_basic_staff_expand where open_daily=0) and 雇佣状态='在职' and 职员身份='销售' "
        Tables(e.Form.Name & "_Table1").DataTable.Load()

        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "雇佣状态='在职' and 职员身份='销售' and b.open_daily=0 "
        Tables(e.Form.Name & "_Table2").DataTable.Load()

    End Sub

    Public Sub Anj78ZptuDKcG2Tkb(ByVal e As Foxtable.ControlEventArgs)
        '下拉框的值改变时发生
        '在 SelectedItemChanged 事件中编写代码
        e.Sender.ComboList = Functions.Execute("查询公共列表数据值", e.Sender.name, "office")
    End Sub

    Public Sub AWl9d7IeHP5WDYpIB(ByVal e As Foxtable.ControlEventArgs)
        Dim mCode As String = e.Form.Controls("a").text
        Dim treeView1 As Foxtable.WinForm.TreeView = e.Form.Controls("treeview1")
        Dim mNum As Integer = e.Form.Controls("startNum").value

        Dim tNode As Foxtable.WinForm.TreeNode
        Dim nowIndex = -1
        ' startNum is where the search begins; after a hit it is set to the next index, so each
        ' click continues past the last match.
        For nodeIndex = mNum To treeView1.AllNodes.Count - 1
            tNode = treeView1.AllNodes(nodeIndex)
            If tNode.Text.Contains(mCode) Then
                treeView1.SelectedNode = tNode
                tNode.EnsureVisible()
                nowIndex = nodeIndex
                e.Form.Controls("startNum").value = nodeIndex + 1
                Exit For
            End If
        Next

        ' Example: matches at 2 and 7 with startNum 3 select 7 and set startNum to 8; the next
        ' click finds nothing from 8, wraps, selects 2 and sets startNum to 3.
        If nowIndex = -1 Then
            ' If nothing is found from startNum on, the search wraps to the nodes before it.
            For nodeIndex = 0 To mNum - 1
                tNode = treeView1.AllNodes(nodeIndex)
                If tNode.Text.Contains(mCode) Then
                    treeView1.SelectedNode = tNode
                    tNode.EnsureVisible()
                    nowIndex = nodeIndex
                    e.Form.Controls("startNum").value = nodeIndex + 1
                    Exit For
                End If
            Next
        End If

        If nowIndex = -1 Then
            MsgBox("未找到")
        End If

        treeView1.Select()

    End Sub

    Public Sub A1yDqlg7aZg3iA9Nd(ByVal e As Foxtable.ControlEventArgs)

        Dim nDate = Now()
        Dim nYear As Integer = nDate.Year


        ' For current year Y the list reads Y|Y+1|…|Y+4, then Y-1 down to 2000, so upcoming years
        ' come first.
        Dim yearList As String = nYear.ToString & "|" & (nYear + 1).ToString & "|" & (nYear + 2).ToString & "|" & (nYear + 3).ToString & "|" & (nYear + 4).ToString
        For year As Integer = nYear - 1 To 2000 Step -1
            yearList = yearList & "|" & year.ToString
        Next

        e.Sender.ComboList = yearList

    End Sub

    Public Sub AJxcvBM0IVGC7rHVp(ByVal e As Foxtable.FormEventArgs)
        ' Runs the header localization function on this form's Table1.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub AKwFbIdeDHPinnizf(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub


End Module
