' Event handlers for Foxtable forms: they build filter expressions from search controls, reload or
' restyle the tables a form shows, and open other forms. Most handlers find their grid as the form
' name plus "_Table1" (or another suffix), so the same code serves any form whose table follows
' that naming. Text typed by the user into like-searches has its single quotes doubled before it
' is placed in a literal. Data is handed to opened forms only through Vars entries, which the
' opener must set before calling Open.
Option Compare Text
Imports System.Math
Imports System.Data.OleDb
Imports System.Drawing.Color
Imports Foxtable
Imports Foxtable.Util
Imports Foxtable.Print
Imports Foxtable.Themes
Imports Foxtable.WinForm
Imports Foxtable.CustomProperty
Imports Foxtable.Web.Service
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports C1.C1Report
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports Foxtable.Web.Client
Imports Foxtable.Excel

Partial Public Module UserCode

    Public Sub AVQz6bOAxzEtH0NYR(ByVal e As Foxtable.ControlEventArgs)
        ' Raises the 归零 button's click, so whatever its handler does runs here too.
        e.Form.Controls("归零").performClick()
    End Sub

    Public Sub AQemphOUB2QboQaa1(ByVal e As Foxtable.ControlEventArgs)
        ' Each set control adds one condition to SList, and the conditions are joined with AND at
        ' the end; if no control is set, the joined string is empty and the filter shows every
        ' row.
        Dim SList As New List(Of String)
        Dim S As String

        Dim endDateStartControl = e.Form.Controls("endDateStart")
        Dim endDateEndControl = e.Form.Controls("endDateEnd")
        Dim receiveDateStartControl = e.Form.Controls("receiveDateStart")
        Dim receiveDateEndControl = e.Form.Controls("receiveDateEnd")
        Dim billTypeControl = e.Form.Controls("billType")
        Dim financeStatusControl = e.Form.Controls("financeStatus")
        Dim billNumControl = e.Form.Controls("billNum")

        If endDateStartControl.Value IsNot Nothing Then
            ' Only the date part of the picked value is used, so the start bound begins at
            ' midnight of that day.
            S = " endDate >= '" & endDateStartControl.Value.Date & "' "
            SList.Add(S)
        End If

        If endDateEndControl.Value IsNot nothing Then
            S = " endDate <= '" & endDateEndControl.Value.Date & "' "
            SList.Add(S)
        End If

        If receiveDateStartControl.Value IsNot Nothing Then
            S = " receiveDate >= '" & receiveDateStartControl.Value.Date & "' "
            SList.Add(S)
        End If

        If receiveDateEndControl.Value IsNot Nothing Then
            S = " receiveDate <= '" & receiveDateEndControl.Value.Date & "' "
            SList.Add(S)
        End If

        ' The 全部 choice, like an empty box, adds no billType condition.
        If billTypeControl.Text <> "" And billTypeControl.Text <> "全部" Then
            S = " billType = '" & billTypeControl.text & "' "
            SList.Add(S)
        End If

        ' The 正常 choice is treated as "anything except 已贴现或已转让" rather than as an exact value
        ' match.
        If financeStatusControl.Text = "正常" Then
            S = "financeStatus <> '已贴现或已转让'"
            SList.Add(S)
        ElseIf financeStatusControl.Text <> "" And financeStatusControl.Text <> "全部" Then
            S = " financeStatus = '" & financeStatusControl.text & "' "
            SList.Add(S)
        End If

        If billNumControl.Text <> "" Then
            ' The bill number is matched as a substring, and doubling quotes keeps a typed
            ' apostrophe inside the literal.
            S = " billNum like '%" & Replace(billNumControl.text, "'", "''") & "%' "
            SList.Add(S)
        End If

        Dim SearchTable = Tables(e.Form.Name & "_Table1")
        Dim ss As String = String.Join(" AND ", SList.ToArray)
        SearchTable.Filter = ss
        ' Newest receive dates come first after each search.
        SearchTable.Sort = "receiveDate desc"
    End Sub

    Public Sub AcVdNimYOw9xUliBG(ByVal e As Foxtable.ControlEventArgs)
        ' Raises the 查询 button's click, so this control reruns whatever that handler does.
        e.Form.Controls("查询").PerformClick
    End Sub

    Public Sub APykhd6vzzj87p9J7(ByVal e As Foxtable.FormEventArgs)
        ' The shared captioning function is given the grid's name; the 已复核 style is then
        ' registered on the grid's DataTable for later use by row styling.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
         ''设置行样式
        Dim Filtertable = Tables(e.Form.Name & "_Table1")
        Filtertable.DataTable.AddUserStyle("已复核",color.lime,color.black)
  
    End Sub

    Public Sub AgsokIRd21htzlq2O(ByVal e As Foxtable.FormEventArgs)
        ' The warehouse id is read from a Vars entry, so it must be set by whatever opens this
        ' form; it is also shown in the wId control.
        Dim warehouseId As Integer = Vars.Var("窗口传递参数数字")      
        e.Form.Controls("wId").value = warehouseId
        Dim Filtertable = Tables(e.Form.Name & "_Table1")
        ' Only stock rows with a positive quantity in that warehouse are loaded; Load(true)
        ' reloads with the new LoadFilter.
        Filtertable.DataTable.LoadFilter = "a.cInvNum> 0 and a.wId =" & warehouseId
        Filtertable.DataTable.Load(true)

        ' str1 and str2 are parallel arrays, so the field name and caption at the same index
        ' belong together and both arrays must keep the same length.
        Dim str1 As String() = { "cInvName",  "cInvStd",  "cInvUnit",  "cInvNum",  "beBatch",  "factoryName",  "batchNum",  "enabledDate",  "place",  "alias"}
        Dim str2 As String() = { "物料名称", "规格", "主单位", "数量", "是否批次相关", "生产厂家", "批号", "有效期", "存放位置", "别名"}
        Dim i As Integer
        For i = 0 To str1.Length - 1
            Filtertable.Cols(str1(i)).Caption = str2(i)
        Next
        Filtertable.DataTable.BuildHeader
        ' Quantities are shown with six decimal places.
        Filtertable.DataTable.DataCols("cInvNum").SetFormat("0.000000")

        Filtertable.DataTable.DataCols.Add("是否已调用",gettype(string))
        Dim Table = DataTables("物料管理子表")
        ' A loaded row is flagged 是 when 物料管理子表 already holds a row with the same material number
        ' and batch; other rows keep the new column empty.
        For Each r As Foxtable.Row In Filtertable.Rows
            Dim num As Integer = r.item("cInvId")
            Dim str As String = r.item("batchNum")                      
            If Table.Find("物料编号=" & num & " and 批号 ='" & str  & "'") IsNot Nothing Then
                r.Item("是否已调用") = "是"              
            End If
        Next
        Filtertable.DataTable.AddUserStyle("已调用",color.lime,color.black)
    End Sub

    Public Sub AUNm8cE99VrtYwDfG(ByVal e As Foxtable.ControlEventArgs)
        ' The one search text is matched as a substring against name, staff number and company
        ' email, and any one match keeps the row.
        Tables("G销售协调_销售员管理_Table1").Filter = "  员工姓名  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  员工编号  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%' or 公司邮箱  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'   "
    End Sub

    Public Sub A3MBPj0Z4CQ2F6jTc(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text <> "" Then
            ' An empty search box sets "1=1", which keeps every row.
            Tables(e.Form.Name & "_Table2").Filter = "staffId like '%" & Replace(e.Sender.Text, "'", "''") & "%' or 部门分组 like '%" & Replace(e.Sender.Text, "'", "''") & "%' or 员工姓名 like '%" & Replace(e.Sender.Text, "'", "''") & "%'"
        Else
            Tables(e.Form.Name & "_Table2").Filter = "1=1"
        End If
    End Sub

    Public Sub ArFHUqBItBOG3Z0Nu(ByVal e As Foxtable.ControlEventArgs)
        Dim searchText As String = Replace(e.Sender.text, "'", "''")
        Dim str As String
        For Each a As String In {"员工姓名", "员工编号", "医院名称", "科室"}
            ' Builds " or 员工姓名 like '%x%' or 员工编号 like ...", with a leading " or " before the
            ' first field.
            str = str & " or " & a & " like '%" & searchText & "%'"
        Next
        ' The leading " or " is stripped: Trim gives "or 员工姓名...", Trim("o") drops the o and
        ' Trim("r") drops the r; the end is a quote, so nothing is removed there.
        str = str.Trim().Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = str
    End Sub

    Public Sub AMk7GsnMRR4JQbyXu(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub A9Eg836XGNpoqLIFG(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("label2").text = e.Sender.text
    End Sub

    Public Sub AOqQtpE7vWxEXw8Ol(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("点刺_销量统计").Show()

    End Sub

    Public Sub AXflCmiZSRc8dcLoA(ByVal e As Foxtable.ControlEventArgs)
        Dim CheckBox As Foxtable.WinForm.CheckBox = e.Form.Controls("CheckBox1")
        CheckBox.checked=True

    End Sub

    Public Sub AleVJan5Nh5Jh1XmY(ByVal e As Foxtable.ControlEventArgs)
        ' Form name and the two pipe-separated lists go through Vars; fields pair by position, so
        ' 员工编号 fills staffId and 员工姓名 fills staffName.
        Foxtable.OO_00oOO.Vars.Var("通用模块_传递窗口名称") = e.Form.Name
        Foxtable.OO_00oOO.Vars.Var("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Foxtable.OO_00oOO.Vars.Var("通用模块_传递控件接收字段") = "staffId|staffName"
        Foxtable.OO_00oOO.Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub AuOvEKTzfYA2zM7ON(ByVal e As Foxtable.TreeViewEventArgs)
        Dim filter As string

        ' A level-1 node limits rows to one entry person, by the node's name.
        If e.Node.Level = 1 Then
            filter="录入人姓名= '" & Replace(e.Node.Name, "'", "''") & "' "
        End If

        If e.Form.Controls("全部3").checked = True Then
            filter=filter
        ElseIf e.Form.Controls("录入3").checked = True Then
            ' Status clauses start with "and", so they are meant to follow a person condition
            ' already in filter.
            filter=filter & "and 状态='录入'"
        ElseIf e.Form.Controls("待审3").checked = True Then
            filter=filter & "and 状态='待审'"
        ElseIf e.Form.Controls("已审3").checked = True Then
            filter=filter & "and 状态='已审'"
        ElseIf e.Form.Controls("删除3").checked = True Then
            filter=filter & "and 状态='删除'"
        End If

        If e.Node.Level = 0 Then
            ' At level 0 the person condition becomes "not empty"; for example with 录入3 checked
            ' the result is " 录入人姓名<>'' and 状态='录入'".
            filter = " 录入人姓名<>'' " & filter
        End If
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filter
        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder =" 录入日期 desc "
        Tables(e.Form.Name & "_Table1").DataTable.Load(true)
    End Sub

    Public Sub A6MplhMjxTweXQoeK(ByVal e As Foxtable.ControlEventArgs)
        ' The new-employee form opens only when ZMQX returns true for this permission key.
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_人员信息编辑") Then
            Foxtable.OO_00oOO.Forms("劳资模块_人员档案_新增员工new").Show()
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub

    Public Sub Al2hBmGOHgjzdPB0h(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("费控_商务流向").Show()
    End Sub

    Public Sub Ak5GNRQcPQ4N65UG6(ByVal e As Foxtable.ControlEventArgs)
        ' A current row is needed in 我的市场, and both its hospital and its department must be
        ' non-empty.
        If Tables("销售模块_工作台_我的市场").Current Is Nothing OrElse (Tables("销售模块_工作台_我的市场").Current("终端医院名称") = "" Or Tables("销售模块_工作台_我的市场").Current("科室名称") = "") Then
            MessageBox.Show("添加客户信息必须先选择对应的科室!")
        Else
            Foxtable.OO_00oOO.Forms("销售模块_工作台_新增客户信息").Open()
        End If
    End Sub

    Public Sub AsErwsXtXXpXpdwXg(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("屏蔽离职销售员").checked = true Then
            Tables(e.Form.Name & "_Table33").Filter = " 雇佣状态= '在职'"
        Else
            ' A blank filter removes the employment-status limit and shows every row.
            Tables(e.Form.Name & "_Table33").Filter = " "
        End If
    End Sub

    Public Sub A0pUcM7p1s0Gqpeis(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd = New SaveFileDialog
        sfd.filter = "Excel文件|*.xls"
        If sfd.ShowDialog = DialogResult.Ok Then
            Dim flags As SaveExcelFlags = New SaveExcelFlags()
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            ' Only the listed columns are made visible with these widths; VisibleOnly then exports
            ' just those columns, and the export file is opened straight after saving.
            Tables(e.Form.Name & "_Table1").SetColVisibleWidth("companyName|203|companyShortName| 100|bankType| 100|bankName| 100|day_limit|80|month_limit|80|year_limit|80|single_limit|80|count_limit|80|status|80")
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", flags)
            Dim proc = New Foxtable.Process()
            proc.File = sfd.FileName
            proc.Start()
            ' The captioning function runs again after export and also when the dialog is
            ' cancelled.
            Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Else
            Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        End If
    End Sub

    Public Sub A3sKUC0KExtAMn24C(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("销量模块_自定义价格市场").Show()
    End Sub

    Public Sub A72LCcjhziTOb2JD4(ByVal e As Foxtable.ControlEventArgs)
        If Tables("V招聘模块_招聘人才库").Current("九型结果") <> "" And Tables("V招聘模块_招聘人才库").Current("九型结果") IsNot Nothing Then
            Dim v As String = tables("V招聘模块_招聘人才库").Current("九型结果")
            Dim arr() As String = v.Split(":")
            ' Nine colon-separated parts are needed and they are stored in reverse order; for
            ' "a:b:c:d:e:f:g:h:i", 长 gets a and 我9 gets i.
            If arr.Length = 9 Then
                tables("V招聘模块_招聘人才库").Current("我9") = arr(8)
                tables("V招聘模块_招聘人才库").Current("和") = arr(7)
                tables("V招聘模块_招聘人才库").Current("公") = arr(6)
                tables("V招聘模块_招聘人才库").Current("司") = arr(5)
                tables("V招聘模块_招聘人才库").Current("共") = arr(4)
                tables("V招聘模块_招聘人才库").Current("同") = arr(3)
                tables("V招聘模块_招聘人才库").Current("来") = arr(2)
                tables("V招聘模块_招聘人才库").Current("成") = arr(1)
                tables("V招聘模块_招聘人才库").Current("长") = arr(0)

            Else
                MsgBox("九型测试结果格式不正确")
            End If
        End If
    End Sub

    Public Sub AbWU5kxF2nUFFHBME(ByVal e As Foxtable.ControlEventArgs)
        ' The search text is matched as a substring against hospital or province.
        Tables(e.Form.Name & "_Table1").Filter = "  医院  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  省份  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  "

    End Sub

End Module
