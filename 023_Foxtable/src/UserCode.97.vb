' Event handlers for Foxtable forms. Most of them act on a table named after the form plus
' "_Table1" (or "_Table2"/"_table3"), by filtering, reloading or editing its current row. Values
' are handed to other forms through the shared variables Var("窗口传递参数文本") and Var("窗口传递参数数字"),
' which are set before the target form is shown or read back when it closes. Edits and form
' openings are gated by Functions.Execute("ZMQX", permissionName). Option Compare Text makes every
' string "=" and "<>" comparison case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Web.Submit
Imports Foxtable.Web.Export
Imports Foxtable.Web.UserIM
Imports Microsoft.Office.Interop
Imports System.Net.Mail
Imports System.Linq
Imports C1.C1Zip
Imports System.Math
Imports Foxtable.Web.Tree
Imports System.Web
Imports System.Data.OleDb
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Public Module UserCode


    ''' <summary>
    ''' Builds a fee expression from nine rows of controls c1..c9, p1..p9 and r1..r9, then writes it
    ''' into the 点刺_特殊费用规则 control whose name arrived in Var("窗口传递参数文本"). For example, row 1 with c1
    ''' "A" checked, p1 unchecked and r1 "5" gives "A*5+", and row 2 with only r2 "3" gives "3+", so
    ''' t becomes "A*5+3" after trimming. A row with an empty r contributes only when both of its
    ''' boxes are checked.
    ''' </summary>
    Public Sub AqTtygH9j4CXzVstM(ByVal e As Foxtable.ControlEventArgs)
        Dim q As String = Var("窗口传递参数文本")
        If q = "" Then
            MessageBox.Show("参数错误！")
            Exit Sub
        End If

        Dim t As String = ""

        For i As Integer = 1 To 9
            If e.Form.Controls("c" & i).Checked And e.Form.Controls("p" & i).Checked And e.Form.Controls("r" & i).value <> "" Then
                t += e.Form.Controls("c" & i).Text & "*" & e.Form.Controls("p" & i).Text & "*" & e.Form.Controls("r" & i).value & "+"
            ElseIf e.Form.Controls("c" & i).Checked And e.Form.Controls("p" & i).Checked = False And e.Form.Controls("r" & i).value <> "" Then
                t += e.Form.Controls("c" & i).Text & "*" & e.Form.Controls("r" & i).value & "+"
            ElseIf e.Form.Controls("c" & i).Checked = False And e.Form.Controls("p" & i).Checked And e.Form.Controls("r" & i).value <> "" Then
                t += e.Form.Controls("p" & i).Text & "*" & e.Form.Controls("r" & i).value & "+"
            ElseIf e.Form.Controls("c" & i).Checked = False And e.Form.Controls("p" & i).Checked = False And e.Form.Controls("r" & i).value <> "" Then
                t += e.Form.Controls("r" & i).value & "+"
            ElseIf e.Form.Controls("c" & i).Checked And e.Form.Controls("p" & i).Checked And e.Form.Controls("r" & i).value = "" Then
                ' This term also ends with a plus, so a following row's term is kept apart
                ' from it.
                t += e.Form.Controls("c" & i).Text & "*" & e.Form.Controls("p" & i).Text & "+"
            End If
        Next

        ' Strips the trailing "+" left by the last term appended.
        If t <> "" Then
            t = t.TrimEnd("+")
        End If

        ' When the rule form is not open, the built text is dropped; this form closes either way.
        If Forms("点刺_特殊费用规则").Opened = True Then
            Forms("点刺_特殊费用规则").Controls(q).value = t
            e.Form.Close()

        Else
            e.Form.Close()
        End If

    End Sub

    ''' <summary>
    ''' Single quotes are doubled so typed text cannot break the filter string; "1=1" shows every
    ''' row again when the box is cleared.
    ''' </summary>
    Public Sub ARkTHcRlnseGaIKm0(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text <> "" Then
            Tables(e.Form.Name + "_Table1").Filter = "thirdSalor like '%" & e.Sender.Text.Replace("'", "''") & "%' or endName like '%" & e.Sender.Text.Replace("'", "''") & "%' "
        Else
            Tables(e.Form.Name + "_Table1").Filter = "1=1"
        End If
    End Sub

    ''' <summary>
    ''' The contract id of the selected row is handed to the custom function, and the success
    ''' message appears only when that function returns True.
    ''' </summary>
    Public Sub Anpei7DNFZQAFJKUF(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name + "_Table1").Current Is Nothing Then
            MsgBox("未选中行")
            Exit Sub
        End If
        ' 客户经理合同id
        Dim relateId As Integer = Tables(e.Form.Name + "_Table1").Current("id")
        If Functions.Execute("通过合同生成薪资变更", relateId) Then
            MsgBox("联动创建薪资变更单成功")
        End If
    End Sub

    Public Sub AC822SR1dytESbyZh(ByVal e As Foxtable.ControlEventArgs)
        Forms("商务模块_流向管理新_非医院终端列表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AKSA1wPR8mXxK3JR7(ByVal e As Foxtable.ControlEventArgs)
        ' Mirrors the sender's value into the text of the 出纳实际支付 control.
        e.Form.Controls("出纳实际支付").text = e.Sender.value
    End Sub

    Public Sub AptqxtmbQ1QBTp4rC(ByVal e As Foxtable.ControlEventArgs)
        ' The shared variable is set before Show so the opened form can read "销售" when it loads.
        Var("窗口传递参数文本") = "销售"
        Forms("劳资模块_人员档案_任命通知管理").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AvaCjmqs7hfWxSLpa(ByVal e As Foxtable.ControlEventArgs)
        ' Without the permission nothing changes; with it, a missing current row also exits
        ' silently.
        If (Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑")) Then
            If Tables(e.Form.Name + "_Table1").Current Is Nothing Then Exit Sub
            Tables(e.Form.Name + "_Table1").Current.item("岗位类别") = "经理组长"
            Tables(e.Form.Name + "_Table1").Current.Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub

    Public Sub AUfCkHkaRYGaucyzO(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AQFop2QKLH8Rdcpa8(ByVal e As Foxtable.ControlEventArgs)
        ' The button caption doubles as the state: clicking applies the view the caption names,
        ' then switches the caption to the other view, so repeated clicks alternate between all
        ' tickets and pending tickets.
        If e.Sender.text = "显示所有工单" Then
            Tables(e.Form.Name + "_Table1").Filter = ""
            Tables(e.Form.Name + "_Table1").Sort = "提交日期 desc"
            Tables(e.Form.Name + "_Table1").AutoSizeRows(2)
            e.Sender.text = "显示待处理工单"
        ElseIf e.Sender.text = "显示待处理工单" Then
            Tables(e.Form.Name + "_Table1").Filter = "工单状态 = '待处理'"
            Tables(e.Form.Name + "_Table1").Sort = "提交日期 desc"
            Tables(e.Form.Name + "_Table1").AutoSizeRows(2)
            e.Sender.text = "显示所有工单"
        End If
    End Sub

    ''' <summary>
    ''' Unlocks the category fields and Button2 and disables Button1, so only one of the two buttons
    ''' is usable at a time.
    ''' </summary>
    Public Sub AJ3hWVuCN3cOK6Fcb(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("类名").enabled = True
        e.Form.Controls("一类编号").enabled = True
        e.Form.Controls("一类名称").enabled = True
        e.Form.Controls("Button2").enabled = True
        e.Form.Controls("Button1").enabled = False
    End Sub

    Public Sub AKq08UmW99SpZmYs9(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AVowiMpRhZe8Crk6X(ByVal e As Foxtable.ControlEventArgs)
        ' Shows an example bank-branch format as a hint; the handler below hides it.
        e.Sender.ShowToolTip("例:XX银行XX市分行XX支行")
    End Sub

    Public Sub A3eBDuI3Qpod1G1SX(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Public Sub A4w7kh0izehj8ZCE3(ByVal e As Foxtable.ControlEventArgs)
        ' Passes if any one of the three permissions is granted; the empty Then branch lets
        ' execution continue to open the attachment form.
        If (Functions.Execute("ZMQX", "证券_知识产权_专利模块_编辑") Or Functions.Execute("ZMQX", "证券_知识产权_专利模块_模块权限管理") Or Functions.Execute("ZMQX", "证券_知识产权_专利模块_总权限")) Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        ' The record id is placed in the shared numeric variable for the attachment form to pick
        ' up.
        Var("窗口传递参数数字") = e.Form.Controls("id").value

        Forms("证券模块_专利数据_添加附件").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AMyzbSZsMUBC0xlr1(ByVal e As Foxtable.ControlEventArgs)

        ' Marks the selected row of Table2 handled, stamps solveTime with the current time and
        ' saves it; a row that is already handled is left unchanged.
        If Tables(e.Form.Name + "_Table2").Current Is Nothing Then
            MsgBox("未选中行")
        Else
            If Tables(e.Form.Name + "_Table2").Current("status") = "已处理" Then
                MsgBox("已经处理完毕了")
            Else
                Tables(e.Form.Name + "_Table2").Current("status") = "已处理"
                Tables(e.Form.Name + "_Table2").Current("solveTime") = Now()
                Tables(e.Form.Name + "_Table2").Current.Save()
                MsgBox("已成功标记为已处理")
            End If
        End If
    End Sub

    Public Sub AWJFuV40tRmo80teP(ByVal e As Foxtable.ControlEventArgs)
        ' The form name is fixed rather than taken from e.Form, so this always discards pending
        ' edits on that form's table3 current row before closing.
        Dim MainTable As String = "个人模块_我的考评_年度考评编辑"
        Tables(MainTable + "_table3").Current.Reject()
        e.Form.Close()
    End Sub

    Public Sub ALVOVqjieW6IkyoAw(ByVal e As Foxtable.FormEventArgs)
        ' Only a user-initiated close while button3 is still enabled prompts. OK clicks button3
        ' and lets the close continue; Cancel keeps the form open.
        If e.CloseMode = CloseMode.User AndAlso e.Form.Controls("button3").Enabled = True Then
            Dim result As DialogResult = MessageBox.Show("是否确认不保存数据关闭?", "确认", System.Windows.Forms.MessageBoxButtons.OKCancel)
            If result = DialogResult.OK Then
                e.Form.Controls("button3").performClick()
            Else
                e.Cancel = True   '取消退出
            End If
        End If
    End Sub

    Public Sub AECdqkiSgcuGPDEi5(ByVal e As Foxtable.FormEventArgs)

    End Sub

    Public Sub Ag92a1PbzAj0evUn7(ByVal e As Foxtable.ControlEventArgs)
        Dim oldPerson As String = e.Form.Controls("oldPerson").Value
        Dim province As String = e.Form.Controls("province").Value
        Dim city As String = e.Form.Controls("city").Value
        Dim name As String = e.Form.Controls("nameOrNo").Text
        Dim status As String = e.Form.Controls("status").Value

        ' Builds a backend load filter that always restricts to 销售 staff and appends "and ..." for
        ' each non-empty criterion. For example, province "浙江" alone yields "[职员身份]='销售' and
        ' [省份]='浙江' ".
        Dim myFilter As String = "[职员身份]='销售' "
        If oldPerson <> "" Then
            myFilter = myFilter + "and [协调人员]='" + oldPerson.Replace("'", "''") + "' "
        End If

        If province <> "" Then
            myFilter = myFilter + "and [省份]='" + province.Replace("'", "''") + "' "
        End If

        If city <> "" Then
            myFilter = myFilter + "and [城市]='" + city.Replace("'", "''") + "' "
        End If

        If name <> "" Then
            myFilter = myFilter + "and (员工姓名 like '%" + name.Replace("'", "''") + "%' or 员工编号 like '%" + name.Replace("'", "''") + "%' ) "
        End If

        If status <> "" Then
            myFilter = myFilter + "and [雇佣状态]='" + status.Replace("'", "''") + "' "
        End If
        ' LoadFilter and LoadOrder take effect only at Load(), which fetches matching rows, newest
        ' hires first.
        Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = myFilter
        Tables(e.Form.Name + "_Table1").DataTable.LoadOrder = "入职日期 desc"
        Tables(e.Form.Name + "_Table1").DataTable.Load()
    End Sub

    Public Sub AGwd06hD0Yt4sBVul(ByVal e As Foxtable.ControlEventArgs)
        ' Loads the table the first time, then reloads it so that only rows whose _Identify is not
        ' null are present before exporting.
        If DataTables.Contains("外部_商务流向_假流向匹配") = False Then
            DataTables.Load("外部_商务流向_假流向匹配")
        End If

        DataTables("外部_商务流向_假流向匹配").LoadFilter = " _Identify is not null"
        DataTables("外部_商务流向_假流向匹配").Load()

        Dim SaveFileDialog1 As New SaveFileDialog()
        SaveFileDialog1.Filter = "Excel|*.xls"
        '设置默认文件类型名，你可以自己修改成你需要的文件类型名，如图片文件什么的

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then


            ' Writes only the three level columns to the chosen file; cancelling the dialog
            ' exports nothing.
            Dim myExporter As New Foxtable.Exporter()
            myExporter.SourceTableName = "外部_商务流向_假流向匹配"
            myExporter.Format = "Excel"
            myExporter.Fields = "一级,二级,三级"
            myExporter.Filter = ""
            myExporter.FilePath = SaveFileDialog1.FileName
            myExporter.Export()

            MessageBox.Show("导出成功")
        End If
    End Sub


End Module
