' Event handlers for Foxtable forms, each a public Sub that receives the event arguments and works
' on the form that raised the event. Most of them set a load filter or view filter on the table
' named after the form plus "_Table1", reload it and sort it. Others put parameters into shared
' Vars entries before opening a picker form, set the starting state of buttons, or show and hide
' tooltips. Option Compare Text makes the "=" string tests in this file, such as those on node
' names and combo text, compare without regard to case.
Option Compare Text

Imports Foxtable
Imports Foxtable.Web
Imports System.Web
Imports Foxtable.Printing
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports C1.C1Excel
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Net.Sockets
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Foxtable.Lib
Imports C1.Preview
Imports C1.C1Report
Imports C1.C1Preview
Imports System.Text.RegularExpressions.Regex
Imports C1.C1Zip
Imports Foxtable.WinForm
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports C1.Win.C1Command
Imports belrilin.Public
Imports System.Windows.Forms

Partial Public Module UserCode

    '------------------------------------------------------------------------------
    '//
    '//                 请不要修改或删除本行及以上代码
    '//
    '//
    '//
    '------------------------------------------------------------------------------
#Region "机构技术部_技术部_工具_归零 Form_shown"

    Public Sub A8pkOoDwIxEB2mG3E(ByVal e As Foxtable.ControlEventArgs)
        ' Runs the 归零 button's click handler as soon as the form is shown, so the form starts from
        ' that button's state.
        e.Form.Controls("归零").performClick()
    End Sub
#End Region

#Region "销售模块_学术资料_主题文献集 Form_load"

    Public Sub A22aRkxoWP8dXGZmt(ByVal e As Foxtable.ControlEventArgs)
        ' The load filter limits which rows come from the data source, so only the 主题文献集 category
        ' is fetched. Load must run after the filter is set.
        Tables("销售模块_学术资料_Table1").DataTable.LoadFilter = "分类 ='主题文献集'"
        Tables("销售模块_学术资料_Table1").DataTable.Load() '加载表数据
        Tables("销售模块_学术资料_Table1").Sort = "主题"
    End Sub
#End Region

#Region "IT部_修改电脑分配责任人 Form_load"

    Public Sub AdkcOl6Mhc5pCxBr3(ByVal e As Foxtable.ControlEventArgs)
        Dim currtable As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        ' Loads only rows that have a kp.id. The sort then groups them by first responsible staff,
        ' then asset name, remarks and device.
        currtable.DataTable.LoadFilter = "kp.id is not null"
        currtable.DataTable.Load()
        '排序
        currtable.Sort = "sFirstDutyStaffId,sAssetName,sStyleRemarks,deviceId"

    End Sub
#End Region

#Region "502事件"

    Public Sub AVtNSc2vHwcCQxlLV(ByVal e As Foxtable.ControlEventArgs)
        ' Builds a four-line tooltip by joining the prompts with vbCrLf. It is shown on the sender
        ' control, and the mouse-out handler further down hides it again.
        Dim t As String = "是否前任或下任主任或学组带头人"
        t += vbCrLf & "与哪些同事上下级关系特别好或不好"
        t += vbCrLf & "与哪些科室外或院外同行关系特别好或者不好"
        t += vbCrLf & "有哪些同学同乡亲戚在任重要岗位或重要市场"
        e.Sender.ShowToolTip(t)
    End Sub

#End Region

#Region "录入表单_人员离职_员工离职录入窗口 Form_mouseout"

    Public Sub AbC1Fy2xuvVvA7R1s(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub
#End Region

#Region "基础档案_员工 Form_load"

    Public Sub AAEKJjummMNpb3j7f(ByVal e As Foxtable.ControlEventArgs)
        Dim year As Integer = DateAdd("m", -1, DateAdd("d", -7, Now)).Year
        Dim month As Integer = DateAdd("m", -1, DateAdd("d", -7, Now)).Month

        ' Loads staff whose identity is 非销售, whose status is 离职 and whose moneyBeClear flag is 0.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "职员身份='非销售' and 雇佣状态 = '离职' and moneyBeClear = 0"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub
#End Region

#Region "销售模块_学术资料_KT板 Form_load"

    Public Sub A2lO2p7WgSRem6LB9(ByVal e As Foxtable.ControlEventArgs)
        ' Same steps as the 主题文献集 handler, but the category is KT板.
        Tables("销售模块_学术资料_Table1").DataTable.LoadFilter = "分类 ='KT板'"
        Tables("销售模块_学术资料_Table1").DataTable.Load() '加载表数据
        Tables("销售模块_学术资料_Table1").Sort = "主题"
    End Sub
#End Region

#Region "G用友助手_多地区调价匹配发货数量 Form_load"

    Public Sub A5VIJM3oQtRvVJnEp(ByVal e As Foxtable.ControlEventArgs)
        ' The year and month come from the form's y and m controls and are cast to Integer.
        Dim y As Integer = e.Form.Controls("y").value
        Dim m As Integer = e.Form.Controls("m").value
        Dim currTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' The SQL text is kept in the form's sql control, with the placeholder 条件 standing in for
        ' the condition. For m = 5 the placeholder becomes "year(DispatchList.dDate) = <y> and
        ' month(DispatchList.dDate) =5".
        Dim sqlstr As String = e.Form.Controls("sql").text.replace("条件", "year(DispatchList.dDate) = " & y & " and month(DispatchList.dDate) =" & m)
        currTable.Fill(sqlstr, "用友数据源", True)
        '修改表头
        Dim ColsName() As String = {"cCusCode", "cCusName", "dDate", "cInvCode", "cInvName", "iTaxUnitPrice", "iinvnowcost", "priceDifference"}
        Dim NewCaption() As String = {"客户编码", "客户名称", "发货日期", "存货编码", "存货名称", "发货单价格", "客户调价单价格", "差价"}
        ' ColsName and NewCaption are paired by index, and both hold 8 entries. Adding a column to
        ' one without the other would shift every caption after it.
        For i As Integer = 0 To ColsName.Length - 1
            currTable.Cols(ColsName(i)).Caption = NewCaption(i)
        Next
        ' Rebuilds the header so the new captions show. SetColVisibleWidth then takes name|width
        ' pairs.
        currTable.DataTable.BuildHeader()
        currTable.SetColVisibleWidth("cCusCode|71|cCusName|236|dDate|84|cInvCode|84|cInvName|100|iTaxUnitPrice|84|iinvnowcost|100|priceDifference|84")
        currTable.DataTable.DataCols("priceDifference").SetFormat("0.00")
        ' Hides rows whose price difference is exactly 0. Rows with a null difference stay
        ' visible.
        currTable.Filter = "priceDifference is null or priceDifference <> 0"
        currTable.Sort = "cCusCode,dDate"
    End Sub
#End Region

#Region "销售模块_个体工商户_FORM_load"

    Public Sub Am3q3wuhzCriKfPMK(ByVal e As Foxtable.ControlEventArgs)
        ' Sets the starting state: the table is read-only, and every action button is enabled
        ' except 退出编辑模式. That button only makes sense after edit mode has been entered.
        Tables(e.Form.Name & "_Table1").AllowEdit = False  '锁定表,使其无法编辑


        e.Form.Controls("清除未归档数据").Enabled = True
        e.Form.Controls("导入数据").Enabled = True
        e.Form.Controls("导出数据").Enabled = True
        e.Form.Controls("归档").Enabled = True
        e.Form.Controls("撤销归档").Enabled = True

        e.Form.Controls("增加").Enabled = True
        e.Form.Controls("删除").Enabled = True
        e.Form.Controls("进入编辑模式").Enabled = True
        e.Form.Controls("退出编辑模式").Enabled = False
    End Sub
#End Region

#Region "商务模块_流向管理_终端流向 Form_open"

    Public Sub A2RDuxcmlUfjMrcwC(ByVal e As Foxtable.ControlEventArgs)
        ' Loads the 终端流向 data table only if it is not already in DataTables, so a second open does
        ' not load it again.
        If Not DataTables.Contains("商务模块_终端流向") Then
            DataTables.Load("商务模块_终端流向")
        End If
        Forms("商务模块_流向管理_终端流向").Show(2147483647, 2147483647)
    End Sub
#End Region

#Region "业务流程绑定表_物料申请记录_商品发放登记单 BtnClick"

    Public Sub A32a4R0ef72AfD6jD(ByVal e As Foxtable.ControlEventArgs)
        ' Reloads the form's table with only rows whose a.状态 is 已审核.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " a.状态 = '已审核' "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub
#End Region

#Region "基础档案_组织架构 输出 NodeclickEvent"

    Public Sub ApGyQlXyxwY23lI25(ByVal e As Foxtable.TreeViewEventArgs)
        Dim tv As Foxtable.WinForm.TreeView = e.Form.Controls.Item("TreeView1")
        Dim filter As String = ""
        ' Two node names are treated as special: one loads staff with an empty or null department
        ' code, and the other loads staff with a code. Any other node matches department codes by
        ' prefix, so node 01 also brings in 0101 and 0102.
        If tv.SelectedNode.Name = "未分配部门人员" Then
            filter = "部门代码 ='' or 部门代码 is null"
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
            Tables(e.Form.Name & "_Table1").DataTable.Load()
        ElseIf tv.SelectedNode.Name = "已分配部门人员" Then
            filter = "部门代码 <>'' and 部门代码 is not null"
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
            Tables(e.Form.Name & "_Table1").DataTable.Load()
        Else
            '过滤条件
            filter = "部门代码 like '" & e.Node.Name & "%'"
            ' Only the prefix branch also reloads _Table4, which holds department leaders, with
            ' the same filter. In the two special branches _Table4 keeps whatever it last loaded.
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
            Tables(e.Form.Name & "_Table1").DataTable.Load()

            '部门领导表
            Tables(e.Form.Name & "_Table4").DataTable.LoadFilter = filter
            Tables(e.Form.Name & "_Table4").DataTable.Load()
        End If

        '自动调整行高
        Tables(e.Form.Name & "_Table1").AutoSizeRows(2)
    End Sub
#End Region

#Region "劳资模块_人员信息_查询窗口 NodeclickEvent"

    Public Sub Al1R4Km2oKD3ZPtSg(ByVal e As Foxtable.TreeViewEventArgs)
        Dim tv As Foxtable.WinForm.TreeView = e.Form.Controls.Item("TreeView1")

        ' The two If blocks are independent. A node that matches neither name leaves _Table1 as it
        ' was.
        If tv.SelectedNode.Name = "未分配部门人员" Then
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "   雇佣状态='在职' and 职员身份='销售'  "
            Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If

        If tv.SelectedNode.Name = "已分配部门人员" Then
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "   雇佣状态='在职' and 职员身份='销售' and  部门代码 <>'' and 部门代码 is not null   "
            Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If

    End Sub
#End Region

#Region "导航视图_一站式模块_外勤办公_人员动态(线下发展)_员工动态录入 Form_mouseout"

    Public Sub ArC8WUtlElD8xIYaL(ByVal e As Foxtable.ControlEventArgs)
        ' Trims the text and removes every 市 character in it, not just a trailing one.
        e.Sender.text = e.Sender.text.trim().replace("市", "")
    End Sub
#End Region

#Region "业务流程运行表单_物品归还表单 Form_open"

    Public Sub ArkKaloT9alUTxTEm(ByVal e As Foxtable.ControlEventArgs)
        ' Picks the waybill form from the 快递公司 text. Any courier other than the three listed only
        ' shows a message.
        If e.Form.Controls("快递公司").Text = "申通快递" Then
            Forms("常用工具申通快递单").Open()
        ElseIf e.Form.Controls("快递公司").Text = "顺丰快递" Then
            Forms("常用工具顺丰快递单").Open()
        ElseIf e.Form.Controls("快递公司").Text = "平邮" Then
            Forms("常用工具平邮快递单").Open()
        Else
            MessageBox.Show("尚未支持的快递公司!")
        End If


    End Sub
#End Region

#Region "群组选择窗口_物料管理_选择物料 btnclick"

    Public Sub Akwca9iJRDH3dTIph(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the form name and the field cInvId, joined by "|", through the shared Vars entry.
        ' The generic open function reads it together with the target form name and the argument
        ' 1.
        Vars("窗口传递参数文本") = e.Form.Name & "|cInvId"
        Functions("打开窗口通用方法").Execute("物料管理_选择精武门物料", 1)
    End Sub
#End Region

#Region "导入导出工具_劳动部_提货表 BtnClick"

    Public Sub ALhnnh318PbZ40Kef(ByVal e As Foxtable.ControlEventArgs)
        Dim d As New SaveFileDialog()
        d.Filter = "Excel文件|*.xls"
        ' If the user cancels the dialog, nothing is saved or opened.
        If d.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' Exports with row numbers and cell styles, and only the visible rows and columns.
        Dim flags As New SaveExcelFlags
        flags.RowNumber = True
        flags.CellStyle = True
        flags.VisibleOnly = True


        Tables(e.Form.Name & "_Table1").SaveExcel(d.FileName, "Sheet1", flags)
        ' Opens the saved file with the program the system associates with it.
        Dim p As New Foxtable.Process
        p.File = d.FileName
        p.Start()

    End Sub
#End Region

#Region "销售模块_个体工商户_发协议 btnclick"

    Public Sub A1NVGN1JsbLpzH93B(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
#End Region

#Region "基础档案_员工 设置密码 btnclick"

    Public Sub AQkleQOMmQc8qxp9f(ByVal e As Foxtable.ControlEventArgs)
        ' Writes a fixed stored value into 员工密码 of the current row of the 基础档案_员工 table, whatever
        ' form raised the click.
        Tables("基础档案_员工").Current.Item("员工密码") = "<ENCRYPTED_PASSWORD>"
    End Sub
#End Region

#Region "销售模块_个体工商户_汇款记录 btnclick"

    Public Sub AStHWS4qAPDggRHx0(ByVal e As Foxtable.ControlEventArgs)
        Functions("打开窗口通用方法").Execute("销售模块_个体工商户_打款列表", 1)
    End Sub
#End Region

#Region "G通用模块_员工信息修改 BtnClick"

    Public Sub AdKWPodDkeXqEh1E1(ByVal e As Foxtable.ControlEventArgs)
        ' Once 员工编号 already holds a value the form refuses to pick again, so the form must be
        ' reopened to choose another person.
        If e.Form.Controls("员工编号").Text <> "" Then
            MessageBox.Show("无法更变,请关闭后重新打开")
        Else
            Vars("G通用模块_窗口名称") = "G销售协调_W费用管理_新增"
            ' Both field lists hold 14 names in the same order. They differ only at the sixth
            ' entry, where source 省份 lines up with receiving 区域.
            Vars("G通用模块_来源字段") = "劳动合同初签日期|员工编号|员工姓名|上级编号|上级姓名|省份|城市|入职日期|劳动合同类型|雇佣状态|人员类别|是否加入黑名单|是否签订租车协议|内勤特殊费用说明"
            Vars("G通用模块_接收字段") = "劳动合同初签日期|员工编号|员工姓名|上级编号|上级姓名|区域|城市|入职日期|劳动合同类型|雇佣状态|人员类别|是否加入黑名单|是否签订租车协议|内勤特殊费用说明"
            Forms("G通用模块_人员选择").Open()
        End If
    End Sub
#End Region

#Region "IT部_修改电脑分配责任人 btnclick"

    Public Sub AZebTWf0YLkAkVF32(ByVal e As Foxtable.ControlEventArgs)
        Dim ta As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Single quotes are doubled so the typed text stays inside the quoted Like literals.
        Dim txt As String = CStr(e.Form.Controls("TextBox1").text).Replace("'", "''")
        ' The search starts one row after the current position, so pressing again moves to the
        ' next match. If no row matches, FindRow's result is negative and the position does not
        ' change.
        Dim row As Integer = ta.FindRow(" 省份  Like '%" & txt & "%'  or 区域  Like '%" & txt & "%'  or 人员  Like '%" & txt & "%' or 促销市场  Like '%" & txt & "%' or 兼管市场  Like '%" & txt & "%' or 正在开发市场  Like '%" & txt & "%'    or 待开发市场  Like '%" & txt & "%'    ", ta.Position + 1, True)
        If row >= 0 Then
            ta.Position = row
        End If
        ta = Nothing
    End Sub
#End Region

#Region "G通用模块_员工信息修改 搜索文本改变时"

    Public Sub AIb05UWWbXw2EPQyY(ByVal e As Foxtable.ControlEventArgs)
        '2,搜索姓名或编号
        Dim txt As String = e.Sender.text

        Dim filterSum As String = ""
        Dim cols() As String = {"storageName", "hName", "staffName", "staffId"}
        For Each col As String In cols
            ' Each column adds its own " or col like '%text%'" term, so the string starts with a
            ' leading " or ".
            filterSum = filterSum & " or " & col & " like '%" & Replace(txt, "'", "''") & "%'"
        Next
        ' Removes that leading " or " in two steps. Trim then Trim("o") strips " o", then Trim
        ' then Trim("r") strips "r". For text x the result is "storageName like '%x%' or hName
        ' like ...". The trailing quote keeps the end of the string from being trimmed.
        filterSum = filterSum.Trim().Trim("o")
        filterSum = filterSum.Trim().Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = filterSum
    End Sub
#End Region

#Region "G人员信息_筛选数据 文本改变时"

    Public Sub A2MiTEiGcGmxy9hz8(ByVal e As Foxtable.ControlEventArgs)
        '1,搜索省份 
        Dim procinceFilter As String = Replace(e.Sender.text, "'", "''")
        ' Filters the view by province substring without reloading. Quotes are doubled as in the
        ' other searches.
        Tables(e.Form.Name & "_Table1").Filter = "省份 like '%" & procinceFilter & "%'"
    End Sub
#End Region

#Region "基础档案_员工 TextChanged"

    Public Sub A28XUPJPKTStMqZww(ByVal e As Foxtable.ControlEventArgs)
        '***********************************************************************************************************************************************
        '****************************************需要修改  第一部分：****************************************************************************
        Vars("通用模块_传递窗口名称") = e.Form.Name
        ' The source fields are separated by "|", while the passed field list uses commas. The
        ' header string alternates column name and width.
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号" '原表中的

        '****************************************需要修改  第二部分：****************************************************************************
        Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份,省份,城市"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80|省份|100|城市|100"
        '****************************************需要修改  第三部分：****************************************************************************
        Vars("通用模块_传递控件接收字段") = "directChiefName|directChiefStaffId" '接收窗口中的

        '****************************************需要修改  第四部分：****************************************************************************
        Forms("通用模块_人员信息_查询_自定义").Show()

        '***********************************************************************************************************************************************
    End Sub
#End Region

#Region "劳资模块_销售离职流程表_新增窗口_人员信息录入 btnclick"

    Public Sub Aef0feWxzIS0G9Umf(ByVal e As Foxtable.ControlEventArgs)
        ' Opens the export settings form and then calls Show on it.
        Forms("G劳资模块_销售离职流程表_导出设置窗口").Open()
        Forms("G劳资模块_销售离职流程表_导出设置窗口").Show()
    End Sub
#End Region

#Region "劳资模块_人员离职_员工离职录入窗口 TextChanged"

    Public Sub AmzqgSVdwk22saWFn(ByVal e As Foxtable.ControlEventArgs)
        ' Fills the 离职原因 combo on the 劳资模块_人员离职_新增离职 form, not on the sender's form. Any 离职类别
        ' other than 主动 or 被动, including empty, gets the third list.
        If e.Form.Controls("离职类别").text = "主动" Then
            Dim ComboBox As Foxtable.WinForm.ComboBox = Forms("劳资模块_人员离职_新增离职").Controls("离职原因")
            ComboBox.ComboList = "招聘|管理|薪资/发展|其他"
        ElseIf e.Form.Controls("离职类别").text = "被动" Then
            Dim ComboBox As Foxtable.WinForm.ComboBox = Forms("劳资模块_人员离职_新增离职").Controls("离职原因")
            ComboBox.ComboList = "纪律|业绩|其他"
        Else
            Dim ComboBox As Foxtable.WinForm.ComboBox = Forms("劳资模块_人员离职_新增离职").Controls("离职原因")
            ComboBox.ComboList = "连续矿工|其他"
        End If
    End Sub
#End Region


    '------------------------------------------------------------------------------
    '//
    '//                 请不要修改或删除本行以下代码
    '//
    '//
    '//
    '------------------------------------------------------------------------------

End Module
