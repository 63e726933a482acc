' Event handlers for Foxtable forms. Most of them derive a table name from the calling form's name
' plus "_Table1". The handlers do one of four things: build filter strings to narrow or reload
' grid data, export grids to Excel and open the result, toggle or fill form controls, or pass
' values to other forms through OO_00oOO.Vars before showing them. Option Compare Text makes
' string comparisons such as "=" and ">" case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    Public Sub AtsZ8mGPBZFJWUbV5(e As Foxtable.ControlEventArgs)

        ' Exports only the visible rows, keeping cell styles and merged ranges but not row
        ' numbers, to a fixed sheet name. The saved file is then launched through
        ' Foxtable.Process. Nothing happens if the dialog is cancelled.
        Dim objDlg As New SaveFileDialog
        objDlg.Filter = "Excel文件|*.xls"
        If objDlg.ShowDialog = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = False
            flags.CellStyle = True
            flags.VisibleOnly = True
            flags.MergedRanges = True
            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(objDlg.FileName, "2019计划数", flags)

            Dim vp As New Foxtable.Process
            vp.File = objDlg.FileName
            vp.Start()
        End If
    End Sub

    Public Sub AaSPY9E9oWQjOVxVv(e As Foxtable.ControlEventArgs)

        ' Clears every mail-related shared variable before closing, so the next form that reads
        ' them does not pick up this session's sender, recipients, body or attachment path.
        OO_00oOO.Vars("编辑器校验") = 0
        OO_00oOO.Vars("发件人") = ""
        OO_00oOO.Vars("收件人") = ""
        OO_00oOO.Vars("抄送人") = ""
        OO_00oOO.Vars("密抄") = ""
        OO_00oOO.Vars("邮件标题") = ""
        OO_00oOO.Vars("邮件内容") = ""
        OO_00oOO.Vars("邮件概述") = ""
        OO_00oOO.Vars("附件路径") = ""
        OO_00oOO.Vars("邮件发送传递窗口名") = ""
        e.Form.Close()
    End Sub

    Public Sub AZEdbBlFSc7E58jkp(e As Foxtable.ControlEventArgs)

        ' Shows only rows whose announcement title contains the textbox text. Single quotes are
        ' doubled, so input like O'Neil becomes 'O''Neil' inside the Like pattern and does not end
        ' the literal early.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = " 公告标题 Like '%" & CStr(e.Form.Controls("TextBox1").text).Replace("'", "''") & "%'  "

    End Sub

    Public Sub AIpljqK9QUMQH4qcM(e As Foxtable.FormEventArgs)
        ' LoadFilter must be set before Load(True), because Load fetches only the rows matching
        ' this condition.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "     职员身份 = '非销售' and 雇佣状态='在职' " & _
                                                                     " and 入职日期 <'2017-01-01'"
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load(True)

    End Sub

    Public Sub AzFByUCVWXGgfqNnG(e As Foxtable.ControlEventArgs)
        Dim convertpdf As New PDFView.ConvertPDF.PDFConvert
        Dim PictureBox1 As Foxtable.WinForm.PictureBox = e.Form.Controls("PictureBox1")
        ' Renders one page of the PDF at the TextBox1 path, with the page number taken from "num",
        ' straight into the picture box. The convertpdf instance above is not used by this call.
        PictureBox1.Image = PDFView.ConvertPDF.PDFConvert.GetPageFromPDF(e.Form.Controls("TextBox1").Value, e.Form.Controls("num").Value, 200, "", False)

    End Sub

    Public Sub AX0eif01WZCRacqcv(e As Foxtable.ControlEventArgs)
        ' Differs from the other exports in two ways: it keeps row numbers and passes an empty
        ' sheet name.
        Dim objDlg As New SaveFileDialog
        objDlg.Filter = "Excel文件|*.xls"
        If objDlg.ShowDialog = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(objDlg.FileName, "", flags)

            Dim vp As New Foxtable.Process
            vp.File = objDlg.FileName
            vp.Start()
        End If

    End Sub

    Public Sub AnSsDe8CEM15Wqhzf(e As Foxtable.FormEventArgs)
        Dim t = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Reloads only rows whose workflowid is '151'. The descending requestid sort is applied
        ' after loading, so the newest requests appear first.
        t.DataTable.LoadFilter = " [workflowid] = '151' "
        t.DataTable.Load(True)
        t.Sort = "requestid desc"

    End Sub

    Public Sub AY889xeJzZFJNQmeB(e As Foxtable.ControlEventArgs)
        ' Unlocks the class-name field and Button2 for editing and disables Button3, so the same
        ' action cannot be triggered twice.
        e.Form.Controls("类名").enabled = True
        e.Form.Controls("Button2").enabled = True
        e.Form.Controls("Button3").enabled = False

    End Sub

    Public Sub AgrUGjN6wPcuTuSsP(e As Foxtable.ControlEventArgs)

        Dim dialog As New SaveFileDialog
        dialog.Filter = "Excel文件|*.xlsx"

        If dialog.ShowDialog = DialogResult.OK Then
            ' Copies the bundled salary import template from the project's Attachments folder to
            ' the chosen path. It overwrites any existing file there, then opens the copy.
            OO_00oOO.FileSys.CopyFile(OO_00oOO.ProjectPath & "Attachments\员工薪资基础数据导入模板.xlsx", dialog.FileName, True)

            Dim p As New Foxtable.Process
            p.File = dialog.FileName
            p.Start()
        End If
    End Sub

    Public Sub AMWhabqhILsSYYFnD(e As Foxtable.ControlEventArgs)

        OO_00oOO.Forms("商务模块_流向管理_原始数据").Open(Int32.MaxValue, Int32.MaxValue)
        OO_00oOO.Forms("商务模块_流向管理_原始数据").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AZTFZxdleFztXwQf4(e As Foxtable.ControlEventArgs)
        ' The file type must be written before button6 is clicked, because that button's handler
        ' runs synchronously and relies on the control's current text.
        e.Form.Controls("文件类型").text = "转让证明"
        Dim bt As Foxtable.WinForm.Button = e.Form.Controls("button6")
        bt.PerformClick()

    End Sub

    Public Sub AwePsILZAaO0dRjUM(e As Foxtable.ControlEventArgs)
        e.Form.Controls("button3").performClick()

    End Sub

    Public Sub A1mr6PkGj8bx6ETka(e As Foxtable.ControlEventArgs)
        Dim tree As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        ' Focuses the tree first so that BeginEdit starts label editing on its selected node.
        tree.Select()
        tree.BeginEdit()
    End Sub

    Public Sub A2oMvL0FFr1Rlfhpx(e As Foxtable.ControlEventArgs)

        Dim t = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' A condition that is always true removes any earlier filter and shows every loaded row.
        t.Filter = "1=1 "
    End Sub

    Public Sub A6mt1Wm34AMcMzuSy(e As Foxtable.ControlEventArgs)

        ' Each non-empty control adds one condition, joined with " And ". Starting as Nothing
        ' works because VB treats Nothing as "" when comparing, so the first condition gets no
        ' leading And. For example, year 2 and status X give " 年度 = 2  And  审核状态 = 'X'". The year
        ' and week values go in unquoted, as numbers.
        Dim filterStr As String

        Dim ctx = e.Form.Controls("年度")
        If ctx.value IsNot Nothing Then
            filterStr = " 年度 = " & ctx.value & " "
        End If

        ctx = e.Form.Controls("工作周")
        If ctx.value IsNot Nothing Then
            If filterStr > "" Then
                filterStr &= " And "
            End If
            filterStr = filterStr & " 工作周 = " & ctx.value & " "
        End If

        ctx = e.Form.Controls("医院")
        If ctx.value IsNot Nothing Then
            If filterStr > "" Then
                filterStr &= " And "
            End If
            filterStr = filterStr & " 医院 like '%" & CStr(ctx.value).Replace("'", "''") & "%'"
        End If

        ctx = e.Form.Controls("审核状态")
        If ctx.value IsNot Nothing Then
            If filterStr > "" Then
                filterStr &= " And "
            End If
            filterStr = filterStr & " 审核状态 = '" & CStr(ctx.value).Replace("'", "''") & "'"
        End If

        ' The filter goes to a fixed table rather than one named after the calling form.
        OO_00oOO.Tables("销售模块_销售工作台_Table3").Filter = filterStr

    End Sub

    Public Sub Au6l0Rhp10OlAfAiO(e As Foxtable.ControlEventArgs)
        ' Packs year and month, separated by "|", into the shared text variable. It must be set
        ' before Show, because the opened form reads it.
        OO_00oOO.Vars("窗口传递参数文本") = e.Form.Controls("belongedYear").value & "|" & e.Form.Controls("belongedMonth").value

        OO_00oOO.Forms("商务模块_流向数据新_导入流向明细").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AaZOourLzK9oELBVv(e As Foxtable.ControlEventArgs)
        ' Saves the current row before sorting and closing, so the edit is committed while that
        ' row is still current.
        OO_00oOO.Tables("基础档案_权限目录").Current.Save()
        OO_00oOO.Tables("基础档案_权限目录").Sort = "分组,模块,权限 DESC"
        e.Form.Close()
    End Sub

    Public Sub AcWPHQNuM8x1BBmoq(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub Ap8SxNEP6Bj1cNn7z(e As Foxtable.ControlEventArgs)
        ' When the checkbox is unchecked, the second unit and its quantity are cleared as well as
        ' disabled, so stale values are not saved.
        If e.Sender.Checked = True Then
            e.Form.Controls("cInvUnit2").Enabled = True
            e.Form.Controls("cInvUnit2Num").Enabled = True
        Else
            e.Form.Controls("cInvUnit2").Enabled = False
            e.Form.Controls("cInvUnit2").text = ""
            e.Form.Controls("cInvUnit2Num").Enabled = False
            e.Form.Controls("cInvUnit2Num").value = Nothing
        End If

    End Sub

    Public Sub AmiQz422hzgvAG46X(e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("行政模块_档案管理_增加二类").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AQ5a32bppj8vcDm96(e As Foxtable.ControlEventArgs)
        ' The probation end is the contract start plus six months minus one day. A contract signed
        ' on the 15th ends probation on the 14th, six months later.
        e.Form.Controls("试用到期日期").value = e.Form.Controls("劳动合同初签日期").value.addmonths(6).adddays(-1)
    End Sub


    Public Sub AXM0cyDUVC0Kllv7i(e As Foxtable.ControlEventArgs)
        Dim text As String = e.Form.Controls("textbox1").text

        ' 定义多个字段
        Dim columnsStr As String() = New String() {"员工编号", "员工姓名", "部门分组", "部门名称"}

        ' 使用List(Of ...)存储构建的查询字符串
        Dim queryParts As New List(Of String)

        ' 检查text是否为空，并构建查询字符串
        Dim str As String
        ' An empty search box yields "1=1", which matches everything. Otherwise the text is tested
        ' with Like against all four employee columns joined by OR. For example, "张" gives "(员工编号
        ' Like '%张%' OR ... OR 部门名称 Like '%张%')". The parentheses keep the later " and " clauses
        ' applied to the whole OR group.
        If text = "" Then
            str = "1=1"
        Else
            For Each column As String In columnsStr
                queryParts.Add(column & " Like '%" & text.Replace("'", "''") & "%'")
            Next
            ' 将所有条件用 OR 连接起来
            str = "(" & String.Join(" OR ", queryParts.ToArray()) & ")"
        End If

        Dim sendEnabled As String = e.Form.Controls("beSendEnabled").text
        ' An empty value or "全部" adds no condition. "是" requires 1, and any other value requires
        ' 0.
        If sendEnabled = "" Or sendEnabled = "全部" Then

        ElseIf sendEnabled = "是" Then
            str += " and beSendEnabled =1 "
        Else
            str += " and beSendEnabled =0 "
        End If

        Dim cfmStatus As String = e.Form.Controls("beConfirmed").text
        ' "已确认" means confirmTime is later than a fixed date literal, and "未确认" means it is null.
        ' Any other non-empty text adds no condition.
        If cfmStatus = "" Or cfmStatus = "全部" Then

        ElseIf cfmStatus = "已确认" Then
            str += " and confirmTime > '2025-07-01' "
        ElseIf cfmStatus = "未确认" Then
            str += " and confirmTime is null "
        End If

        Dim t = OO_00oOO.Tables(e.Form.Name & "_Table1")
        t.Filter = str

    End Sub

    Public Sub AQT26txfeZeUgwbEd(e As Foxtable.ControlEventArgs)
        ' Jumps to the last page by copying the total page count into the page control.
        e.Form.Controls("page").Value = e.Form.Controls("pageSum").Text
    End Sub

    Public Sub ADPEZUtgI8OTjr8pw(e As Foxtable.ControlEventArgs)
        ' Tags the request and includes this form's name, separated by "|", so the opened
        ' selection form can tell which caller sent it.
        OO_00oOO.Vars("窗口传递参数文本") = "医院匹配|" & e.Form.Name
        OO_00oOO.Forms("销售模块_特殊费用编辑_选择匹配关系").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AQDYdhliaTx3186mf(e As Foxtable.FormEventArgs)
        ' The caption comes from the current row of the base hospital table. The two fields come
        ' from the current row of the edit grid, so both tables must have a current row when the
        ' form loads.
        e.Form.Text = OO_00oOO.Tables("基础档案_终端医院").Current("终端医院名称")
        e.Form.Controls("终端医院名称").text = OO_00oOO.Tables("内勤模块_终端客户管理_医院编辑_table1").Current("终端医院名称")
        e.Form.Controls("科室名称").text = OO_00oOO.Tables("内勤模块_终端客户管理_医院编辑_table1").Current("科室名称")
    End Sub

    Public Sub Agl0iW2KClRukusYH(e As Foxtable.FormEventArgs)

        '不知道为什么，一直加载两遍明细行
        OO_00oOO.Tables("商务模块_客户管理_Table1").AddNew()

        '主表设置为子行行就下拉单
        Dim tempsTable As New DataTableBuilder("temp_证照")
        ' Builds an in-memory table with a 32-character certificate name and a validity date. Once
        ' built, it is available as DataTables("temp_证照") and is bound to the grid below.
        tempsTable.AddDef("证照名称", GetType(String), 32)
        tempsTable.AddDef("有效期", GetType(Date))
        tempsTable.Build()

        OO_00oOO.Tables("商务模块_客户管理_新增客户_Table1").DataSource = OO_00oOO.DataTables("temp_证照")
        ' With direct typing turned off, certificate names can only be chosen from the combo list,
        ' which is filled from the distinct 证照分类 values.
        OO_00oOO.Tables("商务模块_客户管理_新增客户_Table1").Cols("证照名称").AllowDirectType = False

        OO_00oOO.Tables("商务模块_客户管理_新增客户_Table1").Cols("证照名称").ComboList = OO_00oOO.DataTables("商务模块_客户档案_证照分类").GetComboListString("证照分类")

    End Sub

    Public Sub AWYk80wN8vxHFEinj(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AnwFcaVJon9m33cl2(e As Foxtable.ControlEventArgs)
        Dim objDlg As New SaveFileDialog
        objDlg.Filter = "Excel文件|*.xls"
        If objDlg.ShowDialog = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(objDlg.FileName, "Sheet1", flags)

            Dim vp As New Foxtable.Process
            vp.File = objDlg.FileName
            vp.Start()
        End If
    End Sub

    Public Sub A9c7JpQNAuA9mK20A(e As Foxtable.FormEventArgs)
        ' Reads the number that the opening form stored in the shared variable and puts it into
        ' the id control.
        Dim curt As Integer = OO_00oOO.Vars("窗口传递参数数字")
        e.Form.Controls("id").value = curt
    End Sub

    Public Sub AkK00HYjWvgas44Yj(e As Foxtable.ControlEventArgs)
        Dim arr As String() = New String() {"岗位职责", "期望到岗日期", "人事部经理意见", _
                                             "任职要求_工作地点", "任职要求_工作经验及年限", _
                                             "任职要求_户籍要求", "任职要求_年龄范围", _
                                             "任职要求_其他", "任职要求_全职or兼职", "任职要求_性别", _
                                             "任职要求_学历", "任职要求_专业", "任职要求_专业资格", _
                                             "申请人", "申请时间", "用人部门", "用人部门总监or副总意见", _
                                             "招聘岗位", "招聘原因", "招聘人数", "总经理意见"}


        ' Makes every application field listed above editable. Each name must match an existing
        ' control on the form.
        For Each field As String In arr
            e.Form.Controls(field).enabled = True

        Next

        e.Form.Controls("Button1").enabled = True
        e.Form.Controls("Button3").enabled = False

    End Sub

    Public Sub AeiAs3jnHfXABOXR7(e As Foxtable.ControlEventArgs)

        Dim Original_Person As String = e.Form.Controls("oldPerson").Value

        Dim province As String = e.Form.Controls("province").Value
        Dim city As String = e.Form.Controls("city").Value
        Dim nameOrNo As String = e.Form.Controls("nameOrNo").Text

        Dim employeeStatus As String = e.Form.Controls("status").Value

        ' The filter always starts with the sales-staff condition, so each optional criterion can
        ' begin with "and". Blank inputs are skipped. For example, province P and status S give
        ' "[职员身份]='销售' and [省份]='P' and [雇佣状态]='S' ".
        Dim filterStr As String = "[职员身份]='销售' "
        If Not Original_Person = "" Then
            filterStr = filterStr & "and [办事处专员]='" & Original_Person.Replace("'", "''") & "' "
        End If

        If Not province = "" Then
            filterStr = filterStr & "and [省份]='" & province.Replace("'", "''") & "' "
        End If

        If Not city = "" Then
            filterStr = filterStr & "and [城市]='" & city.Replace("'", "''") & "' "
        End If

        If Not nameOrNo = "" Then
            ' The same search text is matched against either name or number. The parentheses keep
            ' the OR from escaping the surrounding AND chain.
            filterStr = filterStr & "and (员工姓名 like '%" & nameOrNo.Replace("'", "''") & "%' or 员工编号 like '%" & nameOrNo.Replace("'", "''") & "%' ) "
        End If

        If Not employeeStatus = "" Then
            filterStr = filterStr & "and [雇佣状态]='" & employeeStatus.Replace("'", "''") & "' "
        End If

        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = filterStr

        ' LoadFilter and LoadOrder are both set before Load(True), so the reload fetches the
        ' filtered rows already ordered by hire date, newest first.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "入职日期 desc"
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

End Module
