' Event handlers for Foxtable forms that copy form fields into table rows, build a commission
' formula, load filtered data, export to Excel, open other forms and adjust text fields. Every
' handler reaches tables, forms, loaded data tables and named functions through the shared
' OO_00oOO object, and most find their grid by joining the calling form's name with a table
' suffix. Some handlers use another form's controls, so that form must already be open. Option
' Compare Text makes the `<>` string comparisons below case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    ''用人申请 保存按钮
    Public Sub AcOCkQlyEgd6FXFgJ(ByVal e As Foxtable.ControlEventArgs)

        ''新增单元

        OO_00oOO.Tables("个人模块_用人申请_table1").AddNew()

        ''岗位职责

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("岗位职责") = e.Form.Controls("岗位职责").text

        ''人事部经理意见

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("人事部经理意见") = e.Form.Controls("人事部经理意见").text

        ''期望到岗日期

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("期望到岗日期") = e.Form.Controls("期望到岗日期").text

        ''任职要求_工作地点

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_工作地点") = e.Form.Controls("任职要求_工作地点").text

        ''任职要求_工作经验及年限

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_工作经验及年限") = e.Form.Controls("任职要求_工作经验及年限").text

        ''任职要求_户籍要求

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_户籍要求") = e.Form.Controls("任职要求_户籍要求").text

        ''任职要求_年龄范围

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_年龄范围") = e.Form.Controls("任职要求_年龄范围").text

        ''任职要求_其他

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_其他") = e.Form.Controls("任职要求_其他").text

        ''任职要求_全职or兼职

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_全职or兼职") = e.Form.Controls("任职要求_全职or兼职").text

        ''任职要求_性别

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_性别") = e.Form.Controls("任职要求_性别").text

        ''任职要求_学历

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_学历") = e.Form.Controls("任职要求_学历").text

        ''任职要求_专业

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_专业") = e.Form.Controls("任职要求_专业").text

        ''任职要求_专业资格

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("任职要求_专业资格") = e.Form.Controls("任职要求_专业资格").text

        ''申请人

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("申请人") = e.Form.Controls("申请人").text

        ''申请时间

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("申请时间") = e.Form.Controls("申请时间").text

        ''用人部门

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("用人部门") = e.Form.Controls("用人部门").text

        ''用人部门总监or副总意见

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("用人部门总监or副总意见") = e.Form.Controls("用人部门总监or副总意见").text

        ''招聘人数

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("招聘人数") = e.Form.Controls("招聘人数").text

        ''招聘岗位

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("招聘岗位") = e.Form.Controls("招聘岗位").text

        ''招聘原因

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("招聘原因") = e.Form.Controls("招聘原因").text

        ''总经理意见

        OO_00oOO.Tables("个人模块_用人申请_table1").Current("总经理意见") = e.Form.Controls("总经理意见").text

        ''保存单元

        OO_00oOO.Tables("个人模块_用人申请_table1").Current.Save()

        ' The confirmation appears only after Save returns, and the form closes only once the user
        ' dismisses the message box.
        MessageBox.Show("保存成功")

        e.Form.Close()
    End Sub

#Region "年终总结表填报"

    ''点击保存
    Public Sub ACWwQ4deQto4q1lS6(ByVal e As Foxtable.ControlEventArgs)

        ' No AddNew here, so these fields overwrite whichever row is current in table2, and a
        ' current row must exist.
        OO_00oOO.Tables("个人模块_年终总结表填报_table2").Current("项目名称") = e.Form.Controls("TextBox1").value
        OO_00oOO.Tables("个人模块_年终总结表填报_table2").Current("项目目标") = e.Form.Controls("TextBox2").value
        OO_00oOO.Tables("个人模块_年终总结表填报_table2").Current("目标达成或进展情况") = e.Form.Controls("TextBox3").value
        OO_00oOO.Tables("个人模块_年终总结表填报_table2").Current("角色内容及贡献") = e.Form.Controls("TextBox4").value


        ' Saves the whole table, so any other pending edits in table2 are saved too, unlike the
        ' hiring handler, which saves only its new row.
        OO_00oOO.Tables("个人模块_年终总结表填报_table2").Save()

        e.Form.Close()

    End Sub

#End Region

#Region "提成计算规则生成-按基本上后面总销售额作为依据（医院终端）"

    Public Sub AZ7clciHWcCMy2mn2(ByVal e As Foxtable.ControlEventArgs)

        ' The filter keeps every row whose _Identify is set, so Load brings back all stored rows
        ' of the form's Table4.
        OO_00oOO.Tables(e.Form.Name & "_Table4").DataTable.LoadFilter = " _Identify is not null   "


        OO_00oOO.Tables(e.Form.Name & "_Table4").DataTable.Load()

    End Sub


    Public Sub AR38chk5VMb4OTeNU(ByVal e As Foxtable.ControlEventArgs)

        ' Other departments come from the rows ticked in this form's Table1.
        Dim ctlrows As System.Collections.Generic.List(Of Foxtable.Row) = _
       OO_00oOO.Tables(e.Form.Name & "_Table1").GetCheckedRows

        Dim k As Integer

        ' The rule's own department is read from the rule-configuration form, which must be open,
        ' and a value of zero or less means none was chosen.
        k = OO_00oOO.Forms("销售模块_提成特殊计算规则配置").Controls("officeId").Value

        If k <= 0 Then
            MessageBox.Show("生成公式前，请先选择规则关联的科室！")
            Exit Sub
        End If

        ' This count is taken before the rule's own department is skipped, so ticking only that
        ' department still passes and yields a formula with just the base terms.
        If ctlrows.Count = 0 Then
            MessageBox.Show("请先选择其他需要参与合并计算的科室！")
            Exit Sub
        End If

        ' Placeholders #ALLBQ# and #ALLTQ# stand for the current and prior sales sums. With
        ' current 1000 and prior 800, the result is (1000-800)*0.1+800*0.05 = 60. With current 700
        ' and prior 800, it is 700*0.05 = 35.
        Dim f As String = "IIF(#ALLBQ#>#ALLTQ#,((#ALLBQ#)-(#ALLTQ#))*0.1+(#ALLTQ#)*0.05,(#ALLBQ#)*0.05)"

        Dim currentTerms As New List(Of String)
        Dim priorTerms As New List(Of String)

        currentTerms.Add("[本期销量]")
        priorTerms.Add("[同期销量]")

        ' The rule's own department is already covered by [本期销量]/[同期销量], so it is skipped to avoid
        ' counting it twice.
        For Each row As Foxtable.Row In ctlrows
            If (row.Item("id") = k) Then Continue For

            ''本期

            currentTerms.Add("[#本期#" & row.Item("id") & "]")

            priorTerms.Add("[#同期#" & row.Item("id") & "]")
        Next

        ' Replace substitutes every occurrence. With k=3 and ticked ids 3 and 7, #ALLBQ# becomes
        ' [本期销量]+[#本期#7] and #ALLTQ# becomes [同期销量]+[#同期#7].
        f = f.Replace("#ALLBQ#", String.Join("+", currentTerms.ToArray))
        f = f.Replace("#ALLTQ#", String.Join("+", priorTerms.ToArray))

        ' The finished expression goes into the configuration form's rule control, and this picker
        ' form then closes.
        OO_00oOO.Forms("销售模块_提成特殊计算规则配置").Controls("rule").Value = f


        e.Form.Close()

    End Sub

#End Region



    Public Sub AiSFDvrdVtwBlwCo8(ByVal e As Foxtable.ControlEventArgs)

        MessageBox.Show(e.Form.Controls("中介").text)

    End Sub

    Public Sub AetoBFM0d7dDM6HP0(ByVal e As Foxtable.ControlEventArgs)

        OO_00oOO.Forms("商务模块_流向管理新_非医院终端导入").Show()

    End Sub
    Public Sub AoNxpsNjpGSeEMMyg(ByVal e As Foxtable.ControlEventArgs)

        ' Reuses the 归零 button's click handler instead of repeating its code.
        e.Form.Controls("归零").performclick

    End Sub
    Public Sub AgoSgq5cL4H2WogyW(ByVal e As Foxtable.ControlEventArgs)


        OO_00oOO.Forms("内勤模块_费用计算_增加库存").Open()

    End Sub
    Public Sub Af4wFaHwRNMtR0CwJ(ByVal e As Foxtable.ControlEventArgs)

        ' Reuses the 查询 button's click handler.
        e.Form.Controls("查询").PerformClick

    End Sub
    Public Sub AnnsoeuWmJdiOuLgN(ByVal e As Foxtable.FormEventArgs)


        '加载数据表
        If OO_00oOO.DataTables.Contains("商务模块_商业流向数据") = False Then OO_00oOO.DataTables.Load("商务模块_商业流向数据")

        ' Each table is loaded only if it is not already present, so opening the form again does
        ' not reload it.
        If OO_00oOO.DataTables.Contains("商务模块_品名矫正") = False Then OO_00oOO.DataTables.Load("商务模块_品名矫正")

        e.Form.BaseForm.WindowState = FormWindowState.Maximized
        e.Form.BaseForm.ShowInTaskbar = True
    End Sub
    Public Sub AliEdIb1iw3YQ2cVx(ByVal e As Foxtable.ControlEventArgs)

        ' For each row of 销售纯销表, this runs a named function with that row's 三级分销 value, and the
        ' bar maximum equals the row count. The title shows "count|value", for example "12|" plus
        ' the 12th row's value.
        Dim tb As Table = OO_00oOO.Tables("销售纯销表")

        OO_00oOO.Forms("进度条").Open()
        Dim bar0 As WinForm.ProgressBar = OO_00oOO.Forms("进度条").Controls("ProgressBar1")
        bar0.Maximum = tb.Rows.Count()
        bar0.Minimum = 0
        bar0.Value = 0

        Dim row As Row
        For Each row In tb.Rows
            bar0.Value += 1
            OO_00oOO.Functions.Execute("进销存通过三级分销创建库存点", row.Item("三级分销"))
            OO_00oOO.Forms("进度条").Text = CInt(bar0.Value) & "|" & row.Item("三级分销")
        Next


        OO_00oOO.Forms("进度条").Close()

    End Sub
    Public Sub A5XZfYa1Oq8S9g3mU(ByVal e As Foxtable.ControlEventArgs)

        OO_00oOO.Forms("物料管理_物料卡片_新增物料").Show()

    End Sub
    Public Sub AjtMwjUs90URPnWgm(ByVal e As Foxtable.ControlEventArgs)

        ' Does nothing when no row is selected. The deletion is not saved here.
        Dim dt As Table = OO_00oOO.Tables(e.Form.Name & "_table1")

        If dt.Current Is Nothing Then Exit Sub
        dt.Current.Delete()

    End Sub
    Public Sub A4H1ylsFJY24EpnJo(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Close()

    End Sub
    Public Sub AIq73qN9QsILgA4xN(ByVal e As Foxtable.ControlEventArgs)

        ' Both fields must be non-empty. CDate and CInt throw if the text is not a date or a whole
        ' number.
        If (e.Form.Controls("合同开始日期").Text <> "") And (e.Form.Controls("试用期限").Text <> "") Then

            Dim startd As Date = CDate(e.Form.Controls("合同开始日期").Text)

            ' Adds the trial period in months. AddMonths keeps the day of month but clamps it, so
            ' a start on the 31st plus one month lands on the last day of a shorter month.
            e.Form.Controls("试用到期日期").Text = startd.AddMonths(CInt(e.Form.Controls("试用期限").Text))

        End If

    End Sub
    Public Sub A1UethTNGamF3uf4P(ByVal e As Foxtable.ControlEventArgs)

        ' The integer id is concatenated into the filter unquoted, so Load fetches only rows whose
        ' storageId equals it.
        Dim sid As Integer = e.Form.Controls("id").value

        Dim mx As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")

        mx.DataTable.LoadFilter = "storageId  = " & sid

        mx.DataTable.Load()

    End Sub
    Public Sub A8l6QPqttBtjC2afn(ByVal e As Foxtable.ControlEventArgs)

        ' Copies the text of the sender's current item into fieldName.
        e.Form.Controls("fieldName").text = e.Sender.Current.Text

    End Sub
    Public Sub AxCxO9xvqsQgTmN69(ByVal e As Foxtable.FormEventArgs)

        Dim cbx1 As WinForm.ComboBox = e.Form.Controls("ComboBox10")

        ' The combo list is built from the 省市 column of the region table, and the filter drops
        ' rows where 省市 is empty.
        cbx1.ComboList = OO_00oOO.DataTables("阿瓜人事模块_行政区域").GetComboListString("省市", " 省市<>''  ", "")

    End Sub
    Public Sub AhYMD5mDNKKdd1uZa(ByVal e As Foxtable.FormEventArgs)

        ' Cancels the event while the current 招聘人才库 row is added, modified or deleted but not yet
        ' saved.
        If OO_00oOO.Tables("招聘人才库").Current IsNot Nothing AndAlso OO_00oOO.Tables("招聘人才库").Current.DataRow.RowState <> Foxtable.DataRowState.Unchanged Then
            MessageBox.Show("当前数据尚未保存,您可以选择保存或撤销!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Cancel = True
        End If

    End Sub
    Public Sub AtYUYkWFnCbPRAPne(ByVal e As Foxtable.ControlEventArgs)

        '加载数据表
        If OO_00oOO.DataTables.Contains("商务模块_品名矫正") = False Then OO_00oOO.DataTables.Load("商务模块_品名矫正")

        OO_00oOO.Forms("商务模块_品名矫正_管理").Open()
    End Sub
    Public Sub ApYE65USbsh5yzwXC(ByVal e As Foxtable.ControlEventArgs)

        ' Clears the department head and the head's staff number together so they stay consistent.
        e.Form.Controls("部门负责人").text = ""

        e.Form.Controls("负责人工号").text = ""

    End Sub
    Public Sub ASVPXJIqCE9BYfEMK(ByVal e As Foxtable.ControlEventArgs)

        Dim dlg As New SaveFileDialog()

        ' The Excel export includes row numbers and cell styles and covers only visible rows and
        ' columns. The saved file is then opened with Process.
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            Dim SaveExcelFlags As New SaveExcelFlags
            SaveExcelFlags.RowNumber = True
            SaveExcelFlags.CellStyle = True
            SaveExcelFlags.VisibleOnly = True
            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", SaveExcelFlags)
            Dim pss As New Foxtable.Process
            pss.File = dlg.FileName
            pss.Start()
        End If

    End Sub
    Public Sub AybgtnfYTWfzxyk76(ByVal e As Foxtable.ControlMouseEventArgs)

        ' An empty context menu replaces the default one, and disabling shortcuts turns off the
        ' control's keyboard shortcuts such as copy and paste.
        e.Sender.Basecontrol.ContextMenu = New System.Windows.Forms.ContextMenu()

        e.Sender.BaseControl.ShortcutsEnabled = False

    End Sub

    Public Sub AC4wnwAMnxbbZ4hq0(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("市场安排总览").Show()
    End Sub

    Public Sub AgHNY877KbfJs7gkY(ByVal e As Foxtable.ControlEventArgs)

        ' String.Contains is case-sensitive regardless of Option Compare. "zhang" becomes "zhang"
        ' plus the company domain suffix, and an address that already has the suffix is left
        ' alone.
        If e.Form.Controls("公司邮箱").text.contains("@company.example") Then Exit Sub

        e.Form.Controls("公司邮箱").text = e.Form.Controls("公司邮箱").text & "@company.example"

    End Sub
    Public Sub Auoz3V3tJFSNL7Fdt(ByVal e As Foxtable.ControlEventArgs)
        Dim TreeView1 As WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim node As WinForm.TreeNode = TreeView1.SelectedNode

        ' Runs only when a node is selected. After moving it up, the handler clicks button11, then
        ' gives focus back to the tree.
        If ((node Is Nothing) = False) Then

            node.MoveUp()
            e.Form.Controls("button11").performclick
        End If
        TreeView1.Select()

    End Sub
    Public Sub AC2cLRm4sC1cl2qz5(ByVal e As Foxtable.FormEventArgs)

        ' Passes this form's Table1 name to the named function 表头中文化函数.
        OO_00oOO.Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

    End Sub
    Public Sub Av00hhShdnj6COERJ(ByVal e As Foxtable.ControlEventArgs)

        ' Does the same as the handler that loops over 销售纯销表: one function call per row, with the
        ' progress bar counting up to the row count.
        Dim tb As Table = OO_00oOO.Tables("销售纯销表")

        OO_00oOO.Forms("进度条").Open()
        Dim bar0 As WinForm.ProgressBar = OO_00oOO.Forms("进度条").Controls("ProgressBar1")
        bar0.Maximum = tb.Rows.Count()
        bar0.Minimum = 0
        bar0.Value = 0

        Dim row As Row
        For Each row In tb.Rows
            bar0.Value += 1
            OO_00oOO.Functions.Execute("进销存通过三级分销创建库存点", row.Item("三级分销"))
            OO_00oOO.Forms("进度条").Text = CInt(bar0.Value) & "|" & row.Item("三级分销")
        Next


        OO_00oOO.Forms("进度条").Close()

    End Sub
End Module
