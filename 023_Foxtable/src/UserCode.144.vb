' Event handlers for Foxtable forms: preparing the contract edit window on load, opening other
' forms, filtering and searching grids, saving or discarding the current row, loading query
' results and exporting a grid to Excel. Many handlers find their grid by appending "_Table1" to
' the calling form's name, so a form using them needs a table named that way. The contract window
' reads its arguments from Vars("窗口传递参数文本"), which must be set before the form loads. Option
' Compare Text makes string comparisons such as operationType = "新增" case-insensitive.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Parses the pipe-delimited argument: field 0 is the operation type, field 1 an integer id,
    ''' and field 2 the contract type, which is read only when adding. For example, "新增|42|劳动合同"
    ''' writes 42 into the "Identify" control and adds one 劳动合同 row. A missing field or a
    ''' non-numeric id throws before anything is added.
    ''' </summary>
    Sub 合同编辑窗口_AfterLoad(ByVal e As Foxtable.FormEventArgs)
        Dim contractType, education As String
        Dim identify As Integer
        Dim job, personType As String
        Dim tb As Table
        Dim operationType As String
        Dim parameterText As String = CStr(Vars("窗口传递参数文本"))
        operationType = parameterText.Split("|"c)(0)
        e.Form.Controls("操作类型").text = operationType
        identify = CInt(parameterText.Split("|"c)(1))
        ' When adding, the id goes into the "Identify" control; for any other operation it goes
        ' into "id".
        If operationType = "新增" Then
            e.Form.Controls("Identify").value = identify
        Else
            e.Form.Controls("id").value = identify
        End If
        tb = Tables(e.Form.Name & "_Table1")
        ' These control values are the inputs to the standard-salary function used for each row
        ' added below.
        personType = CStr(e.Form.Controls("personType").text)
        education = CStr(e.Form.Controls("education").text)
        job = CStr(e.Form.Controls("job").text)
        If operationType = "新增" Then
            e.Form.Controls("belongedCompany").ReadOnly = False
            e.Form.Controls("leader").ReadOnly = False
            contractType = parameterText.Split("|"c)(2)
            e.Form.Controls("contractType").text = contractType
            ' The combined type adds two rows, an internship row and then a labor-contract row.
            ' The labor-contract row's salary lookup is called without the job argument, while
            ' every other lookup passes job.
            If contractType = "实习协议和劳动合同" Then
                tb.AddNew()
                ' AddNew makes the new row current, so these assignments fill the row that was
                ' just added.
                tb.Current("contractType") = "实习协议"
                tb.Current("wage1") = Functions.Execute("简历库返回标准薪资", personType, education, "wage1", "实习协议", job)
                tb.Current("wage2") = Functions.Execute("简历库返回标准薪资", personType, education, "wage2", "实习协议", job)
                ' Every added row starts with wage1Month set to 3 and wageType set to 月薪.
                tb.Current("wage1Month") = 3
                tb.Current("wageType") = "月薪"
                tb.AddNew()
                tb.Current("contractType") = "劳动合同"
                tb.Current("wage1") = Functions.Execute("简历库返回标准薪资", personType, education, "wage1", "劳动合同")
                tb.Current("wage2") = Functions.Execute("简历库返回标准薪资", personType, education, "wage2", "劳动合同")
                tb.Current("wage1Month") = 3
                tb.Current("wageType") = "月薪"
            Else
                tb.AddNew()
                tb.Current("contractType") = contractType
                tb.Current("wage1") = Functions.Execute("简历库返回标准薪资", personType, education, "wage1", contractType, job)
                tb.Current("wage2") = Functions.Execute("简历库返回标准薪资", personType, education, "wage2", contractType, job)
                tb.Current("wage1Month") = 3
                tb.Current("wageType") = "月薪"
            End If
        End If
        ' Header localization runs for both adding and editing.
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    End Sub

    Sub 点击Button3(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button3").performClick()
    End Sub

    Sub 打开建议反馈管理列表(ByVal e As Foxtable.ControlEventArgs)
        Forms("建议反馈_管理列表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub 加载黑匣子数据(ByVal e As Foxtable.ControlEventArgs)
        Dim sql As String
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        Dim tableName As String = CStr(e.Form.Controls("table_name").text)
        ' Closing brackets in the table name are doubled, so the name stays one bracketed
        ' identifier. Only rows with isdelete = 0 are loaded.
        sql = "select * from [" & tableName.Replace("]", "]]") & "] where isdelete = 0"
        tb.Fill(sql, "黑匣子数据源", True)
        ' Headers are localized for the loaded table after the fill.
        Functions.Execute("黑匣子表头中文化函数", tb.Name, tableName)
    End Sub

    Sub 打开组织架构管理新(ByVal e As Foxtable.ControlEventArgs)
        Forms("组织架构管理新").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub 取消销售工作台编辑(ByVal e As Foxtable.ControlEventArgs)
        ' Discards the unsaved edits on the current row of this fixed table before the window
        ' closes.
        Tables("销售模块_销售工作台_Table4").Current.Reject()
        e.Form.Close()
    End Sub

    Sub 打开市场档案问题跟踪(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "市场管理_市场档案_问题跟踪", 1)
    End Sub

    Sub 新增终端医院科室待审记录(ByVal e As Foxtable.FormEventArgs)
        ' Runs only when Table2 has a current row. It copies that row's hospital and department
        ' into a new Table3 row marked 待审.
        If Tables("销售模块_客户信息_Table2").Current IsNot Nothing Then
            Tables("销售模块_客户信息_Table3").AddNew()
            Tables("销售模块_客户信息_Table3").Current("终端医院名称") = Tables("销售模块_客户信息_Table2").Current("终端医院名称")
            Tables("销售模块_客户信息_Table3").Current("科室名称") = Tables("销售模块_客户信息_Table2").Current("科室名称")
            Tables("销售模块_客户信息_Table3").Current("状态") = "待审"
        End If
    End Sub

    Sub 切换全部市场显示(ByVal e As Foxtable.ControlEventArgs)
        ' Checked shows the original employee's full-market caption. Unchecked shows
        ' "hospital:office" taken from the current row of 销量计划数_Table1.
        If e.Sender.Checked Then
            e.Form.Controls("Label3").text = e.Form.Controls("原员工姓名").text & "的全部市场"
        Else
            e.Form.Controls("Label3").text = Tables("销量计划数_Table1").Current("hospitalName") & ":" & Tables("销量计划数_Table1").Current("officeName")
        End If
    End Sub

    Sub 保存用人申请(ByVal e As Foxtable.ControlEventArgs)
        ' Copies each control's text into the same-named column of the current row. Only that row
        ' is saved, and then the form closes.
        Tables("个人模块_用人申请_table1").Current("岗位职责") = e.Form.Controls("岗位职责").text
        Tables("个人模块_用人申请_table1").Current("人事部经理意见") = e.Form.Controls("人事部经理意见").text
        Tables("个人模块_用人申请_table1").Current("期望到岗日期") = e.Form.Controls("期望到岗日期").text
        Tables("个人模块_用人申请_table1").Current("任职要求_工作地点") = e.Form.Controls("任职要求_工作地点").text
        Tables("个人模块_用人申请_table1").Current("任职要求_工作经验及年限") = e.Form.Controls("任职要求_工作经验及年限").text
        Tables("个人模块_用人申请_table1").Current("任职要求_户籍要求") = e.Form.Controls("任职要求_户籍要求").text
        Tables("个人模块_用人申请_table1").Current("任职要求_年龄范围") = e.Form.Controls("任职要求_年龄范围").text
        Tables("个人模块_用人申请_table1").Current("任职要求_其他") = e.Form.Controls("任职要求_其他").text
        Tables("个人模块_用人申请_table1").Current("任职要求_全职or兼职") = e.Form.Controls("任职要求_全职or兼职").text
        Tables("个人模块_用人申请_table1").Current("任职要求_性别") = e.Form.Controls("任职要求_性别").text
        Tables("个人模块_用人申请_table1").Current("任职要求_学历") = e.Form.Controls("任职要求_学历").text
        Tables("个人模块_用人申请_table1").Current("任职要求_专业") = e.Form.Controls("任职要求_专业").text
        Tables("个人模块_用人申请_table1").Current("任职要求_专业资格") = e.Form.Controls("任职要求_专业资格").text
        Tables("个人模块_用人申请_table1").Current("申请人") = e.Form.Controls("申请人").text
        Tables("个人模块_用人申请_table1").Current("申请时间") = e.Form.Controls("申请时间").text
        Tables("个人模块_用人申请_table1").Current("用人部门") = e.Form.Controls("用人部门").text
        Tables("个人模块_用人申请_table1").Current("用人部门总监or副总意见") = e.Form.Controls("用人部门总监or副总意见").text
        Tables("个人模块_用人申请_table1").Current("招聘人数") = e.Form.Controls("招聘人数").text
        Tables("个人模块_用人申请_table1").Current("招聘岗位") = e.Form.Controls("招聘岗位").text
        Tables("个人模块_用人申请_table1").Current("招聘原因") = e.Form.Controls("招聘原因").text
        Tables("个人模块_用人申请_table1").Current("总经理意见") = e.Form.Controls("总经理意见").text
        Tables("个人模块_用人申请_table1").Current.Save()
        MessageBox.Show("保存成功")
        e.Form.Close()
    End Sub

    Sub 取消年度考评编辑(ByVal e As Foxtable.ControlEventArgs)
        Dim formName As Object = "个人模块_我的考评_年度考评编辑"
        ' The table name comes from a fixed form name, not e.Form.Name, so this always rejects on
        ' that table whichever form calls it.
        Tables(CStr(formName & "_table1")).Current.Reject()
        e.Form.Close()
    End Sub

    Sub 点击查询(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("查询").PerformClick()
    End Sub

    Sub 打开商务地址管理(ByVal e As Foxtable.ControlEventArgs)
        ' The permission check's result is converted to Boolean and decides whether the form opens
        ' or a message is shown.
        If CBool(Functions.Execute("ZMQX", "个人_个人模块_商务地址管理_商务组权限")) Then
            Forms("商务地址管理").Show(Integer.MaxValue, Integer.MaxValue)
        Else
            MsgBox("你没有权限,请找商务主管开通该权限", MsgBoxStyle.OkOnly)
        End If
    End Sub

    Sub 从人才库载入简历信息(ByVal e As Foxtable.ControlEventArgs)
        Dim sourceRow As Foxtable.DataRow
        Dim identify As Integer
        Dim sql As String
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        Dim column As Col
        ' With no current row, nothing happens.
        If tb.Current Is Nothing Then
        Else
            identify = CInt(tb.Current("_Identify"))
            ' identify is an Integer, so it is concatenated into the SQL as a numeric literal.
            sql = "Select * from  V招聘模块_招聘人才库 where _Identify =" & identify
            ' Takes the first matching row, so this fails if the query returns no row.
            sourceRow = Functions.Execute("DataTableSQLSelect", "hrnew", sql).DataRows(0)
            For Each column In tb.Cols
                ' Copies only the columns that exist in both the grid and the query result. Other
                ' columns keep their values.
                If sourceRow.DataTable.DataCols.Contains(column.Name) Then
                    tb.Current(column.Name) = sourceRow(column.Name)
                End If
            Next
        End If
    End Sub

    Sub 打开导入OA销售请假流(ByVal e As Foxtable.ControlEventArgs)
        Forms("考勤管理_导入OA销售请假流").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub 删除当前行(ByVal e As Foxtable.ControlEventArgs)
        ' Returns quietly when no row is selected.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
        Tables(e.Form.Name & "_Table1").Current.Delete()
    End Sub

    Sub 筛选员工通讯录(ByVal e As Foxtable.ControlEventArgs)
        ' The keyword is escaped by doubling single quotes, then matched as a substring against
        ' six columns joined by OR. An empty keyword gives '%%', which matches every row where one
        ' of those columns is not null.
        Tables(e.Form.Name & "_Table1").Filter = "  员工姓名  Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & "%'  or  员工编号  Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & "%' or 公司邮箱  Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & "%' or 部门名称   Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & "%'  or  公司电话  Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & "%'   or   通讯电话    Like '%" & CStr(e.Form.Controls("关键字").text).Replace("'", "''") & "%'  "
    End Sub

    Sub 导出表格到Excel(ByVal e As Foxtable.ControlEventArgs)
        Dim dialog As New SaveFileDialog
        ' The dialog offers only .xls files. Cancelling skips both the export and the opening of
        ' the file.
        dialog.Filter = "Excel文件|*.xls"
        If dialog.ShowDialog() = DialogResult.OK Then
            Dim flags As New SaveExcelFlags
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True
            ' The export includes row numbers and cell styles, and only visible rows and columns.
            Tables(e.Form.Name & "_Table1").SaveExcel(dialog.FileName, "Sheet1", flags)
            ' Opens the saved file through the system, using the program associated with .xls.
            Dim proc As New Foxtable.Process
            proc.File = dialog.FileName
            proc.Start()
        End If
    End Sub

    Sub 查找下一个市场(ByVal e As Foxtable.ControlEventArgs)
        Dim keyword As String
        Dim index As Integer
        With Tables(e.Form.Name & "_Table1")
            keyword = CStr(e.Form.Controls("TextBox1").text).Replace("'", "''")
            ' The search starts at the row after the current position. From position 4 it starts
            ' at row 5, so repeated clicks step through the matches.
            index = .FindRow(" 省份  Like '%" & keyword & "%'  or 区域  Like '%" & keyword & "%'  or 人员  Like '%" & keyword & "%' or 促销市场  Like '%" & keyword & "%' or 兼管市场  Like '%" & keyword & "%' or 开发市场  Like '%" & keyword & "%'    or 待开发市场  Like '%" & keyword & "%'    ", .Position + 1, True)
            ' A negative index means no match, and the position stays where it was.
            If index >= 0 Then
                .Position = index
            End If
        End With
    End Sub

    Sub 点击Button5(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button5").performClick()
    End Sub

End Module
