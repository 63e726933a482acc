' Event handlers for Foxtable forms, each finding its tables by the form's own name plus a suffix
' such as "_Table1" or "_Table2", so one handler can serve any form built with that naming. Some
' handlers filter, reload, mark or delete rows; one exports the main table to Excel and can
' rewrite a column with per-row formulas. Others pass parameters to another form through shared
' Vars entries, which must be set before that form is opened or shown. Option Compare Text makes
' string comparisons in this module, such as connect <> "", ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Database
Imports Foxtable.Entity
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports Foxtable.Windows
Imports Foxtable.WinForm
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Security.Cryptography
Imports PublicObject
Imports Newtonsoft.Json
Imports System.Web

Namespace Foxtable.Script


Partial Public Module UserCode

#Region "窗体脚本"

    ''' <summary>
    ''' Deletes the current Table2 row, then rebuilds conditionTotal from the remaining rows'
    ''' condition values joined by the connector text. For example, rows "a&gt;1" and "b&lt;2" with
    ''' connector "and" give "a&gt;1 and b&lt;2".
    ''' </summary>
    Public Sub Az7CEvspMEMWamVFF(ByVal e As Foxtable.ControlEventArgs)
        Dim result As String
        If Tables(e.Form.Name & "_Table2").Current Is Nothing Then
            MsgBox("当前没有行,无法删除")
        Else
            ' The delete comes before the rows are counted and joined, so the count and the joined
            ' text are taken after the row is removed.
            Tables(e.Form.Name & "_Table2").Current.Delete()
            Dim table As Table
            table = Tables(e.Form.Name & "_Table2")
            Dim connect As String = e.Form.Controls("connectCondition").text
            ' And binds tighter than Or, so one remaining row is used alone, no remaining row clears
            ' conditionTotal, and several rows need a connector. Otherwise conditionTotal keeps its previous text.
            If table.Rows.Count <= 1 Or table.Rows.Count > 1 And connect <> "" Then
                Dim conditions As New List(Of String)
                For Each A As Foxtable.Row In table.Rows
                    conditions.Add(A.Item("condition"))
                Next
                result = String.Join(" " + connect + " ", conditions.ToArray)
                e.Form.Controls("conditionTotal").text = result
            Else
                result = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks the row as deleted in its 状态 field, saves it, then reloads the DataTable so the table
    ''' shows what the data source now holds.
    ''' </summary>
    Public Sub A2xN0mSr5mluRYj2d(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_table2").Current Is Nothing Then
            System.Windows.Forms.MessageBox.Show("必须选中一条记录!")
            Exit Sub
        End If

        Dim result As DialogResult = MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = System.Windows.Forms.DialogResult.Yes Then
            Tables(e.Form.Name & "_table2").Current.Item("状态") = "已删除"
            Tables(e.Form.Name & "_table2").Save()
            Tables(e.Form.Name & "_table2").DataTable.Load()
        End If
    End Sub

    ''' <summary>
    ''' Discards unsaved changes to Table1's current row and needs a current row to exist.
    ''' </summary>
    Public Sub AskJQLeVLu2KfZ9XR(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_table1").Current.Reject()
    End Sub
    ''' <summary>
    ''' Exports Table1 to an .xls file. Yes gives a plain export that is opened with the file's
    ''' associated program. No also opens the file in Excel and writes a formula into column Q for
    ''' every row. Cancel, or cancelling the save dialog, exports nothing.
    ''' </summary>
    Public Sub Ayk3fpHOULnzizORD(ByVal e As Foxtable.ControlEventArgs)
        Dim valueB As String
        Dim valueA, formula As String
        Dim exportType As Integer
        Dim result As DialogResult = MessageBox.Show("选择下载类型,是否下载无公式版(有公式版本耗时较久)?" & "选择" + """" + "是" + """" + "下载无公式版,选择" + """" + "否" + """" + "下载有公式版,选择" + """" + "取消" + """" + "不下载", "选择下载", MessageBoxButtons.YesNoCancel)
        If result = DialogResult.Yes Then
            exportType = 1
        ElseIf result = DialogResult.No Then
            exportType = 0
        Else
            Exit Sub
        End If
        Dim FileDialog As New System.Windows.Forms.SaveFileDialog
        FileDialog.Filter = "Excel文件|*.xls"
        FileDialog.FileName = "流向导出" & Format(Now(), "yyyyMMddHHmmss")
        If FileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim Flags As New SaveExcelFlags
            ' Writes row numbers and cell styles, and only the visible columns.
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(FileDialog.FileName, "流向数据", Flags)
            If exportType = 0 Then
                Dim sheet As Excel.Worksheet
                Dim book As Excel.Workbook
                Dim app As Excel.Application
                Dim bar As Foxtable.WinForm.ProgressBar
                app = New Excel.ApplicationClass
                book = app.Workbooks.Open(FileDialog.FileName)
                sheet = book.Worksheets(1)
                sheet.Select()
                Forms("进度条").Open()
                bar = Forms("进度条").Controls("ProgressBar1")
                bar.Maximum = Tables(e.Form.Name & "_Table1").Rows.Count
                bar.Minimum = 0
                bar.Value = 0
                Dim i, s As Integer
                For i = 0 To Tables(e.Form.Name & "_Table1").Rows.Count - 1
                    bar.Value = bar.Value + 1
                    ' Table row i is written to sheet row i + 3. For example, the first row (i =
                    ' 0) lands in Q3.
                    sheet.Range("Q" & i + 3).Activate()
                    formula = ""
                    ' Builds five terms RC[-5+s]*(A-B), which read columns L to P, where A is the
                    ' value s+4 columns right of Q (U to Y) and B is the value s+9 columns right
                    ' (Z to AD). A and B go in as literal numbers, not cell references, and an
                    ' empty cell becomes 0. For example, if U is 3 and Z is empty, the first term
                    ' is RC[-5]*(3-0).
                    For s = 0 To 4
                        If s = 0 Then
                            formula = formula & "="
                        Else
                            formula = formula & "+"
                        End If
                        If CStr(app.ActiveCell.Offset(0, 4 + s).Value) = "" Then
                            valueA = "0"
                        Else
                            valueA = app.ActiveCell.Offset(0, 4 + s).Value
                        End If
                        If CStr(app.ActiveCell.Offset(0, 9 + s).Value) = "" Then
                            valueB = "0"
                        Else
                            valueB = app.ActiveCell.Offset(0, 9 + s).Value
                        End If
                        formula = formula & "RC[" & (-5 + s) & "]*(" & valueA & "-" & valueB & ")"
                    Next s
                    app.ActiveCell.FormulaR1C1 = formula
                    ' Lets the progress bar repaint while the long loop runs.
                    Application.DoEvents()
                Next i
                Forms("进度条").Close()
                book.Save()
                ' Saves the workbook and then shows the Excel instance to the user instead of
                ' closing it.
                app.Visible = True
            ElseIf exportType = 1 Then
                Dim fr As New Foxtable.Process
                fr.File = FileDialog.FileName
                fr.Start()
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Enables every listed input control and Buttons 2 to 4, and disables Button5.
    ''' </summary>
    Public Sub A1vkvBbwDNfMlRXH3(ByVal e As Foxtable.ControlEventArgs)
        Dim list() As String = {"调岗类型", "负责人电话", "负责人工号", "交接人", "负责人姓名", "交接人电话", "申请人", "交接人工号", "申请人电话", "申请人工号", "申请说明", "现省份", "新市场", "新市场科室", "原省份", "原市场", "原市场科室", "原市场是否交接", "职务"}
        Dim item As String
        For Each item In list
            e.Form.Controls(item).enabled = True
        Next
        e.Form.Controls("Button2").enabled = True
        e.Form.Controls("Button3").enabled = True
        e.Form.Controls("Button4").enabled = True
        e.Form.Controls("Button5").enabled = False
    End Sub

    ''' <summary>
    ''' Empties both tables when the form opens. It also registers the user style "匹配失败" in Red and
    ''' Black on Table1's DataTable, so rows can later be shown in that style.
    ''' </summary>
    Public Sub AimYcX7VUM9LtxaQY(ByVal e As Foxtable.FormEventArgs)
        Dim t1 As Table = Tables(e.Form.Name & "_Table2")
        Dim t2 As Table
        t1.DataTable.DataRows.Clear(True)

        t2 = Tables(e.Form.Name + "_Table1")
        t2.DataTable.DataRows.Clear(True)
        t2.DataTable.AddUserStyle("匹配失败", Color.Red, Color.Black)
    End Sub


    Public Sub AvUpVHpNDPg333Qon(ByVal e As Foxtable.ControlEventArgs)
        Dim s As Foxtable.WinForm.Control
        s = e.Sender  '获取事件的触发者
        If TypeOf s Is Foxtable.WinForm.Button Then
            Dim ts As TimeSpan
            Static lastClick As DateTime
            ' lastClick is Static, so it keeps the last click time across calls. On the first call it
            ' is DateTime.MinValue, so the gap is large and the click passes.
            ts = DateTime.Now - lastClick
            ' lastClick is updated before the check, so every button click, accepted or not,
            ' starts a new one-second window. Only Button senders are timed.
            lastClick = DateTime.Now
            If ts.TotalMilliseconds < 1000 Then
                Exit Sub
            End If
        End If
    End Sub

    Public Sub A7F93zJwc0jdDI9A6(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_考勤签到管理").Show()
    End Sub

    ''' <summary>
    ''' Stores the caller's form name, source and target fields, the column header layout and a
    ''' filter (staff who are employed and whose 授权 field contains the given tag), then shows the
    ''' query form.
    ''' </summary>
    Public Sub AfgVR97V5xU5FyCTC(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80"
        Vars("窗口传递人员字段条件") = "雇佣状态  = '在职' and  授权 like '%【招聘_人才中心_招聘管理_非销招聘责任人】%' "
        Vars("通用模块_传递控件接收字段") = "requestChiefHr|requestChiefHrStaffId"
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub

    ''' <summary>
    ''' Builds a filter that matches the typed text anywhere in any of three columns. Single quotes
    ''' are doubled so they stay inside the string literals.
    ''' </summary>
    Public Sub AvNtjfORmFquuPFtY(ByVal e As Foxtable.ControlEventArgs)
        Dim text As String
        Dim key As String
        Dim search As String

        text = e.Sender.text
        text = Replace(text, "'", "''")
        For Each key In New String() {"cInvName", "cInvStd", "alias"}
            search = search & " or " & key & " like '%" & text & "%'"
        Next
        ' Strips the leading " or ". For example, " or cInvName like '%ab%' or ..." becomes
        ' "cInvName like '%ab%' or ...". The filter ends in "'", so the trailing characters are
        ' not trimmed.
        search = search.Trim.Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = search

    End Sub

    ''' <summary>
    ''' Fills the same Vars keys, but with a fixed target window name instead of the calling form.
    ''' </summary>
    Public Sub Arb0J9LidqMwbYDfO(ByVal e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递窗口名称") = "行政模块_档案管理_操作登记"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "申请人工号|申请人姓名"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    ''' <summary>
    ''' Fills numeric id columns by dropping the first three characters of each code, so "ABC123"
    ''' becomes 123. Each code must be at least three characters long and end in digits, or CInt
    ''' fails.
    ''' </summary>
    Public Sub AwvoQ20NI3y5jlqJO(ByVal e As Foxtable.ControlEventArgs)
        Dim doctor_id As String
        Dim patient_id As String
        For Each A As Foxtable.Row In Tables(e.Form.Name & "_table1").Rows
            doctor_id = A.Item("医生编号")
            patient_id = A.Item("患者编号")
            A.Item("doctor_id") = CInt(doctor_id.Substring(3))
            A.Item("patient_id") = CInt(patient_id.Substring(3))
        Next
    End Sub

    Public Sub AOWUK6B9JUMKGc5v9(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    ''' <summary>
    ''' Shows the end number minus the start number; for example, 150 and 100 give 50.
    ''' </summary>
    Public Sub A4O7HWUEnHxrfCKh0(ByVal e As Foxtable.ControlEventArgs)
        MessageBox.Show(e.Form.Controls("结束号码").value - e.Form.Controls("起始号码").value)
    End Sub

    Public Sub AcnZz886K9Bo4NodH(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the action and the employee number as one "|"-separated text, for example
        ' "新增|E001".
        Vars("窗口传递参数文本") = "新增|" & e.Form.Controls("员工编号").text
        Forms("劳资模块_人员档案_编辑家庭成员").Open()
    End Sub


    Public Sub AsUAXI2SBiboveiFD(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub ARaCs1NMPPTfm0fTZ(ByVal e As Foxtable.ControlEventArgs)
        ' Trims the text, so input made only of spaces counts as empty.
        Dim text As String = e.Form.Controls("staff").text.trim
        '限制左侧人员不能为空
        If text = "" Then
            MsgBox("左侧不能为空")
            Exit Sub
        End If
        Dim safeText As String = Replace(text, "'", "''")
        ' Loads rows whose beDel is 0 and where the text appears anywhere in staffName or exactly
        ' equals staffId.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.beDel = 0 and (a.staffName like '%" & safeText & "%' or a.staffId = '" & safeText & "')"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

#End Region

End Module
End Namespace
