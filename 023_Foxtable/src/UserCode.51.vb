' Event handlers for form controls and form events, each wired to a single button, text box, tab
' or window event. Most of them reach the form's grid through the table named after the form plus
' "_Table1", and set its Filter, LoadFilter or Load to change which rows it shows. Windows pass
' values to each other through Foxtable.Vars: the open and close handlers below read and write
' "窗口传递参数数字", and other handlers set Vars before opening the window that reads them. Permission
' checks and server calls go through named Functions.Execute routines, and a handler stops when a
' check fails.
Option Compare Text
Imports Foxtable
Imports Foxtable.Command
Imports Foxtable.Events
Imports System.IO.File
Imports Foxtable.WinForm
Imports Newtonsoft.Json.Linq
Imports System.Web
Imports System.Security.Cryptography
Imports System.Linq
Imports System.Windows.Forms
Imports C1.C1Excel

Partial Public Module UserCode

    ''' <summary>
    ''' Builds an OR filter that matches the typed name as a substring of province, city or
    ''' fullname. For the input abc the result is "province like '%abc%' or city like '%abc%' or
    ''' fullname like '%abc%'". Single quotes are doubled, so O'Neil becomes O''Neil and the literal
    ''' stays closed.
    ''' </summary>
    Public Sub A39GLCFmvigmhjF2L(ByVal e As Foxtable.ControlEventArgs)
        '客商名称
        Dim v客商名称 As String = e.Sender.text

        Dim filter As String

        Dim fieldArray() As String = {"province", "city", "fullname"}

        Dim field As String

        For Each field In fieldArray

            ' Each pass prepends " or ", so the string always starts with a stray " or ". The trim
            ' sequence below removes it: whitespace first, then the leading o, then the leading r.
            filter &= " or " + field + " like '%" + Microsoft.VisualBasic.Strings.Replace(v客商名称, "'", "''") + "%'"

        Next

        '处理筛选条件首尾的or

        filter = filter.Trim.Trim("o").Trim("r")

        Foxtable.Tables(e.Form.Name + "_Table1").Filter = filter
    End Sub

    Public Sub AVz8V4o5BTSORMM6q(ByVal e As Foxtable.ControlEventArgs)
        ' An empty box resets the filter to the always-true "1=1", which shows every row instead
        ' of matching on an empty pattern.
        If e.Sender.Text = "" Then
            Foxtable.Tables(e.Form.Name + "_Table1").Filter = "1=1"
        Else
            Foxtable.Tables(e.Form.Name + "_Table1").Filter = "belongedArea like '%" & Microsoft.VisualBasic.Strings.Replace(e.Sender.Text, "'", "''") & "%'"
        End If
    End Sub

    ''' <summary>
    ''' Clears the check mark on every row of the form's grid, whether or not the row is visible.
    ''' </summary>
    Public Sub A0RA4mV2PbV1g3T5L(ByVal e As Foxtable.ControlEventArgs)
        Dim xTable As Foxtable.Table = Foxtable.Tables(e.Form.Name + "_Table1")

        For Each row In xTable.Rows
            row.Checked = False
        Next
    End Sub

    Public Sub AAyOFOMMVb7xK2FDp(ByVal e As Foxtable.TabPageChangingEventArgs)
        '如果跳转的是明细信息,并且ID非空时刷新记录
        If e.NewIndex = 1 And e.Form.Controls("resourceId").Value <> 0 Then
            e.Form.Controls("resourceRecord").text = Foxtable.Functions.Execute("查询记录", e.Form.Controls("resourceId").Value)
        End If
    End Sub

    Public Sub AmYVurxEKqyiAjQzx(ByVal e As Foxtable.FormEventArgs)
        ' Restores the numeric parameter that the closing handler below writes back into the same
        ' variable.
        e.Form.Controls("_Identify").value = Foxtable.Vars.Var("窗口传递参数数字")
    End Sub

    ''' <summary>
    ''' Asks each open list window to refresh its row by clicking its hidden "刷新一行" button. Windows
    ''' that are closed are skipped, so the call only goes to forms that exist on screen.
    ''' </summary>
    Public Sub AUOnzB3K3yeEpkcjB(ByVal e As Foxtable.FormEventArgs)
        If Foxtable.Forms("V招聘模块_招聘人才库").Opened = True Then
            Foxtable.Forms("V招聘模块_招聘人才库").Controls("刷新一行").performClick
        End If

        If Foxtable.Forms("V招聘模块_简历库工作台").Opened = True Then
            Foxtable.Forms("V招聘模块_简历库工作台").Controls("刷新一行").performClick
        End If
    End Sub

    Public Sub AM2m6Pepnppg7DltY(ByVal e As Foxtable.FormEventArgs)
        ' Asks for confirmation only while 保存 is still enabled, that is, while there are unsaved
        ' edits. Disabling it before calling Close lets the nested closing event take the else
        ' branch instead of asking again.
        If e.CloseMode = CloseMode.None AndAlso e.Form.Controls("保存").Enabled = True Then  '点击右上角的关闭按钮关闭窗口
            Dim result As System.Windows.Forms.DialogResult
            result = MessageBox.Show("是否确认不保存数据关闭?", "确认", MessageBoxButtons.OKCancel)
            If result = DialogResult.OK Then

                e.Form.Controls("保存").Enabled = False

                e.Form.Close()

            Else
                e.Cancel = True
            End If

        Else
            '通过关闭事件中的 e.Cancel = True 可阻止窗口关闭

            Foxtable.Vars.Var("窗口传递参数数字") = e.Form.Controls("_Identify").value
        End If
    End Sub

    Public Sub AFCUl2YVrDxHvWna4(ByVal e As Foxtable.FormEventArgs)

    End Sub

    Public Sub AyzVF3cvhUcZPZFCe(ByVal e As Foxtable.ControlEventArgs)
        ' A static variable keeps its value between clicks and starts at Date.MinValue, so the
        ' first click always opens the window. The timestamp is updated even when a click is
        ' ignored, so repeated clicks less than a second apart keep being ignored.
        Static lastRuntime As Date
        Dim diffTime As TimeSpan = Date.Now - lastRuntime
        lastRuntime = Date.Now
        If diffTime.TotalMilliseconds < 1000 Then
            Exit Sub
        End If

        Foxtable.Forms("仓库管理").Show()


    End Sub

    Public Sub ANBHufc6ow10wNAiJ(ByVal e As Foxtable.ControlEventArgs)
        ' Only adds a record when the permission routine accepts this id. Otherwise it warns and
        ' exits before any variable is set.
        Dim v窗口传递参数数字 As Int32 = e.Form.Controls("窗口传递参数数字").value
        '判断权限是否是编辑市场
        If Foxtable.Functions.Execute("判断是否有市场编辑权限", v窗口传递参数数字) Then
            '执行新增
        Else
            MsgBox("没有权限")
            Exit Sub
        End If

        ' The edit window receives a mode and an id joined by "|". For id 7 the value is "新增|7".
        Foxtable.Vars.Var("窗口传递参数文本") = "新增|" & CType(v窗口传递参数数字, String)
        Foxtable.Forms("市场管理_市场档案_编辑问题").Show()
    End Sub

    Public Sub ApFA8n6LudlNv9dzk(ByVal e As Foxtable.ControlEventArgs)
        ' Picks the print template from the current row's carrier code. Unknown codes get a
        ' message instead of a form.
        If Foxtable.Tables("直销系统_快递管理").Current Is Nothing Then
            MessageBox.Show("当前没有选择任何快递单!")
        ElseIf Foxtable.Tables("直销系统_快递管理").Current("快递公司") = "shentong" Then
            Foxtable.Forms("申通快递单").Open()
        ElseIf Foxtable.Tables("直销系统_快递管理").Current("快递公司") = "shunfeng" Then
            Foxtable.Forms("顺风快递单").Open()
        Else
            MessageBox.Show("开发中,尚未支持该家快递单模板!")
        End If

    End Sub

    Public Sub Ah8QFFqMcVZeTRi8K(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Functions.Execute("打开窗口通用方法", "固定资产管理_处置单列表", 1)
    End Sub

    Public Sub Au0msGmIckfgi5OU9(ByVal e As Foxtable.ControlEventArgs)
        With Foxtable.Tables(e.Form.Name + "_Table1")
            ' Loads only rows whose joined id exists and whose stock count is positive, then sorts
            ' by name and spec.
            .DataTable.LoadFilter = "a.id is not null and a.cInvNum > 0"      '加载出来在库的批号数量大于0的数据
            .DataTable.Load()

            .Sort = "cInvName,cInvStd"
        End With
    End Sub

    Public Sub Ad9wpBSSMN1hnKElC(ByVal e As Foxtable.FormEventArgs)
        ' AddMonths(-1) is taken before reading Year, so in January the year moves back one and
        ' the month becomes 12.
        e.Form.Controls("y").Value = Now.AddMonths(-1).Year
        e.Form.Controls("m").Value = Now.AddMonths(-1).Month
        e.Form.Controls("y1").Value = Now.AddMonths(-1).Year
        e.Form.Controls("m1").Value = Now.AddMonths(-1).Month

        Foxtable.Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")

        Foxtable.Tables(e.Form.Name + "_Table1").DataTable.AddUserStyle("手动新增", Color.SkyBlue, Color.Black)
    End Sub

    Public Sub AhQZjedbd5wJY3o1R(ByVal e As Foxtable.ControlEventArgs)
        If Foxtable.Functions.Execute("ZMQX", "劳资_日常工作_人员档案_打开") Then
        Else
            MessageBox.Show("您好,您没有权限,请联系管理员!")
            Exit Sub
        End If
        Foxtable.Functions.Execute("打开窗口通用方法", "劳资模块_人员档案_员工家属档案", 1)
    End Sub

    Public Sub AqoPfS7lY6rVWIhUE(ByVal e As Foxtable.ControlEventArgs)
        ' While the form is in 编辑 state, the user must confirm before unsaved edits are discarded.
        ' Cancel leaves everything untouched.
        If e.Form.Controls("state").text = "编辑" Then
            Dim result As DialogResult
            result = MessageBox.Show("检测到当前正在编辑中,是否放弃修改编辑进行新增?", "确认", MessageBoxButtons.OKCancel)
            If result = DialogResult.OK Then

            Else
                Exit Sub
            End If
        End If
        ' Blanks every contact field and sets its ReadOnly value before switching the state label
        ' to 新增. This button is disabled until a save or cancel enables it again.
        Dim fieldArray() As String = {"cName", "cVenPhone", "cVenHand", "cVenqq", "wechat", "cVenFax", "cVenEmail", "remarks"}

        Dim i As Integer

        For i = 0 To fieldArray.Length - 1

            e.Form.Controls(fieldArray(i)).text = ""
            e.Form.Controls(fieldArray(i)).ReadOnly = 2
        Next
        e.Form.Controls("state").text = "新增"
        e.Form.Controls("button5").enabled = False
        e.Form.Controls("button6").enabled = True
        e.Sender.enabled = False

    End Sub

    Public Sub AdCafb7rfcDB9bAAU(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("label2").text = e.Sender.text
    End Sub

    Public Sub AD1321jaHY1idDFr5(ByVal e As Foxtable.ControlEventArgs)
        Dim v汇总方式 As String = e.Form.Controls("aggregate").text
        ' The aggregate text is matched by substring for each known label. Groups are added in the
        ' fixed order of these checks, not in the order the text lists them.
        If v汇总方式 = "" Then
            MsgBox("请先选择要统计的列")
            Exit Sub
        End If

        Dim 数据分组生成器 As New Foxtable.GroupTableBuilder("销量统计表2", Foxtable.Tables(e.Form.Name + "_Table1").DataTable)   '设定表格

        If v汇总方式.Contains("省份") Then
            数据分组生成器.Groups.AddDef("province")
        End If

        If v汇总方式.Contains("城市") Then
            数据分组生成器.Groups.AddDef("city")
        End If

        If v汇总方式.Contains("医院") Then
            数据分组生成器.Groups.AddDef("hName")
        End If

        If v汇总方式.Contains("科室") Then
            数据分组生成器.Groups.AddDef("officeName")
        End If

        ' The person-level options each group by two columns, an id and a name, so each person
        ' gives one group row.
        If v汇总方式.Contains("员工") Then
            数据分组生成器.Groups.AddDef("staffId")
            数据分组生成器.Groups.AddDef("staffName")
        End If

        If v汇总方式.Contains("销售经理") Then
            数据分组生成器.Groups.AddDef("xsjl")
            数据分组生成器.Groups.AddDef("xsjlStaffId")
        End If

        If v汇总方式.Contains("区域经理") Then
            数据分组生成器.Groups.AddDef("qyjl")
            数据分组生成器.Groups.AddDef("qyjlStaffId")
        End If

        If v汇总方式.Contains("销售组长") Then
            数据分组生成器.Groups.AddDef("xszz")
            数据分组生成器.Groups.AddDef("xszzStaffId")
        End If

        If v汇总方式.Contains("协调代表") Then
            数据分组生成器.Groups.AddDef("xtdb")
            数据分组生成器.Groups.AddDef("xtdbStaffId")
        End If

        数据分组生成器.Totals.AddDef("cd1Num", False)
        数据分组生成器.Totals.AddDef("cd2Num", False)      '计算合计值
        数据分组生成器.Totals.AddDef("cd3Num", False)
        数据分组生成器.Totals.AddDef("cd4Num", False)
        数据分组生成器.Totals.AddDef("cd5Num", False)
        数据分组生成器.Totals.AddDef("moneyTotal", False)
        数据分组生成器.Build()

        ' Opens the statistics window after Build has produced the grouped table.
        Foxtable.Forms("销量模块_销量统计_统计表").Open()

    End Sub

    Public Sub AzpUqso3ktNQNhCFU(ByVal e As Foxtable.FormEventArgs)
        Dim xTable As Foxtable.Table = Foxtable.Tables(e.Form.Name + "_Table1")

        ' Clicks button2 first so the grid is loaded before the header translation and styles are
        ' applied.
        e.Form.Controls("button2").performClick

        Foxtable.Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")

        xTable.DataTable.AddUserStyle("已完成", Color.Lime, Color.Black)       '已关闭的账。
        xTable.DataTable.AddUserStyle("有异常", Color.Orange, Color.Black)
    End Sub

    Public Sub AaGPBrOtl677R1bVl(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AHAv17EEvtTxaTUSq(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Vars.Var("通用模块_传递窗口名称") = "内勤模块_费用计算_维护费编辑"
        ' The source fields and target controls are matched by position in their "|" lists. The
        ' first source column fills the first control, and so on.
        Foxtable.Vars.Var("通用模块_传递数据来源字段") = "员工编号|员工姓名|上级编号|上级姓名|部门分组|工作地点"
        Foxtable.Vars.Var("通用模块_传递控件接收字段") = "代表工号|代表姓名|负责人工号|负责人姓名|区域|城市"
        Foxtable.Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub ArkOxSRgTzGmlfguB(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Forms("代表管理_二号单额度标准").Show()
    End Sub

    Public Sub A8Ue48iGsf8wvV2ji(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("例:XX银行XX市分行XX支行")
    End Sub

    Public Sub AKUmnA8NSUiAuyPao(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Public Sub AserKGD3qkTSvf45m(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("y").Value = now.Year

        e.Form.Controls("获取数据").PerformClick()

        Foxtable.Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")
    End Sub

    Public Sub AjodJ98wvU8xoMoU8(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("label2").text = e.Sender.text
    End Sub

    Public Sub AQqphVC0IHEuJbhTd(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Functions.Execute("打开窗口通用方法", "销售模块_特殊费用管理", 1)
    End Sub

    Public Sub AbxNYM1y1pd5bFtEJ(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("button4").performClick()
    End Sub

    Public Sub A1vUlrBLExuRokQtF(ByVal e As Foxtable.ControlEventArgs)
        ' An empty LoadFilter loads every row, ordered by hire date from oldest to newest.
        Foxtable.Tables(e.Form.Name + "_table1").DataTable.LoadFilter = ""
        Foxtable.Tables(e.Form.Name + "_table1").DataTable.LoadOrder = " 入职日期 asc "
        Foxtable.Tables(e.Form.Name + "_table1").DataTable.Load()
    End Sub

    Public Sub AdQkezT13tEjuupne(ByVal e As Foxtable.ControlEventArgs)
        Dim 原针对人员 As String = e.Form.Controls("managerName").text

        If 原针对人员 = "" Then
            MsgBox("请选择要变更的人员")
            Exit Sub
        End If

        If e.Form.Controls("id").value = 0 Then
            MsgBox("请先选择节点")
            Exit Sub
        End If

        Dim xtreeView As Foxtable.WinForm.TreeView = e.Form.Controls("treeView1")

        Dim xselectNode As Foxtable.WinForm.TreeNode

        xselectNode = xtreeView.SelectedNode

        If xselectNode.Level = 0 Then
            Dim re As DialogResult = MessageBox.Show("是否确认变更?", "确认", MessageBoxButtons.OKCancel)
            If re = DialogResult.OK Then

            Else
                Exit Sub
            End If
        End If

        Dim vId As Integer = e.Form.Controls("id").value
        ' The manager text must have the form name/id. Index 0 is the name and index 1 is the
        ' staff id, and text without a "/" throws at index 1.
        Dim v现人员编号 As String = 原针对人员.Split("/")(1)
        Dim v新人员名称 As String = 原针对人员.Split("/")(0)

        Dim json As New JObject
        json("id") = CType(vId, String)
        json("managerStaffId") = v现人员编号
        ' The server routine takes the node id and the new manager id as JSON and returns JSON. A
        ' code of 200 means success, and anything else shows errmsg and leaves the tree unchanged.
        Dim s2 As String = Foxtable.Functions.Execute("进销存设置省市管理人员", json.ToString())
        Dim json1 As JObject = JObject.Parse(s2)
        Dim code2 = CInt(json1("code")) '获取code的值，此时json["code"]为JToken类型
        If code2 = 200 Then

        Else
            MsgBox(json1("errmsg"))
            Exit Sub
        End If

        ' On success the node label becomes the area name with the new manager's name in brackets.
        xselectNode.Text = xselectNode.DataRow("areaName") & "(" & v新人员名称 & ")"

        e.Form.Controls("currentManagerName").text = v新人员名称

        Dim v新人员 As String = json("trName")


        ' Every direct child of the changed node is reset to its bare area name, dropping its
        ' bracketed manager text.
        For Each node As Foxtable.WinForm.TreeNode In xtreeView.AllNodes
            If node.DataRow("parentId") = vId Then
                node.Text = node.DataRow("areaName")
            End If
        Next

    End Sub

End Module
