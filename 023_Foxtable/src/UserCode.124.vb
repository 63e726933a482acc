' Event handlers for a form. One switches an employee record form into edit mode after a
' permission check. One trims a text box, one loads change history when its tab is opened, and one
' saves a copy of an Excel import template. Every handler reaches other controls by name through
' e.Form.Controls, so a renamed control must be renamed here too. Option Compare Text makes string
' comparisons such as the tab title test ignore case.
Option Compare Text
#If Not NETCOREAPP Then
Imports Foxtable.Win
#End If
Imports System.IO
Imports System.Web
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports Foxtable.Scripting
Imports Foxtable
Imports belrilin.Foxmat
Imports belrilin.Public

Partial Public Module UserCode

    ''' <summary>
    ''' Puts the form into edit mode. The edit button is disabled so it cannot be pressed again
    ''' while save and undo are enabled, and all field and helper controls listed below become
    ''' editable.
    ''' </summary>
    Public Sub AhgzBQ7cMxrz9QMtY(e As Foxtable.ControlEventArgs)'F042 编辑.按钮编辑.函数


        ' Permission comes from the stored function ZMQX, called with a permission key. A false
        ' result leaves every control unchanged and only shows the message in the Else branch.
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_人员信息编辑") Then
            e.Form.Controls("Button2").Enabled = True
            e.Form.Controls("Button3").Enabled = True
            e.Form.Controls("按钮编辑").Enabled = False
            e.Form.Controls("按钮保存").Enabled = True
            e.Form.Controls("按钮撤销").Enabled = True
            e.Form.Controls("毕业日期").Enabled = True
            e.Form.Controls("所属部门代码").Enabled = True
            e.Form.Controls("出生日期").Enabled = True
            e.Form.Controls("曾用名").Enabled = True
            e.Form.Controls("岗位").Enabled = True
            e.Form.Controls("分机号").Enabled = True
            e.Form.Controls("工资部门").Enabled = True
            e.Form.Controls("证件期限类型").Enabled = True
            e.Form.Controls("是否应届生").Enabled = True
            e.Form.Controls("劳动合同初签日期").Enabled = True
            e.Form.Controls("通讯电话").Enabled = True
            e.Form.Controls("个人邮箱").Enabled = True
            e.Form.Controls("工龄").Enabled = True
            e.Form.Controls("工作地点").Enabled = True
            e.Form.Controls("公司电话").Enabled = True
            e.Form.Controls("公司邮箱").Enabled = True
            e.Form.Controls("籍贯").Enabled = True

            e.Form.Controls("健康状况").Enabled = True
            e.Form.Controls("健康状况明细").Enabled = True
            e.Form.Controls("namePinyin").Enabled = True
            e.Form.Controls("备用电话").Enabled = True
            e.Form.Controls("户籍地址").Enabled = True
            e.Form.Controls("居住地址").Enabled = True

            e.Form.Controls("户口性质").Enabled = True
            e.Form.Controls("婚姻状况").Enabled = True
            e.Form.Controls("家庭地址").Enabled = True
            e.Form.Controls("紧急联系人电话").Enabled = True
            e.Form.Controls("紧急联系人姓名").Enabled = True
            e.Form.Controls("离职结清时间").Enabled = True
            e.Form.Controls("离职类别").Enabled = True

            e.Form.Controls("离职日期").Enabled = True
            e.Form.Controls("离职原因").Enabled = True
            e.Form.Controls("民族").Enabled = True
            e.Form.Controls("年龄").Enabled = True
            e.Form.Controls("区域").Enabled = True

            e.Form.Controls("是否应届生").enabled = True
            e.Form.Controls("入职日期").Enabled = True
            e.Form.Controls("市场分配").Enabled = True
            e.Form.Controls("所学专业").Enabled = True

            e.Form.Controls("提出离职时间").Enabled = True
            e.Form.Controls("通讯地址").Enabled = True
            e.Form.Controls("qq或微信").Enabled = True
            e.Form.Controls("性别").Enabled = True
            e.Form.Controls("学历").Enabled = True
            e.Form.Controls("学位").Enabled = True
            e.Form.Controls("学校").Enabled = True
            e.Form.Controls("本科院校").Enabled = True
            e.Form.Controls("邮箱比较项").Enabled = True
            e.Form.Controls("邮政编码").Enabled = True
            e.Form.Controls("住房公积金账号").Enabled = True
            e.Form.Controls("月份").Enabled = True
            e.Form.Controls("证件号码").Enabled = True
            e.Form.Controls("证件号码").Enabled = True
            e.Form.Controls("证件期限类型").Enabled = True
            e.Form.Controls("证件期限截止时间").Enabled = True
            e.Form.Controls("政治面貌").Enabled = True
            e.Form.Controls("职位").Enabled = True
            e.Form.Controls("按钮离职通知").Enabled = True
            e.Form.Controls("按钮入职通知").Enabled = True
            e.Form.Controls("人事备注").Enabled = True
            e.Form.Controls("人事信息备注").Enabled = True
            e.Form.Controls("开始工作日期").Enabled = True
            e.Form.Controls("司龄").Enabled = True

            e.Form.Controls("五险一金归属地").Enabled = True
            e.Form.Controls("是否欠费").Enabled = True
            e.Form.Controls("是否加入黑名单").Enabled = True
            e.Form.Controls("是否开具离职证明").Enabled = True

            e.Form.Controls("抄送人员").enabled = True
            e.Form.Controls("beSingleChild").enabled = True

            e.Form.Controls("紧急联系人称谓").Enabled = True
            e.Form.Controls("紧急联系人地址").Enabled = True
            e.Form.Controls("证件类别").Enabled = True
            e.Form.Controls("省份").Enabled = True
            e.Form.Controls("城市").Enabled = True
            e.Form.Controls("Button6").Enabled = True

            e.Form.Controls("Button10").Enabled = True
            e.Form.Controls("半年度总结架构").Enabled = True

            e.Form.Controls("试用期考评架构").Enabled = True
            e.Form.Controls("新员工考评架构").Enabled = True
            e.Form.Controls("retiredDate").Enabled = True

            ' These control names are enabled in a loop instead of one line each. Every name must
            ' match a control on the form exactly, including the colons in the button names.
            Dim arys() As String = {"按钮选择工资部门", "按钮选择部门", "档案管理单位", "档案地址", "按钮:增加工作经历", "按钮:删除工作经历", "按钮:增加教育经历", "按钮:删除教育经历", "按钮:增加专业证书", "按钮:删除专业证书", "按钮:增加其他证书", "按钮:删除其他证书", "计算退休日期"}
            For Each sj As String In arys
                e.Form.Controls(sj).enabled = True
            Next

        Else
            ' Tells the user they lack the permission and should ask the HR or payroll supervisor
            ' to grant it.
            MessageBox.Show("您好,您没有权限,请找人事部门主管或者劳资组主管添加该权限")
        End If
    End Sub

    Public Sub AhMHBiygQcRauiJVR(e As Foxtable.ControlEventArgs)
        ' Strips leading and trailing spaces from whichever control raised the event, so several
        ' text boxes can share this handler. For example, " abc " becomes "abc".
        e.Sender.text = e.Sender.text.trim
    End Sub

    ''' <summary>
    ''' Change history is loaded only when the user switches to the 变更记录 tab, not for every page
    ''' change.
    ''' </summary>
    Public Sub A31XZnUOoU9WKbank(e As Foxtable.ControlEventArgs)'F003 SelectedPageChanged.A31XZnUOoU9WKbank.函数 SelectedPageChanged事件
        If e.Sender.SelectedPage.Text = "变更记录" Then
            ' The resourceId value is converted to Integer. Zero or negative ids skip the query
            ' and leave the record box unchanged.
            Dim sj As Integer = e.Form.Controls("resourceId").value
            If sj > 0 Then
                ' The text returned by the stored function 查询记录 for this id replaces the whole
                ' content of the record box.
                e.Form.Controls("record").text = Functions.Execute("查询记录", sj)
            End If
        End If


    End Sub

    '******************************************************************************************************************************
    'A3X0g0pgAZbkCrueS  下载模板
    Public Sub A3X0g0pgAZbkCrueS(e As ControlEventArgs)
        Dim d As New SaveFileDialog
        d.Filter = "Excel文件|*.xlsx"
        ' Cancelling the dialog does nothing, so no file is copied or opened.
        If d.ShowDialog = DialogResult.OK Then
            ' Copies the template from the project's Attachments folder. The third argument True
            ' overwrites a file that already exists at the chosen path.
            FileSys.CopyFile(ProjectPath & "Attachments\流向表导入模板.xlsx", d.FileName, True)
            ' Starts the saved copy right away so the user can fill in the template.
            Dim p As New Process
            p.File = d.FileName
            p.Start()
        End If
    End Sub
    '******************************************************************************************************************************



End Module
