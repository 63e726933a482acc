' Event handlers for Foxtable forms and controls: they fill combo lists, check permissions, open
' forms, set up table headers and styles, filter or reload data, page through results and save
' rows. Most reach their grid as Tables(form name & "_Table1"), so each form must hold a table
' named that way. Values go to other forms through global Vars set just before Show or Open.
' Several handlers only set inputs and then click another button on the same form (Button1, 归零),
' which does the actual loading. Option Compare Text makes string comparisons such as the
' button-text checks below case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Command
Imports System.Web
Imports System.Web.HttpUtility
Imports PDFView
Imports System.Net.Mail
Imports C1.C1Excel
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Web.UI
Imports Microsoft.Office.Interop.Excel
Imports Foxtable.Onlinedata
Imports C1.C1Zip
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports C1.C1Report


Partial Public Module UserCode


    Public Sub Ay09CS5De9hwrgAuR(e As Foxtable.ControlEventArgs)
        ' The combo list comes from a shared function given a field name and a category; its
        ' result is assigned as the list string.
        e.Sender.ComboList = Functions.Execute("查询公共列表数据值", "status", "officeProblem")
    End Sub

    Public Sub AWkJjCEf8FQ4G7DNZ(e As Foxtable.ControlEventArgs)
        e.Sender.OpenDropDown()
    End Sub

    Public Sub AtHqxanMUWsX2EsVU(e As Foxtable.ControlEventArgs)
        ' The four permission results are combined with Or, so holding any one of the four roles
        ' is enough; without any, a message is shown and nothing opens.
        If Not CBool(Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_协调主管") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_营销中心")) Then
            MsgBox("你没有权限")
            Return
        End If
        ' The window opens only when the repeat-click guard returns false, so a quick second click
        ' does nothing.
        If Not CBool(Functions.Execute("ZM禁止连击")) Then
            Functions.Execute("打开窗口通用方法", "销售模块_畅皓进销存", 1)
        End If
    End Sub

    Public Sub AXo8i8F4B39U2qRmY(e As Foxtable.ControlEventArgs)
        Forms("市场推广会议模块_新增会议").Show()
    End Sub

    Public Sub Agx7kFt8pH20Rdamk(e As Foxtable.TreeViewEventArgs)
        ' The selected tree node's Name becomes the department code of the current employee row.
        ' This needs both a current row and a selected node.
        Tables("基础档案_员工").Current("部门代码") = e.Form.Controls("TreeView1").Selectednode.name
        e.Form.Close()
    End Sub

    Public Sub AoT2anfx1EYU5Z7bx(e As Foxtable.ControlEventArgs)
        Forms("医易网_客服_新增").Show()
    End Sub

    Public Sub AkIifaL9IqYZhEJ3l(e As Foxtable.ControlEventArgs)
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2018)
    End Sub

    Public Sub AWAH0imHDAgAg0VYV(e As Foxtable.ControlEventArgs)
        ' A value of 1 acts as a one-shot trigger: the setup runs, and the value is reset to 0 at
        ' the end so it does not run again until set back to 1.
        If e.Sender.value = 1 Then
            Dim codes As Dictionary(Of String, String)
            Dim header As String = e.Form.Controls("header").text
            Tables(e.Form.Name & "_Table1").SetColVisibleWidth(header)
            Tables(e.Form.Name & "_Table1").DataTable.DataCols("inCreateTime").SetDateTimeFormat(DateTimeFormatEnum.DateTime)
            Tables(e.Form.Name & "_Table1").DataTable.DataCols("outCreateTime").SetDateTimeFormat(DateTimeFormatEnum.DateTime)
            e.Form.Controls("表单日期").value = e.Form.Controls("日期").value
            codes = New Dictionary(Of String, String)
            ' Stored status codes "0" and "2" show as their text. Any other code in inStatus shows
            ' as stored.
            codes.Add("0", "正常")
            codes.Add("2", "迟到")
            Tables(e.Form.Name & "_Table1").Cols("inStatus").CodeDictionary = codes
            ' fields and captions are parallel arrays paired by index, so both must keep the same
            ' length and order.
            Dim fields() As String = {"dateStr", "inStatus", "inCreateTime", "outCreateTime", "inAddress", "inRemark", "outRemark", "outAddress", "outStatus"}
            Dim captions() As String = {"日期", "签到_状态", "签到_时间", "签退_时间", "签到_距离", "签到_备注", "签退_备注", "签退_距离", "签退_状态"}
            For i As Integer = 0 To fields.Length - 1
                Tables(e.Form.Name & "_Table1").Cols(fields(i)).Caption = captions(i)
            Next
            ' BuildHeader runs after the captions are set, so captions split by "_", such as 签到_状态
            ' and 签到_时间, form a shared top header.
            Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
            e.Sender.value = 0
        End If
    End Sub

    Public Sub AuJ4tsniOCgR2oru6(e As Foxtable.ControlEventArgs)
        Dim page As Integer = e.Form.Controls("num").Value
        ' A page value of 3 becomes 2 and Button1 reloads that page. At page 1 or below, a message
        ' is shown and nothing reloads.
        If page > 1 Then
            page = page - 1
        Else
            MessageBox.Show("已经是第一页了，无法向前翻页！")
            Return
        End If
        e.Form.Controls("num").Value = page
        e.Form.Controls("Button1").PerformClick()
    End Sub

    Public Sub A9kzKrnnCpBjcUFyt(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub A7RX1DCMlEeRLTJVS(e As Foxtable.ControlEventArgs)
        If Tables("销售模块_新增计划_Table2").Current Is Nothing Then Exit Sub
        Tables("销售模块_新增计划_Table2").Current.Delete()
    End Sub

    Public Sub AliAcGH28Q73CqaYC(e As Foxtable.FormEventArgs)
        ' The date range is set to today before Button1 is clicked, so the first load shows
        ' today's records. The styles added below are only registered here.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        e.Form.Controls("st").Value = Now
        e.Form.Controls("et").Value = Now
        e.Form.Controls("Button1").PerformClick()
        Tables(e.Form.Name & "_Table1").AllowEdit = True
        Tables(e.Form.Name & "_Table1").DefaultRowHeight = 24
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("未锁定", Color.LightGray, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已锁定", Color.Lime, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("疑难", Color.Red, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("签收", Color.Lime, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("在途", Color.SkyBlue, Color.Black)
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("签回", Color.Orange, Color.Black)
        ' The first four columns stay fixed while scrolling sideways.
        Tables(e.Form.Name & "_Table1").Cols.Frozen = 4
    End Sub

    Public Sub AwHJcilj4XLGXm6Vu(e As Foxtable.ControlEventArgs)
        ' Editing needs the permission and a current row, and each case gets its own message.
        If Functions.Execute("ZMQX", "常用工具_基础档案_快递管理_商务编辑") Then
            If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
                MessageBox.Show("当前没有数据,无法编辑!")
            Else
                Forms("基础工具快递编辑商务收件人").Open()
            End If
        Else
            MessageBox.Show("您没有编辑的权限,如需要请联系管理员开通!")
        End If
    End Sub

    Public Sub AclrT8kKEwf1vjHex(e As Foxtable.ControlEventArgs)
        ' Loading with this filter replaces whatever the table held with only departed staff,
        ' ordered by hire date, oldest first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 劳资雇佣状态  = '离职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AEU353dtEnlCOfqi4(e As Foxtable.ControlEventArgs)
        ' Reject discards unsaved edits to the current hospital row before the window closes.
        Tables("基础档案_终端医院").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub AUbDklyWrCDgCUsmR(e As Foxtable.ControlEventArgs)
        Forms("市场管理_直管干部统计报表").Show()
    End Sub

    Public Sub A7QaXrV496xopz6wZ(e As Foxtable.ControlEventArgs)
        Forms("行政模块_协作系统开通_开通通知").Open()
    End Sub

    Public Sub AGynyfk2meTC7icVn(e As Foxtable.FormEventArgs)
        Tables(e.Form.Name & "_Table1").Cols("withholdingType").Caption = "其他代扣类型"
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
    End Sub

    Public Sub A0z3oyhkV2tCqUbKT(e As Foxtable.ControlEventArgs)
        ' The two pipe lists pair by position: 员工编号 fills 交接人工号, 员工姓名 fills 交接人, and 公司电话 fills
        ' 交接人电话. The query form reads these Vars, so they must be set before it opens.
        Vars("通用模块_传递窗口名称") = "销售模块_调岗申请_编辑"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|公司电话"
        Vars("通用模块_传递控件接收字段") = "交接人工号|交接人|交接人电话"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub Abwv7MLahFXM9YmIq(e As Foxtable.ControlEventArgs)
        For Each r As Row In Tables(e.Form.Name & "_Table1")
            ' Replace makes one pass, so three spaces become two and four spaces become two. Runs
            ' longer than two spaces are only shortened, not reduced to one.
            r("专利号授权公告号与授权公告日") = r("专利号授权公告号与授权公告日").replace("  ", " ")
            r("专利号授权公告号与授权公告日") = r("专利号授权公告号与授权公告日").trim
        Next
    End Sub

    Public Sub ArEQwm78opy64Ak8A(e As Foxtable.ControlEventArgs)
        ' An empty LoadFilter loads every row of the table before the negative-stock check.
        DataTables("商务模块_商业公司进出存").LoadFilter = ""
        DataTables("商务模块_商业公司进出存").Load()
        ' This first filter only selects which units to collect. The IN filter below replaces it
        ' when any unit went negative.
        Tables("商务模块_流向管理_商业公司历史进出存_Table1").Filter = " 库存1号<0 or 库存2号<0 or 库存3号<0 or 库存4号<0 or 库存5号<0"
        ' units starts as Nothing, which VB treats as equal to "", so the first row takes the
        ' first branch and gets no leading comma.
        Dim units As String
        For Each r As Row In Tables("商务模块_流向管理_商业公司历史进出存_Table1").Rows
            If units = "" Then
                units = "'" & r("购货单位") & "'"
            Else
                units = units & "," & "'" & r("购货单位") & "'"
            End If
        Next
        ' Two units A and B give "('A','B')", so every history row of any unit that ever went
        ' negative is shown, not just the negative rows. A unit appears once per negative row,
        ' which the IN list tolerates. With no negative rows the first filter is kept.
        If units <> "" Then
            units = "(" & units & ")"
            Tables("商务模块_流向管理_商业公司历史进出存_Table1").Filter = " 购货单位  in  " & units & ""
        End If
        ' Rows are grouped by purchasing unit, then ordered by year and month.
        Tables("商务模块_流向管理_商业公司历史进出存_Table1").Sort = "购货单位,年,月 asc"
    End Sub

    Public Sub Azy5ACEKddVdDxeJu(e As Foxtable.ControlEventArgs)
        Forms("行政模块_档案管理_增加三类").Open()
    End Sub

    Public Sub A0A6OGdLI1vvTsgyP(e As Foxtable.ControlEventArgs)
        e.Form.Controls("归零").performClick()
    End Sub

    Public Sub AxSCPuA7JXiQ0KlEj(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AmLAlTITEjwbZdkJf(e As Foxtable.ControlEventArgs)
        If e.Form.Controls("TextBox1").text = "" Then
            ' A blank filter clears filtering, so every loaded row shows.
            Tables(e.Form.Name & "_Table1").Filter = "  "
        Else
            ' Single quotes are doubled so a quote typed by the user cannot end the string
            ' literal. The text is matched as a substring in any of four columns.
            Dim txt As String = e.Form.Controls("TextBox1").text.Replace("'", "''")
            Tables(e.Form.Name & "_Table1").Filter = " 办事处编号  like '%" & txt & "%' or 省份  like '%" & txt & "%'  or 城市  like '%" & txt & "%' or 协调人员  like '%" & txt & "%'   "
        End If
    End Sub

    Public Sub A8TukflVnUtywk2Kt(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub A7xIPTLQ1eBQd6N3w(e As Foxtable.ControlEventArgs)
        ' The list is built from the province values of the rows already loaded in this form's
        ' table.
        e.Sender.ComboList = Tables(e.Form.Name & "_Table1").DataTable.GetComboListString("province", "", "")
    End Sub

    Public Sub AuHmcWwG29ROcVABZ(e As Foxtable.ControlEventArgs)
        ' The button text names the view a click will load, and after loading it changes to the
        ' next one: 显示所有, then 显示待处理, then 显示处理中, then back to 显示所有. Any other text does nothing.
        If e.Sender.text = "显示所有" Then
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "class = '需求' "
            Tables(e.Form.Name & "_Table1").DataTable.Load()
            e.Sender.text = "显示待处理"
            Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
            Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
        ElseIf e.Sender.text = "显示待处理" Then
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "class = '需求' and status = '待处理' "
            Tables(e.Form.Name & "_Table1").DataTable.Load()
            e.Sender.text = "显示处理中"
            Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
            Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
        ElseIf e.Sender.text = "显示处理中" Then
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "class = '需求' and status = '处理中' "
            Tables(e.Form.Name & "_Table1").DataTable.Load()
            e.Sender.text = "显示所有"
            Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
            Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
        End If
    End Sub

    Public Sub Ad17uuJHejXeDwnF5(e As Foxtable.ControlEventArgs)
        Dim id As Integer
        Dim deviceNum As String = e.Form.Controls("newDeviceNum").text
        ' Once a new device number is present it cannot be generated again. Otherwise the record
        ' id goes to the creation form through Vars.
        If deviceNum <> "" Then
            MsgBox("已生成编号,无法修改")
            Return
        End If
        id = e.Form.Controls("id").value
        Vars("窗口传递参数数字") = id
        Forms("固定资产管理_创建新设备编号").Show()
    End Sub

    Public Sub Ag24QudYsYq37QZ1U(e As Foxtable.ControlEventArgs)
        Dim count As Integer
        Dim ids As String
        Dim idList As List(Of String)
        ' Checked rows with ids 5 and 9 give the text "5,9" and the count 2. Both go to the weight
        ' form through Vars.
        Dim checkedRows As List(Of Row) = Tables(e.Form.Name & "_Table1").GetCheckedRows()
        count = checkedRows.Count
        If count = 0 Then
            MessageBox.Show("请先选择需要批量修改权重的数据！")
        Else
            idList = New List(Of String)
            For Each r As Row In checkedRows
                idList.Add(r("id"))
            Next
            ids = String.Join(",", idList.ToArray())
            Vars("窗口传递参数文本") = ids
            Vars("窗口传递参数数字") = count
            Forms("考勤抽查_修改权重").Show()
        End If
    End Sub

    Public Sub AQkKWwV99sq4UTTfE(e As Foxtable.FormEventArgs)
        Functions.Execute("连接用友数据库")
    End Sub

    Public Sub AitKHjukiGPSI7PpZ(e As Foxtable.ControlEventArgs)
        ' The current flow row is saved before closing, so a current row must exist.
        Tables("商务模块_终端流向").Current.Save()
        e.Form.Close()
    End Sub

    Public Sub ArZnmNOiqUexUYZXg(e As Foxtable.ControlEventArgs)
        Forms("考勤管理_销售").Show()
    End Sub

    Public Sub AOCHKiHv8BIIJRIcO(e As Foxtable.ControlEventArgs)
        ' Nothing happens when there is no current row or it is already last; Position is
        ' zero-based, so with 5 rows position 4 is last. Otherwise Current.Move is given Position
        ' + 1 and the current row is saved.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing OrElse Tables(e.Form.Name & "_Table1").Position >= Tables(e.Form.Name & "_Table1").Rows.Count - 1 Then Exit Sub
        Tables(e.Form.Name & "_Table1").Current.Move(Tables(e.Form.Name & "_Table1").Position + 1)
        Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub
End Module
