' Event handlers for several forms, each reaching its grid through the form name plus a suffix
' such as "_Table1". Some handlers build keyword filters that match across several columns. A
' mail-editor form shares state through Vars: on load it copies the mail fields into controls and
' starts a one-second timer. The timer handler moves text between a hidden control and the browser
' editor, and on close the form reports success to the calling form and blanks every mail Var.
' Other buttons switch edit mode, move rows past locked ones, gate a form behind permission
' checks, or pass header settings to another form.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    Public Sub ArCry3qX5lNqVjoiV(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("TextBox1").text = "" Then
            ' An all-blank filter string is used to drop the keyword filter.
            Tables(e.Form.Name & "_Table33").Filter = "  "
        Else
            ' Quotes are doubled so a keyword such as O'Brien cannot end the string literal inside
            ' the filter expression, and [ ] * % are bracketed so they match as plain characters.
            Dim kw As String = EscapeLikeFilterText(e.Form.Controls("TextBox1").text)
            Tables(e.Form.Name & "_Table33").Filter = "  通讯电话  like '%" & kw & "%' or  公司电话  like '%" & kw & _
      "%' or  城市  like '%" & kw & "%' or 省份  like '%" & kw & "%' or  员工编号  like '%" & kw & "%' " & _
      "or 员工姓名  like '%" & kw & "%' or 公司邮箱 like '%" & kw & "%'  or 协调人员 like '%" & kw & "%'   "
        End If
    End Sub

    Public Sub AaA8vsvf4h4DRHxOV(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("该数据自动计算,为当年计划数同比上年计划数增长率", 1500)
    End Sub

    Public Sub AH0xN0c00ReTrWHQC(ByVal e As Foxtable.FormEventArgs)
        Dim wb As WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        wb.Address = ProjectPath & "Attachments\editor\examples\Default.html"
        ' Lets the browser start loading the editor page before the fields are filled and the
        ' timer begins.
        Application.DoEvents()
        '将窗口var值放入对应控件中
        e.Form.Controls("发件人").value = Vars("发件人")
        e.Form.Controls("收件人").value = Vars("收件人")
        e.Form.Controls("抄送").value = Vars("抄送人")
        e.Form.Controls("密抄").value = Vars("密抄")
        e.Form.Controls("邮件标题").value = Vars("邮件标题")
        e.Form.Controls("内容暂存").value = Vars("邮件内容")
        e.Form.Controls("邮件概述").value = Vars("邮件概述")
        e.Form.Controls("附件路径").value = Vars("附件路径")
        ' The checkbox is changed only when the Var holds an Int32; any other value leaves it as
        ' it is.
        If TypeOf Vars("紧急邮件") Is Int32 Then
            If Vars("紧急邮件") = 1 Then
                e.Form.Controls("紧急邮件").Checked = True
            Else
                e.Form.Controls("紧急邮件").Checked = False
            End If
        End If
        ' Setting this to 0 makes the first timer tick that finds the editor frame push the stored
        ' content into it once.
        Vars("编辑器校验") = 0 '重置编辑器校验
        e.Form.TimerEnabled = True
        e.Form.TimerInterval = 1000
    End Sub

    Public Sub A0jh3NeXBDo25GoEH(ByVal e As Foxtable.FormEventArgs)
        ' Option Compare Text makes the "成功" comparison case-insensitive. The caller's result
        ' control is set only when a caller name is given, that control exists and the send
        ' succeeded.
        If ((Vars("邮件发送传递窗口名") IsNot Nothing) And (Vars("邮件发送传递窗口名") <> "")) AndAlso (Forms(Vars("邮件发送传递窗口名")).ExistControl("邮件发送结果") And Vars("邮件发送结果") = "成功") Then
            Forms(Vars("邮件发送传递窗口名")).Controls("邮件发送结果").text = 1
        End If
        ' Every shared mail Var is blanked so the next opening of the editor starts empty.
        Vars("发件人") = ""
        Vars("收件人") = ""
        Vars("抄送人") = ""
        Vars("紧急邮件") = 0
        Vars("密抄") = ""
        Vars("邮件标题") = ""
        Vars("邮件内容") = ""
        Vars("邮件概述") = ""
        Vars("附件路径") = ""
        Vars("邮件发送传递窗口名") = ""
        Vars("邮件发送结果") = ""
    End Sub

    Public Sub AnaL8Pds5qHRjgIY6(ByVal e As Foxtable.FormEventArgs)
        Vars("编辑器校验") = 0 '重置编辑器校验
    End Sub

    Public Sub AER7UE1dxxgFk9S19(ByVal e As Foxtable.FormEventArgs)
        If e.Form.ExistControl("WebBrowser1") Then
            ' The editor frame may not exist yet while the page loads, so nothing happens until at
            ' least one frame is present.
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("内容暂存").text
                    Vars("编辑器校验") = 1
                End If
                ' The editor's current HTML is copied back on every tick, so 内容暂存 always holds the
                ' latest edit.
                e.Form.Controls("内容暂存").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub

    Public Sub AXQEu9Vf3Eab6dPpb(ByVal e As Foxtable.ControlEventArgs)
        Dim TB As Table = Tables(e.Form.Name & "_Table1")
        TB.Filter = "1=1"
    End Sub

    Public Sub AdcVz0ypcX4v8NIo4(ByVal e As Foxtable.ControlEventArgs)
        ' The Enabled states of the four buttons permit only one move: leaving edit mode.
        Tables("流向_原始数据_Table1").AllowEdit = True
        e.Form.Controls("清除当前数据").Enabled = False
        e.Form.Controls("导入数据").Enabled = False
        e.Form.Controls("进入编辑模式").Enabled = False
        e.Form.Controls("退出编辑模式").Enabled = True
    End Sub

    Public Sub A40rln3KWnhCkJas6(ByVal e As Foxtable.ControlEventArgs)
        Dim str As String = Replace(e.Sender.text, "'", "''")
        Dim sumStr As String
        Dim fieldName As String
        For Each fieldName In {"drugShopName", "province"}
            sumStr += " or " + fieldName + " like '%" + str + "%'"
        Next
        ' Trims the leading " or ". For "ab" the text starts " or drugShopName like '%ab%'"; Trim
        ' removes the spaces, then "o" and "r" are cut, and the closing "'" protects the end.
        ' Empty text gives like '%%' on both fields.
        sumStr = sumStr.Trim().Trim("o"c).Trim("r"c)
        Tables(e.Form.Name & "_Table1").Filter = sumStr
    End Sub

    Public Sub AOoryf64MAT9TAtWF(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("thisOAForm").Value = "畅皓领料单"
        Dim str As String = "staffId|100|staffName|100|createTime|100|hospitalName|300|officeName|100|product|100|drug1|100|drug2|100|drug3|100|drug4|100|drug5|100|reason|300|remark|300"
        e.Form.Controls("thisColShow").Value = str
    End Sub

    Public Sub ArM6Ptwggj4L0bbe6(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        If Functions.Execute("ZM禁止连击") Then Exit Sub
        Forms("商务模块_用友客户价格表").Show
    End Sub
    '点击上移按钮
    Public Sub AZGLLf51qElvlyga0(ByVal e As Foxtable.ControlEventArgs)
        Dim Tb As Table = Tables(e.Form.Name & "_Table1")
        If Tb.Current Is Nothing Then
            MsgBox("请选中要上移的列")
            Exit Sub
        End If
        '如果是第一行，则不能再上移了
        If (Tb.Current.Index = 0) Then
            MsgBox("当前行已经是最顶层了")
            Return
        End If
        Dim lockNum As Integer = e.Form.Controls("lockNum").value '获取已锁定列的数量
        If (Tb.Current.Index >= lockNum) Then
        Else
            MsgBox("当前列已锁定,无法上移")
            Return
        End If
        ' Index equal to lockNum is the first unlocked row. With lockNum 2, rows 0 and 1 are
        ' locked and row 2 is refused, while row 3 moves to position 2.
        If (Tb.Current.Index > lockNum) Then
        Else
            MsgBox("上面为锁定列,当前列无法上移")
            Return
        End If
        With Tb
            ' Move uses the table's current position rather than Index.
            .Current.Move(.Position - 1)   '上移一列
        End With
    End Sub
    Public Sub AyHo2bjacMNVLOSC5(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.Text <> "" Then
            Dim kw As String = Replace(e.Sender.Text, "'", "''")
            ' Single quotes are doubled so the keyword cannot close the literal.
            Tables(e.Form.Name & "_Table1").Filter = "companyName like '%" & kw & "%' or companyShortName like '%" & kw & "%' or legalPerson like '%" & kw & "%' "
        Else
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If
    End Sub

    Public Sub AjTJojDJHaInMVriP(ByVal e As Foxtable.ControlEventArgs)
        Dim a As String, b As String, c As String
        a = Tables(e.Form.Name & "_Table2").GetColVisibleWidth
        b = "lyg_inventory_storage"
        c = "Table2"
        ' The parts are joined with "+": visible column widths, table name, form name and grid
        ' name. The header form receives them as one text value.
        Vars("窗口传递参数文本") = a & "+" & b & "+" & e.Form.Name & "+" & c
        Vars("窗口传递参数数字") = 0
        Forms("通用窗口_自定义表头_新").Show
    End Sub
End Module
