' Handles form and control events for several Foxtable forms. These handlers export and import
' Excel files, build row filters from form controls, load tables through server-side load filters,
' and set up grid merging and styles when a form opens. Most handlers find their grid by joining
' the form's name with "_Table1", "_Table2" or "_Table3", so each form must own tables named that
' way. Filter text is built by concatenation, and single quotes in user input are doubled so the
' input stays inside the quoted literal. Option Compare Text makes the string comparisons below
' case-insensitive.
Option Compare Text

Imports Foxtable
Imports Foxtable.Script
Imports Foxtable.Sub

Partial Public Module UserCode
    Public Sub A9mULXaj5ynTpK5nX(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：回车(Enter)键事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前编辑的信息，常用的有:
        'Form:当前窗体对象，Row（行）列(Col)单元格(Cell)以及(Value)新值和(OldValue)原值

        If Not OO_00oOO.DataTables.Contains("外部_商务流向_品名矫正") Then
            OO_00oOO.DataTables.Load("外部_商务流向_品名矫正")
        End If
        ' The table is then reloaded under this filter, so only rows with a non-null _Identify are
        ' held when the export runs.
        OO_00oOO.DataTables("外部_商务流向_品名矫正").LoadFilter = " _Identify is not null"
        OO_00oOO.DataTables("外部_商务流向_品名矫正").Load()

        Dim saveDlg As New SaveFileDialog
        saveDlg.Filter = "Excel|*.xls"
        If saveDlg.ShowDialog() = DialogResult.OK Then
            Dim exporter As New Exporter()
            exporter.SourceTableName = "外部_商务流向_品名矫正"
            exporter.Format = "Excel"
            ' Only these five columns are written, in this order.
            exporter.Fields = "导入品名,导入规格,官方品名,官方规格,状态"
            ' An empty export filter writes every row currently loaded.
            exporter.Filter = ""
            exporter.FilePath = saveDlg.FileName
            exporter.Export()

            MessageBox.Show("导出成功")
        End If

    End Sub

    Public Sub AifffCNnYRoirMaZb(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        If OO_00oOO.Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            ' The template name goes into a shared variable before Show, so it is already in place
            ' when the form opens.
            OO_00oOO.Vars("窗口传递参数文本") = "销售预上岗通知模板"
            OO_00oOO.Forms("通用邮件模板新").Show()
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub

    Public Sub AB764sol2nW2hiruO(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        e.Form.Controls("status").Value = "已发送"
    End Sub

    ''' <summary>
    ''' Reloads table3 with only approved rows whose province equals the province of the current row
    ''' in table1. A null province converts to an empty string, which loads rows with an empty
    ''' province.
    ''' </summary>
    Public Sub AxdfZFDvI0xRHFoWD(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        OO_00oOO.Tables("内勤模块_代表计划管理_table3").DataTable.LoadFilter = "审核状态='已审' and 省份='" & Replace(Convert.ToString(OO_00oOO.Tables("内勤模块_代表计划管理_table1").Current("省份")), "'", "''") & "'"
        OO_00oOO.Tables("内勤模块_代表计划管理_table3").DataTable.Load()
    End Sub

    Public Sub ArDPr1W2R2yvQiZDn(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        If OO_00oOO.Tables(e.Form.Name & "_Table3").Current Is Nothing Then
            MsgBox("未选中数据")
            Exit Sub
        End If
        OO_00oOO.Tables(e.Form.Name & "_Table3").Current.Delete()
        ' Delete only marks the row; Save writes the deletion back to the data source.
        OO_00oOO.Tables(e.Form.Name & "_Table3").Save()
    End Sub

    Public Sub Ar5H6443JUsuaEjUV(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Runs the click handler of the 归零 button, so that button must exist on this form.
    ''' </summary>
    Public Sub A4h8mHc9tNpZdtqWE(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        e.Form.Controls("归零").PerformClick()
    End Sub

    ''' <summary>
    ''' Rebuilds Table1 from the first sheet of a chosen Excel file. Row 0 supplies the column
    ''' names, and later rows supply string values.
    ''' </summary>
    Public Sub AisTJIaYAwBbWODf0(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件 
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有: 
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象 

        Dim table As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Rows are cleared first so the new rows added below start at index 0, which the copy loop
        ' relies on.
        table.DataTable.DeleteFor()
        ' Column names are copied to a list first, because deleting columns while enumerating
        ' table.Cols would change the collection being walked.
        Dim columns As New List(Of String)
        Dim col As Col
        For Each col In table.Cols
            columns.Add(col.Name)
        Next
        Dim column As String
        For Each column In columns
            table.DataTable.DataCols.Delete(column)
        Next

        ''获取文件
        Dim fileDlg As New OpenFileDialog
        fileDlg.Filter = "Excel文件|*.xls;*.xlsx"
        Dim filePath As String
        If fileDlg.ShowDialog = DialogResult.OK Then
            filePath = fileDlg.FileName
        Else
            Exit Sub
        End If

        ''获取导入列的数量
        Dim maxCol As Integer = 50

        ''最大行
        Dim maxRow As Integer = 20000

        ' The existing rows and columns are already gone at this point, even if the user cancelled
        ' the file dialog.
        Dim book As New Foxtable.XLS.Book(filePath)

        Dim sIndex As Integer = 0
        Dim sheet As Foxtable.XLS.Sheet = book.Sheets(sIndex)
        Dim data As New Dictionary(Of Integer, String)
        Dim colIndex As Integer
        ' Reads header cells 0 through 50, or at most 51 columns. The loop stops at the first
        ' blank header, so any column after a gap is ignored.
        For colIndex = 0 To maxCol

            ''列标题
            Dim tColTitle As String = sheet(0, colIndex).Text.Trim()

            ''已取到空列时终止
            If tColTitle = "" Then
                Exit For
            Else

                ''将列标题加入字典
                data.Add(colIndex, tColTitle)

                ''在表中创建此列
                table.DataTable.DataCols.Add(tColTitle, GetType(String), 100)
            End If
        Next

        Dim rowIndex As Integer
        ' Finds the first sheet row whose first cell is empty. For example, a header plus data in
        ' rows 1 to 3 leaves rowIndex at 4. If no blank is found, the loop ends with rowIndex at
        ' 20001.
        For rowIndex = 1 To maxRow
            If sheet(rowIndex, 0).Text = "" Then
                Exit For
            End If
        Next

        ' rowIndex greater than 1 means at least one data row exists. With rowIndex 4, three rows
        ' are added.
        If rowIndex > 1 Then
            table.AddNew(rowIndex - 1)
        Else
            Exit Sub

        End If

        ' Sheet row n maps to table row n-1 because sheet row 0 is the header. Only columns
        ' recorded in data are copied.
        For outRowIndex As Integer = 1 To rowIndex - 1
            Dim tRow As Row = table.Rows(outRowIndex - 1)
            For Each cIndex As Integer In data.Keys
                tRow(data(cIndex)) = sheet(outRowIndex, cIndex).Text
            Next
        Next
        ' Imported headers that match these names get a lime header background. Headers that match
        ' none are left unchanged.
        Dim fields() As String = {"押金", "租金", "其他费用", "宿舍名称", "办事处负责人", "备注"}
        Dim validateFields As New List(Of String)
        validateFields.AddRange(fields)
        For Each col In table.Cols
            If validateFields.Contains(col.Name) Then
                table.SetHeaderCellBackColor(col.Name, Color.Lime, 0)
            End If
        Next

    End Sub
    Public Sub AVH7C3z70CsthoHKl(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        If OO_00oOO.Functions.Execute("按钮确定", "该功能将匹配下方表格中的特殊费用数据,耗时较久,是否确认继续") Then
        Else
            Exit Sub
        End If
        ' The handler continues only when the confirmation function returns True.
        Dim table As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        OO_00oOO.Forms("进度条").Open()
        Dim bar As WinForm.ProgressBar = OO_00oOO.Forms("进度条").Controls("ProgressBar1")
        ' The maximum equals the row count, so the bar is full after the last row is processed.
        bar.Maximum = table.Rows.Count
        bar.Minimum = 0
        bar.Value = 0
        For Each row As Row In table.Rows
            bar.Value += 1
            ' Each row's tsFee comes from a project function that receives the underlying DataRow.
            row("tsFee") = OO_00oOO.Functions.Execute("匹配与计算畅皓特殊费用", row.DataRow)
        Next
        OO_00oOO.Forms("进度条").Close()
    End Sub

    Public Sub A3I7di6ScLdfpaLfX(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Sets the default year to the current year and the end month to 3. It then clicks Button1 so
    ''' the first query runs with these values.
    ''' </summary>
    Public Sub AyBPH5qFFV7BHSBBp(ByVal e As Foxtable.FormEventArgs) '窗体事件：打开时触发
        '说明：此事件提供的参数e,可以获取的信息有：Form:当前窗口对象,Handled:指示事件是否已处理(为避免默认操作,需要赋值 e.Handled = True)
        e.Form.Controls("y").Value = Now.Year
        e.Form.Controls("endMonth").Value = 3
        e.Form.Controls("Button1").PerformClick()
    End Sub

    ''' <summary>
    ''' Shows rows with beDel=0 whose fullName or realname contains the typed text as a substring.
    ''' </summary>
    Public Sub Al2xCUFo7aNrdiRBb(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：鼠标离开事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前编辑的信息，常用的有:
        'Form:当前窗体对象，Row（行）列(Col)单元格(Cell)以及(Value)新值和(OldValue)原值
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "beDel=0 and (fullName like '%" & Replace(Convert.ToString(e.Sender.Text), "'", "''") & "%' or realname like '%" & Replace(Convert.ToString(e.Sender.Text), "'", "''") & "%' )"
    End Sub

    ''' <summary>
    ''' Loads only in-service staff whose identity is sales and whose position contains 经理.
    ''' </summary>
    Public Sub ATeo4t2h84Au5epTq(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：按钮事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 职位 like '%经理%' and 雇佣状态='在职' and 职员身份='销售' "
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub A6NgfKPNhqrw63yAY(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：按钮事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        Dim saveDlg As New SaveFileDialog
        saveDlg.Filter = "Excel文件|*.xls"
        If saveDlg.ShowDialog = DialogResult.OK Then
            ' Row numbers and cell styles are exported, and only the rows currently visible in
            ' Table2 are included.
            Dim flags As New SaveExcelFlags ''设置导出参数
            flags.RowNumber = True
            flags.CellStyle = True 'True:将单元格样式一起导出 False:导出时不导出单元格样式
            flags.VisibleOnly = True ' True:只导出现有显示的行 False:按照原表格导出
            OO_00oOO.Tables(e.Form.Name & "_Table2").SaveExcel(saveDlg.FileName, "Sheet1", flags)
            ' After saving, the file is opened with the program the system associates with it.
            Dim p As New Foxtable.Process
            p.File = saveDlg.FileName
            p.Start()
        End If
    End Sub

    ''' <summary>
    ''' Joins the active conditions with AND and applies them to Table1 as a client-side filter.
    ''' </summary>
    Public Sub Ad9ctIwvPhyjg9WtO(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        Dim filter As String
        Dim filterList As New List(Of String)

        ''员工
        If e.Form.Controls("staff").text.trim <> "" Then
            ' Matches the trimmed text as a substring of either staffId or staffName. The
            ' parentheses keep the OR inside one AND term.
            filter = "(staffId like '%" & Replace(Convert.ToString(e.Form.Controls("staff").text.trim), "'", "''") & "%' or staffName like '%" & Replace(Convert.ToString(e.Form.Controls("staff").text.trim), "'", "''") & "%')"
            filterList.Add(filter)
        End If

        ''公司
        If Not e.Form.Controls("company").Value Is Nothing And e.Form.Controls("company").value <> "全部" Then
            ' "全部" or an empty selection adds no company condition.
            filter = "company =  '" & Replace(Convert.ToString(e.Form.Controls("company").Value), "'", "''") & "'"
            filterList.Add(filter)
        End If

        ''原公司
        If Not e.Form.Controls("formerCompany").Value Is Nothing And e.Form.Controls("formerCompany").value <> "全部" Then
            filter = "formerCompany = '" & Replace(Convert.ToString(e.Form.Controls("formerCompany").Value), "'", "''") & "'"
            filterList.Add(filter)
        End If

        ''状态
        If Not e.Form.Controls("status").Value Is Nothing And e.Form.Controls("status").value <> "全部" Then
            ' Each status option maps to a fixed condition. The two 已审核 cases are told apart by
            ' the isEnabled flag, which is 0 or 1.
            If e.Form.Controls("status").value = "未作废" Then
                filter = "status <> '已作废' "
            ElseIf e.Form.Controls("status").value = "未审核未生效" Then
                filter = "status = '提交'"
            ElseIf e.Form.Controls("status").value = "已审核未生效" Then
                filter = "status = '已审核' and isEnabled = 0"
            ElseIf e.Form.Controls("status").value = "已审核已生效" Then
                filter = "status = '已审核' and isEnabled = 1"
            ElseIf e.Form.Controls("status").value = "已作废" Then
                filter = "status = '已作废'"
            End If
            filterList.Add(filter)
        Else
            ' When no status is chosen, or "全部" is chosen, voided rows are still hidden.
            filter = "status <> '已作废'"
            filterList.Add(filter)
        End If

        ' The status branch always adds one item, so the list is never empty. For example, staff
        ' "ab" and company "X" give "(staffId like '%ab%' or staffName like '%ab%') AND company =
        ' 'X' AND status <> '已作废'".
        filter = String.Join(" AND ", filterList.ToArray)

        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub AsO8AktOpenw2IOaQ(ByVal e As Foxtable.FormEventArgs) '窗体事件：打开时触发
        '说明：此事件提供的参数e,可以获取的信息有：Form:当前窗口对象,Handled:指示事件是否已处理(为避免默认操作,需要赋值 e.Handled = True)
        Dim id As Integer = OO_00oOO.Vars("窗口传递参数数字")
        e.Form.Controls("id").value = id
    End Sub

    Public Sub AQdR7g6KkaJwVSBGI(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：按钮事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        MsgBox("暂时关闭")
    End Sub

    Public Sub ArTpgw60OtLkZ44Kr(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：按钮事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        OO_00oOO.Forms("商务模块_流向管理_商业流向数据清洗").Open(2147483647, 2147483647)
    End Sub

    Public Sub AlqpVrw63Osg4djW8(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：按钮事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        e.Form.Controls("AFTypeAdd").text = "上海"
    End Sub

    ''' <summary>
    ''' In normal merge mode, adjacent equal cells in 省份, 区域 and 经理 are merged, so repeated group
    ''' values appear once.
    ''' </summary>
    Public Sub A0P0n6bSyHEhtsNZ3(ByVal e As Foxtable.FormEventArgs) '窗体事件：打开时触发
        '说明：此事件提供的参数e,可以获取的信息有：Form:当前窗口对象,Handled:指示事件是否已处理(为避免默认操作,需要赋值 e.Handled = True)
        With OO_00oOO.Tables(e.Form.Name & "_Table1")
            .MergeMode = MergeModeEnum.Normal
            .MergeCols.Clear()
            .MergeCols.Add("省份")
            .MergeCols.Add("区域")
            .MergeCols.Add("经理")
            .AllowMerge = True
        End With
        ''设置行列样式
        '''自定义单元格样式，先给样式取个名字，否则不生效
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("岗前人员", Color.Green, Color.White)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("岗前人员").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("异常", Color.Pink, Color.Black)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("异常").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("粉色", Color.Pink, Color.Black)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("粉色").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("黄色", Color.Yellow, Color.Black)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("黄色").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("灰色", Color.Silver, Color.Black)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("灰色").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("绿色", Color.Green, Color.White)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("绿色").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("蓝色", Color.CornflowerBlue, Color.White)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("蓝色").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("橙红", Color.Tomato, Color.Black)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("橙红").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("大红", Color.Red, Color.Black)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("大红").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("整行橙", Color.Orange, Color.Black)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("整行橙").FontBold = True
        OO_00oOO.DataTables(e.Form.Name & "_Table1").AddUserStyle("整行深黄", Color.Gold, Color.Black)
        OO_00oOO.DataTables(e.Form.Name & "_Table1").Styles("整行深黄").FontBold = True

        ' The 促销市场 column is widened to 300.
        OO_00oOO.Tables(e.Form.Name & "_Table1").Cols("促销市场").Width = 300

        OO_00oOO.Tables(e.Form.Name & "_Table1").AutoSizeRows(2) ''自动调整行高
        ' Clears any sort so rows keep their loaded order and the merged groups stay together.
        Syscmd.Sort.UnSort() '取消排序
    End Sub

    Public Sub AeMb0v896mOQnDWFl(ByVal e As Foxtable.ControlEventArgs) '自定义控件事件：单击事件
        '说明：此事件提供一个参数(e)，可通过参数获得许多当前操作的信息，常用的有:
        '     Sender:事件触发者，Form:当前窗口对象，Row（行）列(Col)对象
        If e.Sender.Text = "" Then
            OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else
            ' Otherwise a row is shown when any of the four columns contains the typed text.
            OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "staffId like '%" & Replace(Convert.ToString(e.Sender.Text), "'", "''") & "%' or 员工姓名 like '%" & Replace(Convert.ToString(e.Sender.Text), "'", "''") & "%'" &
                " or 部门分组 like '%" & Replace(Convert.ToString(e.Sender.Text), "'", "''") & "%'" &
                " or 部门名称 like '%" & Replace(Convert.ToString(e.Sender.Text), "'", "''") & "%' "
        End If
    End Sub

End Module
