' Event handlers for Foxtable forms, each bound to a button click, a control edit or a form's open
' event, working through the project's Tables, Forms and Vars collections. Many handlers find
' their grid by appending "_Table1" or "_Table2" to the form's name, so a form and its grid table
' must keep matching names. Search handlers build filter expressions from typed text, doubling
' single quotes before placing it inside Like patterns. Some handlers pass values to other forms
' through Vars before showing them. Open handlers often click another button on the same form to
' reuse that button's loading logic.
Option Compare Text
Option Strict Off
Imports Foxtable
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography

'表单代码都写在这里

Partial Public Module UserCode

    ''' <summary>
    ''' 计划编辑器保存窗口，点击【保存退出】系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AJE3TG5M8hR7wLdsa(ByVal e As Foxtable.ControlEventArgs)
        ' Only the current week-plan row is saved, then the detail table is reloaded from its
        ' source before the form closes.
        Tables("销售模块_周计划表").Current.Save()
        Tables("销售模块_周计划明细表").DataTable.Load()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' 计划编辑器保存窗口，点击【取消】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AyYsj2jGPNK18sePv(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' 指派资产，在资产搜索框中输入内容，点筛选
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AnezKOFRcInrxMTex(ByVal e As Foxtable.ControlEventArgs)
        ' The typed key is trimmed, so a key of only spaces counts as empty and clears the filter.
        Dim text_key As String = e.Sender.text.trim

        Dim filter As String
        Dim filterList As List(Of String)
        ' Each column gets its own Like clause, and the clauses are joined with OR; key "ab" gives
        ' seven clauses such as "sKeeper Like '%ab%' OR sAssetName Like '%ab%' ...".
        Dim searchFields() As String = {"sKeeper", "sAssetName", "sStyle", "sDeviceNum", "sAssetNum", "newDeviceNum", "discardNum"}
        filterList = New List(Of String)()
        If text_key = "" Then
            filter = ""
        Else
            For Each field As String In searchFields
                ' Quotes are doubled so the key stays inside the string literal: O'Neil becomes
                ' 'O''Neil' within the pattern.
                filterList.Add(String.Concat(field, " Like '%", Replace(text_key, "'", "''"), "%'"))
            Next
            filter = String.Join(" OR ", filterList.ToArray())
        End If

        ' The filtered grid is the form's second table, named form name plus "_Table2"; an empty
        ' filter shows all of its rows.
        Tables(String.Concat(e.Form.Name, "_Table2")).Filter = filter

    End Sub

    ''' <summary>
    ''' 假期管理，点击【年假明细】系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub A8YdiBE4rHkHY0Bop(ByVal e As Foxtable.ControlEventArgs)
        ' The shared variable is set before Show so the annual-leave form can read "全部" while it
        ' opens.
        Vars("窗口传递参数文本") = "全部"
        Forms("假期管理_年假管理").Show()
    End Sub

    ''' <summary>
    ''' 会议费用_打印，点击【打印】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub Afu7IPR1J5Hcnbesj(ByVal e As Foxtable.ControlEventArgs)
        '打印前指定纸张大小
        e.Form.Page.Width = 233
        e.Form.Page.Height = 128
        e.Form.Page.LeftMargin = 0
        e.Form.Page.RightMargin = 0
        e.Form.Page.TopMargin = 0
        e.Form.Page.BottomMargin = 0

        ' The page size and zero margins set above must come before the print document is
        ' generated from the form, or the document uses the old page settings.
        Dim doc As PrintDoc = e.Form.GernatePrintDoc()
        doc.Print()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' 会议_历史数据字段会金额分组，点击【历史会议金额分组】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub ACkLAZ0O0GL1L0C8Y(ByVal e As Foxtable.ControlEventArgs)
        Dim tbl As Table = Tables(String.Concat(e.Form.Name, "_Table1"))
        Dim money As Integer
        Dim moneyGroups As List(Of Integer) = New List(Of Integer)()
        Dim moneyGroupStr As String
        For Each curRow As Row In tbl.Rows
            ' Assigning the Double quotient to an Integer rounds to the nearest whole number, with
            ' halves going to even: amount 12345 gives 123, 12350 gives 124 and 12250 gives 122.
            money = curRow("amount") / 100
            '自定义函数 , 取回List列表 
            moneyGroups = Functions.Execute("会议金额分组", money)
            '拼装字符
            For Each groupValue As Integer In moneyGroups
                ' Each group value is scaled back by 100 and appended after a comma; groups {1, 5}
                ' build ",100,500".
                moneyGroupStr = String.Concat(moneyGroupStr, ",", CStr(groupValue * 100))
            Next
            ' Trimming commas drops the leading one, so ",100,500" is stored as "100,500".
            curRow.Item("moneyGroup") = moneyGroupStr.Trim(","c)
            ' Each row is saved as soon as it is updated, so rows finished before an interruption
            ' keep their new group text.
            curRow.Save()
            ' The text and the list are reset so one row's groups do not carry over into the next
            ' row's string.
            moneyGroupStr = ""
            moneyGroups.Clear()
            ' Pumping window messages keeps the form responsive while the loop works through every
            ' row.
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' 加载时清空筛选条件和排序条件，点击【清除条件】系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AyOl84J4j5Dsi8dcX(ByVal e As Foxtable.ControlEventArgs)
        ' These controls are only emptied; no filter or sort is reapplied here, and every listed
        ' control name must exist on the form.
        e.Form.Controls("CheckedComboBox1").text = ""
        e.Form.Controls("TextBox1").text = ""
        e.Form.Controls("ComboBox1").text = ""
        e.Form.Controls("DateTimePicker1").text = ""
        e.Form.Controls("DateTimePicker2").text = ""
        e.Form.Controls("TextBox2").text = ""
        e.Form.Controls("TextBox3").text = ""
        e.Form.Controls("TextBox9").text = ""
        e.Form.Controls("dropbox1").text = ""
        e.Form.Controls("ComboBox6").text = ""
        e.Form.Controls("ComboBox2").text = ""
        e.Form.Controls("ComboBox7").text = ""
        e.Form.Controls("TextBox4").text = ""
        e.Form.Controls("DateTimePicker3").text = ""
        e.Form.Controls("DateTimePicker4").text = ""
        e.Form.Controls("TextBox5").text = ""
        e.Form.Controls("ComboBox3").text = ""
        e.Form.Controls("DateTimePicker5").text = ""
        e.Form.Controls("DateTimePicker6").text = ""
        e.Form.Controls("DateTimePicker7").text = ""
        e.Form.Controls("DateTimePicker8").text = ""
        e.Form.Controls("DateTimePicker9").text = ""
        e.Form.Controls("DateTimePicker10").text = ""
        e.Form.Controls("TextBox6").text = ""
        e.Form.Controls("TextBox7").text = ""
        e.Form.Controls("TextBox8").text = ""
    End Sub

    ''' <summary>
    ''' 医生招聘_筛选，在招聘搜索框中输入内容，点筛选
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub ADE78qlGVZSTNJR1I(ByVal e As Foxtable.ControlEventArgs)
        ' Unlike the asset search, the text is not trimmed; an empty key gives Like '%%' clauses,
        ' which match any row with a non-null value in one of the four columns.
        Dim text_key As String = Replace(e.Sender.text, "'", "''")
        Dim tbl As Table = Tables(String.Concat(e.Form.Name, "_Table1"))
        tbl.Filter = "学校 like '%" & text_key & "%' or 招聘负责人 like '%" & text_key & "%' or 省份 like '%" & text_key & "%' or 城市 like '%" & text_key & "%'"
    End Sub

    ''' <summary>
    ''' 弹出表单  ，点击【生成月盘点日期】系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AZjnhcbJnVFgRNEYQ(ByVal e As Foxtable.ControlEventArgs)
        Forms("系统_账号密码管理_审计盘点日志_创建盘点日志").Show()
    End Sub

    ''' <summary>
    ''' 表单_编辑器_校验，点击【取消】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub ALBlIvoHmt7HKuuGZ(ByVal e As Foxtable.ControlEventArgs)
        ' The shared flag is reset to 0 before the dialog closes, so code that reads it afterwards
        ' sees a cancelled check.
        Vars("编辑器校验") = 0
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' 内勤模块_费用计算，点击【设置折价规则】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AtKIiUFjE3CqiKVMn(ByVal e As Foxtable.ControlEventArgs)
        Forms("内勤模块_费用计算_设置库存规则").Show()
    End Sub

    ''' <summary>
    ''' 市场营销部_销售统计表_2  ，编辑【汇总增长率】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AOkCXkY5gInM9ih6I(ByVal e As Foxtable.ControlEventArgs)
        ' The zero guard avoids dividing by zero; with 今年合计 120 and 上年同期 100 the rate is 0.2, and
        ' when last year is 0 the rate box keeps its previous value.
        If e.Form.Controls("上年同期").value <> 0 Then
            e.Form.Controls("汇总增长率").value = ((e.Form.Controls("今年合计").value - e.Form.Controls("上年同期").value) / e.Form.Controls("上年同期").value)
        End If

    End Sub

    ''' <summary>
    ''' 基础档案_终端医院，点击【删除】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub A6YCb3n2HQ6Q6NICl(ByVal e As Foxtable.ControlEventArgs)
        ' Nothing happens without a current row, and the row is deleted only after the user
        ' answers Yes, then the whole table is saved to its source.
        If Tables("基础档案_终端医院").Current IsNot Nothing Then
            Dim result As DialogResult = MessageBox.Show("确认删除吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = System.Windows.Forms.DialogResult.Yes Then
                Tables("基础档案_终端医院").Current.Delete()
                Tables("基础档案_终端医院").Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' 设备管理_设备_扣电日志，确定/刷新执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AmrHohvdqLrcCSKfz(ByVal e As Foxtable.ControlEventArgs)

        ' The load filter is built from AND clauses, and the device id clause is always present.
        Dim device_id As String = e.Form.Controls("device_id").text
        Dim tb As Table = Tables(String.Concat(e.Form.Name, "_Table1"))
        Dim filters As List(Of String) = New List(Of String)
        filters.Add("device_id ='" & Replace(device_id, "'", "''") & "'")
        ' A date bound is added only when the picker holds a value later than the fixed threshold,
        ' so an empty or earlier picker leaves that end of the range open.
        If e.Form.Controls("startDate").value > New DateTime(2025, 1, 1) Then
            filters.Add("time >='" & e.Form.Controls("startDate").value & "'")
        End If
        If e.Form.Controls("endDate").value > New DateTime(2025, 1, 1) Then
            ' Adding one day and using < makes the end date inclusive: an end date picked on a
            ' given day keeps every record from that whole day.
            filters.Add("time <'" & e.Form.Controls("endDate").value.adddays(1) & "'")
        End If
        ' The load settings must be set before Load; the source returns at most 5000 rows with the
        ' highest ids.
        tb.DataTable.LoadFilter = String.Join(" AND ", filters.ToArray())
        tb.DataTable.LoadOrder = "id desc"
        tb.DataTable.LoadTop = 5000
        tb.DataTable.Load()
        ' The grid is sorted again so the rows loaded by id descending are also shown in that
        ' order.
        tb.Sort = "id desc"
        tb.DataTable.DataCols("time").SetDateTimeFormat(4)
    End Sub

    ''' <summary>
    ''' 市场部安排汇总_DA_筛选，在输入框输入内容，点筛选
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub ANQqR7fJOSAxlhwgW(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("TextBox1").text = "" Then
            ' Empty input sets a filter of only spaces instead of building the three Like clauses.
            Tables(String.Concat(e.Form.Name, "_Table1")).Filter = "  "
        Else
            ' The same quoted text is matched against province, city and coordinator, joined with
            ' OR.
            Tables(String.Concat(e.Form.Name, "_Table1")).Filter = "  省份 like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or  城市  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'    or  协调人员  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'       "
        End If
    End Sub

    ''' <summary>
    ''' 市场安排总览，编辑【区域】下拉列表执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AY89ACRzTPQaFvDwQ(ByVal e As Foxtable.ControlEventArgs)
        ' The region list is rebuilt on each edit from rows whose 省份 equals the province currently
        ' on the form, so it follows province changes.
        e.Sender.ComboList = Tables("市场安排总览_Table1").DataTable.GetComboListString("区域", "省份 = '" & Replace(e.Form.Controls("省份").Text, "'", "''") & "'", "")
    End Sub

    ''' <summary>
    ''' 代表管理，点击【导出设置】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub A6FOa4j6nE5DDHbAQ(ByVal e As Foxtable.ControlEventArgs)
        ' The form is opened and then shown as two separate calls on the same form object.
        Forms("代表管理_导出设置").Open()
        Forms("代表管理_导出设置").Show
    End Sub

    ''' <summary>
    ''' 打开窗口，点击【Open】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.FormEventArgs"/>
    Public Sub AnL23gmhktfQLUgpf(ByVal e As Foxtable.FormEventArgs)
        Dim daysBack, cout As Integer
        Dim newRow As Row
        ' Existing rows are cleared before columns are added and one row per day is appended.
        Dim tb As Table = Tables(String.Concat(e.Form.Name, "_Table1"))
        '清空不包括日志的数据
        tb.DataTable.DataRows.Clear(True)

        ' The query counts distinct nonzero user serials with records from the day's start until
        ' 9:00 at the listed gates; the *今天* placeholder is replaced with each day's date.
        Dim sql1 As String = "select count(*) from ( select DISTINCT a.user_serial from mj_jl_real a left join st_door_real b on a.Gate_bh = b.bh where a.jl_sj BETWEEN '*今天*' and '*今天* 9:00:00' and a.user_serial <> 0 and a.Gate_bh in ('2019121113400705','2019121113514431','2019121212092405','2019121212095237','2019121213090803','2019121214032646','2019121215494104','2019121217211644') group by a.user_serial) z"

        Dim cmd As New SQLCommand
        cmd.ConnectionName = "考勤机数据源新"

        ' The date and count columns are added at run time, and both are shown 80 wide.
        tb.DataTable.DataCols.Add("日期", GetType(Date))
        tb.DataTable.DataCols.Add("人数", GetType(Integer))
        tb.SetColVisibleWidth("日期|80|人数|80")

        daysBack = 0
        ' daysBack runs from 0 to 240 inclusive, so 241 rows are added, today first, and each row runs
        ' one query.
        Do While daysBack <= 240
            newRow = tb.Rows.AddNew(1)
            ' The date is turned into text in the current culture, so the second placeholder
            ' becomes that date followed by " 9:00:00".
            Dim sql As String = sql1.Replace("*今天*", CStr(Now.AddDays(-daysBack).Date))
            cmd.CommandText = sql
            ' The scalar count is converted to Integer and stored with the day it was computed
            ' for.
            cout = CInt(cmd.ExecuteScalar())
            newRow.Item("日期") = Now.AddDays(-daysBack).Date
            newRow.Item("人数") = cout
            daysBack = daysBack + 1
        Loop

    End Sub

    ''' <summary>
    ''' submit：提交倒计时，点击【提交】系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AURnveZYoSLK3Wqme(ByVal e As Foxtable.ControlEventArgs)
        ' Clicking the 筛选 button runs its own handler, so submitting reuses the same filtering
        ' code.
        e.Form.Controls("筛选").PerformClick()
    End Sub

    ''' <summary>
    ''' 用户拒签，打开时系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.FormEventArgs"/>
    Public Sub AlJIhUAVwCe2zKSJp(ByVal e As Foxtable.FormEventArgs)
        ' The id comes from the shared number variable set by the opening form; button1 is clicked
        ' to load data before the column headers are translated.
        e.Form.Controls("resumeId").value = Vars("窗口传递参数数字")
        e.Form.Controls("button1").performClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    ''' <summary>
    ''' 编辑器，点击【选择附件】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AYFS11ara6GqJDOWT(ByVal e As Foxtable.ControlEventArgs)
        Dim openfile As New OpenFileDialog
        '添加过滤
        openfile.Filter = "pdf文件|*.pdf"

        ' Cancelling the dialog leaves both the path and the change marker untouched; choosing a
        ' file sets fileChange to 1 to record that a new PDF was picked.
        If openfile.ShowDialog = DialogResult.OK Then
            e.Form.Controls("fileName").text = openfile.FileName
            e.Form.Controls("fileChange").Value = 1
        End If
    End Sub

    ''' <summary>
    ''' 实验记录本_批量修改档案室  ，打开时系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.FormEventArgs"/>
    Public Sub Ac7Ok4TzsyU8sTfJ4(ByVal e As Foxtable.FormEventArgs)
        ' The helper gets an extra table name after the form's own grid name.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1", "实验记录本_批量修改档案室_Table1")
    End Sub

    ''' <summary>
    ''' 实验记录本_批量修改档案室，点击【筛选】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AcL8F3CqKpg07blBG(ByVal e As Foxtable.ControlEventArgs)
        Dim tbl As Table = Tables(String.Concat(e.Form.Name, "_Table1"))
        ' Reloading uses whatever load settings the table already has.
        tbl.DataTable.Load()
    End Sub

    ''' <summary>
    ''' 设备维修_领用，编辑【年份】执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.ControlEventArgs"/>
    Public Sub AZJnBXAa71B2yqRgk(ByVal e As Foxtable.ControlEventArgs)
        Dim yearComboList As String
        ' Years run downward from the current year to 2023 inclusive; in 2025 the list is
        ' "|2025|2024|2023".
        For v As Integer = Now.Year To 2023 Step -1
            yearComboList &= "|" & v
        Next
        e.Sender.ComboList = yearComboList
    End Sub

    ''' <summary>
    ''' Web浏览器公告详情_公告详情表单，打开时系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.FormEventArgs"/>
    Public Sub AKXU4tdTQ67zwOp3O(ByVal e As Foxtable.FormEventArgs)
        ' The browser opens the ShowTmp.htm page under the project's Attachments folder.
        Dim url As String = ProjectPath & "Attachments/ShowTmp"
        e.Form.Controls("WebBrowser1").address = url & ".htm"
    End Sub

    ''' <summary>
    ''' WEB浏览器UEditor表单，打开时系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.FormEventArgs"/>
    Public Sub AAwDsjI2BUtlMSGLs(ByVal e As Foxtable.FormEventArgs)
        Dim browser As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        browser.Address = "http://www.webhost.example/skin/ueditor/_examples/index.html?pwd=YOUR_PASSWORD"
    End Sub

    ''' <summary>
    ''' 售前项目状态汇总表，打开时系统自动执行此函数
    ''' </summary>
    ''' <param name="e">包含事件数据的对象</param>
    '''<seealso cref="Foxtable.FormEventArgs"/>
    Public Sub AOTuRAY7YTEG6PfIg(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        ' Three named user styles with their colours are registered for the grid's rows.
        Tables(String.Concat(e.Form.Name, "_Table1")).DataTable.AddUserStyle("锁定", Color.SkyBlue, Color.Black)
        Tables(String.Concat(e.Form.Name, "_Table1")).DataTable.AddUserStyle("修改", Color.Orange, Color.Black)
        Tables(String.Concat(e.Form.Name, "_Table1")).DataTable.AddUserStyle("已完成", Color.Lime, Color.Black)
        ' The first six columns are frozen so they stay in view while scrolling sideways.
        Tables(String.Concat(e.Form.Name, "_Table1")).Cols.Frozen = 6
        ' Data is fetched by clicking 获取数据 only after the headers, styles and frozen columns are
        ' set.
        e.Form.Controls("获取数据").PerformClick()
    End Sub

End Module
