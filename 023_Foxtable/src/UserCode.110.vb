' Event handlers for forms: each one responds to a control event or a form load by enabling or
' disabling controls, setting table filters, checking permissions, or putting pipe-delimited
' parameters into Vars before opening another form. Handlers share data only through global Vars
' entries and through tables named from the form name plus a suffix. Option Compare Text makes
' string comparisons, such as the Select Case on city names, ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Entity
Imports Newtonsoft.Json
Imports Foxtable.GridSettingsEntity
Imports C1.C1Excel


Partial Public Module UserCode

    '固定资产管理_单据添加明细
    Public Sub AkMvayMC9dZqifXvX(e As Foxtable.ControlEventArgs)

        If e.Form.Controls("DropBox1").text = "" Then
            MsgBox("需要先选择保管人")
        Else
            ' Passes the keeper text, the calling form's name and the literal "receiver", joined
            ' by "|"; Vars is set before the form is shown so that form can read it.
            Vars("窗口传递参数文本") = e.Form.Controls("DropBox1").text & "|" & e.Form.Name & "|" & "receiver"
            Forms("固定资产管理_单据添加明细").show

        End If

    End Sub

    '代表管理_随机抽查常态
    Public Sub AhxmvItwyjOkpVVNI(e As Foxtable.ControlEventArgs)
        Forms("代表管理_随机抽查").open
    End Sub

    Public Sub AdN9vbHzaA1tOy3gy(e As Foxtable.ControlEventArgs)

        If e.Form.Controls("屏蔽离职协调员").checked = True Then
            Tables(e.Form.Name & "_Table11").Filter = " 雇佣状态= '在职'"
        Else
            ' A blank filter removes the employment-status restriction, so all rows show again.
            Tables(e.Form.Name & "_Table11").Filter = " "
        End If

    End Sub

    '测试行动记录_行动记录_修改记录_TextBox5_TextChanged 事件
    Public Sub ApTpziwVnrmWrm6Vh(e As Foxtable.ControlEventArgs)
        Select Case e.Sender.text
            ' Only these two values enable button1; any other text, including empty, enables
            ' button2 instead.
            Case "上海", "德清"
                e.form.Controls("button1").enabled = True
                e.form.Controls("button2").enabled = False
            Case Else
                e.form.Controls("button1").enabled = False
                e.form.Controls("button2").enabled = True
        End Select
    End Sub

    '研究中心_立项_研究中心项目视图_Form_Load 事件
    Public Sub ATCsV1AYGGTBZb1NN(e As Foxtable.FormEventArgs)
        ' Clicking refresh first loads the data, and then the headers of Table1 are converted to
        ' Chinese.
        e.Form.Controls("刷新").performClick
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Public Sub AC9L2WlUQlTjVYUC2(e As Foxtable.ControlEventArgs)

        ' Enters edit mode, leaving only the exit-edit button enabled among these four.
        Tables(e.Form.Name & "_Table1").allowedit = True
        e.Form.Controls("导出数据").Enabled = False
        e.Form.Controls("进入编辑模式").Enabled = False
        e.Form.Controls("退出编辑模式").Enabled = True
        e.Form.Controls("刷新显示全部").Enabled = False

    End Sub

    '测试行动记录_行动记录_修改记录_TextBox18_TextChanged 事件
    Public Sub AHispKvptnmGToXUT(e As Foxtable.ControlEventArgs)
        Dim 离开方式 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox18")
        If Tables("V招聘模块_招聘人才库").Current("状态") = 20 Then
            离开方式.text = "脱落 " & Tables("V招聘模块_招聘人才库").Current("脱落类型")
        End If
    End Sub

    Public Sub Addolnci3W3jvJJyJ(e As Foxtable.ControlEventArgs)
        ' An empty value is never treated as a duplicate; on a clash, staffId2 is cleared.
        If (e.Form.Controls("staffId").Value = e.Sender.Value Or e.Form.Controls("staffId3").Value = e.Sender.Value) And e.Sender.Value <> "" Then
            System.Windows.Forms.MessageBox.Show("无法选择重复的员工！")
            e.Form.Controls("staffId2").Value = ""
        End If
    End Sub

    Public Sub AdOimRfvHE0NEc9Ym(e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数") = e.Form.Name & "|" & e.Form.Name & "_Table2"
        Dim 数据列 As String = ""
        ' Every column name is followed by "|", so columns A and B give "A|B|".
        For Each dtc As Foxtable.DataCol In Tables(e.Form.Name & "_Table2").DataTable.DataCols
            数据列 = 数据列 & dtc.Name & "|"
        Next
        Vars("数据列") = 数据列
        Forms("通用窗口显示").show
    End Sub

    Public Sub AE14IAYgTOnFhWUcS(e As Foxtable.ControlEventArgs)

        ' Passing any one of the four permission checks is enough; after that, a true result from
        ' ZM禁止连击 also stops the handler.
        If Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_协调主管") Or Functions.Execute("ZMQX", "商务_销售_商务销售管理_营销中心") Then

        Else
            MsgBox("你没有权限")
            Return
        End If

        If Functions.Execute("ZM禁止连击") Then
            Return
        End If

        Functions.Execute("打开窗口通用方法", "销售模块_进销存", 1)
    End Sub

    '实验记录本_研发项目_参与人员_TextBox1_TextChanged 事件
    Public Sub A65zZ72L7B0NyqYNE(e As Foxtable.ControlEventArgs)
        Dim id As String
        ' Any value other than these two leaves id as Nothing, so the parameter text ends with
        ' "|".
        Select Case e.Form.Controls("operate").Value
            Case "新增"
                MsgBox("请先保存项目,再调整项目人员")
                Return
            Case "编辑"
                id = e.Form.Controls("id").Value
        End Select
        Vars("窗口传递参数文本") = e.Form.Controls("operate").Value & "|" & id
        Forms("实验记录本_研发项目_新增参与人员").show
    End Sub

    Public Sub ANym4av0H1oxIXzUJ(e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled so that the keyword cannot end the filter's string literal;
        ' the keyword is then matched as a substring in five columns.
        Dim 关键字 As String = Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''")
        Tables("劳资模块_人员档案_员工管理_Table1").filter = " 部门分组  Like '%" & 关键字 & "%'  or 部门名称  Like '%" & 关键字 & "%'  or  员工编号  Like '%" & 关键字 & "%'  or 员工姓名  Like '%" & 关键字 & "%'  or 公司邮箱  Like '%" & 关键字 & "%'    "
    End Sub

End Module
