' Event handlers for several Foxtable forms. One imports an Excel sheet into a table whose name is
' passed in through the shared variable "通用模块_数据导入_表名". Others export a form's Table1 to Excel and
' open the file, set up subtotal groups, build temporary tables and load filtered data, and delete
' or save the selected rows. The last one derives month-over-month change columns. Most handlers
' find their grid as the form name plus "_Table1", "_Table2" and so on. Option Compare Text makes
' the string comparisons here case-insensitive, including header matching in the import.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' CheckBox1 chooses one of two import modes. When unchecked, each row of the mapping grid
    ''' Table1 pairs a sheet header ("来源字段") with a target column ("接收字段"). When checked, sheet
    ''' headers are matched directly against the target table's column names. In both modes the
    ''' first sheet row is treated as headers and data starts at sheet row 1.
    ''' </summary>
    Sub A3SFu0d9cbfBpRhEG(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 sg8GQZxj64llV0fFe;事件 查询销售员当月累精健会员办事处业绩明细)
        ' The keys mean different things in each mode. Unchecked, a key is a mapping-row index (0,
        ' 1, 2…) and its value is a sheet column index. Checked, a key is a target column index
        ' and its value is the sheet column that feeds it.
        Dim mappingkey As New Dictionary(Of Integer, Integer)          '创建字典对象。
        '定义导入表对象
        Dim impTab,table As Foxtable.Table
        Dim pb As Foxtable.WinForm.ProgressBar
        impTab=Foxtable.Tables.Item(Foxtable.Vars.Var("通用模块_数据导入_表名"))  
        table=e.Form.Controls("Table1").Table    '获取窗体上面的Table控件对象
        Dim xlsPath As String
        xlsPath = e.Form.Controls("TextBox1").value
        Dim xlssheet As String
        xlssheet = e.Form.Controls("ComboBox1").value
        pb = e.Form.Controls("ProgressBar1")
        ' An empty path or sheet name ends the handler without any message.
        If xlsPath = "" OrElse xlssheet="" Then       'Excel文件路径或者sheet名字为空
            Exit Sub
        Else
            Dim book As New Foxtable.XLS.Book(xlsPath)
            '获取sheet名称
            Dim sheet As Foxtable.XLS.Sheet
            sheet = book.Sheets(xlssheet)
            '如果sheet表首行不是列属性
            If e.Form.Controls("CheckBox1").checked = False Then
                ' i2 numbers the mapping rows in order, so it matches the j used later with
                ' table.Rows.Item(j).
                Dim i2 As Integer 
                i2=0 
                For Each row As Foxtable.Row In table.Rows
                    If row.IsNull("来源字段") OrElse row.IsNull("接收字段") Then
                       MessageBox.Show("字段匹配未完成!")
                       Exit Sub
                    End If                
                    ' Only the first matching sheet column is kept for each mapping row, because
                    ' ContainsKey blocks later matches. For example, if sheet columns 2 and 5
                    ' share the header, mapping row 0 gets column 2.
                    For n As Integer = 0 To sheet.Cols.Count - 1
                        If sheet(0,n).Value = row.Item("来源字段") AndAlso Not mappingkey.ContainsKey(i2) Then
                            MsgBox(i2 & " " & n)
                            mappingkey.Add(i2,n)
                        End If                
                    Next
                    ' An unmatched source field aborts before the target table is touched, so data
                    ' is replaced only when every mapping row has resolved.
                    If Not mappingkey.ContainsKey(i2) Then
                       MessageBox.Show("字段匹配未完成!")
                       Exit Sub
                    End If
                    i2=i2+1
                Next  
                           
                 ' DeleteFor with a blank condition runs on the target, which is then reloaded,
                 ' before any sheet rows are appended.
                 Foxtable.DataTables.Item(Foxtable.Vars.Var("通用模块_数据导入_表名")).DeleteFor("  ")
                 Foxtable.DataTables.Item(Foxtable.Vars.Var("通用模块_数据导入_表名")).load
                 pb.Visible = True
                 ' The maximum is the last sheet row index. A sheet of 11 rows imports rows 1 to
                 ' 10, and the bar ends at 10.
                 pb.Maximum = sheet.Rows.Count - 1
                 For i As Integer = 1 To sheet.Rows.Count - 1
                     Dim row2 As Foxtable.Row
                     row2 = impTab.AddNew
                     For j As Integer = 0 To table.Rows.Count - 1
                            ' The mapping row's column at index 1 gives the target column name.
                            ' mappingkey.Item(j) holds the sheet column matched for mapping row j.
                            row2.Item(table.Rows.Item(j).Item(1))=sheet(i,mappingkey.Item(j)).Value
                     Next
                     pb.Value = i
                 Next
            Else '表首行为列属性
                ' Ids gathers matched header names only so that an empty result can be detected
                ' below.
                Dim Ids As String
                For i As Integer = 0 To sheet.Cols.Count-1              
                    ' A header counts only if it is non-empty and names a target column. Two
                    ' headers naming the same column would make Dictionary.Add throw, because that
                    ' key already exists.
                    if sheet(0,i).value<>"" and impTab.Cols.Contains(sheet(0,i).value) then
                        If Ids="" then
                            Ids=sheet(0,i).value   
                        else
                            Ids=Ids & "," & sheet(0,i).value   
                        End If
                        mappingkey.Add(impTab.Cols.Item(sheet(0,i).value).Index,i)
                    end if
                Next 
                If Ids = "" then   
                    MessageBox.Show("对不起,没有匹配字段!")
                    Exit Sub
                ElseIf MessageBox.Show("是否只导入匹配字段?", "询问", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = 
                        Windows.Forms.DialogResult.Yes Then 
                    Foxtable.DataTables.Item(Foxtable.Vars.Var("通用模块_数据导入_表名")).DeleteFor("  ")
                    Foxtable.DataTables.Item(Foxtable.Vars.Var("通用模块_数据导入_表名")).load
                    pb.Visible = True
                    pb.Maximum = sheet.Rows.Count - 1
                    For i As Integer = 1 To sheet.Rows.Count - 1
                        Dim row2 As Foxtable.Row
                        row2 = impTab.AddNew
                        ' Target columns without a matching header keep whatever AddNew gave them.
                        For Each j As Integer In mappingkey.Keys                  
                            row2.Item(j)=sheet(i,mappingkey.Item(j)).Value
                        Next
                        pb.Value = i
                    Next
                Else
                    Exit Sub
                End If
            End If
            ' After saving, rows in which every column is null or equals its default value are
            ' deleted. This removes empty imported lines, such as blank rows at the end of the
            ' sheet.
            impTab.datatable.Save
            Dim sql As String
            ' Each column adds one clause. A column with default "0" gives "and (col = '0' or col
            ' is null )", and one without a default gives "and col is null ". Single quotes in
            ' defaults are doubled.
            For Each col As Foxtable.Col In Foxtable.Tables.Item(Foxtable.Vars.Var("通用模块_数据导入_表名")).Cols 
                    If col.DataCol.DefaultValue>"" Then
                         sql = sql & "and (" & col.Name & " = '" & Replace(col.DataCol.DefaultValue & "", "'", "''") & "' or " & col.Name & " is null )"
                    Else
                         sql = sql & "and " & col.Name & " is null " 
                    End If
                Next
            ' Substring(3) drops the leading "and", so the condition begins with the first clause.
            Foxtable.DataTables.Item(Foxtable.Vars.Var("通用模块_数据导入_表名")).DeleteFor(sql.Substring(3, sql.Length - 3))
            MessageBox.Show("数据导入完毕!")
            ' Clearing the variable means the import form has no target until a caller sets it
            ' again.
            Foxtable.Vars.Var("通用模块_数据导入_表名") = ""
            e.Form.Close()
        End If

    End Sub

    ''' <summary>
    ''' Exports only if Functions.Execute("ZMQX", …) returns true. The sheet name uses the year and
    ''' month of the date 15 days back, so a run early in a month names the previous month.
    ''' </summary>
    Sub ABb8K8XrlVDpAyzO1(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 T3zf9yu3AFPPZ1mM9;事件 销售人员协调主管权限-导出)
        If Functions.Execute("ZMQX", "销售协调_人员_办事处_协调主管") then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        If Tables.Item(e.Form.Name & "_Table1").Rows.Count = 0 Then
            MsgBox("当前没有数据")
        Else
            Dim year, month As Integer
            year = Now.AddDays(-15).Year
            month = Now.AddDays(-15).Month
            Dim dlgSave As New SaveFileDialog
            dlgSave.Filter = "Excel文件|*.xls"
            If dlgSave.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            ' The export writes row numbers, cell styles and only visible content. The saved file
            ' is then opened through Process.
            Dim opt As New Foxtable.SaveExcelFlags
            opt.RowNumber = True
            opt.CellStyle = True
            opt.VisibleOnly = True
            '将Table1中的数据导出到Excel
            Tables.Item(e.Form.Name & "_Table1").SaveExcel(dlgSave.FileName, "销售人员办事处房租" & CStr(year) & "年" & CStr(month) & "月", opt)
            '启动一个Excel进程来打开导出的Excel文件
            Dim p As New Foxtable.Process
            p.File = dlgSave.FileName
            p.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same export as above, without the permission check. The suggested file name ends in a
    ''' 14-digit timestamp running from year down to second.
    ''' </summary>
    Sub Az0SLW4lTVtkFNFft(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 srq4AK4UQ4roBYMkp;事件 导出)
        Dim dlgSave As New SaveFileDialog
        dlgSave.Filter = "Excel文件|*.xls"
        dlgSave.FileName = "薪资确认单" & Format(Now(), "yyyyMMddHHmmss")
        If dlgSave.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Dim opt As New Foxtable.SaveExcelFlags
        opt.RowNumber = True
        opt.CellStyle = True
        opt.VisibleOnly = True
        '将Table1中的数据导出到Excel
        Tables.Item(e.Form.Name & "_Table1").SaveExcel(dlgSave.FileName, "Sheet1", opt)
        '启动一个Excel进程来打开导出的Excel文件
        Dim p As New Foxtable.Process
        p.File = dlgSave.FileName
        p.Start()
    End Sub

    ''' <summary>
    ''' Forwards to button13's click handler, so both buttons run the same code.
    ''' </summary>
    Sub AO9oLmubHoDw1moHN(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 qm6uAFqnobKm9vMP8;事件 确认)
        e.Form.Controls("button13").performClick
    End Sub

    ''' <summary>
    ''' Existing groups are cleared first so that loading the form again does not add duplicate
    ''' subtotal rows. Two sum groups, on 工资部门 and then 所属公司, total the same list of columns. In the
    ''' caption, {0} takes the group's value.
    ''' </summary>
    Sub AnrI2Gfctra7cKgym(ByVal e As Foxtable.ControlEventArgs) '事件响应: 窗体载入(窗体 tMFyuEJpzATF1Su8;事件 薪资生成)
        Dim sg1 As Foxtable.SubtotalGroup
        Dim t As Foxtable.Table = Tables.Item("薪资模块_生成薪资_Table1")
        t.SubtotalGroups.Clear()
        t.GroupAboveData = True
        t.TreeVisible = True
        t.SpillNode = True
        sg1 = New Foxtable.SubtotalGroup
        sg1.Aggregate = Foxtable.AggregateEnum.Sum
        sg1.GroupOn = "工资部门"
        '设置需要汇总的列，可以指定多列,用逗号分隔。
        sg1.TotalOn = "记录数,基本工资,计薪天数,缺勤应扣,病假天数,病假工资,考勤罚扣,工资调整,加班工资,考核工资"

        '设置小计行的标题
        sg1.Caption = "{0} 小计"
        '把设置好的小计汇总组添加到表的SubtotalGroups集合中
        t.SubtotalGroups.Add(sg1)

        sg1 = New Foxtable.SubtotalGroup
        sg1.Aggregate = Foxtable.AggregateEnum.Sum
        sg1.GroupOn = "所属公司"
        '设置需要汇总的列，可以指定多列,用逗号分隔。
        sg1.TotalOn = "记录数,基本工资,计薪天数,缺勤应扣,病假天数,病假工资,考勤罚扣,工资调整,加班工资,考核工资"

        '设置小计行的标题
        sg1.Caption = "{0} 小计"
        '把设置好的小计汇总组添加到表的SubtotalGroups集合中
        t.SubtotalGroups.Add(sg1)
    End Sub

    Sub AUPM3PgVPNE8t765w(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 xuR9CN47l0SGY4fH;事件 删除指标人员)
        ' Only the current row of the form's Table2 is deleted, and a message appears if none is
        ' selected.
        Dim tsou As Foxtable.Table = Tables.Item(e.Form.Name & "_Table2")
        If tsou.Current Is Nothing Then
            MsgBox("请先选中行")
        else
            tsou.Current.Delete()
        End If

    End Sub

    ''' <summary>
    ''' Each ListView row's Tag must hold the DataRow it shows. That row gets its display position
    ''' as rOrder and is saved on its own.
    ''' </summary>
    Sub AhrikenTGJ13MTQ8B(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 P1FItx5q0d24rYGBA;事件 保存排序)
        Dim lv As Foxtable.WinForm.ListView = e.Form.Controls("ListView1")
        Dim r As Foxtable.DataRow
        For Each lvr As Foxtable.WinForm.ListViewRow In lv.Rows
            r = lvr.Tag
            r.Item("rOrder") = lvr.Index
            r.Save()
        Next

    End Sub

    ''' <summary>
    ''' The filter is built as " or name like '%v%'" for each listed field. Trim removes the spaces,
    ''' Trim("o"c) and Trim("r"c) strip the leading "or", and "ab" becomes " name like '%ab%'".
    ''' Empty text gives '%%'. Quotes in the input are doubled.
    ''' </summary>
    Sub AvHQJMswH4RrOhPK4(ByVal e As Foxtable.ControlEventArgs) '事件响应: 筛选条件被更改(控件 TextBox9;事件 TextChanged)
        Dim v As String = e.Sender.text
        Dim filterG As String
        Dim list As String() = {"name"}
        For Each filed As String In list
            filterG = filterG + " or " + filed + " like '%" + Replace(v, "'", "''") + "%'"
        Next
        filterG = filterG.Trim().Trim("o"c).Trim("r"c)
        Tables.Item(e.Form.Name & "_Table1").Filter = filterG
    End Sub

    Sub AoNivVnZAjm6z78EJ(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 UDUd9bwT1gjMV433F;事件 select)
    End Sub

    Sub Ajlek7gFtRKzrIIvh(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 yeL7phmA5iPFvDqz0;事件 删除)
        ' Works on the fixed table 编辑快递单_Table1 rather than a name derived from the form.
        If Tables.Item("编辑快递单_Table1").Current Is Nothing Then
            MsgBox("请先选中行")
            Exit Sub
        End If
        Tables.Item("编辑快递单_Table1").Current.Delete()
    End Sub

    ''' <summary>
    ''' Builds two temporary tables whose columns are all 32-character strings and binds them to
    ''' Table2 and Table3. It then loads Table4 filtered by the current row of 销售模块_客户信息_Table3.
    ''' </summary>
    Sub AIAeGHOWPAhqu2MP3(ByVal e As Foxtable.FormEventArgs) '事件响应: 窗体载入(窗体 9cUVqDU2HwgIDQp7;事件 科室医生)
        '创建类型化表对象(列的数据类型参看Col.DataType,默认为Object)
        Dim db As New Foxtable.DataTableBuilder("temp_科室医生列表")

        db.AddDef("医生姓名", GetType(String ), 32)
        db.AddDef("职称", GetType(String ), 32)
        db.AddDef("历史最高销量_年", GetType(String ), 32)
        db.AddDef("历史最高销量_月", GetType(String ), 32)
        db.AddDef("历史最高销量_3号新增", GetType(String ), 32)
        db.AddDef("历史最高销量_纯销总金额", GetType(String ), 32)
        db.AddDef("去年同期_6月_3号新增", GetType(String ), 32)
        db.AddDef("去年同期_6月_纯销总金额", GetType(String ), 32)
        db.AddDef("去年同期_7月_3号新增", GetType(String ), 32)
        db.AddDef("去年同期_7月_纯销总金额", GetType(String ), 32)
        db.AddDef("去年同期_8月_3号新增", GetType(String ), 32)
        db.AddDef("去年同期_8月_纯销总金额", GetType(String ), 32)
        db.AddDef("今年同期_6月_3号新增", GetType(String ), 32)
        db.AddDef("今年同期_6月_纯销总金额", GetType(String ), 32)
        db.AddDef("今年同期_7月_3号新增", GetType(String ), 32)
        db.AddDef("今年同期_7月_纯销总金额", GetType(String ), 32)
        db.AddDef("今年同期_8月_3号新增", GetType(String ), 32)
        db.AddDef("今年同期_8月_纯销总金额", GetType(String ), 32)


        '生成表对象
        db.Build(false)

        Tables.Item("销售模块_客户信息_科室信息_Table2").DataSource =  DataTables("temp_科室医生列表")

        '创建类型化表对象(列的数据类型参看Col.DataType,默认为Object)
        Dim db2 As New Foxtable.DataTableBuilder("temp_科室统计")

        db2.AddDef("历史最高销量_年", GetType(String ), 32)
        db2.AddDef("历史最高销量_月", GetType(String ), 32)
        db2.AddDef("历史最高销量_3号新增", GetType(String ), 32)
        db2.AddDef("历史最高销量_纯销总金额", GetType(String ), 32)
        db2.AddDef("去年同期_6月_3号新增", GetType(String ), 32)
        db2.AddDef("去年同期_6月_纯销总金额", GetType(String ), 32)
        db2.AddDef("去年同期_7月_3号新增", GetType(String ), 32)
        db2.AddDef("去年同期_7月_纯销总金额", GetType(String ), 32)
        db2.AddDef("去年同期_8月_3号新增", GetType(String ), 32)
        db2.AddDef("去年同期_8月_纯销总金额", GetType(String ), 32)
        db2.AddDef("今年同期_6月_3号新增", GetType(String ), 32)
        db2.AddDef("今年同期_6月_纯销总金额", GetType(String ), 32)
        db2.AddDef("今年同期_7月_3号新增", GetType(String ), 32)
        db2.AddDef("今年同期_7月_纯销总金额", GetType(String ), 32)
        db2.AddDef("今年同期_8月_3号新增", GetType(String ), 32)
        db2.AddDef("今年同期_8月_纯销总金额", GetType(String ), 32)
        '生成表对象
        db2.Build(false)

        Tables.Item("销售模块_客户信息_科室信息_Table3").DataSource =  DataTables("temp_科室统计")

        Tables.Item("销售模块_客户信息_科室信息_Table3").AutoSizeCols(2)

        Tables.Item("销售模块_客户信息_科室信息_Table2").AutoSizeCols(2)


        Dim filter As String
        ' A current row must exist in 销售模块_客户信息_Table3. Nulls become empty strings through & "",
        ' and quotes are doubled, so A'B is written as 'A''B'.
        filter = " 医院 ='" & Replace(Tables.Item("销售模块_客户信息_Table3").Current.Item("终端医院名称") & "", "'", "''") & "' and 科室 ='" & Replace(Tables.Item("销售模块_客户信息_Table3").Current.Item("科室名称") & "", "'", "''") & "' "

        '设置数据表的过滤字符串
        Tables.Item("销售模块_客户信息_科室信息_Table4").DataTable.LoadFilter = filter


        Tables.Item("销售模块_客户信息_科室信息_Table4").DataTable.Load(True, Nothing)

    End Sub

    Sub AejkdIkiI53B8fvJN(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 UerPGx7T3l3tJqP3X; 列 开发状态;事件 保存)
        ' Only the current row of Table4 is set to 开发中 and saved.
        If Tables.Item(e.Form.Name & "_Table4").Current Is Nothing Then
            MsgBox("请先选中行")
            Exit Sub
        End If
        Tables.Item(e.Form.Name & "_Table4").Current.Item("开发状态") = "开发中"
        Tables.Item(e.Form.Name & "_Table4").Current.Save
    End Sub

    Sub AnjxZvNOPlLEnJ6aY(ByVal e As Foxtable.FormEventArgs) '事件响应: 窗体载入(窗体 dnIH9mNq9MRzki1G;事件 任务日志)
        ' The caller must put a nonzero id in 窗口传递参数数字. A value of 0 closes the form before any
        ' load.
        If Foxtable.Vars.Var("窗口传递参数数字") = 0 Then
            MsgBox("参数错误")
            e.Form.Close()
            Exit Sub
        End If
            
        Dim intId As Integer
        '将变量作为过滤条件的参数
        intId = Foxtable.Vars.Var("窗口传递参数数字")

        Dim t As Foxtable.Table = Tables.Item(e.Form.Name & "_Table1")
        '设置要过滤的表的LoadFilter属性
        t.DataTable.LoadFilter = "a.resourceId = '" &intId & "' "
        '载入过滤后的数据
        t.DataTable.Load(True, Nothing)
        ' Sorting by modifyTime descending lists the newest log entries first.
        t.Sort="modifyTime desc"
     End Sub

    Sub AZgNaXLOAcxthIKCX(ByVal e As Foxtable.ControlEventArgs) '事件响应: 按钮被用户单击(按钮 fSdXM4ULbmAV318zD;事件 绑定数据)
       ' Adds string columns m1 to m12 only if they are missing, so clicking again keeps existing
       ' columns.
       for i as integer =1 To 12
           If Not Tables.Item(e.Form.Name & "_Table1").DataTable.DataCols.Contains("m"&i) Then
               Tables.Item(e.Form.Name & "_Table1").DataTable.DataCols.Add("m"&i, GetType(String ), 50)
           End If
        Next   
        Dim table as Foxtable.Table = Tables.Item(e.Form.Name & "_Table1")
        Dim cols2 As String() = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Decs"}
        For Each r As Foxtable.Row In table.Rows
            ' index k compares month cols2(k-1) with cols2(k) and writes to m(k+1), so m1 is never
            ' filled. For example, Jan=200 and Feb=250 give m2 = (250-200)/200 = 0.25, shown as a
            ' percent string such as 25.00%. A prior month of 0 gives "new", and a negative one
            ' gives "error".
            For index As Integer = 1 To 11 
                dim e1 as decimal = r.Item(cols2(index-1))
                dim e2 as decimal = r.Item(cols2(index))
                if e1 = 0 then          
                    r.Item("m"&index+1)="new"        
                ElseIf    e1<0  then
                    r.Item("m"&index+1) = "error"
                else
                    r.Item("m"&index+1) = format((e2-e1)/e1,"Percent")
                end if
                
            Next 
        Next
    End Sub
End Module
