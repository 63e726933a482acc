' Event handlers for Foxtable forms. Several handlers filter a form's grid, which is found by the
' form name plus "_Table1", using typed text or combo choices. Others prepare a form when it
' loads, reload or save single rows, or export a grid to Excel. Handlers that open the shared
' staff-lookup form first put the target form name and pipe-separated field lists into
' Foxtable.OO_00oOO.Vars, so those keys must be set before the Open or Show call. With Option
' Compare Text, VB string comparisons in this module ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Web
Imports System.Security.Cryptography
Imports System.IO
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Net.Mail
Imports C1.C1Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Reflection


Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.Mail
Imports System.Security.Cryptography.X509Certificates

Imports System.Object
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json.Converters
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Web.HttpUtility
Imports System.Web.UI
Imports System.Xml.Serialization
Imports System.Web.UI.WebControls
Imports C1.C1Zip


Partial Module UserCode


    ''' <summary>
    ''' Builds an OR filter that matches the typed text as a substring of either the code field or
    ''' the name field. Single quotes are doubled so that a quote in the input stays inside the
    ''' literal.
    ''' </summary>
    Public Sub AsYMuISeq3bi0y0kJ(ByVal e As Foxtable.ControlEventArgs)


        Dim text As String = e.Sender.text


        Dim str As String

        Dim ls() As String = {"cCusCode", "cCusName"}


        For Each name As String In ls

            ' Each pass prepends " or ", so after the loop the string starts with a dangling
            ' connector that the trimming step removes.
            str = str & " or " & name & " like '%" & Replace(text, "'", "''") & "%'"

        Next


        ''去首尾r，
        ''去首尾or
        str = str.Trim.Trim("or").Trim("r")
        ' For the input ab, the result is "cCusCode like '%ab%' or cCusName like '%ab%'", applied
        ' to this form's Table1.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").Filter = str

    End Sub

    Public Sub AcGingTzEBPzbUe3G(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Controls("TextBox1").text = ""

    End Sub

    ''' <summary>
    ''' Load handler. The year and month controls are seeded from the date returned by "返回当前薪资年月".
    ''' CDate throws if that value cannot be read as a date.
    ''' </summary>
    Public Sub AKwXnOxAOvrndA0L5(ByVal e As Foxtable.FormEventArgs)

        Dim nowD As Date = CDate(Foxtable.OO_00oOO.Functions.Execute("返回当前薪资年月"))
        e.Form.Controls("year").value = nowD.Year
        e.Form.Controls("month").value = nowD.Month

        Foxtable.OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_" & "Table1")

        ' Runs after year and month are set, so button6's handler sees the seeded period rather
        ' than empty controls.
        e.Form.Controls("button6").performclick()

        ' Registers the named row styles 已作废 (gray), 已生效 (lime), 变更 (orange), 离职 and 重复 (red),
        ' each with black text, so rows can be coloured by style name.
        Dim style As Foxtable.UserStyle = Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.AddUserStyle("已作废", Color.Gray, Color.Black)
        Dim style1 As Foxtable.UserStyle = Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.AddUserStyle("已生效", Color.Lime, Color.Black)
        Dim style2 As Foxtable.UserStyle = Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.AddUserStyle("变更", Color.Orange, Color.Black)
        Dim style3 As Foxtable.UserStyle = Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        Dim style4 As Foxtable.UserStyle = Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.AddUserStyle("重复", Color.Red, Color.Black)
    End Sub

    ''' <summary>
    ''' Lighter load handler that only localises the headers and registers the red 离职 style.
    ''' </summary>
    Public Sub AZIP3gTNaQFAMDnDT(ByVal e As Foxtable.FormEventArgs)
        Foxtable.OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_" & "Table1")
        Dim style3 As Foxtable.UserStyle = Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.AddUserStyle("离职", Color.Red, Color.Black)
    End Sub

    ''' <summary>
    ''' The source and receiving lists pair up by position: 员工姓名 goes to 经理姓名 and 员工编号 goes to 经理工号.
    ''' The Vars are filled before Open so they are in place when the lookup form starts.
    ''' </summary>
    Public Sub AevPEwuMtgSOCKeUh(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Vars("通用模块_传递窗口名称") = "内勤模块_销售通讯录管理_编辑通讯录"

        Foxtable.OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Foxtable.OO_00oOO.Vars("通用模块_传递控件接收字段") = "经理姓名|经理工号"

        Foxtable.OO_00oOO.Forms("通用模块_人员信息_查询").Open()
    End Sub

    ''' <summary>
    ''' Hands the selected year (control Y) and month (control m) to the comparison form through
    ''' Vars before showing it.
    ''' </summary>
    Public Sub A6CM6hGp4HKUjUR7k(ByVal e As Foxtable.ControlEventArgs)

        Foxtable.OO_00oOO.Vars("归属年") = e.Form.Controls("Y").value
        Foxtable.OO_00oOO.Vars("归属月") = e.Form.Controls("m").value
        Foxtable.OO_00oOO.Forms("考勤管理_离职对比").Show()
    End Sub

    Public Sub AJfNBICI3VpCAv0Rw(ByVal e As Foxtable.ControlEventArgs)

        ' The current weekly plan row is saved first, so the detail table reload that follows runs
        ' after the change is stored.
        Foxtable.OO_00oOO.Tables("销售模块_周计划表").Current.Save()

        Foxtable.OO_00oOO.Tables("销售模块_周计划明细表").DataTable.Load()
        e.Form.Close()
    End Sub

    Public Sub AZmRtxKwL85JCjsxJ(ByVal e As Foxtable.ControlEventArgs)

        Foxtable.OO_00oOO.Forms("销售模块_特殊单据费用管理_新增模板").Show()
    End Sub

    Public Sub A6QjDOKThsD2mjlVB(ByVal e As Foxtable.ControlEventArgs)
        ' Same lookup pattern with three pairs: 员工编号 to 申请人工号, 员工姓名 to 申请人, 公司电话 to 申请人电话.
        Foxtable.OO_00oOO.Vars("通用模块_传递窗口名称") = "销售模块_调岗申请_编辑"

        Foxtable.OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|公司电话"
        Foxtable.OO_00oOO.Vars("通用模块_传递控件接收字段") = "申请人工号|申请人|申请人电话"

        Foxtable.OO_00oOO.Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub AXh7ZaNScP9B1x6Ue(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("label1").text = e.Sender.text
    End Sub

    ''' <summary>
    ''' Uses this form's own name as the target, so picked values return here. The custom lookup
    ''' also receives the fields to fetch and its column layout as alternating header|width pairs.
    ''' </summary>
    Public Sub AsoD9qtKl0YNjrl4y(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Vars("通用模块_传递窗口名称") = e.Form.Name

        Foxtable.OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"

        Foxtable.OO_00oOO.Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份,省份,城市"
        Foxtable.OO_00oOO.Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80|省份|100|城市|100"

        Foxtable.OO_00oOO.Vars("通用模块_传递控件接收字段") = "XTstaffName|XTstaffId"

        Foxtable.OO_00oOO.Forms("通用模块_人员信息_查询_自定义").Show()
    End Sub

    ''' <summary>
    ''' Refreshes the grid's current row from the database when the sender's text is "1", then
    ''' resets that text to "0".
    ''' </summary>
    Public Sub AbJa05LWsHF5eqIis(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1")


        ' The select joins the employee record with its enabled contract and its department. Every
        ' column of Table1 must appear in this result, or the copy loop fails on a missing name.
        Dim sql As String = "select a._Identify,a.岗位,销售级别,部门分组,员工编号,员工姓名,性别,公司邮箱,雇佣状态,劳资雇佣状态,人员类别,学历,学位,学校,毕业日期,出生日期,月份,民族,证件号码,户籍,婚姻状况,个人邮箱,离职日期,  职员身份,年龄,工龄,户口性质,证件期限截止时间,离职类别,职位,工作地点,所学专业,劳动合同类型,[试用到期日期],政治面貌,上级姓名,开始工作日期,架构,[劳务实习协议到期日期],[劳务实习协议签订日期],[劳动合同到期日期],[入职日期],[劳动合同初签日期],[通讯电话],部门名称,籍贯,[五险一金归属地],[离职原因],离职类别,[提出离职时间],[公司电话],岗位,省份,城市,当前劳动合同签订日期,快递地址,通讯地址,居住地址,b.startDate,b.endDate,b.trialEndDate,c.hierarchyChs,a.招聘人员,a.moneyBeClear,a.证件期限类型,a.retiredDate from 基础档案_员工 a left join lyg_hr_contract_new b on a.enabledContractId = b.id  left join DepartmentList c on a.所属部门代码 = c.DepartmentCode where a._Identify = "
        Dim nowId As Integer

        Dim dr As Foxtable.DataRow

        If e.Sender.text = "1" Then


            ' With no current row, the flag is reset and nothing is loaded.
            If table.Current Is Nothing Then
                e.Sender.Text = "0"
            Else
                nowId = table.Current.Item("_Identify")
                sql &= nowId
                ' Takes the first returned row, so the _Identify value must still exist in the
                ' database.
                dr = Foxtable.OO_00oOO.Functions.Execute("SQLExecuteReader", sql).DataRows(0)
                For Each col As Foxtable.Col In table.Cols
                    table.Current.Item(col.Name) = dr.Item(col.Name)

                Next
                e.Sender.text = 0

            End If

        End If

    End Sub

    Public Sub As5R0HlplTBAd3WkZ(ByVal e As Foxtable.ControlEventArgs)
        ' Only when the ZMQX check passes for the given permission key is the note written into
        ' Table2's current row and saved; otherwise nothing changes.
        If Foxtable.OO_00oOO.Functions.Execute("ZMQX", "【劳资_日常工作_销售离职流程表_商务部权限】") Then

            Foxtable.OO_00oOO.Tables("G劳资模块_销售离职流程表_Table2").Current.Item("节点7说明") = e.Form.Controls("节点7说明").text
            Foxtable.OO_00oOO.Tables("G劳资模块_销售离职流程表_Table2").Current.Save()
        Else
            MessageBox.Show("当前的操作人不是你,无权操作!")
        End If
    End Sub

    Public Sub AhxcqrXmSsqzBC37S(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("代表管理_业务员固休日列表").Show()
    End Sub

    Public Sub AyrbAOGjkSweij8or(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AZ4UR7qa51i1iOzuC(ByVal e As Foxtable.ControlEventArgs)
        ' Only a positive value turns button10 lime. Zero or a negative value leaves the existing
        ' colour as it is.
        Dim nowData As Integer = e.Sender.value
        If nowData > 0 Then
            e.Form.Controls("button10").BackColor = Color.Lime
        End If
    End Sub

    Public Sub AOL9MX3USztmwxayJ(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("商务模块_畅点领料_新增领料").Open()
    End Sub

    Public Sub AwP0KvujxQhEyKXLU(ByVal e As Foxtable.ControlEventArgs)
        ' Clears the editor flag and the passed id and table name before closing, so the next
        ' opening does not see stale values.
        Foxtable.OO_00oOO.Vars("编辑器校验") = 0
        Foxtable.OO_00oOO.Vars("官网招聘编辑传递ID") = ""
        Foxtable.OO_00oOO.Vars("官网招聘编辑传递表名") = ""
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Collects one condition per filled-in control and joins them with AND. "全部" in a combo means
    ''' no condition for that field.
    ''' </summary>
    Public Sub A6yVavalIFjyLfFha(ByVal e As Foxtable.ControlEventArgs)

        Dim filter As String

        Dim ls As New List(Of String)

        Dim staffFliter As Object = e.Form.Controls("staff")

        If staffFliter.text.trim <> "" Then
            filter = "(staffId like '%" & Replace(staffFliter.text.trim, "'", "''") & "%' or staffName like '%" & Replace(staffFliter.text.trim, "'", "''") & "%')"
            ls.Add(filter)
        End If
        staffFliter = Nothing


        Dim comFliter As Object = e.Form.Controls("company")
        If comFliter.Value IsNot Nothing And comFliter.value <> "全部" Then
            filter = "company =  '" & Replace(CStr(comFliter.Value), "'", "''") & "'"
            ls.Add(filter)
        End If
        comFliter = Nothing

        Dim fcomFliter As Object = e.Form.Controls("formerCompany")
        If fcomFliter.Value IsNot Nothing And fcomFliter.value <> "全部" Then
            filter = "formerCompany = '" & Replace(CStr(fcomFliter.Value), "'", "''") & "'"
            ls.Add(filter)
        End If
        fcomFliter = Nothing

        Dim sFliter As Object = e.Form.Controls("status")
        ' Each status choice maps to status and isEnabled tests. When nothing is selected or "全部"
        ' is chosen, voided rows are still excluded.
        If sFliter.Value IsNot Nothing And sFliter.value <> "全部" Then
            If sFliter.value = "未作废" Then
                filter = "status <> '已作废' "
            ElseIf sFliter.value = "未审核未生效" Then
                filter = "status = '提交'"
            ElseIf sFliter.value = "已审核未生效" Then
                filter = "status = '已审核' and isEnabled = 0"
            ElseIf sFliter.value = "已审核已生效" Then
                filter = "status = '已审核' and isEnabled = 1"
            ElseIf sFliter.value = "已作废" Then
                filter = "status = '已作废'"

            End If

            ls.Add(filter)
        Else

            filter = "status <> '已作废'"
            ls.Add(filter)
        End If
        sFliter = Nothing
        ' For staff text 01, company A and status "全部", the result is "(staffId like '%01%' or
        ' staffName like '%01%') AND company =  'A' AND status <> '已作废'".
        filter = String.Join(" AND ", ls.ToArray)
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").Filter = filter
    End Sub

    Public Sub AJzCseHRcsBGMdKrg(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("代表管理_导入报销考试成绩").Show()
    End Sub

    Public Sub A80n2CdXFVpuNCXLB(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AtNzJZy165MJ4e9XK(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("工作汇报管理_统计").Show()
    End Sub

    Public Sub AyrjJvAzuAPtEpVPM(ByVal e As Foxtable.ControlEventArgs)
        ' Resets both result counters to zero.
        e.Form.Controls("result_ts").value = 0
        e.Form.Controls("result_tc").value = 0
    End Sub

    ''' <summary>
    ''' Exports Table5 to the chosen .xls file on sheet 员工评估, with row numbers and cell styles and
    ''' only the visible rows, then opens the file. Cancelling the dialog skips both steps.
    ''' </summary>
    Public Sub AaE4smA7ipknEHjiO(ByVal e As Foxtable.ControlEventArgs)

        Dim dlg As New SaveFileDialog()

        dlg.Filter = "Excel文件|*.xls"

        If dlg.ShowDialog() = DialogResult.OK Then

            Dim flags As New SaveExcelFlags()

            flags.RowNumber = True

            flags.CellStyle = True

            flags.VisibleOnly = True

            Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table5").SaveExcel(dlg.FileName, "员工评估", flags)

            Dim proc As New Foxtable.Process()

            proc.File = dlg.FileName

            proc.Start()

        End If
    End Sub

End Module
