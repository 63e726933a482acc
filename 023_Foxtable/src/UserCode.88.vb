' Handlers for Foxtable form and control events: they show, hide or clear fields, open other
' forms, call named functions through Functions.Execute, and filter or load tables whose names are
' the form name plus "_Table1". Some handlers only forward a click to another button, so two
' controls run the same code. One handler mails each row of a table, pausing between messages.
' Another searches a tree and wraps around to the start. Option Compare Text makes = comparisons
' on strings in this module case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web.Mail
Imports Foxtable
Imports Foxtable.Controls
Imports Foxtable.Util
Imports Foxtable.Printing
Imports System.Net.Mail
Imports System.Web
Imports System.IO
Imports System.Threading
Imports System.Text.Encoding
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports AesForJwm.ToolClass
Imports System.Web.Security.AntiXss
Imports System.Net.Sockets
Imports Foxtable.WinForm

''' <summary>
'''     用户代码
''' </summary>
Partial Public Module UserCode
#Region "业务事件"
#Region "变更性质"
    '2022-3-7 修改变更
    Public Sub AnPPXNYyxNQAqqFya(ByVal e As Foxtable.ControlEventArgs)
        ' A labor contract shows the laborContractType field; any other type clears it before
        ' hiding it, so no stale subtype is left behind.
        If e.Sender.text = "劳动合同" Then
            e.Form.Controls("laborContractType").Visible = True
        Else
            e.Form.Controls("laborContractType").text = ""
            e.Form.Controls("laborContractType").Visible = False
        End If

        ' A labor service contract hides wage1 and sets it to Nothing; other types show it again
        ' but do not restore the cleared value.
        If e.Sender.text = "劳务合同" Then
            e.Form.Controls("wage1").Visible = False
            e.Form.Controls("wage1").value = Nothing
        Else
            e.Form.Controls("wage1").Visible = True
        End If

    End Sub
#End Region

#Region "非销计算状态"
    '非销考勤统计 按条件计算
    Public Sub A8kNyCnAdZqVyQ8mS(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the year and month controls' values to the named calculation function.
        Functions.Execute("按照年月计算非销考勤状态", e.Form.Controls("年").Value, e.Form.Controls("月份").Value)
    End Sub
#End Region

#Region "窗口"
    '窗口
    Public Sub AAPP8WILmktByf87Q(ByVal e As Foxtable.FormEventArgs)
        ' Reads the shared value the opening code stored in Vars; if the opener did not set it
        ' first, id gets whatever value was left there.
        e.Form.Controls("id").value = Vars.Var("窗口传递参数数字")
    End Sub
#End Region

#Region "关闭窗口"
    Public Sub A7ESlSMzPGBdh4aWy(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
#End Region

#Region "从三级分销更新库存"
    '销售模块_上分产品列表中 加入后 自动在门店销售列表内创建
    Public Sub AIGTJ5IjGaPChXdrl(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售模块_畅皓_从三级分销创建库存").Show()
    End Sub
#End Region

#Region "流向管理"
    Public Sub AGlGpdlZj62ziW4pj(ByVal e As Foxtable.ControlEventArgs)
        Forms("内勤模块_费用计算_流向管理").Show()
    End Sub
#End Region

#Region "直销报销_知会内勤"
    Public Sub AVRmf3O9aBsIjHrjB(ByVal e As Foxtable.ControlEventArgs)
        ' Shows 0/total before the loop, and DoEvents repaints the button because the loop runs on
        ' the UI thread.
        e.Form.Controls("Button2").text = "4.正在发送(0/" & Tables("直销系统_流转单").Rows.Count & ")"
        Application.DoEvents()
        Dim i As Integer = 0
        For Each Row As Row In Tables("直销系统_流转单").Rows
            Dim content As String
            Dim title, receive As String
            title = Row("报销人") & " 您的报销流转信息" & Row("年") & "年" & Row("月") & "月"
            content = vbCrLf
            content += "年:" & Row("年") & vbCrLf
            content += "月:" & Row("月") & vbCrLf
            content += "负责内勤:" & Row("内勤") & vbCrLf & vbCrLf
            content += "工号:" & Row("工号") & vbCrLf
            content += "报销人:" & Row("报销人") & vbCrLf
            content += "报销单据张数:" & Row("报销单据张数") & vbCrLf
            content += "报销金额:" & Row("报销金额") & vbCrLf
            content += "一级营销中心审核金额:" & Row("一级营销中心审核金额") & vbCrLf
            content += "营销中心备注:" & Row("营销中心备注") & vbCrLf
            content += "财务专员备注:" & Row("财务专员备注") & vbCrLf
            content += "出纳实际支付或汇出金额:" & Row("出纳实际支付或汇出金额") & vbCrLf
            content += "区域:" & Row("区域") & vbCrLf
            content += vbCrLf & "==================================================================="
            content += vbCrLf & "请勿回复该邮件,如有疑问请联系负责内勤" & vbCrLf
            ' The recipient list is comma-separated: the row's mailbox plus a fixed notification
            ' address.
            receive = Row("邮箱") & ",hr.notice@company.example"
            Functions.Execute("sendboxfrommsg", title, receive, content)
            i = i + 1
            ' Every row is sent whatever its current 发送状态 value, so running this again sends all
            ' rows again.
            Row("发送状态") = True
            e.Form.Controls("Button2").text = "4.正在发送(" & i & "/" & Tables("直销系统_流转单").Rows.Count & ")"
            Application.DoEvents()
            ' Pauses 1.75 s after each message, so 40 rows take at least 70 s; during that time
            ' the form responds only at the DoEvents calls.
            System.Threading.Thread.Sleep(1750)
        Next
        MessageBox.Show("发送完毕!")
    End Sub
#End Region
#Region "数字计算"
    Public Sub AwyyRWu3jS3S7ieQb(ByVal e As Foxtable.ControlEventArgs)
        ' Fills the drop-down with years from the named function, starting from 2023.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2023)
    End Sub
#End Region
#Region "员工入离职树结构查找"

    Public Sub AEYylXKm7U2noAkuV(ByVal e As Foxtable.ControlEventArgs)

        '输入的筛选条件
        Dim t As String = e.Form.Controls("a").text
        If t = "" Then
            MsgBox("请输入需要查找的内容")
            Exit Sub
        End If
        '判断树结构
        Dim tree As Foxtable.WinForm.TreeView = CType(e.Form.Controls("TreeView1"), Foxtable.WinForm.TreeView)
        ' foundIndex stays -1 until a match is found; index stays 0 when no node is selected, so
        ' the search starts at node 1 and wraps around to node 0.
        Dim foundIndex As Integer = -1
        Dim index As Integer

        '选中了
        If tree.SelectedNode IsNot Nothing Then
            Dim path As String = tree.SelectedNode.FullName
            '遍历所有节点 节点全称相同
            For i As Integer = 0 To tree.AllNodes.Count - 1
                ' Finds the selected node's position by comparing full paths; under Option Compare
                ' Text this comparison ignores case.
                If tree.AllNodes(i).FullName = path Then
                    index = i
                    Exit For
                End If
            Next
        End If

        '在已选中的节点之后搜索
        For i As Integer = index + 1 To tree.AllNodes.Count - 1
            '利用节点显示文本搜索
            Dim node As Foxtable.WinForm.TreeNode = tree.AllNodes(i)
            ' IndexOf matches the text anywhere in the node's label. With 10 nodes and node 5
            ' selected, nodes 6 to 9 are checked, then 0 to 5, so a lone match on the selected
            ' node is found again.
            If node.Text.IndexOf(t) >= 0 Then
                tree.SelectedNode = node
                node.EnsureVisible()
                foundIndex = i
                Exit For
            End If
        Next

        If foundIndex = -1 Then   '在之后的节点中没找到，从头查找
            For i As Integer = 0 To index
                Dim node As Foxtable.WinForm.TreeNode = tree.AllNodes(i)
                If node.Text.IndexOf(t) >= 0 Then
                    tree.SelectedNode = node
                    node.EnsureVisible()
                    foundIndex = i
                    Exit For
                End If
            Next
        End If
        ' Gives the tree focus so the new selection is highlighted.
        tree.Select()
        If foundIndex = -1 Then
            MsgBox("未找到相应位置")
        End If
    End Sub
#End Region

    '多选下拉查询按钮
    Public Sub AGcuH9Ir6n1MyLO48(ByVal e As Foxtable.ControlEventArgs)
        ' Forwards to button3 so both buttons run the same query.
        e.Form.Controls("button3").performClick
    End Sub


    '该部分代码主要用于创建行，可输入范围为1到100。
    '使用了Format函数来格式化数值，将其转换为整数。
    '使用If语句来验证输入值的范围，确保在1到100范围之内。
    '如果输入值在范围内，使用For循环来创建相应数量的行。
    '如果输入值不在范围内，显示提示框提示用户请输入正确的数值范围。
    Public Sub AjTGT9wn4b5lsBqrW(ByVal e As Foxtable.ControlEventArgs)
        '判断输入值是否合法
        If e.Form.Controls("NumericComboBox1").value IsNot Nothing Then
            '判断数值范围是否在1-100
            Dim rowCount As Integer = Format(e.Form.Controls("NumericComboBox1").value, CStr(0))
            ' Format with pattern "0" rounded the value, so 2.6 becomes 3 and 0.4 becomes 0, which
            ' this check then rejects.
            If rowCount > 0 And rowCount < 101 Then
                '新建行
                For i As Integer = 1 To rowCount '循环选择的人数
                    ' Each AddNew appends one blank row to the import table.
                    Tables("V招聘模块_校招导入内部表").AddNew
                Next
            Else
                System.Windows.Forms.MessageBox.Show("请确认输入数值在1-100之间")
            End If
        Else
            System.Windows.Forms.MessageBox.Show("数值不可为空")
        End If
    End Sub

    '加盟商跳转
    Public Sub AKRRMvcpwlvBKs29z(ByVal e As Foxtable.ControlEventArgs)
        ' Opens the target form through the generic helper, passing 3 as its mode argument.
        Functions.Execute("打开窗口通用方法", "个体户管理_区域管理_编辑", 3)
    End Sub

    ' 离职模块
    Public Sub AfOM7s6Yk3iiIcIXS(ByVal e As Foxtable.ControlEventArgs)
    End Sub
    '跳转唯一码
    Public Sub A2yvyOZ1I96BMNIQc(ByVal e As Foxtable.ControlEventArgs)
        Forms("销售物资_物资列表").Show()
    End Sub
    '内勤发送邮件弹窗关闭
    Public Sub ARA5NTlG5iH3pIoKn(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close
    End Sub

    '档案_按工号姓名部门查找弹窗查询按钮
    Public Sub AMWJEyqS6ZAEFsOKK(ByVal e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled so the keyword cannot end the filter's string literal early.
        Dim keyword As String = Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''")
        ' Matches the keyword as a substring of 工号, 姓名 or 部门; an empty keyword gives '%%', which
        ' matches every row with non-null values.
        Tables(e.Form.Name & "_Table1").Filter = "  工号  Like '%" & keyword & "%'  or 姓名  Like '%" & keyword & "%'  or 部门  Like '%" & keyword & "%'    "
    End Sub

    '学校档案进入2
    Public Sub AppUVmgjAbt41l7M4(ByVal e As Foxtable.ControlEventArgs)
        '权限判断
        If Functions.Execute("ZMQX", "【招聘_人才中心_学校档案_修改非销录用情况】") Then

        Else
            ' Without the permission the handler exits before any field is unlocked.
            MsgBox("对不起,你没有权限")
            Exit Sub
        End If
        ' Makes the two count fields editable and enables saving.
        e.Form.Controls("非销售复试人数").readOnly = BooleanEnum.False
        e.Form.Controls("非销售复试通过人数").readOnly = BooleanEnum.False
        e.Form.Controls("保存").enabled = True

    End Sub

    '入离职交接单添加代收货人时
    Public Sub AK9Vj0xWFGvZs6avL(ByVal e As Foxtable.ControlEventArgs)
        ' Clears the receiver inputs so the next entry starts empty.
        e.Form.Controls("receiver").text = ""
        e.Form.Controls("cellphone").text = ""
        e.Form.Controls("Province").text = ""
        e.Form.Controls("City").text = ""
        e.Form.Controls("TextBox3").text = ""
    End Sub

    '离职交接单 添加代收货人按钮
    Public Sub AzzSlywnvg5nIxEDp(ByVal e As Foxtable.ControlEventArgs)
        ' Forwards to Button1 so both buttons add a receiver the same way.
        e.Form.Controls("Button1").PerformClick
    End Sub
    '下拉
    Public Sub ADBdT2GWb81XAMqtu(ByVal e As Foxtable.ControlEventArgs)
        ' Same drop-down fill as above, but with years starting from 2018.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2018)
    End Sub


    '取消选择
    Public Sub APAOW3CigqFZmDxjn(ByVal e As Foxtable.ControlEventArgs)
        ' Unchecks every row of the form's table.
        For Each r As Row In Tables(e.Form.Name & "_Table1").Rows
            r.Checked = False
        Next
    End Sub

    '合同管理
    Public Sub A6dT6Gy6nxHteIhgV(ByVal e As Foxtable.FormEventArgs)

        ' 表格二次打开改表头
        ' 定义英文和中文列名的数组
        Dim englishColumns() As String
        Dim chineseColumns() As String
        ' The two arrays are parallel: entry i in one names the caption for entry i in the other,
        ' so both must keep the same length and order.
        englishColumns = {"startDate", "endDate", "trialEndDate"} ' 英文列名
        chineseColumns = {"当前合同_开始日期", "当前合同_结束日期", "当前合同_试用到期日期"} ' 中文列名
        ' 遍历英文列名数组
        For index As Integer = 0 To englishColumns.Length - 1
            ' 将英文列名改为中文列名
            Tables(e.Form.Name & "_Table1").Cols(englishColumns(index)).Caption = chineseColumns(index)
        Next
        ' Rebuilds the header so the new captions take effect.
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
        ' 本月有生日的同事
        e.Form.Controls("年").text = Now.Year
        e.Form.Controls("月").value = Now.Month

        '条件及流水数据
        Forms("进度条").Open
        ' The progress bar is on a separate form: it shows 30 before loading, 90 after the
        ' queries, and the form is then closed.
        Dim ProgressBar1 As Foxtable.WinForm.ProgressBar = CType(Forms("进度条").Controls("ProgressBar1"), Foxtable.WinForm.ProgressBar)
        With ProgressBar1
            .Maximum = 100
            .Minimum = 0
            .Value = 30
        End With
        '只加载在职员工信息，不加载离职的
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " a.劳资雇佣状态  = '在职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " a.入职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load
        ' Registers four named cell styles with red or orange color pairs, which can later be
        ' applied to cells by name.
        Tables(e.Form.Name & "_table1").DataTable.AddUserStyle("合同已到期", Color.Red, Color.Black) '创建自定义单元格样式
        Tables(e.Form.Name & "_table1").DataTable.AddUserStyle("合同将到期", Color.Orange, Color.Black) '创建自定义单元格样式
        Tables(e.Form.Name & "_table1").DataTable.AddUserStyle("离职", Color.Red, Color.Black) '创建自定义单元格样式
        Tables(e.Form.Name & "_table1").DataTable.AddUserStyle("特殊公司", Color.Orange, Color.Black) '创建自定义单元格样式
        '有未处理的银行卡更换申请->弹窗警告
        If Functions.Execute("SQLExecuteReader", "select count(*) as num from 个人工具_补换卡申请 a left join 基础档案_员工 b on a.员工编号 = b.员工编号 where b.职员身份 ='非销售' and a.状态='待处理'").DataRows(0)("num") Then
            e.Form.Controls("银行卡管理").BackColor = System.Drawing.Color.Red
        End If
        '有未处理的离职交接单和离职申请单
        If Functions.Execute("SQLExecuteReader", "select count(*) as num from lyg_basic_reStaffInfoRecord a left join 基础档案_员工 b on a.staffId = b.员工编号 where b.雇佣状态 ='在职' and a.status='待审核'").DataRows(0)("num") Then
            e.Form.Controls("button27").BackColor = System.Drawing.Color.Red
        End If
        ProgressBar1.Value = 90
        Forms("进度条").Close

        ' Runs the named pre-entry function with the mail-template table name.
        Functions.Execute("进入前关闭表格", "ZM_基础档案_邮件模版")
    End Sub

#End Region

End Module
