' Event handlers for Foxtable forms and their controls. They filter grids by keyword, export grids
' to Excel, merge Excel files into an import table, delete assignment rows through SQL, and open
' other forms. Most handlers find their grid as the form name plus "_Table1", "_Table2" and so on,
' so those table names must stay in step with the form names. Forms pass values to each other
' through the shared Vars store, and those values must be set before the target form is opened or
' shown.
Option Compare Text
Imports Foxtable
Imports System.IO
Imports System.Math
Imports Foxtable.XLS
Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Public Module UserCode

    Public Sub Am2GU8TdZU9L4euhz(ByVal e As Foxtable.ControlEventArgs)
        ' The title changes only when the sender's value is "编辑"; any other value leaves the title
        ' as it is.
        If e.Sender.Value = "编辑" Then
            e.Form.Text = "编辑模板"
        End If
    End Sub

    '姓名选定值后，保存文本到隐藏字段中。
    Public Sub A3hezfNUjf9cAJNdG(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("姓名text").text = e.Sender.text
    End Sub

    Public Sub AVDXQCdedHMGnREGs(ByVal e As Foxtable.ControlEventArgs)
        ' Both fields must be filled. CDate throws if the start text is not a date, and AddMonths
        ' throws if the trial period text is not numeric.
        If e.Form.Controls("合同开始日期").text <> "" And e.Form.Controls("试用期限").text <> "" Then

            Dim d = CDate(e.Form.Controls("合同开始日期").text)
            ' AddMonths clamps to the month's end, so a start on the 31st plus one month gives the
            ' last day of a shorter following month.
            e.Form.Controls("试用到期日期").Text = d.AddMonths(e.Form.Controls("试用期限").text)
        End If

    End Sub

    Public Sub AI6gXhJROXnz2o90x(ByVal e As Foxtable.FormEventArgs)
        ' The grid is set up first so that the header function and the button caption below act on
        ' a ready table.
        Tables(e.Form.Name & "_Table1").AllowEdit = True
        Tables(e.Form.Name & "_Table1").DefaultRowHeight = 24
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        ' The caption joins the y, quarter and drugType values with the 年 and 市场盘点数据 text into one
        ' label.
        e.Form.Controls("Button1").Text = "生成" & e.Form.Controls("y").Value & "年" & e.Form.Controls("quarter").Value & e.Form.Controls("drugType").Value & "市场盘点数据"

    End Sub

    Public Sub AMTX235MVNKZsQgGL(ByVal e As Foxtable.ControlEventArgs)
        ' The region list is rebuilt from rows matching the currently chosen province each time
        ' this fires, so it follows province changes.
        e.Sender.ComboList = Tables("市场安排总览_Table1").DataTable.GetComboListString("区域", "省份 = '" & e.Form.Controls("省份").text & "'")
    End Sub

    Public Sub AVVDGa9mS6F2k5FN3(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AdURzB8hGG6kifDKY(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub Adty5eOU36qOpFlTf(ByVal e As Foxtable.ControlMouseEventArgs)
        ' An empty context menu and disabled shortcuts together stop the control's built-in
        ' right-click and keyboard cut, copy and paste.
        e.Sender.Basecontrol.ContextMenu = New ContextMenu()
        e.Sender.BaseControl.ShortcutsEnabled = False

    End Sub

    Public Sub ALgdA5vySqnRAozVy(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_随机抽查").Open()

    End Sub

    Public Sub AL1M2345OG0s7TR7I(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' The 精武门名称 column only exists after difference detection has run; without it the user is
        ' prompted and the filter is left untouched.
        If t.Cols.Contains("精武门名称") Then
        Else
            MsgBox("请先进行差异检测")
            Exit Sub
        End If
        t.Filter = "名称差异 <> ''"

    End Sub

    Public Sub AyKQigB71Wj81zSKn(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("TextBox1").text = "" Then
            ' An empty keyword sets a blank filter instead of a keyword filter.
            Tables(e.Form.Name & "_Table1").Filter = "  "
        Else
            Dim kw As String = EscapeLikeFilterText(e.Form.Controls("TextBox1").text)
            ' The escaped keyword is matched as a substring in any of eight columns, joined with
            ' OR.
            Tables(e.Form.Name & "_Table1").Filter = "  通讯电话  like " & "'%" & kw & "%'" & " or  公司电话  like " & "'%" & kw & "%'" & " or  城市  like " & "'%" & kw & "%'" & " or 省份  like " & "'%" & kw & "%'" & " or  员工编号  like " & "'%" & kw & "%'" & " or 员工姓名  like " & "'%" & kw & "%'" & " or 公司邮箱 like " & "'%" & kw & "%'" & "  or 协调人员 like " & "'%" & kw & "%'" & "   "
        End If

    End Sub

    Public Sub A0f1wFyQ2XH6Zny9o(ByVal e As Foxtable.ControlEventArgs)

        Dim t As Table = Tables("OA系统导出数据表")

        ' HF and HF_text are paired by index: HF names the source columns and HF_text gives the
        ' Excel headers. Both arrays must keep the same length and order.
        Dim HF() As String = {"UUID", "部门", "副组长", "组长", "主管", "经理", "副经理", "总监", "协调代表", "销售组长", "区域经理", "销售经理", "销售总监", "副总经理", "协调专员"}
        Dim HF_text() As String = {"UUID(请勿修改)", "部门", "副组长", "组长", "主管", "经理", "副经理", "总监", "协调代表", "销售组长", "区域经理", "销售经理", "销售总监", "副总经理", "协调专员"}

        Dim Book1 As New Foxtable.XLS.Book
        Dim Sheet As Foxtable.XLS.Sheet = Book1.Sheets(0)

        Dim n As Integer
        For n = 0 To HF.Length - 1
            Sheet(0, n).Value = HF_text(n)
        Next

        Dim i, j As Integer
        For i = 0 To t.Rows.Count - 1
            For j = 0 To HF.Length - 1
                ' Data row i goes to sheet row i + 1 because row 0 holds the headers.
                Sheet(i + 1, j).Value = t.Rows(i).Item(HF(j))
            Next
        Next

        Dim s As New SaveFileDialog
        s.Filter = "Excel文件|*.xls"
        If s.ShowDialog = DialogResult.OK Then
            Book1.Save(s.FileName)
            Dim p As New Foxtable.Process
            p.File = s.FileName
            p.Start()
        End If

    End Sub

    Public Sub AdpsKX1DEQd3AsVFH(ByVal e As Foxtable.ControlEventArgs)

        '创建一个保存文件对话框
        Dim s As New SaveFileDialog
        ' The default file name combines the y and m controls with the current row's name, group
        ' and location. This needs a current row in _Table1.
        Dim DH As String = e.Form.Controls("y").Value & "年" & e.Form.Controls("m").Value & "月-" & Tables(e.Form.Name & "_Table1").Current.Item("员工姓名") & "-" & Tables(e.Form.Name & "_Table1").Current.Item("部门分组") & "-" & Tables(e.Form.Name & "_Table1").Current.Item("归属地") & "-考勤明细.xls"
        s.Filter = "Excel文件|*.xls"
        s.FileName = DH
        If s.ShowDialog() = DialogResult.OK Then
            '创建一个表格存放选项
            Dim op = New SaveExcelFlags
            op.RowNumber = True
            op.CellStyle = True
            op.VisibleOnly = True

            '保存表格
            Tables(e.Form.Name & "_Table2").SaveExcel(s.FileName, "当月考勤情况", op)
            Tables(e.Form.Name & "_Table3").SaveExcel(s.FileName, "打卡记录", op)
            Tables(e.Form.Name & "_Table4").SaveExcel(s.FileName, "特殊情况记录", op)

            '保存完毕后打开表格
            Dim p As New Foxtable.Process
            p.File = s.FileName
            p.Start()

        End If

    End Sub

    Public Sub ALaanRVV2xxWqqSPj(ByVal e As Foxtable.ControlEventArgs)
        ' The import table is emptied and reloaded before merging, so the selected files replace
        ' earlier imports instead of adding to them.
        DataTables("流向数据导入内部表").DeleteFor("  ")
        DataTables("流向数据导入内部表").Load()

        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        openFileDialog1.Multiselect = True

        If openFileDialog1.ShowDialog = DialogResult.OK Then

            Dim merg As Merger
            Dim path As String

            For Each path In openFileDialog1.FileNames
                merg = New Foxtable.Merger
                merg.SourcePath = path
                ' String.Contains is case-sensitive even under Option Compare Text, so the path is
                ' lower-cased before looking for ".xlsx" to pick the Excel2007 reader.
                If path.ToLower().Contains(".xlsx") Then
                    merg.Format = "Excel2007"
                Else
                    merg.Format = "Excel"
                End If
                ' Every selected workbook must contain a sheet named Sheet1.
                merg.SourceTableName = "Sheet1$"
                merg.DataTableName = "流向数据导入内部表"
                merg.Merge()
            Next
        End If
        ' Save runs even when the dialog is cancelled, which persists the deletion made at the
        ' start.
        DataTables("流向数据导入内部表").Save()
    End Sub

    Public Sub AARutiUI5vVRliBwU(ByVal e As Foxtable.ControlEventArgs)
        Dim b As String = e.Sender.text
        Dim filter As String
        Dim s() As String = {"员工编号", "员工姓名", "部门分组", "公司邮箱"}
        For Each z In s
            ' Each clause is prefixed with " or " and quotes are doubled. For example, one column
            ' gives " or 员工编号 like '%b%'".
            filter = filter & " or " & z & " like " & "'%" & Replace(b, "'", "''") & "%'"
        Next
        ' Trimming removes the leading spaces and then the leading "o" and "r", which leaves the
        ' clauses joined by OR. The trailing "'" stops the trims from touching the end.
        filter = filter.Trim().Trim("o"c).Trim("r"c)

        Tables(e.Form.Name & "_Table2").Filter = filter

    End Sub

    Public Sub A1IjK9K7MlPYeDKDi(ByVal e As Foxtable.FormEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' The button2 click runs before the header and style setup.
        e.Form.Controls("button2").performclick
        Functions.Execute("表头中文化函数", (e.Form.Name & "_Table1"))
        t.DataTable.AddUserStyle("已完成", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("有异常", Color.Orange, Color.Black)
    End Sub

    Public Sub Ac9b4sMFEf2VZ1lg9(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AjkrLwNH2pVt4G3uG(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("device_id").value = Vars.Var("窗口传递参数文本")
        e.Form.TimerEnabled = True
        ' The timer fires every 60000 ms, which is once a minute.
        e.Form.TimerInterval = 60000
        Functions.Execute("表头中文化函数", (e.Form.Name & "_Table1"), "生产_电力监控_基础数据_Table1")
        Dim t As Table = Tables(e.Form.Name & "_Table2")
        t.DataTable.AddUserStyle("启用", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("关闭", Color.Red, Color.Black)
        ' The date range defaults to the last month up to now.
        e.Form.Controls("startDate").value = Now.AddMonths(-1)
        e.Form.Controls("endDate").value = Now
    End Sub

    Public Sub AUDswIyqBZEsKw2Ph(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("刷新数据").performClick
    End Sub

    Public Sub AhE9mdKO6rCoG0tv7(ByVal e As Foxtable.ControlEventArgs)
        ' This only raises a shared flag that other handlers can read.
        Vars("编辑器校验") = 1

    End Sub

    Public Sub AEygnHNnwfWNbAHXx(ByVal e As Foxtable.ControlEventArgs)
        ' When ZM禁止连击 returns true, the click is ignored and no window opens.
        If Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If
        Functions.Execute("打开窗口通用方法", "考勤管理_非销请假管理_查看", 1)
    End Sub

    Public Sub Aq4gryNsIivRyfIcF(ByVal e As Foxtable.ControlEventArgs)
        ' Enabling the audit controls and disabling the mode button keeps audit mode from being
        ' entered twice.
        e.Form.Controls("按钮保存审核").Enabled = True
        e.Form.Controls("TextBox10").Enabled = True
        e.Form.Controls("按钮取消").Enabled = True
        e.Form.Controls("按钮审核模式").Enabled = False
    End Sub

    Public Sub AwvBUSGjSPHwe31J9(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")

        ' Rows with a null beDel do not match, because comparing null to 0 is not true in a filter
        ' expression.
        t.Filter = "(ensured = 0 or ensured is null) and beDel = 0 "

    End Sub

    Public Sub A3h290Vx1yfT6bFKq(ByVal e As Foxtable.ControlEventArgs)
        ' The value must be stored before Show so the audit form can read it when it loads.
        Vars("窗口传递参数文本") = "畅迪"
        Forms("销售模块_销量上报审核").Show()
    End Sub

    Public Sub AOiVyiV5efxTbbkO4(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AvTppKLi4LQ185APk(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AxeZCiaRJm8JkPcXY(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("导入当月社保公积金第三方服务费")
    End Sub

    Public Sub Awi0ARu2jk68RtRlw(ByVal e As Foxtable.ControlEventArgs)
        ' The three lookup settings are stored before the generic query form opens.
        Vars("通用模块_传递窗口名称") = "个人模块_年终总结表填报"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "分管副总工号|分管副总姓名"
        Forms("通用模块_人员信息_查询").Open()

    End Sub

    Public Sub AM7IlACW0YvH23mT9(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub ANn7SRXVEilIsbwsV(ByVal e As Foxtable.ControlEventArgs)
        Dim lb As Foxtable.WinForm.ListBox = e.Form.Controls("lbHK")
        ' With nothing selected, nothing is deleted.
        If lb.SelectedValue Is Nothing Then Exit Sub

        Dim str As String = lb.SelectedValue
        '查找科室编号
        Dim str2 As String = str.Split("|")(0)
        ' The department number is the text before the first "|" and then before the first ".".
        ' For example, "12.a|b" gives "12".
        Dim kid As String = str2.Split(".")(0)

        Dim uid As Integer = Tables("V招聘模块_招聘人才库").Current.Item("_Identify")
        Dim gh As Integer = Tables("V招聘模块_招聘人才库").Current.Item("工号")

        Dim SQLCmd As New SQLCommand
        SQLCmd.ConnectionName = "hrnew"

        ' Rows for that department are deleted when they match either the current candidate's work
        ' number or its identity value.
        SQLCmd.CommandText = "delete from 基础档案_销售人员分配市场表 where 科室编号 = ? and (工号 = " & gh & " or ID = " & uid & ")"
        SQLCmd.Parameters.Add("@科室编号", kid)
        SQLCmd.ExecuteNonQuery()
        ' The list item is removed after the delete without checking how many rows were affected.
        lb.Items.RemoveAt(lb.SelectedIndex)

    End Sub

    Public Sub Am1UEQKvSw4ltYQTr(ByVal e As Foxtable.ControlEventArgs)
        ' The current payroll year and month are passed separately to the import, and then
        ' Button03 is clicked to refresh.
        Dim d As Date = Functions.Execute("返回当前薪资年月")
        Functions.Execute("导入工资调整", d.Year, d.Month)
        e.Form.Controls("Button03").PerformClick()
    End Sub

    Public Sub AJugrZyHBtINomhFd(ByVal e As Foxtable.ControlEventArgs)
        ' Without the edit permission the user is told so and the form is not shown.
        If Not Functions.Execute("ZMQX", "【销售协调_人员_办事处_编辑】") Then
            MsgBox("你没有权限")
            Exit Sub
        End If
        Forms("办事处_信息编辑_移入闲置财产").Show()
    End Sub

    Public Sub AvfV2P8QTeiDmnWIu(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "医易网_导入咨询订单", 1)
    End Sub

End Module
