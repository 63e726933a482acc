' Event handlers for Foxtable forms. Some toggle or clear controls from another control's value.
' Others close a form, or filter a table named after the form plus "_Table1". Many first check
' access through Functions.Execute("ZMQX", key) or a similar function, then open a form. Values
' for the next form are written into the global Vars collection before that form is shown, so they
' are already set when it opens. Two handlers reach outside the form: one runs SQL queries on the
' "hrnew" connection, and one makes an HTTP GET call with a bearer-style token.
Option Compare Text
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Foxtable
Imports Foxtable.Entities
Imports System.Net
Imports System.Web
Imports System.Security.Cryptography
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports C1.C1Excel
Imports System.Drawing.Printing
Imports System.Reflection
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports System.Linq

Partial Public Module UserCode


    '{事件代码类型:控件MouseMove事件,触发控件:abnormalType,事件代码标识:A8Gpjb2w8kqOpguMt,事件代码说明:}
    Public Sub A8Gpjb2w8kqOpguMt(ByVal e As Foxtable.ControlEventArgs) '控件的MouseMove事件
        ' This runs on every mouse move over the control, so button03 and the two labels always
        ' follow its current value: any nonzero value enables the button and shows label08, and
        ' zero reverses both.
        Dim type As Integer = e.Sender.value
        If type <> 0 Then
            e.Form.Controls("button03").enabled = True
            e.Form.Controls("label08").Visible = True
            e.Form.Controls("label22").Visible = False
        Else
            e.Form.Controls("button03").enabled = False
            e.Form.Controls("label08").Visible = False
            e.Form.Controls("label22").Visible = True
        End If
    End Sub

    '{事件代码类型:控件Click事件,触发控件:button16,事件代码标识:ArBchB9nYq2OFkAXF,事件代码说明:}
    Public Sub ArBchB9nYq2OFkAXF(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        e.Form.Close()
    End Sub


    '{事件代码类型:控件Click事件,触发控件:button02,事件代码标识:Az2lDNQWCNXCpxLsf,事件代码说明:}
    Public Sub Az2lDNQWCNXCpxLsf(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        ' The current row's unsaved edits are discarded before closing, so nothing typed into this
        ' form is kept.
        Tables.Item("基础档案_终端医院").Current.Reject()
        e.Form.Close()
    End Sub

    '{事件代码类型:控件Click事件,触发控件:button2,事件代码标识:A9dB2ldDSlGV5bsYj,事件代码说明:}
    Public Sub A9dB2ldDSlGV5bsYj(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        Dim tree1 As Foxtable.WinForm.TreeView = e.Form.Controls("treeview1")
        ' Without a selected tree node, the form is not opened.
        If tree1.SelectedNode Is Nothing Then
            MsgBox("请先选择要编辑的节点")
            Exit Sub
        End If
        ' The text parameter "3" and this form's name are stored before Show, so both are already
        ' in Vars when the form opens.
        Vars("窗口传递参数文本") = "3"
        Vars("传递窗口名称") = e.Form.Name
        Forms("招聘模块_AI评估_问题整理_新增框架类型").Show()
    End Sub

    '{事件代码类型:控件Click事件,触发控件:cmdKqstgl,事件代码标识:AiA0jk7uPFH1bBBaf,事件代码说明:考勤管理-销售-导入考核工资}
    Public Sub AiA0jk7uPFH1bBBaf(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        ' Access is granted only when the permission function returns true for this key; otherwise
        ' only a message is shown.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调主管") Then
            Forms("考勤管理_销售导入考核工资").Show()
        Else
            MsgBox("你没有权限")
        End If
    End Sub

    Public Sub A8Uatk9Rh1EZpVoxW(ByVal e As Foxtable.ControlEventArgs) '控件的DoubleClick事件
        ' Both the start date and the term must be filled before an end date is computed.
        If e.Form.Controls("合同开始日期").text <> "" And e.Form.Controls("合同期限").text <> "" Then

            Dim d As Date = e.Form.Controls("合同开始日期").text
            ' The term is read as a number of months, and AddMonths clamps to the month's end. For
            ' example, the 31st of January plus a term of 1 gives the last day of February.
            e.Form.Controls("合同到期日期").Text = d.AddMonths(e.Form.Controls("合同期限").text)


        End If


    End Sub

    '{事件代码类型:控件Click事件,触发控件:button01,事件代码标识:AaluJ3dbHo4Qgv3Xs,事件代码说明:点击该按钮，主管则将此药库标记为“已选供应商”}
    Public Sub AaluJ3dbHo4Qgv3Xs(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        ' A confirmed status locks the supplier choice.
        If e.Form.Controls("status").text = "已确认" Then
            MsgBox("当前状态已确认,无法进行修改")
            Exit Sub
        End If
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("请选择选中的供应商")
            Exit Sub
        End If
        ' Only the selected supplier row is marked; other rows keep their current value.
        Tables(e.Form.Name & "_Table1").Current("beChosen") = "是"
    End Sub

    '{事件代码类型:控件MouseMove事件,触发控件:TextBox1,事件代码标识:AhiNadyAFRFlqwr7v,事件代码说明:}
    Public Sub AhiNadyAFRFlqwr7v(ByVal e As Foxtable.ControlMouseEventArgs) '控件的MouseMove事件

        ' An empty menu replaces the default right-click menu, and disabling shortcuts blocks
        ' keyboard copy and paste. Both are reapplied on every mouse move.
        e.Sender.Basecontrol.ContextMenu = New ContextMenu()  '禁用控件默认菜单
        e.Sender.BaseControl.ShortcutsEnabled = False
    End Sub

    '{事件代码类型:控件Click事件,触发控件:button02,事件代码标识:AdFl8vx9vPofAj9BU,事件代码说明:}
    Public Sub AdFl8vx9vPofAj9BU(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        If Tables("劳资模块_人员离职_离职管理_table1").Current Is Nothing Then
            MsgBox("请先选择要编辑的记录")
            Exit Sub
        End If
        ' The selected record's _identify value is passed through Vars to the edit form.
        Vars("劳资模块_人员离职_传递离职编号") = Tables("劳资模块_人员离职_离职管理_table1").Current("_identify")
        Forms("劳资模块_人员离职_编辑离职").Open()
    End Sub

    Public Sub AutwnzolAwAcl0KFx(ByVal e As Foxtable.ControlEventArgs) '控件的TextChanged事件
        Dim strk As String = e.Sender.text '获取该控件现在的值
        Dim str As String '定义过渡搜索语句拼接
        ' Each column adds " or <col> like '%text%'", and single quotes in the search text are
        ' doubled.
        For Each item As String In {"hospitalName", "员工姓名"}
            str &= " or " & item & " like '%" & Replace(strk, "'", "''") & "%'"
        Next
        ' This strips the leading " or". For "张" the string starts " or hospitalName like '%张%' or
        ' …", becomes "or …", then "r …", then " hospitalName …". The trailing "%'" is never
        ' trimmed.
        str = str.Trim().Trim("o").Trim("r")
        '调用查询搜索语句
        Tables(e.Form.Name & "_Table1").Filter = str
    End Sub

    Public Sub AnXFLOFqhCFeG2Rja(ByVal e As Foxtable.ControlEventArgs) '窗口的Open事件



    End Sub


    Public Sub ALACsCmtB7ZQIHMtH(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        ' The settings table is loaded only once; later clicks reuse the loaded copy.
        If Not DataTables.Contains("内勤模块_计算设定") Then
            DataTables.Load("内勤模块_计算设定")
        End If
        Forms("内勤模块_费用管理_计算设定").Show()
    End Sub

    Public Sub AFv67B6CMzWiVj6Tt(ByVal e As Foxtable.ControlEventArgs) '控件的TextChanged事件
        ' An empty search box sets a blank filter, so all rows show again.
        If e.Form.Controls("TextBox1").text = "" Then
            Tables(e.Form.Name & "_Table1").Filter = "  "
            Exit Sub
        End If
        ' A row matches when any of 一级, 二级 or 三级 contains the text.
        Tables(e.Form.Name & "_Table1").Filter = " 一级  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or 二级  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  or 三级  like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'  "

    End Sub

    Public Sub AznLi0K3ewbp8t56f(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        Dim sd As Date = e.Form.Controls("DateTimePicker1").value
        Dim ed As Date = e.Form.Controls("DateTimePicker2").value
        Dim sqlkf As New Foxtable.SQLCommand
        sqlkf.ConnectionName = "hrnew"
        ' Rows whose 沟通日期 falls in the chosen range are grouped by 电话沟通人, with the busiest person
        ' first.
        sqlkf.CommandText = "SELECT DISTINCT 电话沟通人, count(*) as c From [V招聘模块_招聘人才库] where 沟通日期 between '" & CStr(sd) & "' And '" & CStr(ed) & "' group by 电话沟通人 order by c desc"
        Dim dtkfpr As Foxtable.DataTable = sqlkf.ExecuteReader

        sqlkf.CommandText = "Select * From [V招聘模块_招聘人才库] where 职位 = '医药代表' and 沟通日期 between '" & CStr(sd) & "' And '" & CStr(ed) & "'"
        Dim dt As Foxtable.DataTable = sqlkf.ExecuteReader
        ' The added column holds the date three months after 节点统计_上岗考核中 and stays null where that
        ' date is null.
        dt.DataCols.Add("上岗考核后三个月", GetType(Date))
        For Each r As Foxtable.DataRow In dt.DataRows
            If Not r.IsNull("节点统计_上岗考核中") Then
                r("上岗考核后三个月") = r("节点统计_上岗考核中").addmonths(3)
            End If
        Next
        If dtkfpr.DataRows.Count > 0 Then
            Dim fll As Integer = 1
            For Each r As Foxtable.DataRow In dtkfpr.DataRows
                MessageBox.Show(r("电话沟通人"))
                ' This counts campus-recruitment rows the person handled by phone or video whose
                ' three-month mark is already past, and who either have no 节点统计_离职 date or left
                ' after the mark. An assessment date on the 10th gives a mark on the 10th three
                ' months later.
                MessageBox.Show(dt.Select("([电话沟通人]='" & r("电话沟通人") & "' or [视频负责人]='" & r("电话沟通人") & "') and [简历来源] = '校园招聘' and [节点统计_上岗考核中] is not null and [上岗考核后三个月] < '" & Date.Today & "'  and ( [节点统计_离职] Is null  Or [节点统计_离职] > [上岗考核后三个月] )").Count)
            Next
        End If






    End Sub


    Public Sub AeMwh78XHXSFAz1LY(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        Dim id As Integer = e.Form.Controls("id").value
        ' The permission check gets the account id; only the Else branch stops the handler.
        If Functions.Execute("是否有修改密码权限", id) Then

        Else
            MsgBox("您没有权限")
            Exit Sub
        End If

        Vars("窗口传递参数数字") = e.Form.Controls("id").value
        Forms("系统_账号密码管理_设置新密码").Show()
    End Sub

    Public Sub AbYlB4ZfboLC9maNd(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件

        ' The token function returns JSON; access_token and token_type are combined into the
        ' Authorization header as "<type> <token>".
        Dim tokenJsonStr As String = Functions.Execute("获取新琅琊阁token") '获取琅琊阁的apptoken
        Output.Show(tokenJsonStr)
        Dim tokenJson = JObject.Parse(tokenJsonStr) '将apptoken字符串换成json做数据提取
        Dim access_token As String = tokenJson("access_token") '取出具体token
        Dim token_type As String = tokenJson("token_type") '取出type
        Output.Show(access_token)
        '调用GET请求,
        Dim deparId As Integer = 1 '取部门id
        Dim bodyJson = New JObject
        bodyJson("groupId") = deparId
        ' CExp puts the department id in place of {0} in the path.
        Dim uri As String = CExp("http://203.0.113.61:8080/organization/department/{0}/list?groupId=1", deparId.ToString()) '网址设置
        Output.Show(uri)
        Dim req = New HttpClient(uri) '处理带参数的网址
        req.Headers.Add("Authorization", token_type & " " & access_token) '添加请求头，token
        ' The request gives up after 10 seconds.
        req.Timeout = 10 '代表10秒钟为超时时间出，保证程序的顺畅运行
        Dim jsonstr As String = req.GetData.ToString
        MsgBox(jsonstr)


    End Sub

    Public Sub A5TlsipBim8sCmTUf(ByVal e As Foxtable.ControlEventArgs) '控件的CheckedChanged事件
        ' Checking the box clears the date and locks it. Unchecking unlocks it but does not
        ' restore the old value.
        If e.Sender.checked Then
            e.Form.Controls("enabledDate").value = Nothing
            e.Form.Controls("enabledDate").enabled = False
        Else
            e.Form.Controls("enabledDate").enabled = True
        End If


    End Sub

    '{事件代码类型:控件Click事件,触发控件:button00,事件代码标识:AQGP3nJ1b6zLk8wEa,事件代码说明:}
    Public Sub AQGP3nJ1b6zLk8wEa(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        If Functions.Execute("ZMQX", "销售协调_市场_销量计划数_总览") Then
            ' Year and drug type travel as one text value joined by "|", such as "2025|X", so the
            ' receiving form must split on "|".
            Dim year As String = e.Form.Controls("planYear").value
            Dim drugType As String = e.Form.Controls("drugType").text
            Vars("窗口传递参数文本") = year & "|" & drugType
            Forms("销量计划数_统计新").Show()
        Else
            MsgBox("你没有权限")
        End If

    End Sub

    '{事件代码类型:控件Click事件,触发控件:BtpBt,事件代码标识:AolNkLJI60LnIk3ZS,事件代码说明:}
    Public Sub AolNkLJI60LnIk3ZS(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            Forms("薪资模块_特殊所属公司").Show()
        Else
            MsgBox("你没有权限")
        End If


    End Sub


    '{事件代码类型:窗口Open事件,触发控件:,事件代码标识:AXEX2zcwfIdjvaBaU,事件代码说明:}
    Public Sub AXEX2zcwfIdjvaBaU(ByVal e As Foxtable.FormEventArgs) '窗口的Open事件
        Dim table1 As Foxtable.Table = Tables.Item(e.Form.Name + "_Table1")
        ' Column headers are localized first; then open rows are sorted by status descending and
        ' by earliest remindDate.
        Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")
        table1.Sort = "status  desc,remindDate asc"
    End Sub

    Public Sub Agdz2evZkchCmgmfY(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        Dim jobj As JObject
        Dim outerJobj As JObject = New JObject(New JProperty("name", "测试名字"))
        Dim arry As JArray = New JArray()
        jobj = New JObject(New JProperty("name", "医院1"))
        Call outerJobj.Add(New JProperty("Hospital", jobj))
        ' Controls for rows 1 to 7 are read by name suffix, giving seven objects with the name,
        ' 查库存日期 and 1号 to 5号 fields.
        For i As Integer = 1 To 7
            arry.Add(New JObject(New JProperty("name", e.Form.Controls("医院名称" & CStr(i)).value), New JProperty("查库存日期", e.Form.Controls("查库存日期" & CStr(i)).value), New JProperty("1号", e.Form.Controls("1号" & CStr(i)).value), New JProperty("2号", e.Form.Controls("2号" & CStr(i)).value), New JProperty("3号", e.Form.Controls("3号" & CStr(i)).value), New JProperty("4号", e.Form.Controls("4号" & CStr(i)).value), New JProperty("5号", e.Form.Controls("5号" & CStr(i)).value)))
        Next
        e.Form.Controls("测试").text = arry.ToString

    End Sub

    '{事件代码类型:窗口Open事件,触发控件:,事件代码标识:A0pFKXNShUkD20UZc,事件代码说明:}
    Public Sub A0pFKXNShUkD20UZc(ByVal e As Foxtable.FormEventArgs) '窗口的Open事件
        Dim tb As Foxtable.Table = Tables.Item(e.Form.Name + "_Table1")
        ' button1's click code runs before the header function is applied to the table.
        e.Form.Controls("button1").performClick
        Functions.Execute("表头中文化函数", tb.Name)
    End Sub

    Public Sub ALR25TOmqey2K4HUu(ByVal e As Foxtable.ControlEventArgs) '控件的DropDown事件
        Dim year As Integer = Now.Year
        Dim result As String = ""
        ' The list runs from the current year down to 2023, each year with a leading "|", for
        ' example "|2025|2024|2023". It is rebuilt on each drop-down, so a new year appears
        ' without code changes.
        For i As Integer = Now.Year To 2023 Step -1
            result &= "|" & i
        Next
        e.Sender.ComboList = result
    End Sub


    '{事件代码类型:控件Click事件,触发控件:button06,事件代码标识:AVDzccvs5dHbCAbA0,事件代码说明:}
    Public Sub AVDzccvs5dHbCAbA0(ByVal e As Foxtable.ControlEventArgs) '控件的Click事件
        e.Form.Close()
    End Sub

End Module
