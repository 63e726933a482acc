' Event handlers for Foxtable forms and their controls: they recolour and unlock stages of a
' recruitment workflow, delete field rows, filter, load and import table data, export to Excel and
' open other windows. Most handlers find their table by adding "_Table1" or "_Table2" to the
' form's name, so a form must own tables named that way. The workflow handler reads the current
' row of the 招聘培训_简历库 table. The template button stores a template name in Vars before opening the
' mail form, which that form can read. Option Compare Text makes string comparisons, including
' Select Case, case-insensitive.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Resets every stage button to tan, then marks the current status red and the statuses
    ''' reachable from it green. Only 已录入待沟通 has a Case here, so any other status leaves every stage
    ''' tan and the fields' enabled state unchanged.
    ''' </summary>
    Public Sub A5ToMZ8ue2ONMlaDy(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("已录入待沟通").BackColor = Color.Tan
        e.Form.Controls("已沟通待确认").BackColor = Color.Tan
        e.Form.Controls("已沟通待面试").BackColor = Color.Tan
        e.Form.Controls("已沟通不合适").BackColor = Color.Tan
        e.Form.Controls("已面试待确认").BackColor = Color.Tan
        e.Form.Controls("已面试待通知").BackColor = Color.Tan
        e.Form.Controls("已面试不合适").BackColor = Color.Tan
        e.Form.Controls("已录用通知待安排").BackColor = Color.Tan
        e.Form.Controls("已通知到上海").BackColor = Color.Tan
        e.Form.Controls("在上海学习").BackColor = Color.Tan
        e.Form.Controls("已通知预上岗").BackColor = Color.Tan
        e.Form.Controls("预上岗").BackColor = Color.Tan
        e.Form.Controls("已通知德清培训").BackColor = Color.Tan
        e.Form.Controls("德清培训中").BackColor = Color.Tan
        e.Form.Controls("培训后待上岗").BackColor = Color.Tan
        e.Form.Controls("上岗考核中").BackColor = Color.Tan
        e.Form.Controls("正式上岗").BackColor = Color.Tan
        e.Form.Controls("脱落").BackColor = Color.Tan
        ' Both date boxes are copied from the current resume row.
        e.Form.Controls("面试时间").text = Tables("招聘培训_简历库").Current("面试日期").Date
        e.Form.Controls("电话沟通时间").text = Tables("招聘培训_简历库").Current("沟通日期").Date

        Select Case Tables("招聘培训_简历库").Current("简历状态")
            Case "已录入待沟通"
                e.Form.Controls("已沟通待确认").Enabled = True
                e.Form.Controls("已沟通不合适").enabled = True
                e.Form.Controls("已录入待沟通").BackColor = Color.Red
                e.Form.Controls("已沟通待确认").BackColor = Color.Green
                e.Form.Controls("已沟通不合适").BackColor = Color.Green
                e.Form.Controls("简历来源").enabled = True
                e.Form.Controls("联系电话").enabled = True
                e.Form.Controls("职位").enabled = True
                e.Form.Controls("籍贯").enabled = True
                e.Form.Controls("姓名").enabled = True
                e.Form.Controls("性别").enabled = True
                e.Form.Controls("最终毕业学校").enabled = True
                e.Form.Controls("专业").enabled = True
                e.Form.Controls("最高学历").enabled = True
                e.Form.Controls("QQ号码").enabled = True
                e.Form.Controls("毕业时间").enabled = True
                e.Form.Controls("电话沟通记录").ReadOnly = False

        End Select

    End Sub


    ''' <summary>
    ''' Deletes the selected row of the form's Table1 unless it sits above the lock line. Rows whose
    ''' index is below lockNum are protected. With lockNum 3, rows 0 to 2 are refused and row 3 can
    ''' be deleted.
    ''' </summary>
    Public Sub A1iBP9ZTdiDJta5qh(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        Dim strfield As String, recordNumber As Integer
        If table.Current Is Nothing Then
            MsgBox("请选中要删除的列")
        Else
            Dim lock As Integer = e.Form.Controls("lockNum").value

            If table.Current.Index >= lock Then
            Else
                MsgBox("当前列已锁定,无法删除")
                Exit Sub
            End If

            ' The field name is read before Delete because the row cannot be used afterwards.
            strfield = table.Current("字段英文名")
            table.Current.Delete()
            Dim table2 As Foxtable.Table = Tables(e.Form.Name & "_Table2") '用该表记录是否已经加载过的字段

            ' Table2 tracks which fields are loaded. Setting 是否已存在 to 否 lets the deleted field be
            ' added again.
            recordNumber = table2.FindRow("fieldName ='" & strfield & "'")
            table2.Rows(recordNumber)("是否已存在") = "否"


        End If

    End Sub

    Public Sub ACKaqmHQsmyWSGzrs(ByVal e As Foxtable.ControlEventArgs)
        Dim str() As String
        str = e.Form.Controls("密抄").text.split(",")
        ' Shows how many comma-separated parts were entered. An empty box still gives 1, because
        ' splitting an empty string yields one empty element.
        MsgBox(str.length)

    End Sub


    Public Sub AFMWx8gFVPqQGhmsh(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("区域").text = ""
        e.Form.Controls("经理").text = ""
    End Sub

    Public Sub A0PyghO3AETbi2Vmb(ByVal e As Foxtable.ControlEventArgs)
        ' Fills the dropdown from the 省份 column of the market overview table, with no filter.
        e.Sender.ComboList = Tables("市场安排总览_Table1").DataTable.GetComboListString("省份", "", "")
    End Sub

    Public Sub AmPWyIcA32zpYARgo(ByVal e As Foxtable.FormEventArgs)
        ' All four values come from AddMonths(-1), so in January the year and month both point to
        ' the previous December.
        e.Form.Controls("beginYear").Value = Date.Now.AddMonths(-1).Year
        e.Form.Controls("endYear").Value = Date.Now.AddMonths(-1).Year
        e.Form.Controls("beginMonth").Value = Date.Now.AddMonths(-1).Month
        e.Form.Controls("endMonth").Value = Date.Now.AddMonths(-1).Month
        ' The query runs only after the period fields are filled, so it uses last month.
        e.Form.Controls("查询").PerformClick()

        Dim table1 As Table = Tables(e.Form.Name & "_Table1")
        ' Registers a named orange-on-black style that rows of Table1 can be given.
        table1.DataTable.AddUserStyle("多人跟进的市场", Color.Orange, Color.Black)
    End Sub

    Public Sub AiEAgsZVvZXLeMNNO(ByVal e As Foxtable.ControlEventArgs)
        ' Opens the power-monitoring window through the shared window-opening function.
        Functions.Execute("打开窗口通用方法", "生产模块_电力监控", 1)
    End Sub

    Public Sub AcQrzOkxhXD0m0kJE(ByVal e As Foxtable.ControlEventArgs)
        ' LoadFilter and LoadOrder must be set before Load. It loads only employed non-sales
        ' staff, oldest hire date first.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 劳资雇佣状态  = '在职' and 职员身份='非销售' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub


    Public Sub AnbivjICzfDc68SjP(ByVal e As Foxtable.ControlEventArgs)
        Dim oFD As New OpenFileDialog
        Dim strpath As String
        oFD.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        oFD.Multiselect = True
        If oFD.ShowDialog() = DialogResult.OK Then
            ' Existing rows are cleared first, so the import replaces the table's data instead of
            ' adding to it.
            DataTables("直销系统_流转单").DataRows.Clear()
            For Each strpath In oFD.FileNames
                Dim m As New Foxtable.Merger
                m.SourcePath = strpath
                ' The format follows the file extension: .xlsx uses Excel2007, anything else uses
                ' the older Excel format. Every file is read from its Sheet1.
                If strpath.ToLower().Contains(".xlsx") Then
                    m.Format = "Excel2007"
                Else
                    m.Format = "Excel"
                End If
                m.SourceTableName = "Sheet1$"
                m.DataTableName = "直销系统_流转单"
                m.Merge()
            Next

        End If
    End Sub

    Public Sub A7ri19CkCjjQJKWzY(ByVal e As Foxtable.ControlEventArgs)
        ' ZMQX checks the permission for editing offer templates. The template name is stored
        ' before Show so the mail form can find it when it opens.
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            Vars("窗口传递参数文本") = "非销预上岗通知个人模板社招"
            Forms("通用邮件模板新").Show(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("您没有权限")
        End If

    End Sub

    Public Sub AKzrzovRf7MHIsuRQ(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog

        sfd.Filter = "Excel文件|*.xls"

        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Only visible rows are written, with row numbers and cell styles. The saved file is
            ' then opened with its associated program.
            Dim opn As New Foxtable.SaveExcelFlags
            opn.RowNumber = True
            opn.CellStyle = True
            opn.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "Sheet1", opn)

            Dim p As New Foxtable.Process
            p.File = sfd.FileName
            p.Start()
        End If
    End Sub

    Public Sub AiGDzV1rblwGBBbh8(ByVal e As Foxtable.FormEventArgs)
        ' Defaults the period to the current year and month.
        e.Form.Controls("belongedYear").value = Date.Now.Year
        e.Form.Controls("belongedMonth").value = Date.Now.Month
    End Sub


    Public Sub A0BdiiYdg4IRsczMr(ByVal e As Foxtable.ControlEventArgs)
        ' Searches four columns with a substring Like. Doubling single quotes keeps typed
        ' apostrophes literal inside the quoted pattern. An empty box gives '%%', which matches
        ' every non-null value.
        Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%'  or  公司邮箱  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%' or  员工编号  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%' or  部门分组  Like '%" & e.Form.Controls("查询").text.Replace("'", "''") & "%'     "
    End Sub

    Public Sub AxBfdWxKLVSZHastb(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("TextBox1").text = "" Then
            ' A blank filter shows all rows again.
            Tables(e.Form.Name & "_Table1").Filter = "  "
        Else
            Tables(e.Form.Name & "_Table1").Filter = "一级  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 二级  like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 三级  like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 医院  like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'       "
        End If


    End Sub
    Public Sub AShjRx3AiOlewNY38(ByVal e As Foxtable.ControlEventArgs)
        ' Closes the form that raised the event.
        e.Form.Close()
    End Sub

End Module
