' Event handlers for Foxtable forms and their controls. Most find a form's grid through the form
' name plus "_Table1" (or "_Table2") and set its Filter from control text; others open forms, fill
' combo lists, copy a template file, or map Excel sheet headers onto table columns. Values pass
' between windows through the shared Vars dictionary, so each sender sets its Vars before opening
' the receiving form. The Excel import handlers work in order: a path in TextBox1 fills the sheet
' list, and choosing a sheet fills the mapping grid. Option Compare Text makes every string
' comparison here case-insensitive.
Option Compare Text

Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.DataDict
Imports Foxtable.Entity
Imports Foxtable.Print
Imports Foxtable.RefGrid
Imports Foxtable.RefTable
Imports Foxtable.Utils
Imports Foxtable.WinForm
Imports Foxtable.XLS
Imports Foxtable.Web

Partial Public Module UserCode

#Region "人员档案"

    Public Sub AALKnL2hkv9AIiNRs(ByVal e As Foxtable.ControlEventArgs)
        Dim str As String = e.Sender.text
        Dim filter As String = ""
        Dim arry = {"fullName"}
        For Each l In arry
            If String.IsNullOrEmpty(str) = False Then
                ' Each listed column adds an " or col like '%text%'" clause; empty text adds
                ' nothing, so the filter stays empty and the grid shows all rows.
                filter = filter & " or " & l & " like " & "'%" & str & "%'"
            End If
        Next

        ' Strips the leading "or": " or fullName like '%a%'" trims to "or fullName…", then loses
        ' "o", then "r", leaving " fullName like '%a%'". The trailing quote protects the other end
        ' from these trims.
        filter = filter.Trim.Trim("o"c).Trim("r"c)


        Tables(e.Form.Name & "_Table1").Filter = filter


    End Sub

    Public Sub Akf9CBR2BU77zy7es(ByVal e As Foxtable.ControlEventArgs)
        Dim tb As Table = Tables(e.Form.Name & "_Table1")

        ' Base query; the current row's _Identify is appended to it below.
        Dim str = "select a._Identify,a.岗位,销售级别,部门分组,员工编号,员工姓名,性别,公司邮箱,雇佣状态,劳资雇佣状态,人员类别,学历,学位,学校,毕业日期,出生日期,月份,民族,证件号码,户籍,婚姻状况,个人邮箱,离职日期,  职员身份,年龄,工龄,户口性质,证件期限截止时间,离职类别,职位,工作地点,所学专业,劳动合同类型,[试用到期日期],政治面貌,上级姓名,开始工作日期,架构,[劳务实习协议到期日期],[劳务实习协议签订日期],[劳动合同到期日期],[入职日期],[劳动合同初签日期],[通讯电话],部门名称,籍贯,[五险一金归属地],[离职原因],离职类别,[提出离职时间],[公司电话],岗位,省份,城市,当前劳动合同签订日期,快递地址,通讯地址,居住地址,b.startDate,b.endDate,b.trialEndDate,c.hierarchyChs,a.招聘人员,a.moneyBeClear,a.证件期限类型,a.retiredDate from 基础档案_员工 a left join lyg_hr_contract_new b on a.enabledContractId = b.id  left join DepartmentList c on a.所属部门代码 = c.DepartmentCode where a._Identify = "

        ' The sender's text works as a trigger: "1" starts a refresh and is reset to 0 afterwards,
        ' so setting "1" again refreshes again. With no current row it only resets.
        If e.Sender.text = "1" Then
            Dim id As Integer
            If tb.Current Is Nothing Then
                e.Sender.Text = "0"
                Return
            Else
                id = tb.Current("_Identify")
            End If
            str = str & id
            Dim row As DataRow = Functions.Execute("SQLExecuteReader", str).DataRows(0)
            ' Every column of the grid is copied from the query row by name, so each grid column
            ' must appear in the select list.
            For Each c As Col In tb.Cols

                tb.Current(c.Name) = row(c.Name)

            Next
            e.Sender.text = 0
        End If
    End Sub

#End Region

    Public Sub AXThnOe3b6cJMW7LX(ByVal e As Foxtable.ControlEventArgs)

        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        dlg.FileName = "进出存上传模板"

        If dlg.ShowDialog() <> (System.Windows.Forms.DialogResult.OK) Then
            Exit Sub
        End If

        Const fileName = "进出存上传模板"

        ' Copies the bundled template from the project's Attachments folder over the chosen path,
        ' replacing any existing file, then opens the copy.
        FileSys.CopyFile(Foxtable.ProjectPath & "Attachments\" + fileName + ".xls", dlg.FileName, True)
        Dim ps As New Foxtable.Process
        ps.File = dlg.FileName
        ps.Start()

    End Sub
    Public Sub A1YaM4P2PwYubFWqm(ByVal e As Foxtable.ControlEventArgs)
        Forms("维护费_数据统计").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub
    Public Sub A3sT3gBKoF5QeCiKL(ByVal e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled so text containing an apostrophe still forms a valid literal
        ' in the filter.
        Tables(e.Form.Name & "_Table1").Filter = "  联系人  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  单位名称  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  "
    End Sub
    Public Sub AtdRxwowEy9nKCXu0(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1", "用友_查询货位库存")
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        ' "全部" is prepended so the combo offers an all-values choice before the distinct values of
        ' the column.
        e.Form.Controls("CompanyName").combolist = "全部|" & tb.DataTable.GetComboListString("companyName")
        e.Form.Controls("cWhName").combolist = "全部|" & tb.DataTable.GetComboListString("cWhName")
    End Sub
    Public Sub AyTVG1dPq79OREy2c(ByVal e As Foxtable.ControlEventArgs)
        ' Must be set before the window opens, because the opened window reads it from Vars.
        Vars("窗口传递参数文本") = e.Form.Controls("device_id").text
        Functions.Execute("打开窗口通用方法", "生产_电力监控_明细_管理人编辑", 1)
    End Sub
    Public Sub ASKJ0bI5o4WrrPXsH(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            ' Reloads the table from the source, keeping only rows whose beDel is 0.
            .DataTable.LoadFilter = "beDel = 0 "
            .DataTable.Load()
        End With

    End Sub
    Public Sub ASeEU8W6IRsyx2KCC(ByVal e As Foxtable.ControlEventArgs)

        ' When unchecked, the second-unit fields are cleared as well as disabled, so no stale
        ' values stay behind.
        If e.Sender.Checked = True Then
            e.Form.Controls("cInvUnit2New").Enabled = True
            e.Form.Controls("cInvUnit2NumNew").Enabled = True
        Else
            e.Form.Controls("cInvUnit2New").Enabled = False
            e.Form.Controls("cInvUnit2New").text = ""
            e.Form.Controls("cInvUnit2NumNew").Enabled = False
            e.Form.Controls("cInvUnit2NumNew").value = Nothing
        End If

    End Sub
    Public Sub AlHNqYCUXOtBqOFrQ(ByVal e As Foxtable.FormEventArgs)

        e.Form.Controls("导入公司发货数据").image = GetImage("noselect.png")
        e.Form.Controls("导入商业流向数据").image = GetImage("noselect.png")
    End Sub
    Public Sub AjALU8lWQSBRIbWKS(ByVal e As Foxtable.ControlEventArgs)
        ' Both evaluation fields are set read-only, the sender is disabled, and the submit button
        ' becomes available.
        e.Form.Controls("totalEvaluation").readonly = CType(2, BooleanEnum)
        e.Form.Controls("evaluationDetail").readonly = CType(2, BooleanEnum)
        e.Sender.Enabled = False
        e.Form.Controls("提交评估意见").enabled = True
    End Sub
    Public Sub AJwq6U3yW8hHHwRah(ByVal e As Foxtable.ControlEventArgs)
        Dim i, j As Integer
        i = Now.Year
        Dim cl As String = ""
        ' Lists years from the current year down to 2023, newest first; in 2025 this gives
        ' "|2025|2024|2023".
        For j = Now.Year To 2023 Step -1
            cl = cl & "|" & j
        Next
        e.Sender.ComboList = cl
    End Sub
    Public Sub AzNqGlmCzKX8XVBFQ(ByVal e As Foxtable.ControlEventArgs)
        ' The editor opens only when the correction table has a selected row.
        If Tables("商务模块_品名矫正").Current IsNot Nothing Then
            Forms("商务模块_品名矫正_编辑").Open(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("当前没有选中任何可编辑的行")
        End If
    End Sub


    Public Sub AYu3UBiKSUExUA8tf(ByVal e As Foxtable.ControlEventArgs)
        ' The shared assignment form reads these three values: the window to return to, the source
        ' field, and the receiving control field.
        Foxtable.Vars("通用模块_传递窗口名称") = "内勤模块_销售通讯录管理_编辑通讯录"
        Foxtable.Vars("通用模块_传递数据来源字段") = "地区"
        Foxtable.Vars("通用模块_传递控件接收字段") = "内勤_办事处名称"
        Foxtable.Forms("内勤模块_销售通讯录管理_分配办事处").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub
    Public Sub AIog8hnfFN2VAR6Mr(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("id").value = Foxtable.Vars("窗口传递参数数字")
    End Sub
    Public Sub AqZobbT04pmTo5334(ByVal e As Foxtable.ControlEventArgs)

        ' Removes every "省" and "市" anywhere in the trimmed text, not only at the end.
        e.Sender.text = e.Sender.text.trim.replace("省", "").Replace("市", "")
    End Sub
    Public Sub AJ22Hffb1uW8ERIFT(ByVal e As Foxtable.ControlEventArgs)
        '删除市场关联
        Dim tb As Table = Tables(e.Form.Name & "_Table2")
        Dim id As Integer
        Dim storageId As Integer
        If tb.Current Is Nothing Then
            MsgBox("请先选中要删除的匹配关系")
        Else
            Dim answer As DialogResult = MessageBox.Show("是否确认删除?", "确认", _
                                 MessageBoxButtons.OKCancel)
            If answer = DialogResult.OK Then

            Else
                Exit Sub
            End If


            ' id and storageId are read before the row is deleted, since the row cannot be read
            ' afterwards.
            id = tb.Current("id")
            storageId = tb.Current("storageId")
            Functions.Execute("进销存删除市场匹配", id)

            ' After the match is removed, storageType shows the fresh count that the function
            ' returns for this storage.
            e.Form.Controls("storageType").text = Functions.Execute("进销存检测库存关联医院数", storageId)
            tb.Current.Delete()
        End If

    End Sub
    Public Sub AWrqeFzV6UfG2sXEp(ByVal e As Foxtable.ControlEventArgs)
        Forms("代表管理_调休时间统计列表").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AuqV8PxOOWi6TRdAh(ByVal e As Foxtable.ControlEventArgs)
        ' "1=1" lets a clause start with "and". Since 1=1 is always true, a row matches when any
        ' of the three columns contains the text.
        Dim filT As String = "1=1 "
        Dim str As String = Replace(e.Sender.Text, "'", "''")

        If str <> "" Then
            filT = filT & "and staffName like '%" & str & "%' or staffId like '%" & str & "%' or xtStaffName like '%" & str & "%' "
        End If
        Tables(e.Form.Name & "_Table1").Filter = filT
    End Sub
    Public Sub AzOraduOHmHVX8iBp(ByVal e As Foxtable.TreeViewEventArgs)

        ' The root node clears the filter; any other node filters on 省份 equal to the node's name.
        If e.Node.Name = "全部学校" Then
            Tables(e.Form.Name & "_Table1").Filter = ""
        Else
            Tables(e.Form.Name & "_Table1").Filter = "省份= '" & e.Node.Name & "'"
        End If

    End Sub
    Public Sub ARvOykEtvRRmNEpdd(ByVal e As Foxtable.ControlEventArgs)

        ' Keeps the selector's table while its form is open; otherwise unloads that table if it is
        ' loaded.
        If Forms("通用模块_人员选择_单文本").Opened Then
            Return
        Else
            If DataTables.Contains("通用模块_人员选择_单文本_Table1") Then
                DataTables.Unload("通用模块_人员选择_单文本_Table1")
            End If
        End If
    End Sub
    Public Sub AClbNVdkuALIt0AI6(ByVal e As Foxtable.ControlEventArgs)
        Dim book As XLS.Book
        Dim c As Col
        Dim tb As Table
        Dim i As Integer
        Dim str As String
        Dim r As Row
        Dim sheet As XLS.Sheet
        Dim mapTable As Table

        ' An empty sheet selection does nothing.
        If e.Sender.value = "" Then

        Else
            tb = Tables(Vars("通用模块_数据导入_表名"))
            mapTable = e.Form.Controls("Table1").Table
            book = New XLS.Book(e.Form.Controls("TextBox1").value)
            sheet = book.Sheets(e.Sender.value)
            mapTable.StopRedraw()
            ' Clears the mapping rows, then adds one row for each non-empty header cell in the
            ' first row of the chosen sheet.
            mapTable.DataTable.DataRows.Clear(True)
            For i = 0 To sheet.Cols.Count - 1
                If sheet(0, i).Value <> "" Then
                    r = mapTable.AddNew()
                    r("来源字段") = sheet(0, i).Value
                End If
            Next
            For Each c In tb.Cols
                ' str starts as Nothing, which concatenates as empty, so columns a and b give
                ' "|a|b". The list is reassigned on each pass, and the last pass holds every
                ' column.
                str = str & "|" & c.Name
                mapTable.Cols("接收字段").ComboList = str
            Next
            mapTable.ResumeRedraw()
        End If
    End Sub
    Public Sub A2HHSPXm6XYS7gFLn(ByVal e As Foxtable.ControlEventArgs)
        Dim book As XLS.Book
        Dim i As Integer
        With e.Form
            ' Comparing with "" this way only passes for a non-empty path.
            If .Controls("TextBox1").value > "" Then
                book = New XLS.Book(.Controls("TextBox1").value)
                e.Sender.items.clear()
                For i = 0 To book.Sheets.Count - 1
                    e.Sender.items.add(book.Sheets(i).Name)
                Next
            End If
        End With
    End Sub
    Public Sub A6fdPOJwBG898Ii1W(ByVal e As Foxtable.ControlEventArgs)
        '审核人及状态
        Tables(e.Form.Name & "_Table1").Filter = "status = '已审核' and 审核人 <> ''"
    End Sub
    Public Sub AqGcWG4AHEwRjccEO(ByVal e As Foxtable.ControlEventArgs)


        Dim str As String = e.Sender.text

        Dim filter As String = ""

        Dim arry As String() = {"员工编号", "员工姓名", "部门名称", "公司邮箱"}

        For Each s As String In arry

            ' The text is not checked here; empty text gives like '%%', which matches every
            ' non-null value. The leading "or" is stripped as in the first handler.
            filter = filter & " or " & s & " like " & "'%" & str & "%'"


        Next


        filter = filter.Trim.Trim("o"c).Trim("r"c)

        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub
End Module
