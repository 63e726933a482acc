' Event handlers for Foxtable windows. Each one reads or writes controls on the form that raised
' the event, or works on tables whose names are the form name plus a suffix such as "_Table1".
' Windows hand values to each other through Globals.Vars: one handler stores a value and then
' opens a window, and the opened window's load handler reads it back. Option Compare Text makes
' every string comparison here, such as the card-type and status checks, ignore case.
Option Compare Text
Imports Foxtable

Partial Module UserCode

    '***** CheckChanged Event Code Begin *****'

    Public Sub A7GDrzbnuCQEQIwps(ByVal e As Foxtable.ControlEventArgs)
        ' The sender text is a pipe-delimited string that must hold at least three parts (year,
        ' month, staff id). Five parts also fill the source window and table. For example,
        ' "y1|m1|s1|w|t" splits into five items.
        e.Form.Controls("y").text = e.Sender.text.split("|")(0)
        e.Form.Controls("m").text = e.Sender.text.split("|")(1)
        e.Form.Controls("staffId").text = e.Sender.text.split("|")(2)
        If (e.Sender.text.split("|").length > 3) Then
            e.Form.Controls("sourceWindow").text = e.Sender.text.split("|")(3)
            e.Form.Controls("sourceTable").text = e.Sender.text.split("|")(4)
        End If
        ' The click runs only after every field is filled, so button1's handler reads the new
        ' values.
        e.Form.Controls("button1").performClick()
    End Sub

    Public Sub AVDZbHvlnSNUAjjVN(ByVal e As Foxtable.ControlEventArgs)
        ' Exports the checked column names of the express-management table to a fixed Excel path
        ' and opens the file.
        Dim columnList As Foxtable.WinForm.CheckedListBox = CType(e.Form.Controls("CheckedListBox1"), Foxtable.WinForm.CheckedListBox)
        Dim list As New List(Of String)
        Dim colIndex As Integer
        Dim i As Integer
        For i = 0 To columnList.Items.Count - 1
            If columnList.GetItemChecked(i) Then
                list.Add(CStr(columnList.Items(i)))
            End If
        Next
        ' With nothing checked there are no columns to write, so the export stops after a notice.
        If (list.Count = 0) Then
            System.Windows.Forms.MessageBox.Show("至少要选择一列", "提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
            Return
        End If
        Dim table As Foxtable.Table = Foxtable.Globals.Tables("直销系统_快递管理")
        Dim book As New Foxtable.XLS.Book
        Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
        Dim lastCol As Integer = (list.Count - 1)

        ' Row 0 of the sheet holds the headers, so data row r goes to sheet row r+1. For example,
        ' 2 checked columns and 3 table rows fill sheet rows 0..3 and columns 0..1.
        For j As Integer = 0 To lastCol
            sheet.Item(0, j).Value = list.Item(j)
        Next
        Dim lastRow As Integer = (table.Rows.Count - 1)
        Dim rowIndex As Integer = 0
        Do While (rowIndex <= lastRow)
            colIndex = 0
            Do While (colIndex <= (list.Count - 1))
                ' Each cell is looked up by column name, so every checked item must match a column
                ' of the table.
                sheet.Item((rowIndex + 1), colIndex).Value = table.Rows.Item(rowIndex).Item(list.Item(colIndex))
                colIndex += 1
            Loop
            rowIndex += 1
        Loop
        book.Save("D:\直销系统_快递管理.xls")

        Dim pr As New Foxtable.Process
        pr.File = "D:\直销系统_快递管理.xls"
        ' The saved file is handed to Process, so the system opens it with its associated program.
        pr.Start()

    End Sub

    Public Sub ADOBvZsqfpVSe5Wwk(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("日期").value = Date.Today
        ' Newest dates show first.
        Globals.Tables(e.Form.Name & "_Table1").Sort = "日期 desc"

    End Sub

    Public Sub A7nVM1GYTbDEohtEb(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub Aah1Zj0yehhUHiZAQ(ByVal e As Foxtable.ControlEventArgs)
        Dim url As String = "http://files.example/media/training.rar"

        Dim pr As New Foxtable.Process
        ' The address string is passed to Process for the system to handle.
        pr.File = url
        pr.Start()
    End Sub

    Public Sub ABQ1VPw9jGUJKrDMh(ByVal e As Foxtable.ControlEventArgs)
        Dim cur_Table As Foxtable.Table = Foxtable.Globals.Tables(e.Form.Name & "_Table1")
        ' Marks every row in the form's table as checked.
        For Each row As Foxtable.Row In cur_Table.Rows
            row.Checked = True
        Next
    End Sub

    Public Sub ALD5upqWhzJcb0g81(ByVal e As Foxtable.FormEventArgs)
        ' Applies the header-naming function to this form's table when the form loads.
        Foxtable.Globals.Functions.Execute("表头中文化函数", (e.Form.Name & "_Table1"))
    End Sub

    Public Sub AE8vqpsZBQAdqeFk6(ByVal e As Foxtable.FormEventArgs)
        ' The Opened check means Close is only called on a window that is actually open.
        If Globals.Forms("医易网_订单查询_查询条件").Opened Then
            Globals.Forms("医易网_订单查询_查询条件").Close()

        End If
    End Sub

    Public Sub AHSaNjcbftWxsiFJU(ByVal e As Foxtable.ControlEventArgs)
        Dim filterstr As String = e.Sender.text
        ' Single quotes are doubled so typed text stays inside the quoted like pattern.
        filterstr = Replace(filterstr, "'", "''")
        Dim sql As String = ""
        Dim col As String() = New String() {"员工编号", "员工姓名", "email"}
        For Each colName As String In col
            sql = sql & " or " & colName & " like '%" & filterstr & "%'"

        Next
        ' The loop leaves a leading " or ". Trimming spaces, then 'o', then 'r' removes it. For
        ' example, " or 员工编号 like '%a%' or ..." becomes " 员工编号 like '%a%' or ...". The trailing
        ' quote stops these trims from touching the end.
        sql = sql.Trim()
        sql = sql.Trim("o"c)
        sql = sql.Trim("r"c)


        Globals.Tables(e.Form.Name & "_Table2").Filter = sql


    End Sub

    Public Sub ANJx0w3hms9D4wYZ6(ByVal e As Foxtable.FormEventArgs)
        ' Reads the value the opening window stored in this global before the form loaded.
        e.Form.Controls("noticeId").value = Globals.Vars("窗口传递参数数字")

    End Sub

    Public Sub AOY7iq7oFALIC97ih(ByVal e As Foxtable.ControlEventArgs)

        ' Or evaluates all three permission checks. Holding any one of them lets the code go on to
        ' open the new-patent window.
        If Globals.Functions.Execute("ZMQX", "证券_知识产权_专利模块_编辑") Or Globals.Functions.Execute("ZMQX", "证券_知识产权_专利模块_模块权限管理") Or Globals.Functions.Execute("ZMQX", "证券_知识产权_专利模块_总权限") Then

        Else
            MsgBox("你没有权限")
            Return

        End If
        Globals.Forms("证券模块_专利数据_新增").Show()

    End Sub

    Public Sub Aa0z4UdxkSQe2nGlk(ByVal e As Foxtable.ControlEventArgs)
        ' Passes "0|<contact id>|新增" as a pipe-delimited string for the edit window to parse.
        Globals.Vars("窗口传递参数") = "0|" & e.Form.Controls("学校联系id").text & "|新增"
        Globals.Forms("学校档案_校招联系_编辑安排信息").Open()

    End Sub

    Public Sub AedEvRtxDQ5M4BGnb(ByVal e As Foxtable.ControlEventArgs)
        ' The filter "1=1" matches every row, so the whole table is reloaded newest id first.
        Globals.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "1=1"

        Globals.Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "id desc"
        Globals.Tables(e.Form.Name & "_Table1").DataTable.Load()
        ' Header names are reapplied after the reload.
        Globals.Functions.Execute("表头中文化函数", (e.Form.Name & "_Table1"))

    End Sub

    Public Sub AbkyjM7XowGjJCd7G(ByVal e As Foxtable.ControlEventArgs)
        If Globals.Tables(e.Form.Name & "_Table1").Current Is Nothing Then Return
        ' Archived rows cannot be deleted. Any other status deletes the current row, and Save
        ' writes the delete straight away.
        If Globals.Tables(e.Form.Name & "_Table1").Current("状态") <> "已归档" Then
            Globals.Tables(e.Form.Name & "_Table1").Current.Delete()
            Globals.Tables(e.Form.Name & "_Table1").Save()

        Else

            System.Windows.Forms.MessageBox.Show("已归档数据无法删除,如需删除请先撤销归档")
        End If

    End Sub

    Public Sub AQ6VFemdwQoMPJi0K(ByVal e As Foxtable.ControlEventArgs)
        Globals.Forms("考勤管理_销售").Show()

    End Sub

    Public Sub AeHm4JncfYrYqXaSB(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("thisOAForm").Value = "优惠购y畅D/畅H申请表"
        ' The string alternates a column name with its display width. For example, "staffId|100"
        ' shows staffId at width 100.
        Dim colshow As String = "staffId|100|staffName|100|createTime|100|hospitalName|200|officeName|100|patientType|100|yywName|100|product|300|drug1|100|drug2|100|drug3|100|drug4|100|drug5|100|discount|100|reason|300|remark|300"
        e.Form.Controls("thisColShow").Value = colshow

    End Sub

    Public Sub A77mLhQLe02CGTlGx(ByVal e As Foxtable.ControlEventArgs)

        ' An empty load filter loads all employees, sorted by 工号 descending. The label then tells
        ' the user the list is unfiltered.
        Globals.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""

        Globals.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 工号 desc "
        Globals.Tables(e.Form.Name & "_table1").DataTable.Load()
        e.Form.Controls("提示").text = "*当前检索列表为所有员工"

    End Sub

    Public Sub AgjiJIlOfkDzvUUgr(ByVal e As Foxtable.ControlEventArgs)
        ' Reuses the refresh button's handler instead of repeating its logic.
        e.Form.Controls("刷新数据").performClick()

    End Sub

    Public Sub ACEUZHe7jiybVK4MA(ByVal e As Foxtable.FormEventArgs)
        ' Same hand-off as noticeId: this reads the number stored by the caller before opening.
        e.Form.Controls("sId").value = Globals.Vars("窗口传递参数数字")

    End Sub

    Public Sub AUb1qp7D3Tb8jYxlb(ByVal e As Foxtable.ControlEventArgs)
        ' Exports the checked columns of the sales exam table in the same layout as the express
        ' export. The user picks the target file.
        Dim columnList As Foxtable.WinForm.CheckedListBox = CType(e.Form.Controls("CheckedListBox1"), Foxtable.WinForm.CheckedListBox)
        Dim list As New List(Of String)
        Dim colIndex As Integer
        Dim i As Integer
        For i = 0 To columnList.Items.Count - 1
            If columnList.GetItemChecked(i) Then
                list.Add(CStr(columnList.Items(i)))
            End If
        Next
        If (list.Count = 0) Then
            System.Windows.Forms.MessageBox.Show("至少要选择一列", "提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
            Return
        End If
        Dim table As Foxtable.Table = Foxtable.Globals.Tables("销售协调销售考试显示_Table1")
        Dim book As New Foxtable.XLS.Book
        Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
        Dim lastCol As Integer = (list.Count - 1)

        For j As Integer = 0 To lastCol
            sheet.Item(0, j).Value = list.Item(j)
        Next
        Dim lastRow As Integer = (table.Rows.Count - 1)
        Dim rowIndex As Integer = 0
        Do While (rowIndex <= lastRow)
            colIndex = 0
            Do While (colIndex <= (list.Count - 1))
                sheet.Item((rowIndex + 1), colIndex).Value = table.Rows.Item(rowIndex).Item(list.Item(colIndex))
                colIndex += 1
            Loop
            rowIndex += 1
        Loop
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        dialog.Filter = "Excel文件|*.xls"
        ' Cancelling the dialog skips both the save and the open, so nothing is written.
        If (dialog.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            Dim flags As New Foxtable.SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            book.Save(dialog.FileName)

            Dim pr As New Foxtable.Process
            pr.File = dialog.FileName
            pr.Start()

        End If

    End Sub

    Public Sub Ag0ipAkLNkhfle0Nz(ByVal e As Foxtable.ControlEventArgs)
        Globals.Forms("个人工具_补换卡申请").Open()

    End Sub

    Public Sub AjYAXztmEFSu4NoeP(ByVal e As Foxtable.ControlEventArgs)
        ' The id is stored before Show so the opened window can read it when it loads.
        Globals.Vars("窗口传递参数数字") = e.Form.Controls("id").Value
        Globals.Forms("销售模块_畅皓库存卡片_添加关联市场").Show()

    End Sub

    Public Sub Aso2xzAURJsAI65h0(ByVal e As Foxtable.ControlEventArgs)
        ' Opens the PLC monitoring window through the shared window-opening function.
        Globals.Functions.Execute("打开窗口通用方法", "生产_PLC监控基础数据", 1)

    End Sub

    Public Sub Ar7ZVoVmTRs0j4fFg(ByVal e As Foxtable.ControlEventArgs)
        ' Fixed-bank card types fill in the bank name and lock the field. 消费卡 clears the field and
        ' unlocks it for typing. Any other text leaves the field as it is.
        If e.Sender.text = "工行卡" Then
            e.Form.Controls("银行类型").text = "中国工商银行"

            e.Form.Controls("银行类型").Enabled = False

        ElseIf e.Sender.text = "消费卡" Then
            e.Form.Controls("银行类型").text = ""

            e.Form.Controls("银行类型").Enabled = True


        ElseIf e.Sender.text = "建行卡" Then
            e.Form.Controls("银行类型").text = "中国建设银行"

            e.Form.Controls("银行类型").Enabled = False


        ElseIf e.Sender.text = "交行卡" Then
            e.Form.Controls("银行类型").text = "中国交通银行"

            e.Form.Controls("银行类型").Enabled = False

        ElseIf e.Sender.text = "招行卡" Then
            e.Form.Controls("银行类型").text = "中国招商银行"
            e.Form.Controls("银行类型").Enabled = False

        End If

    End Sub


    Public Sub AJxXRLTxYvvewz4E3(ByVal e As Foxtable.ControlEventArgs)
        ' The keeper text is "<id>/<staff id>", so non-empty text needs at least one "/". Empty
        ' text clears both fields instead of splitting.
        Dim keeperText As String = e.Sender.text
        If keeperText = "" Then
            e.Form.Controls("wKeeperIdIn").text = ""
            e.Form.Controls("wKeeperStaffIdIn").text = ""

        Else

            e.Form.Controls("wKeeperIdIn").text = keeperText.Split("/")(0)
            e.Form.Controls("wKeeperStaffIdIn").text = keeperText.Split("/")(1)
        End If
    End Sub

    '***** CheckChanged Event Code End *****'

End Module
