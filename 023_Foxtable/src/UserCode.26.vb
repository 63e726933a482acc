' Event handlers for Foxtable forms and buttons, each taking the form or control event arguments
' and reaching its grid through the form name plus a suffix such as "_Table1". Many handlers
' follow the same steps: set a load filter or row filter, reload the table, then set captions,
' styles, merges or widths. Some handlers only forward to another button with PerformClick, so
' that button's logic runs from one place. Values pass between forms through the shared Vars
' collection and through named Functions. Option Compare Text makes string comparisons such as the
' status and checkResult checks ignore case.
Option Compare Text

Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Reflection
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing
Imports CnWinForms.DSL
Imports CnWinForms
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Diagnostics
Imports FastReport
Imports FastReport.Data
Imports FastReport.Data.JsonConnection
Imports FastReport.Engine
Imports System.ServiceModel.Description
Imports C1.C1Excel
Imports System.Net.Mail
Imports System.Math
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq.JObject
Imports C1.C1Pdf
Imports C1.C1Preview
Imports System.Runtime.InteropServices.Marshal
Imports Foxtable


Partial Public Module UserCode

    Public Sub AhmzNRQelHE0sTrMb(e As FormEventArgs)
        Dim dayCount As Integer
        Dim colWidths As String
        Dim curMonth As Integer
        Dim t As Foxtable.Table
        Dim curYear As Integer
        ' Both control pairs ("年"/"月份" and "y"/"m") start at the current year and month.
        e.Form.Controls("年").value = Year(Now)
        e.Form.Controls("月份").value = Month(Now)
        e.Form.Controls("y").value = Year(Now)
        e.Form.Controls("m").value = Month(Now)
        curYear = Now.Year
        curMonth = Now.Month
        t = Tables(e.Form.Name & "_Table2")
        ' The load filter is applied before Load, so only matching rows come in, and the day
        ' columns exist in the grid before they are captioned and formatted.
        t.DataTable.LoadFilter = "a.id is null"
        t.DataTable.Load()
        dayCount = DateTime.DaysInMonth(curYear, curMonth)
        ' All 31 day pairs are captioned and set to time display whatever the month, so the table
        ' looks the same every month; the month length only matters for the width string below.
        For i As Integer = 1 To 31
            t.Cols("day" & i & "A").Caption = "日期_" & i & "_A"
            t.Cols("day" & i & "B").Caption = "日期_" & i & "_B"
            t.DataTable.DataCols("day" & i & "A").SetDateTimeFormat(DateTimeFormatEnum.Time)
            t.DataTable.DataCols("day" & i & "B").SetDateTimeFormat(DateTimeFormatEnum.Time)
        Next
        t.Cols("staffId").Caption = "员工编号"
        t.Cols("staffName").Caption = "员工姓名"
        t.Cols("departmentId").Caption = "部门"
        t.Cols("cardNum").Caption = "员工卡编号"
        t.Cols("belongedYear").Caption = "年"
        t.Cols("belongedMonth").Caption = "月"
        t.Cols("checkDays").Caption = "打卡天数"
        t.Cols("checkDaysStandard").Caption = "标准打卡天数"
        t.DataTable.BuildHeader()
        ' Only columns named in this width string are sized; day columns are added only up to
        ' dayCount, e.g. a 30-day month leaves day31A and day31B out.
        colWidths = "staffId|70|部门分组|70|staffName|70|checkDays|40|checkDaysStandard|40|cardNum|70|belongedYear|70|belongedMonth|70|"
        For j As Integer = 1 To dayCount
            colWidths = colWidths & "day" & j & "A|40|day" & j & "B|40|"
        Next
        t.SetColVisibleWidth(colWidths)
        t.DataTable.AddUserStyle("迟到", Color.Red, Color.White)
        t.DataTable.AddUserStyle("加班", Color.Yellow, Color.Black)
        t.DataTable.AddUserStyle("早退", Color.Black, Color.White)
        t.DataTable.AddUserStyle("淡黑背景", Color.Gainsboro, Color.Black)
        t.DataTable.AddUserStyle("白色背景", Color.White, Color.Black)
        t.DataTable.AddUserStyle("周末", Color.PaleGreen, Color.Black)
        ' Freezing three columns keeps those leading columns in view while scrolling across the
        ' day columns.
        t.Cols.Frozen = 3
    End Sub

    Public Sub AQdoKUT7YkQJdmiuM(e As Foxtable.ControlEventArgs)
        ' Returns at once when this function reports true, so no permission check or form opening
        ' follows.
        If Functions.Execute("ZM禁止连击") Then Return
        ' Either permission opens the configuration form; Or (not OrElse) runs both checks every
        ' time.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤专员") Or Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤架构管理") Then
            Forms("考勤管理_非销考勤上级配置").Show()
        Else
            MsgBox("你没有权限")
        End If
    End Sub

    Public Sub Aoeh5Q3VUj5q1OlOF(e As Foxtable.ControlEventArgs)
        ' Nothing for a Static DateTime is DateTime.MinValue, so the first click always passes the
        ' 2-second check.
        Static lastClick As DateTime = Nothing
        Dim elapsed As TimeSpan = Now - lastClick
        ' The timestamp is updated before the check, so even an ignored click resets the 2-second
        ' window.
        lastClick = Now
        If elapsed.TotalMilliseconds < 2000 Then Return
        If Forms("V招聘模块_简历查看new").Opened Then
            MsgBox("详情页面已打开,请先关闭详情页面后再处理")
        Else
            Forms("V招聘模块_简历查看new").Show()
        End If
    End Sub

    Public Sub A8u1hpOlo3WwrAqma(e As FormEventArgs)
        Dim t As Foxtable.Table
        ' The headers are translated first, then button2 is clicked, and only then is the 停用 user
        ' style registered on the grid.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        e.Form.Controls("button2").performClick()
        t = Tables(e.Form.Name & "_Table1")
        t.DataTable.AddUserStyle("停用", Color.Red, Color.White)
    End Sub

    Public Sub Aez0hKPUL8QWl3Sn1(e As Foxtable.ControlEventArgs)
        e.Form.Controls("归零").performClick()
    End Sub

    ''' <summary>
    ''' Exports only visible columns with row numbers and cell styles to the chosen .xls file, then
    ''' opens that file with Process.
    ''' </summary>
    Public Sub A2slW2Yi2RiUUM7MR(e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", flags)
            Dim proc As New Foxtable.Process
            proc.File = dlg.FileName
            proc.Start()
        End If
    End Sub

    Public Sub Ai6JavpbnkV2NP84W(e As Foxtable.ControlEventArgs)
        ' Single quotes in the typed text are doubled so they stay inside the Like literal, e.g.
        ' O'Neil becomes O''Neil.
        Tables("招聘培训_用人申请总览_table1").Filter = "  申请人  Like '%" & Microsoft.VisualBasic.Strings.Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'   "
    End Sub

    Public Sub A7oJVBgWkESBY4XkZ(e As Foxtable.ControlEventArgs)
        ' Reloads only employed sales staff, ordered by entry date with the earliest first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 劳资雇佣状态  = '在职' and 职员身份='销售' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub A0uQJX80QcPx4lUBM(e As FormEventArgs)
        ' Shows the caller's name, which the opening form leaves in Vars before this form loads.
        e.Form.Controls("来源窗口").text = Vars("窗口传递参数文本")
    End Sub

    ''' <summary>
    ''' Builds a print preview of three columns from 基础档案_权限目录; row 0 holds the column names and
    ''' grid row r goes to print row r + 1.
    ''' </summary>
    Public Sub AxFtRpp5BJ8FSmS3C(e As Foxtable.ControlEventArgs)
        Dim cols As String()
        Dim doc As New PrintDoc
        Dim rt As New RenderTable
        Dim t As Foxtable.Table = Tables("基础档案_权限目录")
        cols = New String() {"分组", "模块", "权限"}
        rt.Width = "Auto"
        rt.SplitHorzBehavior = SplitBehaviorEnum.SplitIfNeeded
        rt.Style.Font = t.Font
        For c As Integer = 0 To cols.Length - 1
            rt.Cells(0, c).Text = cols(c)
            rt.Cells(0, c).Style.TextAlignHorz = AlignHorzEnum.Center
            ' Column widths and alignment come from the grid's own columns; numeric and date
            ' columns are right-aligned.
            rt.Cols(c).Width = t.Cols(cols(c)).PrintWidth
            If t.Cols(cols(c)).IsNumeric OrElse t.Cols(cols(c)).IsDate Then
                rt.Cols(c).Style.TextAlignHorz = AlignHorzEnum.Right
            End If
            For r As Integer = 0 To t.Rows.Count - 1
                rt.Cells(r + 1, c).Text = t.Rows(r)(cols(c))
            Next
        Next
        rt.Style.GridLines.All = New LineDef(Color.Gray)
        rt.CellStyle.Spacing.All = 0.5
        rt.Rows(0).Style.TextAlignHorz = AlignHorzEnum.Center
        ' Marks row 0 as a header row so it repeats on every printed page.
        rt.RowGroups(0, 1).Header = TableHeaderEnum.All
        doc.Body.Children.Add(rt)
        doc.Preview()
    End Sub

    Public Sub Aia4yCLFDVPaVeAVP(e As Foxtable.ControlEventArgs)
        ' The three Vars are set before Open so they are in place when the lookup form opens; the
        ' two pipe-separated field lists each hold two names.
        Vars("通用模块_传递窗口名称") = "商务模块_畅点领料_编辑领料"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "负责人工号|负责人"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub As422e3l90mWFqjVe(e As Foxtable.ControlEventArgs)
        Dim txt As String = e.Sender.text
        Dim filter As String = Nothing
        Dim fields As String() = New String() {"userName", "userMobile"}
        For Each fld As String In fields
            ' Each field adds " or field like '%text%'", so the string starts with a spare " or ".
            filter = filter & " or " & fld & " like '%" & Microsoft.VisualBasic.Strings.Replace(txt, "'", "''") & "%'"
        Next
        ' Trace for text "ab": " or userName like '%ab%' or userMobile like '%ab%'" becomes "or
        ' userName…" after Trim, "r userName…" after Trim("o"c), then " userName like '%ab%' or
        ' userMobile like '%ab%'" after Trim("r"c); the trailing quote stops any trimming at the
        ' end.
        filter = filter.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub Az2roT5JRgS9nT6q7(e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Loads only rows whose beDel flag is 0.
        t.DataTable.LoadFilter = "beDel = 0 "
        t.DataTable.Load()
    End Sub

    Public Sub AKKLym3jA2UfBaaKv(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AmS4bEMuEqrATO25O(e As Foxtable.ControlEventArgs)
        e.Form.Controls("归零").performClick()
    End Sub

    Public Sub ACRBFYgcvBWOrSumH(e As Foxtable.ControlEventArgs)
        Dim ctl As Foxtable.WinForm.Control = e.Sender
        If TypeOf ctl Is Foxtable.WinForm.Button Then
            Static lastClick As DateTime = Nothing
            Dim elapsed As TimeSpan = Now - lastClick
            lastClick = Now
            If elapsed.TotalMilliseconds < 1000 Then
            End If
        End If
    End Sub

    Public Sub ABpM2UAfkKUMM3aS5(e As Foxtable.ControlEventArgs)
        e.Form.Controls("归零").performClick()
    End Sub

    Public Sub AdpiwYTXk7Qhl5wkK(e As Foxtable.ControlEventArgs)
        ' AddNew makes the new row current, so the two assignments below fill that new row before
        ' the registration form opens.
        Tables("行政模块_档案管理_Table6").AddNew()
        Tables("行政模块_档案管理_Table6").Current("操作方式") = "扫描"
        Tables("行政模块_档案管理_Table6").Current("状态") = "已结"
        Forms("行政模块_档案管理_操作登记").Open()
    End Sub

    Public Sub A91SS9iLQPI82huNd(e As FormEventArgs)
        ' The table is loaded only if it isn't already, then all its rows are cleared so the form
        ' starts with none.
        If Not DataTables.Contains("医生") Then
            DataTables.Load("医生")
        End If
        DataTables("医生").DataRows.Clear(True)
    End Sub

    Public Sub AJKhbOnpA8NMDv74A(e As Foxtable.ControlEventArgs)
        ' The current state is copied into 流程退回状态 before it is overwritten; reversing these two
        ' lines would lose the previous state.
        Tables("G劳资模块_销售离职流程表_Table2").Current("流程退回状态") = Tables("G劳资模块_销售离职流程表_Table2").Current("当前状态")
        Tables("G劳资模块_销售离职流程表_Table2").Current("当前状态") = "14薪资专员"
        e.Form.Close()
    End Sub

    Public Sub AFujcwf8eCdbHUuSp(e As FormEventArgs)
        ' The caller's current row is required, so without the 固定资产管理 form open this form closes
        ' itself.
        If Not Forms("固定资产管理").Opened Then
            MsgBox("参数错误")
            e.Form.Close()
            Return
        End If
        Dim r As Foxtable.Row
        Dim t As Foxtable.Table = Tables("固定资产管理_Table1")
        r = t.Current
        e.Form.Text = r("sAssetName") & "出厂编号变更"
        ' The old and new number fields both start with the current value, so an edit can be
        ' compared with the original.
        e.Form.Controls("sProductNumOld").text = r("sProductNum")
        e.Form.Controls("sProductNum").text = r("sProductNum")
    End Sub

    Public Sub AqRNL75RaVDEJpoWK(e As Foxtable.ControlEventArgs)
        ' Looks up the operation record only when a value is entered.
        If e.Sender.Value <> "" Then
            e.Form.Controls("operateRecord").text = Functions.Execute("查询记录", e.Sender.Value)
        End If
    End Sub

    Public Sub AQrWkJAD9yLmcLHai(e As Foxtable.ControlEventArgs)
        ' When the selection form is closed, its helper table is unloaded if it is present.
        If Not Forms("通用模块_人员选择_单文本").Opened Then
            If DataTables.Contains("通用模块_人员选择_单文本_Table1") Then
                DataTables.Unload("通用模块_人员选择_单文本_Table1")
            End If
        End If
    End Sub

    Public Sub AwgwbIiFbJ51UW7KS(e As Foxtable.ControlEventArgs)
        Forms("薪资模块_导入第三方社保").Show()
    End Sub

    Public Sub A9U5m0B6ND4bCaHPo(e As Foxtable.ControlEventArgs)
        e.Form.Controls("筛选").PerformClick()
    End Sub

    Public Sub AksPjZ8Ip028FwefV(e As Foxtable.ControlEventArgs)
        MsgBox("暂时关闭")
    End Sub

    Public Sub AW3Li5OFuIudb2ZLH(e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.DataTable
        Dim rentMonth, rentYear As Integer
        Dim sql As String
        ' Going back 15 days picks the rent month: before the 16th it is usually last month, e.g.
        ' January 10 gives December of the year before.
        rentYear = Now.AddDays(-15).Year
        rentMonth = Now.AddDays(-15).Month
        ' Lists offices whose 租赁状态 is 正常 and that have no 已确认 rent row for that year and month.
        sql = "select 办事处名称,_Identify from 销售协调_办事处 where 租赁状态 = '正常' and _Identify not in (select DISTINCT dormId from lyg_sales_dormPerson_rent where rentYear = " & rentYear & " And rentMonth = " & rentMonth & " And status1 = '已确认')"
        dt = Functions.Execute("SQLExecuteReaderTrue", sql)
        If dt.DataRows.Count = 0 Then
            MsgBox(rentYear & "年" & rentMonth & "月的所有办事处均已确认")
        Else
            ' The unconfirmed office names are joined into one list for the message.
            MsgBox(rentYear & "年" & rentMonth & "月以下办事处未确认:" & dt.GetComboListString("办事处名称", "", ""))
        End If
    End Sub

    Public Sub AJq1yNJvIwBMg0I7n(e As Foxtable.ControlEventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", flags)
            Dim proc As New Foxtable.Process
            proc.File = dlg.FileName
            proc.Start()
        End If
    End Sub

    Public Sub AZ7hBYHpHQacVlBx6(e As Foxtable.ControlEventArgs)
        Dim status As String = e.Form.Controls("status").text
        ' Only a 进行中 record can be changed; any other status stops before any row is touched.
        If status <> "进行中" Then
            MsgBox("当前状态不支持修改")
            Return
        End If
        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        For Each r As Foxtable.Row In t.Rows
            ' Only blank results are filled with 正常, and each row is saved on its own, so rows
            ' already set are left unchanged.
            If r("checkResult") = "" Then
                r("checkResult") = "正常"
                r.Save()
            End If
        Next
    End Sub

    Public Sub AP8Be51KOnx1IPVlQ(e As FormEventArgs)
        Dim t As Foxtable.Table
        ' Both values come from the same shifted date, so January gives December of the year
        ' before.
        e.Form.Controls("y").Value = Now.AddMonths(-1).Year
        e.Form.Controls("m").Value = Now.AddMonths(-1).Month
        t = Tables(e.Form.Name & "_Table1")
        With t
            ' Free merge joins equal adjacent cells in each listed column, so the order-level
            ' fields of one order show once across its drug rows.
            .MergeMode = MergeModeEnum.Free
            .MergeCols.Clear()
            .MergeCols.Add("订单号")
            .MergeCols.Add("患者编号")
            .MergeCols.Add("患者姓名")
            .MergeCols.Add("医生编号")
            .MergeCols.Add("医生姓名")
            .MergeCols.Add("开药时间")
            .MergeCols.Add("订单金额")
            .MergeCols.Add("付款状态")
            .MergeCols.Add("付款时间")
            .MergeCols.Add("配送药店")
            .MergeCols.Add("订单状态")
            .MergeCols.Add("快递费用")
            .MergeCols.Add("使用积分")
            .MergeCols.Add("收货人")
            .MergeCols.Add("联系电话")
            .MergeCols.Add("详细地址")
            .MergeCols.Add("药品数量")
            .MergeCols.Add("province")
            .MergeCols.Add("hospitalName")
            .MergeCols.Add("officeName")
            .MergeCols.Add("staffId")
            .MergeCols.Add("staffName")
            ' Rows are sorted by payment time with the newest first, which keeps rows of one order
            ' next to each other for merging.
            .MergeSort = "付款时间 desc"
            .AllowMerge = True
        End With
        ' Headers are translated before 获取数据 is clicked, which then loads the data.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        e.Form.Controls("获取数据").PerformClick()
    End Sub

End Module
