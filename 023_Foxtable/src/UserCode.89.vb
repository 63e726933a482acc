' Form and control event handlers for a Foxtable project, each working on the tables named after
' its form plus "_Table1", "_Table2" or "_Table3". They set column captions, row styles, filters,
' sorts and load filters, export a table to Excel and open the file, open other forms, and call
' project functions by name through Functions.Execute. Several form-load handlers set date
' controls and then call PerformClick on a button, so the loading itself runs in that button's
' handler. Vars("窗口传递参数文本") is shared state: AFBMe9TE5O9Kxdyi1 writes it and AK79JuEJVQXKYnKBx
' copies it into a control.
Option Compare Text
Imports System.Data.OleDb
Imports System.Web
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports Foxtable

Partial Public Module UserCode


    Public Sub ACLu53ONaaEqgNWvC(ByVal e As Foxtable.FormEventArgs)
        ' The two arrays are parallel, so index i pairs a column name with its caption; both hold
        ' twelve entries, and adding a column means adding to both at the same position.
        Dim tableColumnNames() As String = {"requirement", "createTime", "status", "software", "module", "remark", "solveTime", "createStaffName", "solveStaffName", "findStaffName", "reason", "result"}
        Dim tableColumnCaptions() As String = {"bug描述", "发现日期", "状态", "涉及项目", "涉及模块", "其他备注", "解决日期", "产生人员", "解决人员", "发现人员", "产生原因", "造成影响"}
        For i As Integer = 0 To tableColumnNames.Length - 1
            Tables(e.Form.Name & "_Table2").Cols(tableColumnNames(i)).Caption = tableColumnCaptions(i)
        Next
        ' BuildHeader runs after all captions are set so the header is rebuilt from them.
        Tables(e.Form.Name & "_Table2").DataTable.BuildHeader()

        ' The load filter is applied before Load, so only matching rows are fetched; the sort then
        ' orders the loaded rows newest first.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "id >47"
        Tables(e.Form.Name & "_Table2").DataTable.Load()
        Tables(e.Form.Name & "_Table2").Sort = "createTime desc"

        Tables(e.Form.Name & "_Table2").AutoSizeRows(2)


    End Sub


    '保密费用申领表
    Public Sub A8hyh2qPBBvjO9frD(ByVal e As Foxtable.ControlEventArgs)
        ' Clearing Filter shows all loaded rows again before the newest-first sort by submission
        ' time.
        Tables(e.Form.Name & "_Table1").Filter = ""
        Tables(e.Form.Name & "_Table1").Sort = "提交时间 desc"

    End Sub

    '添加自己的工作台
    Public Sub AcXDmF652SDTh6yTk(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("添加到我的工作台", e.Form.Controls("_Identify").value)
    End Sub

    Public Sub AiVfI1hWcvCa0QZXk(ByVal e As Foxtable.FormEventArgs)
        ' The same caption function runs on all three of the form's tables.
        Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")
        Functions.Execute("表头中文化函数", e.Form.Name + "_Table2")
        Functions.Execute("表头中文化函数", e.Form.Name + "_Table3")

        Dim Tb As Foxtable.Table = Tables(e.Form.Name + "_Table3")

        Dim Dic As New System.Collections.Specialized.ListDictionary

        Dic.Add("single", "单代表模型")
        Dic.Add("multi", "当前多代表模型")
        Dic.Add("history_multi", "历史多代表模型")

        ' The DataMap shows the stored code, such as "multi", as the mapped text in the grid.
        Tb.Cols("representative_type").DataMap = Dic
        ' Registers a named row style that rows can use by the name 特殊模式.
        Tb.DataTable.AddUserStyle("特殊模式", Color.Orange, Color.Black)

    End Sub

    Public Sub ANpBIlzB2ByytnWVQ(ByVal e As Foxtable.ControlEventArgs)
        Dim Dlg As New System.Windows.Forms.SaveFileDialog
        Dlg.Filter = "Excel文件|*.xls"
        ' If the dialog is cancelled nothing is exported; otherwise the table is saved with row
        ' numbers, cell styles and only visible content, then opened with the file's associated
        ' program.
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Flg As New Foxtable.SaveExcelFlags
            Flg.RowNumber = True
            Flg.CellStyle = True
            Flg.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(Dlg.FileName, "Sheet1", Flg)
            Dim Process As New Foxtable.Process
            Process.File = Dlg.FileName
            Process.Start()
        End If
    End Sub


    '安排计划，更新日期
    Public Sub AEl5XGmBzL0QLNDRL(ByVal e As Foxtable.FormEventArgs)
        ' Sets the start date to ten days before today, time dropped, then clicks button1 so its
        ' handler queries with that date.
        e.Form.Controls("startDate").value = (Now.AddDays(-10)).Date()
        e.Form.Controls("button1").performClick()


    End Sub

    '工资模块回到退回状态
    Public Sub AxEJqBYAcyKhJgLIJ(ByVal e As Foxtable.ControlEventArgs)

        ' The current state is copied into the return-state column before it is overwritten, so
        ' reversing these two lines would lose it; the table must have a current row.
        Tables("G劳资模块_销售离职流程表_Table2").Current("流程退回状态") = Tables("G劳资模块_销售离职流程表_Table2").Current("当前状态")
        Tables("G劳资模块_销售离职流程表_Table2").Current("当前状态") = "2协调主管"
        e.Form.Close()

    End Sub


    Public Sub Ayqp9BNXieIa8b4Q5(ByVal e As Foxtable.ControlEventArgs)
        Dim Dlg As New System.Windows.Forms.SaveFileDialog
        Dlg.Filter = "Excel文件|*.xls"
        ' Same export as the other handlers: cancel does nothing, otherwise the saved file is
        ' opened.
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Flg As New Foxtable.SaveExcelFlags
            Flg.RowNumber = True
            Flg.CellStyle = True
            Flg.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(Dlg.FileName, "Sheet1", Flg)
            Dim Process As New Foxtable.Process
            Process.File = Dlg.FileName
            Process.Start()
        End If
    End Sub

    Public Sub AFBMe9TE5O9Kxdyi1(ByVal e As Foxtable.ControlEventArgs)
        ' The value set here is what AK79JuEJVQXKYnKBx copies into its form's control, so it must
        ' be set before the form is opened.
        Vars("窗口传递参数文本") = "新增"
        Functions.Execute("打开窗口通用方法", "固定资产管理_报废单", 1)

    End Sub


    '清空勾选
    Public Sub A20ZbTk3tnzOnsKxj(ByVal e As Foxtable.ControlEventArgs)
        Dim Tb As Foxtable.Table
        Tb = Tables(e.Form.Name + "_Table1")

        Dim Row As Foxtable.Row
        ' Clears the check mark on every row in Tb.Rows.
        For Each Row In Tb.Rows
            Row.Checked = False
        Next

    End Sub

    '//格式化表头
    Public Sub AUjESECzPl7bi2saP(ByVal e As Foxtable.ControlEventArgs)
        ' Runs only when both year and month are filled; both values must convert to Integer.
        If e.Form.Controls("belongedYear").Value <> "" And e.Form.Controls("belongedMonth").Value <> "" Then
            Dim Year As Integer = e.Form.Controls("belongedYear").Value
            Dim Month As Integer = e.Form.Controls("belongedMonth").Value
            ' DaysInMonth gives the number of day columns to caption, for example 29 for February
            ' of a leap year.
            Dim days As Integer = DateTime.DaysInMonth(Year, Month)
            Dim Headers As String = "staffId|70|staffName|70|belongedYear|70|belongedMonth|70|"
            With Tables(e.Form.Name & "_Table1")
                For i As Integer = 1 To days
                    ' Each day column add_i gets an "MM-dd" caption, so February's add_29 shows
                    ' "02-29"; Headers gains "add_i|50|" for the width call below.
                    .Cols("add_" & i).Caption = New DateTime(Year, Month, i).ToString("MM-dd")
                    Headers &= "add_" & i & "|50|"
                Next

                .Cols("staffId").Caption = "工号"
                .Cols("staffName").Caption = "姓名"
                .Cols("belongedYear").Caption = "年份"
                .Cols("belongedMonth").Caption = "月份"

                .DataTable.BuildHeader()
                .SetColVisibleWidth(Headers)
                ' Freezes the first four columns, the staff and period columns listed first in
                ' Headers.
                .Cols.Frozen = 4
            End With
        End If
    End Sub

    '//月度增员
    Public Sub ATfoxW7t8e0frk0Rm(ByVal e As Foxtable.ControlEventArgs)
        ' Clearing the text before swapping the list stops a value from the other list staying
        ' selected; decrease types go with tab 1 and increase types with tab 0.
        If e.Sender.Checked Then
            e.Form.Controls("changeType").text = ""
            e.Form.Controls("changeType").comboList = "离职减员|转移减员|其他减员"
            e.Form.Controls("TabControl1").SelectedIndex = 1
        Else
            e.Form.Controls("changeType").text = ""
            e.Form.Controls("changeType").comboList = "新增员|转移增员"
            e.Form.Controls("TabControl1").SelectedIndex = 0
        End If
    End Sub

    '删除月度增员数据
    Public Sub ANpf3imGlmk7JKbF4(ByVal e As Foxtable.ControlEventArgs)
        ' Deletes only when there is a current row and saves at once so the deletion is written
        ' back.
        If Tables(e.Form.Name & "_table1").Current IsNot Nothing Then
            Tables(e.Form.Name & "_table1").Current.Delete()
            Tables(e.Form.Name & "_table1").Save()
        Else
            MessageBox.Show("没有可供删除的数据行!")
        End If

    End Sub

    Public Sub AH6XGx6H5LzntAeOf(ByVal e As Foxtable.ControlEventArgs)
        Dim Dlg As New System.Windows.Forms.SaveFileDialog
        Dlg.Filter = "Excel文件|*.xls"
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Flg As New Foxtable.SaveExcelFlags
            Flg.RowNumber = True
            Flg.CellStyle = True
            Flg.VisibleOnly = True
            ' The sheet name is built from the year and month controls, such as "上海考勤表" followed
            ' by the year, "年", the month and "月".
            Tables(e.Form.Name & "_Table2").SaveExcel(Dlg.FileName, "上海考勤表" & e.Form.Controls("年").value & "年" & e.Form.Controls("月份").value & "月", Flg)
            Dim Process As New Foxtable.Process
            Process.File = Dlg.FileName
            Process.Start()
        End If
    End Sub

    '//去往部门管理
    Public Sub A0err58xrnpcf6tlk(ByVal e As Foxtable.ControlEventArgs)
        ' The form opens only when the ZMQX function returns true for this permission name;
        ' otherwise a message is shown.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            Functions.Execute("打开窗口通用方法", "薪资模块_工资部门管理", 2)
        Else
            MsgBox("你没有权限")
        End If
    End Sub

    '省市搜索
    Public Sub A4devT4Qnco5aI5Py(ByVal e As Foxtable.ControlEventArgs)
        Dim Text As String = e.Sender.text

        Dim Str As String = ""
        For Each S As String In {"province", "storageName", "city", "fullname"}
            ' Single quotes in the typed text are doubled so they stay inside the filter literal,
            ' for example O'Neil becomes O''Neil.
            Str &= " or " & S & " like '%" & Replace(Text, "'", "''") & "%'"
        Next
        ' The string starts with " or "; Trim removes the space, then the leading "o" and "r",
        ' leaving " province like ..." with the conditions joined by or.
        Str = Str.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = Str

    End Sub

    Public Sub AK79JuEJVQXKYnKBx(ByVal e As Foxtable.FormEventArgs)
        '判断是否从定义窗口传递过来
        If Forms("固定资产管理_固定资产定义").Opened Then

        Else
            MsgBox("系统错误")
            e.Form.Close()
            Exit Sub
        End If
        e.Form.Controls("窗口传递参数文本").text = Vars("窗口传递参数文本")
    End Sub


    Public Sub Aic01WsMzzauaCGlt(ByVal e As Foxtable.ControlEventArgs)
        Dim Dlg As New System.Windows.Forms.SaveFileDialog
        Dlg.Filter = "Excel文件|*.xls"
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Flg As New Foxtable.SaveExcelFlags
            Flg.RowNumber = True
            Flg.CellStyle = True
            Flg.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(Dlg.FileName, "Sheet1", Flg)
            Dim Process As New Foxtable.Process
            Process.File = Dlg.FileName
            Process.Start()
        End If
    End Sub

    Public Sub A99y3eBATUWVC8XcD(ByVal e As Foxtable.ControlEventArgs)
        Dim Dlg As New System.Windows.Forms.SaveFileDialog
        Dlg.Filter = "Excel文件|*.xls"
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Flg As New Foxtable.SaveExcelFlags
            Flg.RowNumber = True
            Flg.CellStyle = True
            Flg.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(Dlg.FileName, "Sheet1", Flg)
            Dim Process As New Foxtable.Process
            Process.File = Dlg.FileName
            Process.Start()
        End If
    End Sub

    Public Sub A0JlUEAJFT99KpJOd(ByVal e As Foxtable.ControlEventArgs)
        Dim Dlg As New System.Windows.Forms.SaveFileDialog
        Dlg.Filter = "Excel文件|*.xls"
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Flg As New Foxtable.SaveExcelFlags
            Flg.RowNumber = True
            Flg.CellStyle = True
            Flg.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(Dlg.FileName, "Sheet1", Flg)
            Dim Process As New Foxtable.Process
            Process.File = Dlg.FileName
            Process.Start()
        End If
    End Sub

    Public Sub Az4YGAEuwRuJWAoU5(ByVal e As Foxtable.ControlEventArgs)
        ' Opens the disposal list form.
        Forms("固定资产管理_处置单列表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub A01kxzNI0peXgpenw(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub A70DbJdcXezCQUQ84(ByVal e As Foxtable.ControlEventArgs)
        ' Shows the tooltip for 1500 milliseconds.
        e.Sender.ShowToolTip("该数据自动汇总下表的总计数", 1500)
    End Sub

    Public Sub A75Bu6v0Qbvro2XVD(ByVal e As Foxtable.ControlEventArgs)
        ' Loads only active sales staff whose 是否启用 is false or empty, with the highest employee
        ' numbers first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "雇佣状态='在职' and 职员身份='销售' and ( 是否启用= 'false' or 是否启用 is null)"
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 desc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub ApZwI1ARe1wIqEiaQ(ByVal e As Foxtable.FormEventArgs)
        ' Start is three months back and end is one month back; AddMonths handles the year change,
        ' so in January the start is the previous October and the end the previous December.
        e.Form.Controls("sY").Value = (Now.AddMonths(-3)).Year
        e.Form.Controls("sM").Value = (Now.AddMonths(-3)).Month

        e.Form.Controls("eY").Value = (Now.AddMonths(-1)).Year
        e.Form.Controls("eM").Value = (Now.AddMonths(-1)).Month

        ' Clicking Button1 runs its query with the range just set.
        e.Form.Controls("Button1").PerformClick()

    End Sub

    Public Sub AFwOuCAgSAgljkYI8(ByVal e As Foxtable.ControlEventArgs)
        Dim Text As String = e.Sender.text

        Dim Str As String = ""
        For Each S As String In {"sAssetName", "sAssetNum", "sDeviceNum", "newDeviceNum", "sStyle", "sFirstDutyName", "sStyleRemarks"}
            Str &= " or " & S & " like '%" & Replace(Text, "'", "''") & "%'"
        Next
        ' Same trimming as the province search: the leading " or " is stripped so the filter
        ' begins with the first condition.
        Str = Str.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = Str
    End Sub

    Public Sub AcBbC9JKDLzeBbuYh(ByVal e As Foxtable.ControlEventArgs)
        ' Runs the filter button's handler, so filtering logic lives in one place.
        e.Form.Controls("筛选").PerformClick()
    End Sub

    Public Sub AzxFZB2EH0XtXk6P6(ByVal e As Foxtable.ControlEventArgs)

        ' Unloads the export form's table if it exists before showing the form.
        If DataTables.Contains("代表管理_导出评估_Table1") Then
            DataTables.Unload("代表管理_导出评估_Table1")
        End If

        Forms("代表管理_导出评估").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub ADyAknJrB54jEIorb(ByVal e As Foxtable.FormEventArgs)

        Dim currentDate As Date = Date.Today
        Dim year As Integer = currentDate.AddMonths(-1).Year
        Dim month As Integer = currentDate.Month

        Dim title As String
        ' Months 2 to 7 give 春招; any other month, such as 8 or 1, gives 秋招.
        If month >= 2 And month <= 7 Then
            title = "春招"
        Else
            title = "秋招"
        End If

        '设置行颜色

        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已安排好", Color.SpringGreen, Color.Black)
        ' Registers named row styles; rows pick one by name to get the colour.
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已提交总结", Color.Orange, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已退回", Color.Red, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("普通", Color.White, Color.Black)

        '过滤出未提交的
        Tables(e.Form.Name & "_Table1").Filter = "当前状态 is null or 当前状态 <>  '已提交' "
        '排序按时间排序
        Tables(e.Form.Name & "_Table1").Sort = "安排日期 desc"

    End Sub

    Public Sub AVgHKQtou8dnR4hqR(ByVal e As Foxtable.ControlEventArgs)
        Dim Dlg As New System.Windows.Forms.SaveFileDialog
        Dlg.Filter = "Excel文件|*.xls"
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Flg As New Foxtable.SaveExcelFlags
            Flg.RowNumber = True
            Flg.CellStyle = True
            Flg.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(Dlg.FileName, "Sheet1", Flg)
            Dim Process As New Foxtable.Process
            Process.File = Dlg.FileName
            Process.Start()

        End If
    End Sub

    Public Sub Aw7ZPqQJPweWbqxJU(ByVal e As Foxtable.ControlEventArgs)
        ' Saves the current plan row first, then reloads the detail table, then closes the form.
        Tables("销售模块_周计划表").Current.Save()
        Tables("销售模块_周计划明细表").DataTable.Load()
        e.Form.Close()
    End Sub

    Public Sub AlJUWClByBl3kdgxe(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_岗前人员_考勤信息_录入考勤").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub A69u3mThc13qqoNys(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_二号单额度管理").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AAxJhIMTqZx3LKWDF(ByVal e As Foxtable.ControlEventArgs)
        '过滤出代表
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 职位 like '%代表%' and 雇佣状态='在职' and 职员身份='销售' "
        '加载数据
        Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub

    Public Sub AsH3hQpU5iNggJrVT(ByVal e As Foxtable.ControlEventArgs)
        Dim currentYear As Integer = Now.Year
        Dim str = ""
        ' Each year from the current one down to 2023 is added after a bar, so the list starts
        ' with a bar; two years past 2023 gives three entries, and before 2023 the list is empty.
        For i As Integer = Now.Year To 2023 Step -1
            str &= "|" & i
        Next
        e.Sender.ComboList = str
    End Sub
End Module
