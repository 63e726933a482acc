' Event handlers for Foxtable forms. Most of them act on the grid named after the form plus
' "_Table1" (one uses "_Table2"). They load or filter its rows, set captions, classify
' departments, fill a contract end date, pick an attachment or export to Excel. Several handlers
' trigger another button's click or write into another form's controls, so they depend on those
' controls existing. Option Compare Text makes = and <> string comparisons in this module
' case-insensitive.
Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports System.IO
Imports Foxtable.WinForm
Imports Foxtable.Messaging
Imports System.Web
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports atWeChatNS.CustomMessagePush
Imports atDingDingNS.CustomMessagePush
Imports belrilin.Public

Partial Public Module UserCode

    Public Sub 隐藏订单缓存信息_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        ' A value of 0 closes the form. Any other value loads only the rows whose mainId equals
        ' it, so Var must be set before the form opens.
        If Var("窗口传递参数数字") = 0 Then
            MessageBox.Show("参数错误！")
            e.Form.Close()
        Else
            ' The filter is set before Load so only matching rows are fetched. For example, 15
            ' gives "mainId=15".
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "mainId=" & Var("窗口传递参数数字")
            Tables(e.Form.Name & "_Table1").DataTable.Load()
        End If

    End Sub


    Public Sub checkbox1_CheckedChanged(ByVal e As Foxtable.ControlEventArgs)
        ' The button's enabled state always mirrors the box: checked disables button3 and
        ' unchecked enables it again.
        If e.Sender.checked Then
            e.Form.Controls("button3").enabled = False
        Else
            e.Form.Controls("button3").enabled = True
        End If
    End Sub

    Public Sub checkbox2_CheckedChanged(ByVal e As Foxtable.ControlEventArgs)
        ' Only checking the box clicks button6. Unchecking does nothing.
        If e.Sender.checked Then
            e.Form.Controls("button6").performclick
        End If
    End Sub

    Public Sub hidecolumn_DocumentLoaded(ByVal e As Foxtable.FormEventArgs)
        With Tables(e.Form.Name & "_Table1")
            .Cols("name").Caption = "名称"
            .Cols("num").Caption = "数量"
            .Cols("description").Caption = "描述"
            .Cols("addedTime").Caption = "置入时间"
            .Cols("remark").Caption = "备注"
            .Cols("state").Caption = "状态"
            ' The header is rebuilt so the new captions take effect.
            .BuildHeader
        End With
    End Sub


    Public Sub 审计部_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)


        Dim table2 As Foxtable.DataTable = DataTables("研发2025")
        For Each row As Row In Tables(e.Form.Name & "_Table1").Rows
            Dim staffId As String = row("staffId")

            ' Rows that already have a value are skipped, so running this again never overwrites
            ' earlier classifications.
            If row("departmentZQ") <> "" Then
                Continue For
            End If

            ' The branches are tested in order and the first match wins. A name containing both 财务
            ' and 审计 becomes 财务中心, and a 生产-class row whose name contains 行政 becomes 生产基地.
            If row("departmentName").contains("财务") Then
                row("departmentZQ") = "财务中心"
            ElseIf row("departmentName").contains("开发组") Or row("departmentName").contains("前端") Or row("departmentName").contains("后端") Or row("departmentName").contains("产品") Then
                row("departmentZQ") = "行政中心"
            ElseIf row("departmentClass") = "生产" Then
                row("departmentZQ") = "生产基地"
            ElseIf row("departmentName").contains("行政") Or row("departmentName").contains("司机") Or row("departmentName").contains("保洁") Or row("departmentName").contains("文档") Or row("departmentName").contains("基建") Or row("departmentName").contains("门卫") Or row("departmentName").contains("后勤") Or row("departmentName").contains("公共事务") Or row("departmentName").contains("供应") Or row("departmentName").contains("仓") Or row("departmentName").contains("采购") Then
                row("departmentZQ") = "行政中心"
            ElseIf row("departmentName").contains("审计") Then
                row("departmentZQ") = "审计部"
            ElseIf row("departmentClass").contains("销售") Or row("departmentName").contains("营销") Then
                row("departmentZQ") = "营销中心"
            ElseIf row("departmentName").contains("研发") Or row("departmentName").contains("实验") Or row("departmentName").contains("动物") Or row("departmentName").contains("质量") Or row("departmentName").contains("制剂") Or row("departmentName").contains("临床") Or row("departmentName").contains("医学") Then
                row("departmentZQ") = "研发中心"
            ElseIf row("departmentName").contains("招聘") Or row("departmentName").contains("培训") Or row("departmentName").contains("政委") Or row("departmentName").contains("劳资") Then
                row("departmentZQ") = "人事中心"
            ElseIf row("departmentName").contains("董事") Then
                row("departmentZQ") = "董事会办公室"
            ElseIf row("departmentName").contains("总经理办公室") Then
                row("departmentZQ") = "总经理办公室"
            ElseIf row("departmentName").contains("合规") Then
                row("departmentZQ") = "合规中心"
            End If
            ' Each row is saved even when no rule matched. Its departmentZQ then stays empty and
            ' is tried again on the next run.
            row.Save
        Next
    End Sub

    Public Sub 计算到期日期_ValueChanged(ByVal e As Foxtable.ControlEventArgs)
        ' Nothing is computed until both boxes have text. The start text is converted implicitly
        ' to a Date and the term is added as whole months.
        If e.Form.Controls("合同开始日期").text<>"" AND e.Form.Controls("合同期限").text<>"" Then
            Dim d as Date=e.Form.Controls("合同开始日期").text
            ' AddMonths clamps to the month's end, so a start on the 31st plus one month lands on
            ' the last day of the next month.
            e.Form.Controls("合同到期日期").Text = d.AddMonths(CInt(e.Form.Controls("合同期限").text))
        End If

    End Sub

    Public Sub 删除当前行_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        ' This always works on the fixed 新增快递单 grid, whatever the form, and does nothing when no
        ' row is current.
        If Tables("新增快递单_Table1").Current Is Nothing Then Exit Sub
        Tables("新增快递单_Table1").Current.Delete()


    End Sub

    Public Sub 审批历史_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)

        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' "1=1" matches every row, which clears any earlier filter.
        t.Filter = "1=1 "

    End Sub


    Public Sub 转到代表考勤管理_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_考勤签到管理").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub 刷新表格_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        ' Only the already-loaded rows are filtered, and no reload happens.
        t.Filter = "checkResult = '异常'"
    End Sub


    Public Sub 上传文件_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        MsgBox("提示:只能选择一个文件,多个文件请先压缩成包")

        Dim openFileDialog1 As New System.Windows.Forms.OpenFileDialog()
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim F As New Foxtable.FileInfo(openFileDialog1.FileName)
            ' The limit is 52,428,800 bytes. Larger files are rejected without storing the path,
            ' while a file of exactly that size is accepted.
            If F.Length > 1024 * 1024 * 50 Then
                MsgBox("无法选择大于50MB的文件作为附件")
                Return
            End If
            e.Form.Controls("附件路径").text = openFileDialog1.FileName
        End If


    End Sub


    Public Sub 刷新_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        ' The search fields are cleared first, then every row of this OA form is reloaded, newest
        ' first.
        e.Form.Controls("st").Value = ""
        e.Form.Controls("et").Value = ""
        e.Form.Controls("hname").Value = ""
        e.Form.Controls("username").Value = ""
        Dim thisOAForm As String = e.Form.Controls("thisOAForm").Value
        ' Quotes are doubled so a name with an apostrophe stays one literal. For example, A'B
        ' gives OAform='A''B'.
        Dim tableFilter As String = "OAform='" + Replace(thisOAForm, "'", "''") + "' "
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = tableFilter
        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "createTime desc"
        '载入过滤中的数据
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub 新增_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").AddNew

    End Sub

    Public Sub ButtonCheckBox2_CheckedChanged(ByVal e As Foxtable.ControlEventArgs)
        Dim tc As Foxtable.WinForm.TabControl = e.Form.Controls("TabControl1")
        If e.Sender.checked Then
            ' Checking the button selects the first tab, and unchecking leaves the tab as it is.
            tc.SelectedIndex = 0
        End If
    End Sub

    Public Sub 默认为上月数据_DocumentLoaded(ByVal e As Foxtable.FormEventArgs)
        ' Stepping back one month from now also rolls the year, so January yields December of the
        ' prior year. Button1 is then clicked so the data loads for those values.
        e.Form.Controls("y").Value = Now.AddMonths(-1).Year
        e.Form.Controls("m").Value = Now.AddMonths(-1).Month

        e.Form.Controls("Button1").PerformClick
    End Sub

    Public Sub year_DropDown(ByVal e As Foxtable.ControlEventArgs)
        ' The year list comes from a shared function, with 2024 passed as its argument.
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)
    End Sub

    Public Sub 菜单1_ItemClick(ByVal e As Foxtable.StripItemEventArgs)
        Select Case e.StripItem.Name
            ' Only this item is handled, and any other item is ignored.
            Case "新增特殊状态"
                e.Form.Controls("新增特殊标记").performclick
        End Select


    End Sub


    Public Sub 主表刷新_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        ' An empty LoadFilter loads every row of the second grid.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = ""
        Tables(e.Form.Name & "_Table2").DataTable.Load()
    End Sub

    Public Sub CheckAll_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        For Each row As Row In t.Rows
            ' Every row currently shown in the grid is checked.
            row.Checked = True
        Next
    End Sub

    Public Sub 转为拒绝_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        ' This writes into another form, which must be open. 状态 gets the clicked control's name
        ' before this form closes.
        Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
        Forms("V招聘模块_简历查看new").Controls("脱落节点").text="拒绝offer"
        Forms("V招聘模块_简历查看new").Controls("脱落类型").text=""
        e.Form.Close
    End Sub

    Public Sub 导出_AfterRowSelect(ByVal e As Foxtable.ControlEventArgs)
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        dialog.Filter = "Excel文件|*.xls"
        ' Cancelling the dialog exports nothing.
        If dialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim sef As New SaveExcelFlags
        ' The export keeps row numbers and cell styles and includes only visible rows and columns.
        sef.RowNumber = True
        sef.CellStyle = True
        sef.VisibleOnly = True

        Tables(e.Form.Name & "_Table1").SaveExcel(dialog.FileName,"销售费用结清人员",sef)

        ' The saved file is then opened with the system's default program for it.
        Dim p As New Foxtable.Process
        p.File = dialog.FileName
        p.Start
    End Sub
End Module
