' Event handlers for several Foxtable forms: button clicks, form loads and text-change callbacks
' that read a table's current row, filter or reload data, export grids to Excel and open other
' forms. Most handlers find their grids by the form name plus "_Table1" or "_Table2", so they work
' only on forms that own tables with those names. Values are handed to the forms being opened
' through shared Vars entries such as "窗口传递参数文本", and these are set before Show or Open is called.
' Several handlers start further work by calling PerformClick on named buttons of the same or
' another form, so those buttons must exist under exactly those names. Option Compare Text makes
' the "=" string comparisons below ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    Public Sub AhkTLLm8r2RTWHqeP(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        If t.Current Is Nothing Then
            MsgBox("未选中数据")
        Else
            ' The current row's id is joined to the "新增|" prefix, so id 42 is passed as "新增|42" to
            ' the plan edit form that opens next.
            Dim id As Integer = t.Current("id")

            Vars("窗口传递参数文本") = "新增|" & id
            Forms("设备维护_维护计划编辑").Show(Int32.MaxValue, Int32.MaxValue)
        End If



    End Sub

    Public Sub AO5D6OvTdAHySr400(ByVal e As Foxtable.ControlEventArgs)
        ' 校招方式 can be edited only for the two campus sources; for any other source, the current
        ' row's value is cleared first so a stale choice is not kept.
        If e.Form.Controls("简历来源").SelectedValue = "校园招聘" Or e.Form.Controls("简历来源").SelectedValue = "校招带回" Then
            e.Form.Controls("校招方式").enabled = True
        Else
            Tables("V招聘模块_招聘人才库").Current("校招方式") = ""
            e.Form.Controls("校招方式").enabled = False
        End If
        ' The referrer label and field are shown only when the source is 内部推荐 and are hidden again
        ' for every other value.
        If e.Form.Controls("简历来源").SelectedValue = "内部推荐" Then
            e.Form.Controls("label17").visible = True
            e.Form.Controls("内部推荐人").visible = True
        Else
            e.Form.Controls("label17").visible = False
            e.Form.Controls("内部推荐人").visible = False
        End If
    End Sub

    Public Sub AL4Q5K4xA4gffZKiA(ByVal e As Foxtable.ControlEventArgs)

        ' Only a true result from ZMQX for this permission key lets the export continue; otherwise
        ' the user is told and nothing is saved.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If


        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.Filter = "Excel文件|*.xls"
        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            ' Table2 is written to the sheet "非销售考勤表" with row numbers and cell styles;
            ' VisibleOnly leaves out hidden rows and columns.
            Tables(e.Form.Name & "_Table2").SaveExcel(saveFileDialog1.FileName, "非销售考勤表", flags)

            '打开文件
            Dim p As New Foxtable.Process
            p.File = saveFileDialog1.FileName
            ' The saved workbook is then opened with whatever program the system links to the file
            ' type.
            p.Start()
        End If
    End Sub

    Public Sub AJ2Jg5LfCLmYyQjJ1(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售协调销售考试导出").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AqA82gvYyFU1Z39eO(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' The 状态 column is added to the DataTable at run time if it is missing (a string column of
        ' length 50), so the assignment below cannot fail on an unknown column.
        If t.Cols.Contains("状态") Then
        Else
            t.DataTable.DataCols.Add("状态", GetType(String), 50)
        End If
        ' AddNew makes the new row current, and its three flag columns start at 0 with status
        ' "新增".
        t.AddNew()
        t.Current("beDel") = 0
        t.Current("beFree") = 0
        t.Current("beCoworkerGift") = 0
        t.Current("状态") = "新增"
    End Sub

    Public Sub AwUTQfyg08gItRFgo(ByVal e As Foxtable.ControlEventArgs)
        '查询权限
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_人员信息编辑") Then

            ' The employee number shown on this form is the only value passed to the salary and
            ' social insurance entry form.
            Vars("窗口传递参数文本") = e.Form.Controls("员工编号").text
            Forms("劳资模块_人员档案_薪资社保录入").Show()

            Exit Sub
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
    End Sub

    Public Sub A3LpXnqboek8ham8w(ByVal e As Foxtable.FormEventArgs)
        Dim w As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        w.OfficeToolBar = True
        w.Address = "C:\我武项目云\书生剑\Attachments\zhexiantu.htm"
    End Sub
    Public Sub A0u4cHqKioIKO1nCx(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("包装盒").text = ""

    End Sub

    Public Sub An0SWLr2Z9j5zHnu8(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("包装盒").text = ""
    End Sub

    ''' <summary>
    ''' Switching to audit mode enables save, cancel and TextBox10, then disables the mode button so
    ''' it cannot be pressed again while the mode is active.
    ''' </summary>
    Public Sub APWHAxgM5653V0fRs(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("按钮保存审核").Enabled = True
        e.Form.Controls("TextBox10").Enabled = True
        e.Form.Controls("按钮取消").Enabled = True

        e.Form.Controls("按钮审核模式").Enabled = False
    End Sub

    Public Sub Ady5uSVN50JjwQ9ci(ByVal e As Foxtable.ControlEventArgs)
        Dim Table1Row As Row
        Table1Row = Tables(e.Form.Name & "_Table1").Current
        If Table1Row Is Nothing Then
            MsgBox("未选择左侧数据")
            Exit Sub
        End If

        Dim Table1IDStr As String
        Table1IDStr = Table1Row.Item("员工编号")

        Dim Table2 As Table
        Table2 = Tables(e.Form.Name & "_Table2")

        ' FindRow returns -1 when no row matches, so any index of 0 or more means this employee is
        ' already in Table2 and no duplicate is added.
        If Table2.FindRow("员工编号 ='" & Table1IDStr & "'") >= 0 Then
            MsgBox("已选择,无需重复选择")
            Exit Sub
        End If

        Dim Table1NameStr As String
        Table1NameStr = Table1Row.Item("员工姓名")

        Dim Row2 As Row
        ' Only the number and name are copied into the new Table2 row; button4 is clicked
        ' afterwards to run that button's follow-up step.
        Row2 = Table2.AddNew()
        Row2("员工编号") = Table1IDStr
        Row2("员工姓名") = Table1NameStr

        e.Form.Controls("button4").performclick()
    End Sub

    Public Sub AMDhAAIyjdNzQ5VRe(ByVal e As Foxtable.FormEventArgs)
        Tables("内勤模块_终端客户管理_Table1").AddNew()
    End Sub

    Public Sub Axg5nR99x1OsKUyWc(ByVal e As Foxtable.ControlEventArgs)
        ' The long matching pass starts only after the user confirms through the "按钮确定" function.
        If Functions.Execute("按钮确定", "该功能将匹配下方表格中的特殊费用数据,耗时较久,是否确认继续") Then
        Else
            Return
        End If

        Dim Table1 As Table = Tables(e.Form.Name & "_Table1")
        Forms("进度条").Open(Int32.MaxValue, Int32.MaxValue)
        Dim bar As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
        ' The bar's maximum equals the row count, so one step per row fills it exactly: 200 rows
        ' take Value from 1 to 200.
        bar.Maximum = Table1.Rows.Count
        bar.Minimum = 0
        bar.Value = 0

        For Each row As Row In Table1.Rows
            bar.Value += 1
            ' The whole DataRow is handed to the matching function, and its result is stored in
            ' tsFee for that row.
            row("tsFee") = Functions.Execute("匹配与计算特殊费用", row.DataRow)
        Next
        Forms("进度条").Close()
    End Sub

    Public Sub AhuxMaxbC6hYxK0we(ByVal e As Foxtable.ControlEventArgs)
        '传参数到查找窗体  使用全自定义查询窗口的通用模块 要修改通用模块部分 通用模块_人员信息_全自定义查询
        Vars("窗口传递人员字段") = "员工编号,员工姓名"
        ' The header string holds name|width pairs, so each of the two columns is shown 100 wide.
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递人员字段条件") = " 职员身份='销售' "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        ' Source fields and receiving controls are paired by position: 员工编号 fills staffId and 员工姓名
        ' fills staffName.
        Vars("通用模块_传递控件接收字段") = "staffId|staffName"
        Forms("通用模块_人员信息_全自定义查询").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AEhU4e3FFesJFrrHx(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub AIdr1ey2XH3QUwlh5(ByVal e As Foxtable.ControlEventArgs)
        ' Adding "" turns a null hospital name into an empty string before CStr, and single quotes
        ' are doubled so a name containing ' stays inside the SQL literal.
        Dim loadfilter As String = " 终端医院名称 ='" & CStr(Tables("销售模块_客户信息_Table3").Current("终端医院名称") & "").Replace("'", "''") & "'    "

        DataTables("销售模块_客户信息_编辑客户_Table1").LoadFilter = loadfilter
        DataTables("销售模块_客户信息_编辑客户_Table1").Load()
    End Sub

    Public Sub AFUxzNaTCoQrgkqOP(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' A sender text of "1" acts as a refresh request; with no current row the flag is simply
        ' reset to "0".
        If e.Sender.text = "1" Then
            If t.Current Is Nothing Then
                e.Sender.Text = "0"
                Exit Sub
            End If

            Dim planResultId As Integer = t.Current("planResultId")
            Dim sql As String = "Select fa.id As deviceId,fa.sAssetName,fa.sAssetNum,fa.sDeviceNum,po.completeName,fa.sKeeper,fa.newDeviceNum,fa.dStartDate,fa.sStyle, " & _
          "  kr.id As planResultId,kr.planId,kr.keepPlan,kr.KeepFreq,kr.keepStaffId,kr.keepStaffName,kr.planDate,kr.remarks,kr.status,kr.keepFreqIcon, " & _
          " kr.finishDate,kr.finishStaffId,kr.finishStaffName,kr.createTime,kr.updateTime,kr.updateStaffName,kr.finishRemarks,fa.sStyleRemarks,fa.sFirstDutyStaffId,fa.sFirstDutyName  from lyg_fa_cards_keep_result kr left join  lyg_fa_cards fa on fa.id = kr.deviceId  left join lyg_fa_cards_position po on fa.sSiteId = po.id WHERE kr.id = "

            sql &= planResultId
            ' Only the first row of the query result is used; it is looked up by the plan result
            ' id taken from the current row.
            Dim r As Foxtable.DataRow = Functions.Execute("SQLExecuteReader", sql).DataRows(0)

            ' Every column of the grid is copied by name from the query result, so each grid
            ' column needs a result column of the same name or alias.
            For Each col As Col In t.Cols
                t.Current(col.Name) = r(col.Name)
            Next
            ' Setting the text back to 0 re-arms the flag, so the next change to "1" refreshes
            ' again.
            e.Sender.text = 0
        End If

    End Sub

    Public Sub Ajk0ky1G7k5gZCyzG(ByVal e As Foxtable.ControlEventArgs)
        '设备类型
        e.Sender.ComboList = Functions.Execute("查询公共列表数据值", "deviceType", "fa_cards")
    End Sub

    Public Sub AJMz0XGr58OltJAHu(ByVal e As Foxtable.ControlEventArgs)

        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.Filter = "Excel文件|*.xls"
        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(saveFileDialog1.FileName, "Sheet1", flags)

            '打开文件
            Dim p As New Foxtable.Process
            p.File = saveFileDialog1.FileName
            p.Start()
        End If
    End Sub

    Public Sub ANYeiUigPCWziLakz(ByVal e As Foxtable.ControlEventArgs)
        ' Quotes in the typed text are doubled before it is placed inside the like pattern, which
        ' matches the text anywhere in 简拼.
        Dim yys As String = Replace(e.Form.Controls("TextBox1").text, "'", "''")
        Tables("招聘培训_简历库_岗位选择_Table1").Filter = "简拼 like '%" & yys & "%'"
    End Sub

    Public Sub AcNYJ9w7azgu8doOW(ByVal e As Foxtable.ControlEventArgs)
        '双击添加到待入职
        Dim ids As Integer = e.Form.Controls("_Identify").value
        Functions.Execute("添加到待入职", ids)
    End Sub

    Public Sub A7NQcaWlaWVmjrgNV(ByVal e As Foxtable.ControlEventArgs)
        ' Reject discards the unsaved edits on the hospital table's current row before the form
        ' closes.
        Tables("基础档案_终端医院").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub AcfUoiIXA3nJ371Sp(ByVal e As Foxtable.FormEventArgs)
        ' Each of the two forms is refreshed through its own button only when it is already open.
        If Forms("劳资模块_人员档案_编辑员工").Opened = True Then
            Forms("劳资模块_人员档案_编辑员工").Controls("刷新家庭成员").performclick()
        End If

        If Forms("劳资模块_人员档案_员工家属档案").Opened = True Then
            Forms("劳资模块_人员档案_员工家属档案").Controls("Button4").performclick()
        End If
    End Sub

    Public Sub AaT09VPpXDZ1qHn0o(ByVal e As Foxtable.ControlEventArgs)
        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.Filter = "Excel文件|*.xls"
        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table2").SaveExcel(saveFileDialog1.FileName, "Sheet1", flags)

            '打开文件
            Dim p As New Foxtable.Process
            p.File = saveFileDialog1.FileName
            p.Start()
        End If
    End Sub

    Public Sub A39V7MYrtco1XtK1b(ByVal e As Foxtable.ControlEventArgs)
        ' Year and month are taken from the date for the current salary period; month 3 gives
        ' belongedMonth = 3, so the filter compares against '3', not '03'.
        Dim yearMonth As Date = Functions.Execute("返回当前薪资年月")

        Dim belongedYear, belongedMonth As Integer
        belongedYear = yearMonth.Year
        belongedMonth = yearMonth.Month

        Dim v_t1 As Foxtable.Table
        v_t1 = Tables(e.Form.Name & "_Table1")
        ' The "a." prefix assumes the table's load query gives the salary table the alias a.
        v_t1.DataTable.LoadFilter = "a.belongedYear = '" & belongedYear & "' and a.belongedMonth = '" & belongedMonth & "'"
        v_t1.DataTable.Load()
    End Sub

    Public Sub AHEN9akMzxj6d82So(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        Dim btn As Foxtable.WinForm.Button = e.Form.Controls("button2")
        ' Clicking button2 runs that button's handler before the two user styles are added to the
        ' table.
        btn.PerformClick()

        Dim v_t As Table
        v_t = Tables(e.Form.Name & "_Table1")

        v_t.DataTable.AddUserStyle("红底白字", System.Drawing.Color.Red, System.Drawing.Color.White)
        v_t.DataTable.AddUserStyle("灰底黑字", System.Drawing.Color.LightGray, System.Drawing.Color.Black)
    End Sub

    Public Sub AUUF7aEbxTGEkG285(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("label2").text = e.Sender.text
    End Sub

    Public Sub A8NatyeWacxAb7kuG(ByVal e As Foxtable.ControlEventArgs)
        ' DoEvents lets the UI process pending messages before button13 is clicked.
        System.Windows.Forms.Application.DoEvents()
        e.Form.Controls("button13").performclick()
    End Sub

    Public Sub AreeA8fUqit0Oj3f6(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            ' The value passed is the name of the mail template the editor opens with.
            Vars("窗口传递参数文本") = "销售已通知预上岗邮件模板"
            Forms("通用邮件模板新").Show(Int32.MaxValue, Int32.MaxValue)

        Else
            MessageBox.Show("您没有权限")

        End If
    End Sub

    Public Sub AHNPejDEHraD5UCZQ(ByVal e As Foxtable.ControlEventArgs)
        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.Filter = "Excel文件|*.xls"
        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(saveFileDialog1.FileName, "Sheet1", flags)

            '打开文件
            Dim p As New Foxtable.Process
            p.File = saveFileDialog1.FileName
            p.Start()
        End If
    End Sub

    Public Sub AqMP21IiVOtjx1BaJ(ByVal e As Foxtable.ControlEventArgs)

        Dim yys As String = e.Sender.text

        Dim cols As String() = {"fullname", "code"}
        Dim col As String

        Dim filter As String
        For Each col In cols
            ' Each column adds its own " or col like ..." clause; for the text ab the loop builds
            ' " or fullname like '%ab%' or code like '%ab%'".
            filter = filter & " or " & col & " like '%" & yys.Replace("'", "''") & "%'"
        Next
        ' Trim removes the leading space, then Trim("o") and Trim("r") strip the leading "or",
        ' leaving "fullname like '%ab%' or code like '%ab%'"; the trailing quote keeps the end
        ' unchanged.
        filter = filter.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub A4dTO8Sc0BiQJJ8lA(ByVal e As Foxtable.ControlEventArgs)
        '输入回调后根据员工编号或者员工姓名模糊查询
        Tables(e.Form.Name & "_Table1").Filter = "员工编号 like '%" & CStr(e.Sender.Text).Replace("'", "''") & "%' or 员工姓名 like '%" & CStr(e.Sender.Text).Replace("'", "''") & "%'  "
        ' The same text filters Table2 through its own staffId and staffName columns, so both
        ' grids narrow together.
        Tables(e.Form.Name & "_Table2").Filter = "staffId like '%" & CStr(e.Sender.Text).Replace("'", "''") & "%' or staffName like '%" & CStr(e.Sender.Text).Replace("'", "''") & "%'  "
    End Sub
End Module
