' Event handlers for forms and controls in the Foxtable module, each wired to one form, button,
' text box or tree view. Most handlers rebuild the Filter or LoadFilter of a table named after the
' current form plus "_Table1", or of a fixed table, from text typed by the user. Others check a
' record or a permission before saving or opening a form, pass values to other forms through
' shared Vars or control values, or trigger another button's click handler. Option Compare Text
' makes the string comparisons here case-insensitive.
Option Compare Text
Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Entity
Imports System.Web
Imports C1.Win.C1FlexGrid
Imports Foxtable.Util
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports System.Data.SqlClient

Partial Public Module UserCode

    Public Sub AkaPb7MA4TqrzoPjS(ByVal e As Foxtable.ControlEventArgs)
        ' Each search term has its single quotes doubled so it stays inside the Like literal. An
        ' empty box gives Like '%%', which matches every row whose value is not null.
        Foxtable.Tables(e.Form.Name & "_Table1").Filter = "  员工编号  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 员工姓名  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 公司邮箱  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'    "
    End Sub

    Public Sub Ai6irz6tS83hmYkVf(ByVal e As Foxtable.ControlEventArgs)
        '将equity.1,equity.2,equity.3,equity.4，分别取值到四个字段里面

        If Tables("V招聘模块_招聘人才库").Current("四型结果") <> "" And (Tables("V招聘模块_招聘人才库").Current("四型结果") IsNot Nothing) Then
            Dim str As String = Tables("V招聘模块_招聘人才库").Current("四型结果")
            Dim sep() As String = {":"}
            ' StringSplitOptions.None keeps empty parts. For example, "3:5:1:2" gives four parts
            ' written in order to the four columns, while "3:5:1" gives three parts and only shows
            ' the message, leaving the columns unchanged.
            Dim spl() As String = str.Split(sep, StringSplitOptions.None)
            If spl.Length = 4 Then
                Tables("V招聘模块_招聘人才库").Current("我") = spl(0)
                Tables("V招聘模块_招聘人才库").Current("武") = spl(1)
                Tables("V招聘模块_招聘人才库").Current("生") = spl(2)
                Tables("V招聘模块_招聘人才库").Current("物") = spl(3)

                Exit Sub
            Else
                MsgBox("四型测试结果格式不正确")
                Exit Sub
            End If


        End If

    End Sub

    Public Sub ArIu7VID7x1aFMmP3(ByVal e As Foxtable.ControlEventArgs)
        Dim tmp As String = Forms("V招聘模块_简历查看new").Controls("职位").text
        ' The job text is passed to a named user function, and only the result "销售" lets the
        ' status be set.
        If Functions.Execute("简历库判断销售非销售", tmp) = "销售" Then

        Else
            MsgBox("该状态仅支持销售")
            Exit Sub
        End If
        ' The clicked button's Name becomes the status value, so each button must be named exactly
        ' as the status it stands for.
        Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
        e.Form.Close()

    End Sub

    Public Sub AfFyMiwvTxevCEKOX(ByVal e As Foxtable.ControlEventArgs)

        If e.Sender.Text <> "" Then

            Tables(e.Form.Name & "_Table1").Filter = "template like '%" & e.Sender.Text.Replace("'", "''") & "%' or staffId like '%" & e.Sender.Text.Replace("'", "''") & "%' or staffName like '%" & e.Sender.Text.Replace("'", "''") & "%' or role like '%" & e.Sender.Text.Replace("'", "''") & "%' "
        Else
            ' An empty search box resets the filter to "1=1", which shows every row.
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If


    End Sub


    Public Sub AWxbFmlV3JImWPKl6(ByVal e As Foxtable.FormEventArgs)

        Dim C As C1.Win.C1Command.C1NavBar


        ' BaseControl exposes the underlying C1NavBar so its collapse setting can be changed when
        ' the form loads.
        C = e.Form.Controls("NavBar1").BaseControl
        C.AllowCollapse = True

    End Sub

    Public Sub Amc69Zk5H5H6CxjW8(ByVal e As Foxtable.ControlEventArgs)

        Dim d As New SaveFileDialog()
        d.Filter = "Excel文件|*.xls"

        ' A cancelled dialog skips both the export and the launch.
        If d.ShowDialog = DialogResult.OK Then

            Dim Flags As New SaveExcelFlags
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            ' Only visible rows are written, with row numbers and cell styles, to the named sheet.
            Tables(e.Form.Name & "_Table1").SaveExcel(d.FileName, "医院清单", Flags)

            Dim p As New Foxtable.Process
            p.File = d.FileName
            ' Starting a process on the saved path opens the file in whatever program the system
            ' associates with it.
            p.Start()
        End If

    End Sub

    Public Sub AdtFsFfn6mgkgPDgU(ByVal e As Foxtable.ControlEventArgs)

        ' The permission key is checked through the user function ZMQX, and the form opens only
        ' when it returns True.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调主管") Then

            Forms("考勤管理_销售导入考试成绩").Show()
        Else
            MsgBox("你没有权限")

        End If
    End Sub

    Public Sub ATT6nMyp7hstXOVMV(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Controls("筛选").PerformClick()


    End Sub

    Public Sub AtPdp7jNYFrRUZbvB(ByVal e As Foxtable.ControlEventArgs)


        ' Checks run in order, so a locked status blocks saving first, and only the first empty
        ' required field is reported.
        If Tables("销售模块_周计划表").Current("审核状态") = "已审核" Or Tables("销售模块_周计划表").Current("审核状态") = "已超期" Then
            MessageBox.Show("已审核计划无法编辑保存!")
        ElseIf Tables("销售模块_周计划表").Current.IsNull("上月实际新增") Then
            MessageBox.Show("上月实际新增必填项!")
        ElseIf Tables("销售模块_周计划表").Current.IsNull("上月实际销量") Then
            MessageBox.Show("上月实际销量必填项!")
        ElseIf Tables("销售模块_周计划表").Current.IsNull("本月计划新增") Then
            MessageBox.Show("本月计划新增必填项!")
        ElseIf Tables("销售模块_周计划表").Current.IsNull("本月计划销量") Then
            MessageBox.Show("本月计划销量必填项!")
        ElseIf Tables("销售模块_周计划表").Current.IsNull("本月至今新增") Then
            MessageBox.Show("本月至今新增必填项!")
        Else
            Tables("销售模块_周计划表").Current.Save()
            ' The detail table is reloaded after the save so it reflects the saved plan before the
            ' form closes.
            Tables("销售模块_周计划明细表").DataTable.Load()
            e.Form.Close()
        End If


    End Sub

    Public Sub ALx5BecYqq3hZKryP(ByVal e As Foxtable.TreeViewEventArgs)

        Dim filterStr As String = ""
        ' The node's Name is used as a prefix, so rows whose department code begins with it are
        ' shown.
        filterStr = "部门代码 like '" & CType(e.Node, CustomTreeNodeProperty).Name & "%'"
        Tables("基础档案_组织架构_负责人选择_table1").Filter = filterStr


    End Sub

    Public Sub AX4S7YXx9WDPiKIX5(ByVal e As Foxtable.ControlEventArgs)

        ' The table is loaded only when it is not already in DataTables, so it is never loaded
        ' twice.
        If DataTables.Contains("商务模块_商业公司进出存") = True Then

        Else
            DataTables.Load("商务模块_商业公司进出存")

        End If

        Forms("商务模块_流向管理_商业公司历史进出存").Show()
    End Sub


    Public Sub AfDnzxOtv2BXpKNHg(ByVal e As Foxtable.ControlEventArgs)
        ' Val reads the leading number and gives 0 for empty text. For example, "-120" is copied
        ' into the deduction box, while "80" or "" clears it.
        If Val(e.Form.Controls("合计").text) < 0 Then
            e.Form.Controls("扣款").text = e.Form.Controls("合计").text
        Else
            e.Form.Controls("扣款").text = ""
        End If

        e.Form.Controls("一级营销中心审核").text = e.Form.Controls("合计").text
    End Sub


    Public Sub ACmCc4osrabw8V8Lz(ByVal e As Foxtable.TreeViewEventArgs)

        ' The node text is escaped and combined with fixed conditions into the LoadFilter, and
        ' Load then fetches only the matching rows.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 架构 like '%" & CType(e.Node, CustomTreeNodeProperty).Text.Replace("'", "''") & "%'  and moneyBeClear = 0 and 职员身份 ='销售'  "
        Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub

    Public Sub A3T9Sz0AjwrRgwF8j(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("刷新").PerformClick()

    End Sub

    Public Sub AxdYfxRbvPesfKoGe(ByVal e As Foxtable.ControlEventArgs)

        Foxtable.Tables("基础档案_员工").Filter = "  员工编号  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 员工姓名  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'  or 公司邮箱  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'    "
    End Sub

    Public Sub AXrAD4BWFHSinAtEp(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "生产_电力监控_报表_电能报表", 1)

    End Sub

    Public Sub AYlPoSNjNgVBjryLG(ByVal e As Foxtable.ControlEventArgs)
        ' 生成分组汇总

        Dim Table As Table, Group As SubtotalGroup
        Table = Foxtable.Tables("医易网销量_Table1")
        '清除原有分组汇总
        table.SubtotalGroups.Clear()
        '设置分组栏第一列显示明细数据
        table.GroupAboveData = True
        '设置显示树形结构
        table.TreeVisible = True
        '设置分组汇总时，自动展开所有节点
        table.SpillNode = True

        '第一个分组汇总
        Group = New Foxtable.SubtotalGroup()
        group.Aggregate = Foxtable.AggregateEnum.Sum
        group.GroupOn = "配送药店"
        group.TotalOn = "1号,2号,3号,4号,5号"
        ' {0} is replaced by each group's value of the grouping column.
        group.Caption = "{0} 小计"
        table.SubtotalGroups.Add(group)



        '执行分组汇总
        table.Subtotal()

    End Sub

    Public Sub AuJsjTqDwXs2zP8l4(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Controls("归零").performClick()

    End Sub

    Public Sub A2npkz1G1jgLn7xOp(ByVal e As Foxtable.ControlEventArgs)

        If e.Sender.Value Is Nothing Then
            ' Cancelling the event when the control holds no value keeps the empty value from
            ' being accepted.
            e.Cancel = True
        End If
    End Sub

    Public Sub ATr4195Hno6xU2gn5(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("省份").text = "全部"
    End Sub

    Public Sub Aoq4xEs923gFNyigW(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("staffIds").Value = ""
        e.Form.Controls("staffNames").Value = ""
    End Sub


    Public Sub Ay7WcKwrQLvgkNSCI(ByVal e As Foxtable.ControlEventArgs)

        Dim searchString As String = e.Sender.text
        Dim filter As String
        Dim EName() As String = {"sDeviceNum", "sAssetName", "sStyle", "newDeviceNum", "sAssetNum", "sFirstDutyName", "sStyleRemarks"}
        For Each name As String In EName
            ' Because filter starts as Nothing and &= treats it as empty, the first term also
            ' begins with " or ".
            filter &= " or " & name & " Like '%" & searchString.Replace("'", "''") & "%'"
        Next
        ' Trim removes the outer spaces, Trim("o") removes the leading "o", and Trim("r") removes
        ' the "r". For example, " or sDeviceNum Like '%ab%' or ..." becomes " sDeviceNum Like
        ' '%ab%' or ...". The end always is "%'", so it is untouched.
        filter = filter.Trim().Trim("o").Trim("r")

        Tables(e.Form.Name & "_Table1").Filter = filter

    End Sub

    Public Sub AtMGcRmyuUJi13wII(ByVal e As Foxtable.ControlEventArgs)

        ' These shared Vars tell the generic selection form which window, source field and
        ' receiving control to use, so they are set before it opens.
        Foxtable.Vars("通用模块_传递窗口名称") = "销售协调销售架构管理编辑人员架构"
        Foxtable.Vars("通用模块_传递数据来源字段") = "部门代码"
        Foxtable.Vars("通用模块_传递控件接收字段") = "部门代码"
        Foxtable.Forms("通用模块_组织架构_选择").Open()

    End Sub


    Public Sub A79vNnJO1NbU8LD2I(ByVal e As Foxtable.ControlEventArgs)

        ' The calculation runs only when the sender's value is 1, and valuechange is reset to 0
        ' once it finishes.
        If e.Sender.Value = 1 Then

            ' Empty boxes count as 0. For example, sales of 10000 at a ratio of 0.05 give a usable
            ' amount of 500.
            Dim sales As Double = IIf(e.Form.Controls("salesMoney").Text = "", 0, e.Form.Controls("salesMoney").Text)
            Dim standard_ratio As Double = IIf(e.Form.Controls("standard_ratio").Text = "", 0, e.Form.Controls("standard_ratio").Text)
            Dim usable As Double = Math.Round(sales * standard_ratio, 2)
            e.Form.Controls("usable").Value = usable

            Dim actual_sc As Double = IIf(e.Form.Controls("actual_sc").Text = "", 0, e.Form.Controls("actual_sc").Text)
            Dim actual_kh As Double = IIf(e.Form.Controls("actual_kh").Text = "", 0, e.Form.Controls("actual_kh").Text)
            Dim actual_tf As Double = IIf(e.Form.Controls("actual_tf").Text = "", 0, e.Form.Controls("actual_tf").Text)
            Dim actual_ll As Double = IIf(e.Form.Controls("actual_ll").Text = "", 0, e.Form.Controls("actual_ll").Text)
            Dim actual_fz As Double = IIf(e.Form.Controls("actual_fz").Text = "", 0, e.Form.Controls("actual_fz").Text)
            Dim blance As Double = IIf(e.Form.Controls("blance").Text = "", 0, e.Form.Controls("blance").Text)
            ' Continuing the example, spending of 100 + 50 with a balance of 20 gives a surplus of
            ' 500 - 150 + 20 = 370.
            Dim surplus As Double = usable - actual_sc - actual_kh - actual_tf - actual_ll - actual_fz + blance
            e.Form.Controls("surplus").Text = surplus
            ' This guards against division by zero. With a usable amount of 500, the ratios are
            ' 0.3 and 0.74, and with a usable amount of 0, both are shown as 0.
            If usable <> 0 Then

                e.Form.Controls("actual_ratio").Text = Math.Round((actual_sc + actual_kh + actual_tf + actual_ll + actual_fz) / usable, 2)
                e.Form.Controls("surplus_ratio").Text = Math.Round(surplus / usable, 2)

            Else
                e.Form.Controls("actual_ratio").Text = 0.0
                e.Form.Controls("surplus_ratio").Text = 0.0
            End If

            e.Form.Controls("valuechange").Value = 0

        End If


    End Sub


End Module
