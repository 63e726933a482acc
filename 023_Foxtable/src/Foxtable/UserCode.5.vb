' Event handlers for several Foxtable forms: they page through records, build row filters from
' search boxes, import and export Excel sheets, pass values between forms, and fill dependent
' combo lists. Forms and tables are reached by name, and most grid tables are named after the form
' plus "_Table1" or "_Table2". Search text always has single quotes doubled before it goes into a
' filter string. Some handlers only fire another control's Click or set a value, so their effect
' comes from that control's own handler.
Option Compare Text

Namespace Foxtable
Partial Public Module UserCode
#Region "以下内容和当前文件相关"

    '按钮(id=19)的Click事件
    Public Sub AcFSgIDyRDqWCZw0n(ByVal e As Foxtable.ControlEventArgs)


        ' The "id" box holds a 1-based position; it is never moved below 1, so at 1 a message is
        ' shown instead of stepping back.
        Dim index As Integer = e.Form.Controls("id").value
        If index <= 1 Then
            MsgBox("已经是第一张了")
        Else
            index = index - 1
            e.Form.Controls("id").value = index
        End If
        ' Focus goes back to "ratio" on both paths.
        e.Form.Controls("ratio").Select()
    End Sub

    '按钮(id=20)的Click事件
    Public Sub APo0ckyZx2ywQUuIP(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("valuechange").Value = 1

    End Sub


    '组合框(id=21)的SelectedIndexChanged事件
    Public Sub AZRtM88QccI4UXVF2(ByVal e As Foxtable.ControlEventArgs)
        Dim search As String
        Dim start, [end] As Date
        search = e.Form.Controls("parm").Text
        start = e.Form.Controls("s").Value
        [end] = e.Form.Controls("e").Value
        Dim filterText As String
        ' Starting with "1=1" lets every optional clause below begin with "and" whether or not an
        ' earlier clause was added.
        filterText = "1=1 "
        If search <> "" Then
            filterText = filterText + " and (doctor_name like '%" + Replace(search, "'", "''") + "%' or patient_name like '%" + Replace(search, "'", "''") + "%' ) "
        End If
        ' A Date compares equal to midnight of its default value when the picker is empty, so an
        ' unset start adds no lower bound.
        If start <> #12:00:00 AM# Then
            filterText = filterText + "and createTime>='" + start + "' "
        End If
        If [end] <> #12:00:00 AM# Then
            ' Adding one day to the end date's midnight and using "<" keeps rows from any time on
            ' the end day itself.
            filterText = filterText + "and createTime<'" + [end].Date.AddDays(1) + "' "
        End If

        OO_00oOO.Tables(e.Form.Name + "_Table1").Filter = filterText
    End Sub

    '窗体(id=22)的Load事件
    Public Sub AnBmk3RWT6Ux0fVdF(ByVal e As Foxtable.FormEventArgs)
        ' The shared text is "operation|id"; for example "编辑|42" gives the operation 编辑 and puts
        ' 42 into "id". With 新增, "id" is left as it is.
        Dim oper As String = OO_00oOO.Vars("窗口传递参数文本").split("|")(0)
        Select Case oper
            Case "新增"

            Case "编辑"
                e.Form.Controls("id").value = OO_00oOO.Vars("窗口传递参数文本").split("|")(1)
        End Select
        e.Form.Controls("操作").text = oper

    End Sub

    '文本框(id=23)的ValueChanged事件
    Public Sub ALUmIz6Zfq7QvjbXn(ByVal e As Foxtable.ControlEventArgs)
        ' The box text, with quotes doubled, is matched as a substring of any of three columns.
        OO_00oOO.Tables(e.Form.Name + "_table1").Filter = "  员工姓名 like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or 员工编号 like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%' or 终端医院名称 like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'"

    End Sub

    '文本框(id=24)的TextChanged事件
    Public Sub AT0nTi8pkrcdJsNWQ(ByVal e As Foxtable.ControlEventArgs)
        Dim key As String = Replace(e.Sender.text, "'", "''")
        Dim filterText As String

        ' Each column adds " or col like '%key%'", so the string starts with a spare " or ".
        For Each col In {"员工编号", "员工姓名", "部门分组", "部门名称"}
            filterText = filterText + " or " + col + " like '%" + key + "%'"
        Next
        ' Trim removes the outer spaces, then Trim("o") and Trim("r") remove the leading "o" and
        ' "r". This leaves " 员工编号 like ..."; the trailing "%'" stops the end from being trimmed.
        filterText = filterText.Trim.Trim("o").Trim("r")
        OO_00oOO.Tables(e.Form.Name + "_Table1").Filter = filterText
    End Sub

    '按钮(id=29)的Click事件
    Public Sub AjGpaXleeZhpc40By(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    '按钮(id=31)的Click事件
    Public Sub AAqo1hZcToWYjEacR(ByVal e As Foxtable.ControlEventArgs)
        ' The 医生 table is loaded only when it is not already open.
        If OO_00oOO.DataTables.Contains("医生") Then
        Else
            OO_00oOO.DataTables.Load("医生")
        End If
        Dim ofd As New OpenFileDialog
        ofd.Filter = "Excel文件|*.xls|Excel2007|*.xlsx"

        If ofd.ShowDialog() = DialogResult.OK Then
            ' This runs after a file is chosen, so cancelling the dialog keeps the rows.
            OO_00oOO.DataTables("医生").DataRows.Clear(True)
            Dim sPath As String = ofd.FileName
            Dim m As New Foxtable.Merger
            m.SourcePath = sPath
            ' The lowercase check lets ".XLSX" select the Excel2007 format too.
            If sPath.ToLower().Contains(".xlsx") Then
                m.Format = "Excel2007"
            Else
                m.Format = "Excel"
            End If
            '要导入的表的导入表要和Excel的sheet表名相同
            m.SourceTableName = sPath.Split("\")(sPath.Split("\").Length - 1).Split(".")(0) + "$"
            MsgBox(sPath.Split("\")(sPath.Split("\").Length - 1).Split(".")(0) + "$")
            '要导入的表
            m.DataTableName = "医生"

            m.Merge()
        End If
    End Sub

    '按钮(id=33)的Click事件
    Public Sub AblhTg4emLV900G1H(ByVal e As Foxtable.ControlEventArgs)
        ' A drop-out type must be chosen. Otherwise nothing is written to the other form and this
        ' form stays open.
        Dim type = e.Form.Controls("outType").text

        If type = "" Then
            MsgBox("请选择脱落类型")
            Return
        End If

        ' The clicked button's name is stored as the status on the 简历查看new form.
        OO_00oOO.Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
        OO_00oOO.Forms("V招聘模块_简历查看new").Controls("脱落节点").text = "脱落"
        OO_00oOO.Forms("V招聘模块_简历查看new").Controls("脱落类型").text = type
        e.Form.Close()
    End Sub

    '按钮(id=34)的Click事件
    Public Sub A6tTh4Neefpuwytuz(ByVal e As Foxtable.ControlEventArgs)
        ' Runs whatever button12's Click handler does on this form.
        e.Form.Controls("button12").performClick()
    End Sub

    '按钮(id=35)的Click事件
    Public Sub AM1WAQrtSv1ZpnLwC(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog() = DialogResult.OK Then
            '导出到Excel
            Dim f As New SaveExcelFlags
            ' The export includes row numbers and cell styles, keeps only visible rows and
            ' columns, and writes the sheet "发送列表". The saved file is then opened.
            f.RowNumber = True
            f.CellStyle = True
            f.VisibleOnly = True
            OO_00oOO.Tables(e.Form.Name + "_Table2").SaveExcel(sfd.FileName, "发送列表", f)
            '打开
            Dim p As New Process
            p.File = sfd.FileName
            p.Start()
        End If
    End Sub

    '按钮(id=36)的Click事件
    Public Sub ALxeF3FDfcEZoxy2L(ByVal e As Foxtable.ControlEventArgs)
        Dim mtable As Table = OO_00oOO.Tables(e.Form.Name + "_Table1")

        ' All rows are removed before the columns, so the table is empty before it is rebuilt from
        ' the sheet.
        mtable.DataTable.DeleteFor("")

        ' Column names are copied into a list first, so deleting them does not change Cols while
        ' it is being enumerated.
        Dim l As New list(Of String)
        For Each col In mtable.Cols
            l.Add(col.Name)
        Next

        For Each name In l
            mtable.DataTable.DataCols.Delete(name)
        Next

        Dim OFD As New OpenFileDialog
        OFD.Filter = "Excel文件|*.xls;*.xlsx"
        Dim filename As String
        If OFD.ShowDialog() = DialogResult.OK Then
            filename = OFD.FileName
        Else
            Return
        End If

        Dim exit_index As Integer
        Dim max_index As Integer = 20000
        Dim book = New Foxtable.XLS.Book(filename)
        Dim excel_sheet_index As Integer = 0
        Dim sheet As Foxtable.XLS.Sheet = book.Sheets(excel_sheet_index)

        Dim l2 As New Dictionary(Of Integer, String)
        Dim col_name As String

        ' Row 0 of the first sheet is the header. Columns 0 to 50 are read until the first blank
        ' cell, and each one becomes a 100-character string column; l2 maps the sheet column index
        ' to its name.
        For i As Integer = 0 To 50
            col_name = sheet(0, i).Text.Trim

            If col_name = "" Then

                exit_index = i
                Exit For
            Else
                l2.Add(i, col_name)
                mtable.DataTable.DataCols.Add(col_name, GetType(String), 100)
            End If

        Next


        Dim real_end_row As Integer
        '找到实际结尾行号
        For real_end_row = 1 To max_index
            If sheet(real_end_row, 0).Text = "" Then
                Exit For
            End If
        Next
        Dim r As Row
        ' Rows 1 to real_end_row-1 hold data. For example, a first blank at row 4 adds 3 rows, and
        ' a blank at row 1 returns with no rows added.
        If real_end_row > 1 Then
            mtable.AddNew(real_end_row - 1)
        Else
            Return

        End If
        '从Excel中单元格中获取数据并添加到FoxTable
        For i As Integer = 1 To real_end_row - 1
            ' Sheet row i goes to grid row i-1, which matches only because the table was emptied
            ' above.
            r = mtable.Rows(i - 1)
            For Each key In l2.Keys
                r.Item(l2(key)) = sheet(i, key).Text
            Next

        Next

        Dim ls As String()
        ls = {"社保", "公积金", "其他扣款", "其他补贴", "其他", "补贴", "备注", "个调税", "其他代扣"}

        Dim l3 As New List(Of String)
        l3.AddRange(ls)

        ' Header cells of these deduction and allowance columns are coloured lime when such a
        ' column was imported.
        For Each c In mtable.Cols
            If l3.Contains(c.Name) Then
                mtable.SetHeaderCellBackColor(c.Name, Color.Lime)
            End If
        Next

    End Sub

    '按钮(id=42)的Click事件
    Public Sub A0zm8Jdr6stWazAG4(ByVal e As Foxtable.ControlEventArgs)
        ' The search text is matched against the hospital name or the short name.
        OO_00oOO.Tables(e.Form.Name + "_Table1").Filter = "  终端医院名称  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  简称  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  "
    End Sub

    '窗体(id=43)的Load事件
    Public Sub AiDM8wyfk7AdUNK7M(ByVal e As Foxtable.FormEventArgs)

        Dim dt = OO_00oOO.Tables(e.Form.Name + "_Table1")

        ' Registers three named row styles, then runs the header function on the grid and fires
        ' button2.
        dt.DataTable.AddUserStyle("已领料", Color.Lime, Color.Black)
        dt.DataTable.AddUserStyle("作废", Color.Gray, Color.Black)
        dt.DataTable.AddUserStyle("已提交", Color.Orange, Color.Black)
        OO_00oOO.Functions.Execute("表头中文化函数", dt.Name)
        e.Form.Controls("button2").performClick()
    End Sub

    '按钮(id=47)的Click事件
    Public Sub A1je02HU2B7DolFIu(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("TabControl1").SelectedIndex = 1
        Dim y As String = Today.Year
        Dim m As String = Today.Month
        ' d1 is the first of the current month and d2 is three months later. Contracts ending
        ' before d2 are loaded.
        Dim d1 As New Date(y, m, 1)
        Dim d2 = d1.AddMonths(3) '大于三个月还没转正

        OO_00oOO.Tables(e.Form.Name + "_Table1").DataTable.LoadFilter = "a.雇佣状态='在职' and a.职员身份 ='销售' and a.人员类别= '劳动合同' and a.劳动合同到期日期 < '" + d2 + "'"
        OO_00oOO.Tables(e.Form.Name + "_Table1").DataTable.Load()
        ' Sets visibility and width settings for only these four columns of the grid.
        OO_00oOO.Tables(e.Form.Name + "_Table1").SetColVisibleWidth("员工编号|-1|员工姓名|-1|劳动合同到期日期|-1|人员类别|-1")
    End Sub

    '组合框(id=53)的TextChanged事件
    Public Sub AOjR6r6N8YXdgNbG6(ByVal e As Foxtable.ControlEventArgs)
        Dim key As String = Replace(e.Sender.text, "'", "''")
        Dim filterText As String

        For Each col In {"员工姓名", "员工编号", "公司邮箱", "部门分组"}
            filterText = filterText + " or " + col + " like '%" + key + "%'"
        Next
        filterText = filterText.Trim.Trim("o").Trim("r")
        OO_00oOO.Tables(e.Form.Name + "_Table1").Filter = filterText

    End Sub

    '文本框(id=58)的TextChanged事件
    Public Sub ArX3rRcPZNPcDGRml(ByVal e As Foxtable.ControlEventArgs)
        ' Stores the sender control's name, not its text.
        e.Form.Controls("textBox2").Value = e.Sender.Name
    End Sub

    '组合框(id=65)的SelectedIndexChanged事件
    Public Sub AqlvKa4Z2KoqJll0X(ByVal e As Foxtable.ControlEventArgs)
        ' The region table is loaded once with an empty LoadFilter. Later changes reuse the rows
        ' already loaded.
        If Not OO_00oOO.DataTables.Contains("V招聘模块_行政区域") Then
            OO_00oOO.DataTables.Load("V招聘模块_行政区域")
            OO_00oOO.DataTables("V招聘模块_行政区域").LoadFilter = ""
            OO_00oOO.DataTables("V招聘模块_行政区域").Load()
        End If

        Dim province As Object = e.Form.Controls("ComboBox5").value
        Dim combo As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox6")
        ' `province & ""` turns an empty selection into "". The combo then lists the 县市 values for
        ' that province.
        combo.ComboList = OO_00oOO.DataTables("V招聘模块_行政区域").GetComboListString("县市", "省市 = '" & Replace(province & "", "'", "''") & "'")
    End Sub

    '按钮(id=70)的Click事件
    Public Sub ARwmd2SKhJhtxioXP(ByVal e As Foxtable.ControlEventArgs)
        ' Opens the same list form as the other button handler.
        OO_00oOO.Forms("物料管理_我的领料单列表").Show
    End Sub

    '按钮(id=74)的Click事件
    Public Sub AZIL9XDNJLgC2T9Ca(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("物料管理_我的领料单列表").Show
    End Sub

    '按钮(id=75)的Click事件
    Public Sub AraSXbuRzAa58daZr(ByVal e As Foxtable.ControlEventArgs)
        Dim newDeviceNumType As String
        ' Each position stays "#" when none of its three radio buttons is checked. For example,
        ' RadioButton2 and RadioButton4 give "BA", and nothing checked gives "##".
        Dim newDeviceNumList() As String = New String() {"#", "#"}
        If e.Form.Controls("RadioButton1").checked = True Then
            newDeviceNumList(0) = "A"
        ElseIf e.Form.Controls("RadioButton2").checked = True Then
            newDeviceNumList(0) = "B"
        ElseIf e.Form.Controls("RadioButton3").checked = True Then
            newDeviceNumList(0) = "C"
        End If

        If e.Form.Controls("RadioButton4").checked = True Then
            newDeviceNumList(1) = "A"
        ElseIf e.Form.Controls("RadioButton5").checked = True Then
            newDeviceNumList(1) = "B"
        ElseIf e.Form.Controls("RadioButton6").checked = True Then
            newDeviceNumList(1) = "C"
        End If

        newDeviceNumType = String.Join("", newDeviceNumList)

        e.Form.Controls("newDeviceNumType").text = newDeviceNumType
        ' The new code comes from a shared function, given the company name, the two-letter type,
        ' the record id and 1.
        e.Form.Controls("newDeviceNum").text = OO_00oOO.Functions.Execute("自动生成新设备编码", e.Form.Controls("sCompanyName").text, newDeviceNumType, e.Form.Controls("id").value, 1)

    End Sub

#End Region

End Module
End Namespace
