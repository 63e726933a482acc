' Event handlers for a Foxtable application's forms and controls: they open other forms, fill
' combo lists, filter grid tables from typed text, save edited records and export grids to Excel.
' Several handlers pass values to the form they open through shared Vars entries such as
' "窗口传递参数文本" and "窗口传递参数数字", so each Var must be set before the matching Forms(...).Show call.
' Many handlers reach their grid as the form's name plus "_Table1" (or "_Table3", "_Table4").
' Option Compare Text makes string comparisons here case-insensitive.
Option Compare Text

Imports System.Data.Common
Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Events
Imports Foxtable.Printing
Imports Foxtable.Utilities
Imports Foxtable.WinForm
Imports Newtonsoft.Json
Imports Foxtable.Services

Partial Public Module UserCode

    '全局通用函数业务员列表combolist
    Public Sub Ab9y8PpAQotTxhLvi(e As ControlEventArgs)

        ' The control's own name is the function's argument, so each control wired to this handler
        ' gets the list that belongs to its name.
        e.Sender.combolist = Functions.Execute("查询公共列表数据值", e.Sender.name)

    End Sub

    Public Sub A0bJ2pctJduFw5zau(e As ControlEventArgs)

        ' The Static value lives across calls and starts at Date.MinValue, so the first click
        ' always goes through.
        Static t1 As New Date

        '防止快速点击生成两个窗体
        Dim s As TimeSpan = Date.Now - t1
        t1 = Date.Now
        ' t1 is updated even when a click is ignored, so clicks at 0, 600 and 1200 ms open one
        ' form: each gap is under 1000 ms.
        If s.TotalMilliseconds < 1000 Then
            Exit Sub
        End If

        Forms("仓库管理_库存管理_查询所有库存").Show(Integer.MaxValue, Integer.MaxValue)


    End Sub

    '【知识库】-----------关闭窗口
    Public Sub AEeCPdtOILOAbYxXV(e As ControlEventArgs)

        e.Form.Close()

    End Sub

    '【邮件模版】 - 邮件类型1 - 关闭
    Public Sub Agq2i0cy4OLNscCdR(e As ControlEventArgs)

        ' Clears the same "编辑器校验" flag that the recruitment save handler also resets to 0.
        Vars("编辑器校验") = 0
        Dim R As DataRow = DataTables("ZM_基础档案_邮件模版").Find("[分类] = '邮件类型1'")
        ' Reads the HTML of the first frame inside the WebBrowser's page. A template row with
        ' category 邮件类型1 must already exist, because R is not checked.
        R.Item("内容") = e.Form.controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
        R.Save()
        e.Form.close()

    End Sub

    '【明细表】- 知识库 -导出 入出库数量盘点表
    Public Sub AIp4FYNFSembuE8wI(e As ControlEventArgs)

        Dim sd As New SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        If sd.ShowDialog = DialogResult.OK Then
            ' Exports only visible rows and columns, keeping cell styles and adding row numbers.
            Dim flag As New SaveExcelFlags
            flag.RowNumber = True
            flag.CellStyle = True
            flag.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sd.FileName, "Sheet1", flag)
            Dim p As New Process
            p.File = sd.FileName
            ' Opens the saved file with the program registered for .xls.
            p.Start()
        End If

    End Sub

    Public Sub A00NHOEPJUUPacRE3(e As ControlEventArgs)

        ' When unchecked, the second-unit text and quantity are also cleared, so no stale value is
        ' left in disabled controls.
        If e.Sender.Checked = True Then
            e.Form.Controls("cInvUnit2").Enabled = True
            e.Form.Controls("cInvUnit2Num").Enabled = True
        Else
            e.Form.Controls("cInvUnit2").Enabled = False
            e.Form.Controls("cInvUnit2").text = ""
            e.Form.Controls("cInvUnit2Num").Enabled = False
            e.Form.Controls("cInvUnit2Num").value = Nothing
        End If

    End Sub
    Public Sub ARLZGHJUAlqh99Fvj(e As FormEventArgs)

        If DataTables.Contains("基础档案_员工") = False Then
            ' Setting LoadFilter and calling Load afterwards reloads the employee table with only
            ' rows whose _Identify is not null, whether or not it was loaded just before.
            DataTables.Load("基础档案_员工")
        End If
        DataTables("基础档案_员工").LoadFilter = "_Identify is not null"
        DataTables("基础档案_员工").Load()

        Dim tvw As TreeView = e.Form.Controls("TreeView1")
        Dim t1 As DataTable = DataTables("基础档案_组织架构")
        Dim rootNode As TreeNode

        ' Redraw stays off while the tree is cleared and rebuilt, and resumes only after every
        ' root is added.
        tvw.StopRedraw()
        tvw.Nodes.Clear()

        For Each R As Foxtable.DataRow In t1.Select("", "部门代码")
            ' Only two-character department codes become roots. For code "01", Substring(0, 2) is
            ' the whole code, so the node text is "01 " plus the department name.
            If R.IsNull("部门代码") = False AndAlso R.Item("部门代码").Length = 2 Then
                rootNode = tvw.Nodes.Add(R.Item("部门代码"), R.Item("部门代码").Substring(R.Item("部门代码").length - 2, 2) & " " & R.Item("部门名称"))
                ' The function gets the new root and the full org table, and adds that root's
                ' child departments.
                Functions.Execute("组织架构目录树", rootNode, t1)
            End If
        Next
        tvw.ResumeRedraw()

        ' Expects at least one root node; without any, Nodes(0) has nothing to expand.
        tvw.Nodes(0).Expand()

        Tables("基础档案_组织架构_负责人选择_table1").Filter = "雇佣状态 ='在职'"
    End Sub

    'V7880 - 招聘模块 编辑列表窗口 保存按钮
    Public Sub AxLacpm6OUckpc0fZ(e As ControlEventArgs)
        Dim cmd As New SQLCommand
        cmd.ConnectionName = "官网数据源"
        Dim t1 As DataTable
        Dim newsId As Integer = Vars("官网招聘编辑传递ID")
        Dim sColName1 As String
        ' The table name and row ID come from Vars set by the form that opened this editor.
        cmd.CommandText = "Select * from " & Vars("官网招聘编辑传递表名") & " where _Identify = " & newsId & ""

        t1 = cmd.ExecuteReader(True)
        ' CMS_NEWS stores the body text in ABOUT, and any other table stores it in 岗位介绍.
        If Vars("官网招聘编辑传递表名") = "CMS_NEWS" Then
            sColName1 = "ABOUT"
        Else
            sColName1 = "岗位介绍"
        End If
        ' Writes into the first returned row, so the query must have found the record.
        t1.datarows(0).Item(sColName1) = e.Form.Controls("TextBox1").Text

        If e.Form.Controls("启用").checked = True Then
            t1.Datarows(0).Item("启用") = True
        Else
            t1.datarows(0).Item("启用") = False
        End If
        t1.datarows(0).Item("部门") = e.Form.Controls("部门").Text
        t1.datarows(0).Item("职位") = e.Form.Controls("职位").Text
        t1.datarows(0).Item("发布时间") = e.Form.Controls("发布时间").Value

        ' Writes the changed row back through the "官网数据源" connection.
        t1.Save()
        Vars("编辑器校验") = 0
        MessageBox.Show("保存成功!")
        ' Stops the form timer before closing, so no timer tick runs after the save.
        e.Form.TimerEnabled = False
        ' Clears both passed Vars, so a later open does not reuse this record's ID and table.
        Vars("官网招聘编辑传递ID") = ""
        Vars("官网招聘编辑传递表名") = ""
        ' Reloads both recruitment lists so the saved change shows, newest first.
        Tables("官网招聘模块_Table2").DataTable.Load()
        Tables("官网招聘模块_Table2").Sort = "发布时间 desc"
        Tables("官网招聘模块_Table3").DataTable.Load()
        Tables("官网招聘模块_Table3").Sort = "发布时间 desc"
        e.Form.close()

    End Sub

    '劳资模块_绩效结算-拆分【按钮】
    Public Sub ABCtvWGkJZW021jO5(e As ControlEventArgs)

        Dim R As Row
        ' Current is Nothing when no row is selected, which the check below handles.
        R = Tables(e.Form.Name & "_Table1").Current
        If R Is Nothing Then
            MessageBox.Show("请先选中需要拆分的数据！")
            Exit Sub
        End If
        Dim res As DialogResult

        res = MessageBox.Show("是否需要拆分【" & R.Item("staffName") & "(" & R.Item("staffId") & ")" & "】【" & R.Item("hospital") & "(" & R.Item("office") & ")" & "】？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If res = DialogResult.Yes Then
            ' The split form reads the selected row's id from this Var.
            Vars("窗口传递参数数字") = R.Item("id")
            Forms("销售模块_销售提成计算_拆分计算").Show(Integer.MaxValue, Integer.MaxValue)
        End If

    End Sub

    '绩效评分模板管理-新建模板
    Public Sub A2JMe4inXotLsOHP1(e As ControlEventArgs)
        ' Tells the template form to open in new-template mode.
        Vars("窗口传递参数文本") = "新增"
        Forms("考评管理_绩效评分模板管理_新增模板").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    '【销售日常D1模块】市场安排总览 终端医院输入框
    Public Sub A6f9CGu6q6PYeg2Bz(e As ControlEventArgs)
        ' Doubling single quotes keeps typed apostrophes inside the filter's quoted literal:
        ' O'Neil becomes 'O''Neil'.
        Tables(e.Form.Name & "_Table4").Filter = " 终端医院名称 like '%" & Replace(e.Sender.text, "'", "''") & "%' "

    End Sub

    Public Sub AnqnmVy0GepsESUcd(e As ControlEventArgs)

    End Sub

    Public Sub AwzFIJlEGWAILfR3y(e As ControlEventArgs)

    End Sub

    Public Sub A3awNpdBYIvgj2ItY(e As ControlEventArgs)

        ' Reject throws away unsaved edits to the current log row before the form closes.
        If Tables("行政模块_采购管理_采购工作日志_Table1").Current IsNot Nothing Then Tables("行政模块_采购管理_采购工作日志_Table1").Current.Reject()
        e.Form.Close()

    End Sub


    Public Sub AmwUnSNBOuvb8txlZ(e As ControlEventArgs)

        Dim year As Integer
        year = Now.Year()
        Dim yearlist As String = ""
        ' Counts down from this year to 2023, each year preceded by "|". Two years after 2023 this
        ' gives "|2023+2|2023+1|2023", whose leading "|" makes an empty first item.
        For i As Integer = Now.Year() To 2023 Step -1
            yearlist &= "|" & i
        Next
        e.Sender.ComboList = yearlist

    End Sub

    Public Sub AgcB010zmWZASlHHx(e As ControlEventArgs)

        Forms("劳资模块_人员档案_基本信息审核").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub AWbIVQGwsP19Best7(e As FormEventArgs)

        ' Resets the four Vars used to pass a target form, source field, receiving field and
        ' multi-select separator.
        Vars("通用模块_传递窗口名称") = ""
        Vars("通用模块_传递数据来源字段") = ""
        Vars("通用模块_传递控件接收字段") = ""
        Vars("通用模块_传递多选分割符") = ""

    End Sub

    Public Sub AZItVEmqusttCidAw(e As ControlEventArgs)

        Tables(e.Form.Name & "_Table1").GroupSubtotal(True)

    End Sub

    Public Sub AAvS63OhJsaanmpLK(e As ControlEventArgs)

        Tables(e.Form.Name & "_Table1").Filter = "  姓名  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  or 工号  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  or 评估者  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  or 评估者编号  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'      "

    End Sub

    Public Sub AuYQ2kGH6dj0CnWPV(e As ControlEventArgs)

        Dim myTable As Table
        Dim colWidths As String
        Dim fi As Integer
        Dim fmonthdays As Integer


        ' Headers are rebuilt only when both year and month are chosen.
        If e.Form.Controls("sYear").Value <> "" And e.Form.Controls("sMonth").Value <> "" Then


            Dim myYear As Integer = e.Form.Controls("sYear").Value
            Dim myMonth As Integer = e.Form.Controls("sMonth").Value

            ' February of a leap year gives 29, so only columns day1 to day29 get captions and
            ' widths.
            fmonthdays = System.DateTime.DaysInMonth(myYear, myMonth)    ''判断天数


            myTable = Tables(e.Form.Name & "_Table3")

            '-- 固定表头 显示

            colWidths = "区域|70|员工姓名|70|工号|70|员工状态|70|直管干部|70|年份|70|月份|70|"

            ' Each day has an A column (sign-in) and a B column (sign-out), both shown as long
            ' time.
            For fi = 1 To fmonthdays '从第一天到月末
                myTable.Cols("day" & fi & "A").Caption = "日期_" & fi & "_签到"
                myTable.Cols("day" & fi & "B").Caption = "日期_" & fi & "_签退"
                myTable.DataTable.DataCols("day" & fi & "A").SetDateTimeFormat(DateTimeFormatEnum.LongTime)
                myTable.DataTable.DataCols("day" & fi & "B").SetDateTimeFormat(DateTimeFormatEnum.LongTime)
                colWidths = colWidths & "day" & fi & "A|40|day" & fi & "B|40|"
            Next

            myTable.DataTable.BuildHeader()
            ' Only columns named in colWidths are shown, so day columns past the month's end drop
            ' out of view.
            myTable.SetColVisibleWidth(colWidths)
            ' Freezes the seven fixed columns listed first in colWidths.
            myTable.Cols.Frozen = 7

        End If

    End Sub

    Public Sub A6FEpoZ4Js5negvwa(e As ControlEventArgs)
        Forms("代表管理_导入OA调休单").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub AFziw9K3C5aTY5Wu7(e As ControlEventArgs)

        Dim t1 As Table = Tables(e.Form.Name & "_Table1")

        If e.Form.Controls("角色").text = "采购" Then
            ' Packs widths, table name, form name and "Table1" with "+" separators. Non-purchasing
            ' roles get the table name with "_请购" appended.
            Vars("窗口传递参数文本") = t1.GetColVisibleWidth & "+" & t1.Name & "+" & e.Form.Name & "+Table1"

        Else
            Vars("窗口传递参数文本") = t1.GetColVisibleWidth & "+" & t1.Name & "_请购+" & e.Form.Name & "+Table1"
        End If

        ' Resets the numeric pass-through Var to 0 before the column-header form opens.
        Vars("窗口传递参数数字") = 0

        Forms("通用窗口_自定义表头_新").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub AzeBZjd3mdpOJXUH6(e As ControlEventArgs)

        Forms("销量模块_查询未报量市场").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub AMPBMGiUwhO1zLmyE(e As ControlEventArgs)
        ' The form timer fires every 10000 ms, that is every 10 seconds.
        e.Form.TimerInterval = 10000
        e.Form.TimerEnabled = True
        e.Form.Controls("textBox1").text = "开始"
    End Sub

    Public Sub ACsut2Y9tUtCQ2XVX(e As ControlEventArgs)
        Forms("V招聘模块_统计分析").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AjWit04YIexRbcrtd(e As ControlEventArgs)

        e.Form.Controls("区域").text = ""
        e.Form.Controls("经理").text = ""

    End Sub

    Public Sub A2hJM6TehtYKhXCTa(e As ControlEventArgs)

        ' Fills the list from the 省份 values of the 市场安排总览 table.
        e.Sender.ComboList = Tables("市场安排总览_Table1").DataTable.GetComboListString("省份")

    End Sub

    Public Sub AO8dMxSx3VshC0sdr(e As ControlEventArgs)
        Dim text As String = e.Sender.text
        ' The employee-name filter escapes quotes the same way as the other text filters.
        Tables(e.Form.Name & "_Table1").Filter = "员工姓名 like '%" & Replace(text, "'", "''") & "%'"

    End Sub

    Public Sub AlLDvmq7uQDaasPay(e As ControlEventArgs)

        e.Form.Controls("thisOAForm").Value = "点刺诊断试剂盒领料单"
        ' Column layout as name|width pairs for the OA requisition form view.
        Dim s As String = "staffId|100|staffName|100|createTime|100|hospitalName|200|officeName|100|product|300|total|100|reason|300|remark|300"
        e.Form.Controls("thisColShow").Value = s

    End Sub

    Public Sub A4SVd8ChvoKA9Pr6T(e As ControlEventArgs)

        Dim text As String = e.Sender.text
        text = Replace(text, "'", "''")
        ' One typed value is matched against province, city and full name at once.
        Tables(e.Form.Name & "_Table1").Filter = "province like '%" & text & "%' or city like '%" & text & "%' or fullname like '%" & text & "%'"

    End Sub

End Module
