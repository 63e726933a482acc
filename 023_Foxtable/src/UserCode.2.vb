' Event handlers for Foxtable forms: each public sub takes a control, form or strip-item event and
' works on the form's controls, on tables found by the form's name plus a suffix such as
' "_Table1", or on other named forms. Values reach a target form through OO.Vars.Var("窗口传递参数文本"),
' which is set just before that form is shown. Several handlers fire another control's handler
' with PerformClick, so those control names must exist on the form. Permission checks go through
' OO.Functions.Execute with "ZMQX", and a false result stops the handler.
Option Compare Text
Imports System.IO
Imports Foxtable
Imports System.Web.HttpUtility
Imports OO = Foxtable.OO_00oOO

Partial Public Module UserCode
    '以下为窗体代码，不需要的过程可以删除

    Public Sub AomGKKj5U822noySL(e As Foxtable.ControlEventArgs)
        OO.Forms("流向_假流向匹配").Open
        OO.Forms("流向_假流向匹配").Show
    End Sub

    Public Sub ABbJyQa5dRNRSyitC(e As Foxtable.ControlEventArgs)
        ' Hands the work to the "筛选" button's click handler, so the filtering logic stays in one
        ' place; renaming that control breaks this handler.
        e.Form.Controls("筛选").performclick
    End Sub

    Public Sub ABku44PABrknBjQJi(e As Foxtable.ControlEventArgs)
        OO.Forms("医易网_易积分数据_数据导入").Show
    End Sub

    Public Sub AKg21m3jBEYPpocIN(e As Foxtable.ControlEventArgs)
        ' Clears both fields together so a manager name is not left paired with a stale staff
        ' number.
        e.Form.Controls("营销中心管理干部姓名").text = ""
        e.Form.Controls("营销中心管理干部工号").text = ""
    End Sub

    Public Sub AFQinDpP9BE0D8yk8(e As Foxtable.ControlEventArgs)
        ' The id is "M" followed by the current time to the second, so 14:07:09 on a given day
        ' yields "M", the eight date digits, then "140709"; two clicks within the same second give
        ' the same id.
        e.Form.Controls("orderId").text = "M" + Format(Now, "yyyyMMddHHmmss")
    End Sub

    Public Sub Ao3W8LWZEWZqdc8If(e As Foxtable.ControlEventArgs)

        Dim sfd As New SaveFileDialog
        sfd.Filter = "文本文件|*.txt"

        If sfd.ShowDialog() = DialogResult.OK Then
            MessageBox.Show("你要保存为:" & sfd.FileName, "提示")
            ' The copy overwrites any existing file at the chosen path because the overwrite flag
            ' is True; the write with append False then replaces that content with the fixed text.
            OO.FileSys.CopyFile(OO.ProjectPath + "Attachments\" + "Original.txt", sfd.FileName, True)
            Dim bb As String = "test"
            OO.FileSys.WriteAllText(sfd.FileName, "I Like Foxtable", False)
        End If
    End Sub

    Public Sub A5DmEST9kt5r6sDU9(e As Foxtable.ControlEventArgs)
        e.Form.close
    End Sub

    Public Sub AwR0665lUkh1cjs3I(e As Foxtable.ControlEventArgs)
        MsgBox("功能关闭")
    End Sub

    Public Sub AOTtH1QwdiMnCTWbJ(e As Foxtable.ControlEventArgs)
        ' Reloads from the backend the table that this form's name convention points to.
        OO.Tables.Item(e.Form.Name + "_Table1").DataTable.Load(True)
    End Sub

    Public Sub AQ4O6QIZ8xUDQ1aZs(e As Foxtable.ControlEventArgs)
        ' The variable is set before Show so the opened template form can read which template to
        ' edit.
        If OO.Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            OO.Vars.Var("窗口传递参数文本") = "销售录用通知模板"
            OO.Forms("通用邮件模板新").Show
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub

    Public Sub AfK1EclQEQOKkuLxV(e As Foxtable.ControlEventArgs)
        ' The checkbox state is stored as 1 or 0 in the current row of the talent-pool table.
        If e.Sender.Checked Then
            OO.Tables.Item("V招聘模块_招聘人才库").Current.Item("isForeignMobile") = 1  '是国外手机号

        Else
            OO.Tables.Item("V招聘模块_招聘人才库").Current.Item("isForeignMobile") = 0  '不是国外手机号
            ' When the number is marked domestic, it is validated and blanked if the check fails,
            ' so a number that fails the check is not kept under the domestic flag.
            If Not OO.Functions.Execute("手机号码合规性校验", OO.Tables.Item("V招聘模块_招聘人才库").Current.Item("联系电话")) Then '不合规  清除手机号
                OO.Tables.Item("V招聘模块_招聘人才库").Current.Item("联系电话") = ""
            End If
        End If
    End Sub

    Public Sub AYLKZknpSBo3j3QHx(e As Foxtable.FormEventArgs)
        Dim tb As Table = OO.Tables.Item(e.Form.Name + "_Table1")

        '调出表头中文化函数
        OO.Functions.Execute("表头中文化函数", tb.Name)
        ' Runs button2's handler during load, after the headers are localized, so the form opens
        ' with that action already applied.
        e.Form.Controls("button2").performclick

        '设备拓展添加背景色定义
        tb.DataTable.AddUserStyle("设备拓展信息", Color.Gainsboro, Color.Black)
    End Sub

    Public Sub AO4Mzn4ztSuSfthq5(e As Foxtable.ControlEventArgs)

        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog() = DialogResult.OK Then

            '定义保存选项
            Dim flags As New SaveExcelFlags
            '是否需要行号
            flags.RowNumber = True
            '是否需要样式
            flags.CellStyle = True
            '是否只导出可见行列
            flags.VisibleOnly = True
            ' The sheet name is built from the year and month controls, so year Y and month M give
            ' "上海考勤表Y年M月".
            OO.Tables.Item(e.Form.Name + "_Table2").SaveExcel(sfd.FileName, "上海考勤表" & e.Form.Controls("年").value & "年" & e.Form.Controls("月份").value & "月", flags)

            ' Opens the saved file with the application Windows associates with it.
            Dim p As New Foxtable.Process '  定义 Process  对象
            p.File = sfd.FileName '  要执行的文件的名称
            p.Start() '  使用 WIndows API 模型执行文件
        End If
    End Sub

    Public Sub ADyUmzZzxNUA7RZlM(e As Foxtable.ControlEventArgs)
        Dim FilterStr As String = e.Sender.Text
        ' Doubling single quotes keeps typed text inside the quoted like-literals built below.
        FilterStr = Replace(FilterStr, "'", "''")
        Dim CompositeFilter, CompositeFilter1 As String
        Dim aryParam() As String = {"cSOCode", "customerName", "shipmentNo", "logistics", "trackingNo"}
        ' Each field adds " or field like '%text%'", so the string starts with a leading " or ".
        For Each Field As String In aryParam
            CompositeFilter += " or " & Field & " like '%" & FilterStr & "%'"
        Next
        ' Trim only touches the ends: " or cSOCode like '%abc%' or ..." becomes "or cSOCode...",
        ' then "r cSOCode...", then " cSOCode like '%abc%' or ...". The end is a quote, so it is
        ' left as is.
        CompositeFilter = CompositeFilter.Trim().Trim("o").Trim("r")
        OO.Tables.Item(e.Form.Name + "_Table1").Filter = CompositeFilter
    End Sub

    Public Sub AUNBJuyZgLqo3hX5E(e As Foxtable.ControlEventArgs)
        ' The empty Then branch lets either permission pass; holding neither shows the message and
        ' exits.
        If OO.Functions.Execute("ZMQX", "商务_销售_商务销售管理_管理层") Or OO.Functions.Execute("ZMQX", "商务_销售_商务销售管理_商务组权限") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        ' A True result from "ZM禁止连击" stops the handler before the form is shown.
        If OO.Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If
        OO.Forms("商务模块_销售管理_中标价格管理").Show
    End Sub

    Public Sub AKtGGA07WiK7lnVz9(e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub AaJoqAjgWNwzmhJto(e As Foxtable.ControlEventArgs)
        OO.Functions.Execute("打开窗口通用方法", "薪资模块_社保公积金变更管理", 1)
    End Sub

    Public Sub ATAb6RM712jjypblB(e As Foxtable.ControlEventArgs)
        ' Set before Show so the appointment form receives "销售" as its parameter.
        OO.Vars.Var("窗口传递参数文本") = "销售"
        OO.Forms("劳资模块_人员档案_任命通知管理").Show()
    End Sub

    Public Sub AnKawr6vGoDtupeYY(e As Foxtable.ControlEventArgs)
        ' "长期" means the ID has no expiry, so the end date is cleared and hidden with its label.
        ' Any other value shows them again but does not restore a cleared date.
        If e.Form.Controls("证件期限类型").value = "长期" Then
            e.Form.Controls("证件期限截止时间").value = ""
            e.Form.Controls("证件期限截止时间").visible = False
            e.Form.Controls("Label46").visible = False

        Else
            e.Form.Controls("证件期限截止时间").visible = True
            e.Form.Controls("Label46").visible = True
        End If
    End Sub

    Public Sub AjvZZjegnzgrHVlPv(e As Foxtable.ControlEventArgs)
        e.Form.Controls("button2").performclick
    End Sub

    Public Sub AzdIit2bacnxHyzxD(e As Foxtable.FormEventArgs)
        OO.Tables.Item(e.Form.Name + "_Table1").AllowEdit = True
        OO.Tables.Item(e.Form.Name + "_Table1").DefaultRowHeight = 24
        OO.Functions.Execute("表头中文化函数", e.Form.Name + "_Table1")
        ' The caption joins the y, quarter and drugType values, e.g. Y, Q and D give
        ' "生成YQD人员盘点数据".
        e.Form.Controls("Button1").Text = "生成" & e.Form.Controls("y").Value & "年" & e.Form.Controls("quarter").Value & e.Form.Controls("drugType").Value & "人员盘点数据"

        OO.Tables.Item(e.Form.Name + "_Table1").datatable.AddUserStyle("主要评估", System.Drawing.Color.SkyBlue, System.Drawing.Color.Black)
    End Sub

    Public Sub AZjyc1dc8TIp6ox0V(e As Foxtable.ControlEventArgs)
        Dim ofd As New OpenFileDialog  '定义打开文件对话框
        ofd.Filter = "Excel2007|*.XLSX|Excel文件|*.xls" '设置文件过滤信息
        ofd.Multiselect = True

        If ofd.ShowDialog() = DialogResult.OK Then
            For Each FileName As String In ofd.FileNames
                ' A fresh Merger is used per file, so each selected workbook is merged on its own.
                Dim m As New Merger
                m.SourcePath = FileName

                '设置源数据格式
                If FileName.ToLower().Contains(".xlsx") Then
                    m.Format = "Excel2007"
                Else
                    m.Format = "Excel"
                End If

                ' Only the worksheet named Sheet1 is read from each file.
                m.SourceTableName = "Sheet1$"
                m.DataTableName = "V招聘模块_培训成绩导入内部表"
                m.Merge()
            Next
        End If
    End Sub

    Public Sub AIAA4OCQtrXmkbKST(e As Foxtable.ControlEventArgs)
        ' Builds an exact-match filter on hospital, department and name from the current row of
        ' the customer table; that row's 医生名称 is matched against the 姓名 column.
        Dim CF As String = " 终端医院名称 ='" & Convert.ToString(OO.Tables("销售模块_客户信息_Table3").Current("终端医院名称")).Replace("'", "''") & "' and 科室名称 ='" & Convert.ToString(OO.Tables("销售模块_客户信息_Table3").Current("科室名称")).Replace("'", "''") & "' and  姓名 ='" & Convert.ToString(OO.Tables("销售模块_客户信息_Table3").Current("医生名称")).Replace("'", "''") & "' "
        ' LoadFilter is set before Load(True), so only matching rows are fetched from the backend.
        OO.DataTables("销售模块_客户信息_编辑客户_Table1").LoadFilter = CF
        OO.DataTables("销售模块_客户信息_编辑客户_Table1").Load(True)
    End Sub

    Public Sub ABu0gzjXOmzcKAe6Y(e As Foxtable.ControlEventArgs)

        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog() = DialogResult.OK Then

            '定义保存选项
            Dim flags As New SaveExcelFlags
            '是否需要行号
            flags.RowNumber = True
            '是否需要样式
            flags.CellStyle = True
            '是否只导出可见行列
            flags.VisibleOnly = True
            ' Exports only visible rows and columns, with row numbers and cell styles, to a sheet
            ' named Sheet1.
            OO.Tables.Item(e.Form.Name + "_Table1").SaveExcel(sfd.FileName, "Sheet1", flags)
            Dim p As New Foxtable.Process '  定义 Process  对象
            p.File = sfd.FileName '  要执行的文件的名称
            p.Start() '  使用 WIndows API 模型执行文件
        End If
    End Sub

    Public Sub AtuAf2aGIvlPntjOS(e As Foxtable.ControlEventArgs)
        '过滤器中输入文本，回车后自动过滤。

        Dim CF As String = e.Sender.Text

        ' Empty input leaves both tables' current filters unchanged, so clearing the box does not
        ' show all rows again.
        If CF = "" Then
        Else
            CF = CF.Replace("'", "''")
            ' The same text filters Table1 on five columns and Table2 on three, so both grids
            ' narrow together.
            OO.Tables.Item(e.Form.Name + "_Table1").Filter = "  员工姓名  Like '%" + CF + "%'  or  省份  Like '%" + CF + "%' or 城市 like '%" + CF + "%' Or 员工编号  Like '%" + CF + "%'  or 医院名称  Like '%" + CF + "%'  "
            OO.Tables.Item(e.Form.Name + "_Table2").Filter = " 医院名称 Like '%" + CF + "%' or  省份  Like '%" + CF + "%' or 城市 like '%" + CF + "%'"
        End If
    End Sub

    Public Sub AOivyzX8bnf8i54ZL(e As Foxtable.ControlEventArgs)

        OO.Tables.Item(e.Form.Name + "_Table4").Filter = " 分配状态 = '临时代管'"
    End Sub

    Public Sub AOn5RBZxiFgePPsiy(e As Foxtable.StripItemEventArgs)
        ' Only the "新增特殊状态" item is handled; every other strip item is ignored.
        Select Case e.StripItem.Name
            Case "新增特殊状态"
                e.Form.Controls("新增特殊标记").performclick
        End Select

    End Sub

    Public Sub ApUHcIzVDpK8W9BGk(e As Foxtable.ControlEventArgs)
        Dim tb As Table = OO.Tables.Item(e.Form.Name + "_Table1")
        tb.Filter = "是否已导入 = '是'"
    End Sub

    Public Sub AAtnZFyfQPedeGMgL(e As Foxtable.FormEventArgs)
        OO.DataTables(e.Form.Name + "_table1").AddUserStyle("已离职", Color.Red, Color.Black)
        ' The load filter is set before loading, so only rows with isClosed = 0 are fetched.
        OO.Tables.Item(e.Form.Name + "_table1").DataTable.LoadFilter = "isClosed  = 0"
        OO.Tables.Item(e.Form.Name + "_table1").DataTable.Load(True)
    End Sub

    Public Sub AXXXfHMecCfVWKjHV(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub APDXefZbACyfhJebb(e As Foxtable.ControlEventArgs)

        e.Form.Controls("筛选").performclick
    End Sub

    Public Sub AZNRSE0S6CcUqWqrn(e As Foxtable.ControlEventArgs)
        Dim tb As Table = OO.Tables.Item(e.Form.Name + "_Table1")
        ' Fills the sender's drop-down with the values found in the table's status column.
        e.Sender.combolist = tb.DataTable.GetComboListString("status", "", "")
    End Sub

    Public Sub AACLOmEcRgrvXUTaS(e As Foxtable.ControlEventArgs)
        ' Discards unsaved edits on the current row of the annual-summary table before the form
        ' closes.
        OO.Tables.Item("个人模块_年终总结表填报_table2").Current.Reject
        e.Form.Close()
    End Sub

    Public Sub Am0KwabTiTC1Py8RH(e As Foxtable.ControlEventArgs)
        Dim rows = OO.Tables.Item(e.Form.Name + "_Table1").GetCheckedRows()

        ' Nothing checked means nothing to resend, so the handler stops here.
        If rows.Count = 0 Then
            System.Windows.Forms.MessageBox.Show("请选择需要重新发送的条目！")
            Exit Sub
        End If

        For Each checkedRow As Row In rows
            ' One checked row whose endTime is still in the future blocks the whole resend.
            If checkedRow.Item("endTime") > DateTime.Now Then
                System.Windows.Forms.MessageBox.Show("当前考勤抽查还未结束，无法重新发送")
                Exit Sub
            End If
        Next

        Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("请确认是否需要重新发送选中的" & rows.Count & "条数据？", "提示", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)

        If result = System.Windows.Forms.DialogResult.Yes Then
            Dim idList As New List(Of String)

            For Each checkedRow As Row In rows
                idList.Add(checkedRow.Item("id"))
            Next

            ' Ids are joined by commas, e.g. rows 12 and 15 give "12,15", for the resend form to
            ' read.
            OO.Vars.Var("窗口传递参数文本") = String.Join(",", idList.ToArray())
            OO.Forms("考勤抽查_重新发送").Show()
        End If
    End Sub

    Public Sub AGuhq3HfwLbxQVrJk(e As Foxtable.ControlEventArgs)
        Dim tcForm As WinForm.TabControl = e.Form.Controls("tabControl1")
        ' Tab index 1 is refused: the user is told, the view goes back to tab 0, and nothing is
        ' created.
        If tcForm.SelectedIndex = 1 Then
            MsgBox("仅能编辑当前选中人员要评估的人员")
            tcForm.SelectedIndex = 0
            Exit Sub
        End If

        Dim table1 As Table = OO.Tables.Item(e.Form.Name + "_Table1")
        Dim table2 As Table = OO.Tables.Item(e.Form.Name + "_Table2")

        If table2.Current Is Nothing Then
            MsgBox("请在右侧选择人员")
            Exit Sub
        End If

        Dim staffId As String = table2.Current.Item("员工编号")
        Dim operatorStaffId As String = e.Form.Controls("staffId").text
        Dim selfEvaluateTempleteId As Integer = table2.Current.Item("selfEvaluateTempleteId")

        ' A template id of 0 means no template has been chosen, so no relationship is created.
        If selfEvaluateTempleteId = 0 Then
            MsgBox("请先确定【" & table2.Current.Item("员工姓名") & "】的评估模板类型")
            Exit Sub
        End If

        Dim detailId As Integer = e.Form.Controls("_Identify").value

        Dim jiagou As String = table2.Current.Item("架构")

        ' FindRow returns -1 when no row matches, so any index of 0 or more means this person is
        ' already listed and the duplicate is refused.
        If table1.FindRow("evaluatedStaffId = '" & staffId & "'") >= 0 Then
            MsgBox("数据已存在")
            Exit Sub
        End If

        OO.Functions.Execute("创建绩效评估关系", operatorStaffId, staffId, selfEvaluateTempleteId, detailId, jiagou)
        ' Reloading after creation shows the new relationship and lets the next duplicate check
        ' find it.
        table1.DataTable.Load(True)
    End Sub

    Public Sub AqxzcZoHsAA7LFHJp(e As Foxtable.ControlEventArgs)
        ' Discards unsaved edits on the current résumé row before closing.
        OO.Tables.Item("招聘培训_简历库").Current.Reject
        e.Form.Close()
    End Sub

    Public Sub A9yL8dpIB9SK0z5HO(e As Foxtable.ControlEventArgs)

    End Sub

End Module
