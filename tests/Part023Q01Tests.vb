Imports System.IO
Imports Foxtable
Imports Xunit

''' <summary>023_Foxtable, the handlers of the files in shared/jobs/f023_q01: each job raised through the host as it binds them.</summary>
Public Class Part023Q01Tests

    Public Sub New()
        Start("023_Foxtable")
        Grant()
    End Sub

    Private Shared Sub Grant(ByVal ParamArray keys() As String)
        Host.LoadPart("024_part").GetType("UserCode").GetField("_初始加载权限").SetValue(Nothing, String.Concat(keys.Select(Function(k) "【" & k & "】")))
    End Sub

    ''' <summary>A form with controls of type T, named and holding the values given as name, value pairs.</summary>
    Private Shared Function FormWith(Of T As {WinForm.Control, New})(ByVal name As String, ByVal ParamArray values() As Object) As WinForm.Form
        Dim f As WinForm.Form = Forms.Add(name)
        For i As Integer = 0 To values.Length - 1 Step 2
            Dim c As T = f.Controls.Add(Of T)(CStr(values(i)))
            c.Value = values(i + 1)
            If TypeOf values(i + 1) Is String Then c.Text = CStr(values(i + 1))
        Next
        Return f
    End Function

    ''' <summary>Binds a new control of the form to the handler and raises the event; returns the message texts.</summary>
    Private Shared Function Run(ByVal f As WinForm.Form, ByVal handler As String, Optional ByVal eventName As String = "Click", Optional ByVal answer As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK, Optional ByVal sender As String = "按钮") As List(Of String)
        Dim c As WinForm.Control = If(f.Controls.Contains(sender), CType(f.Controls(sender), WinForm.Control), f.Controls.Add(Of WinForm.Button)(sender))
        c.Bind(eventName, handler)
        Return MessageBoxes.Answer(Sub() c.Raise(eventName), answer)
    End Function

    <Fact>
    Public Sub StaffMailGetsItsSuffixOnceAndAShortPhoneIsRefused()
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("人员信息", "公司邮箱", "zs", "通讯电话", "1380000000")
        Run(f, "AgHNY877KbfJs7gkY", "Leave", sender:="公司邮箱")
        Run(f, "AgHNY877KbfJs7gkY", "Leave", sender:="公司邮箱")
        Assert.Equal("zs@company.example", f.Controls("公司邮箱").Text)
        Assert.Equal({"格式错误"}, Run(f, "ValidatePhone", "Validating", sender:="通讯电话"))
        Assert.Same(f.Controls("通讯电话"), f.ActiveControl)
    End Sub

    <Fact>
    Public Sub RosterSearchJoinsTheLikeConditionsAndLeavesEmptyExactOnesOut()
        Exec("create table 员工 (员工编号 text, 员工姓名 text, 公司邮箱 text, 省份 text, 城市 text, 劳动合同类型 text, 人员类别 text, 职员身份 text, 是否选中 integer)",
             "insert into 员工 values ('1', '张三', '', '', '', '', '', '', null), ('2', '李四', '', '', '', '', '', '', null), ('3', '张五', '', '', '', '', '', '', 1)")
        Dim f As WinForm.Form = FormWith(Of WinForm.TextBox)("通讯录", "条件一", "张", "条件二", "", "条件三", "", "条件四", "", "条件五", "", "条件六", "", "条件汇总", "")
        Dim t As Table = Grid("通讯录_Table2", "Select * From 员工")
        Run(f, "FilterByConditions")
        Dim text As String = f.Controls("条件汇总").Text
        Assert.StartsWith("(是否选中 is null or 是否选中 <> 1 ) and (员工编号 like '%张%'  or 员工姓名 Like '%张%'", text)
        Assert.DoesNotContain("=", text.Replace("<>", ""))
        Assert.Equal({"张三"}, t.Rows.Select(Function(r) CStr(r("员工姓名"))))
    End Sub

    <Fact>
    Public Sub RosterTenureIsDaysOver365()
        Exec("create table 员工 (入职日期 datetime, 离职日期 datetime, 雇佣状态 text)", "insert into 员工 values ('2020-01-01', '2021-12-31', '离职')")
        Dim f As WinForm.Form = Forms.Add("花名册")
        Dim t As Table = Grid("花名册_Table1", "Select * From 员工")
        Run(f, "AizCuDgOEU8A7KVBA")
        Assert.Equal(2.0, CDbl(t.Rows(0)("在职时长")))
    End Sub

    <Fact>
    Public Sub ContractStartDateSetsTrialAndEndDates()
        Dim f As WinForm.Form = FormWith(Of WinForm.ComboBox)("合同编辑", "contractType", "劳动合同", "laborContractType", "初签", "personType", "销售")
        For Each n As String In {"startDate", "endDate", "trialEndDate"}
            f.Controls.Add(Of WinForm.DateTimePicker)(n)
        Next
        f.Controls("startDate").Value = #3/1/2024#
        Run(f, "AvSrIURPbnNxuHokn", "ValueChanged", sender:="startDate")
        Assert.Equal(#8/31/2024#, f.Controls("trialEndDate").Value)
        Assert.Equal(#2/28/2027#, f.Controls("endDate").Value)
        f.Controls("contractType").Value = "实习协议"
        f.Controls("startDate").Value = #7/1/2024#
        Run(f, "AvSrIURPbnNxuHokn", "ValueChanged", sender:="startDate")
        Assert.Equal(#6/30/2025#, f.Controls("endDate").Value)
    End Sub

    <Fact>
    Public Sub ResignationReasonsFollowTheKindAndTenureIsInMonths()
        Dim f As WinForm.Form = FormWith(Of WinForm.ComboBox)("离职", "离职类别", "被动", "离职原因", "")
        Run(f, "AZeIYkueoyiclEIw7", "SelectedIndexChanged", sender:="离职类别")
        Assert.Equal("纪律|业绩|其他", f.Controls("离职原因").ComboList)
        f.Controls("离职类别").Text = "其他"
        Run(f, "AZeIYkueoyiclEIw7", "SelectedIndexChanged", sender:="离职类别")
        Assert.Equal("连续旷工|其他", f.Controls("离职原因").ComboList)
        Dim g As WinForm.Form = FormWith(Of WinForm.DateTimePicker)("离职编辑", "入职日期", #1/1/2024#, "离职日期", #7/1/2024#)
        g.Controls.Add(Of WinForm.TextBox)("任职期限")
        Run(g, "A6FY344isXNFpAP11", "ValueChanged", sender:="离职日期")
        Assert.Equal(6.0, CDbl(g.Controls("任职期限").Value))
    End Sub

    <Fact>
    Public Sub ResignationDeleteAsksAndNeedsARow()
        Exec("create table 离职 (_Identify integer primary key, 姓名 text)", "insert into 离职 (姓名) values ('O''Hara'), ('b')")
        Dim f As WinForm.Form = Forms.Add("劳资模块_人员离职_离职管理")
        Dim t As Table = Grid("劳资模块_人员离职_离职管理_table1", "Select * From 离职")
        Assert.Equal({"确认删除该O'Hara吗?"}, Run(f, "AMK8aqoNYfRe67xiW", answer:=Windows.Forms.DialogResult.No))
        Assert.Equal(2, t.Rows.Count)
        Run(f, "AMK8aqoNYfRe67xiW", answer:=Windows.Forms.DialogResult.Yes)
        Assert.Equal({"b"}, t.Rows.Select(Function(r) CStr(r("姓名"))))
        Assert.Equal(1L, CLng(New SQLCommand With {.CommandText = "Select Count(*) From 离职"}.ExecuteScalar()))
    End Sub

    <Fact>
    Public Sub ResignationFlowNodeGoesBackToTheCoordinator()
        Exec("create table 流程 (当前状态 text, 流程退回状态 text)", "insert into 流程 values ('5劳资专员', null)")
        Dim f As WinForm.Form = Forms.Add("退回")
        Dim t As Table = Grid("G劳资模块_销售离职流程表_Table2", "Select * From 流程")
        f.Show()
        Run(f, "ASomOvhA5zolyTNF4")
        Assert.Equal("5劳资专员", t.Current("流程退回状态"))
        Assert.Equal("2协调专员", t.Current("当前状态"))
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub OrganisationNodeFiltersStaffByCodePrefix()
        Exec("create table 员工 (部门代码 text)", "insert into 员工 values ('01'), ('0102'), ('02'), (''), (null)")
        Dim f As WinForm.Form = Forms.Add("组织架构管理")
        Dim tree As WinForm.TreeView = f.Controls.Add(Of WinForm.TreeView)("TreeView1")
        Dim staff As Table = Grid("基础档案_员工", "Select * From 员工")
        tree.Bind("NodeClick", "AttJDpTL9EWroMft8")
        tree.SelectedNode = tree.Nodes.Add("01")
        tree.Raise("NodeClick", tree.SelectedNode)
        Assert.Equal("部门代码 like '01%'", staff.Filter)
        Assert.Equal(2, staff.Rows.Count)
        tree.SelectedNode = tree.Nodes.Add("未分配部门人员")
        tree.Raise("NodeClick", tree.SelectedNode)
        Assert.Equal(2, staff.Rows.Count)
        Forms.Add("组织架构添加子节点")
        tree.SelectedNode = Nothing
        Assert.Equal({"尚未选择节点!"}, Run(f, "AmcfRVTVRFApDw4D0"))
        Assert.False(Forms("组织架构添加子节点").Opened)
    End Sub
End Class
