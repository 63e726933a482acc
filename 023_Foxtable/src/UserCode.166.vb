' Holds Foxtable form and control event handlers. Several set a bound table's Filter from search
' text, some copy values between Vars, the current row and controls, and others open or close
' forms. Vars.Var entries carry state between handlers and forms, so a form-load handler that
' reads a Var relies on an earlier handler having set it. The longest handlers split an amount
' into chunks looked up by SQL, and import an Excel sheet into a table named by a Var. Option
' Compare Text makes every string comparison here, such as the checks against "",
' case-insensitive.
Option Compare Text
Imports Foxtable.OO_00oOO

Partial Public Module UserCode

    Sub Auzxmfk2rzkcGfTvB(ByVal e As Foxtable.ControlEventArgs)
        '官网招聘公告修改
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_修改官网招聘公告") Then
            ' The two Vars are set before the form is shown so that the edit form can read which
            ' record and table to open.
            Vars.Var("官网招聘编辑传递ID") = 53
            Vars.Var("官网招聘编辑传递表名") = "CMS_NEWS"
            Forms("官网招聘模块编辑").Show(Integer.MaxValue,Integer.MaxValue)
        Else
            MsgBox("你没有权限,请找人事主管开通权限")
        End If
    End Sub

    Sub AbvH3bYbUv2X0UP7H(ByVal e As Foxtable.FormEventArgs)
        ' Shows whatever text the opening handler left in this shared Var.
        e.Form.Controls("status").text=Vars.Var("窗口传递参数文本")        
    End Sub

    Sub A4GJAg2AModX45H2h(ByVal e As Foxtable.ControlEventArgs)
        '销售协调简历筛选窗口
        Forms("销售协调市场管理简历筛选").Open(Integer.MaxValue,Integer.MaxValue)
    End Sub

    Sub AtFUfMz57OECdfjsh(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("类名").text = Tables("行政模块_档案管理_table1").Current("类名")
    End Sub

    Sub AmrZB42btxaKkTAmt(ByVal e As Foxtable.ControlEventArgs)
        ' Reject drops the current weekly plan row's unsaved edits, and the detail table is
        ' reloaded before the form closes.
        Tables("销售模块_周计划表").Current.Reject()
        Tables("销售模块_周计划明细表").DataTable.Load()
        e.Form.Close()        
    End Sub

    Sub ALFPRxLRANbL3zBsR(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        Dim parm As String = e.Form.Controls("parm").Text
        If parm <> "" Then
            ' Single quotes are doubled so that search text containing a quote cannot end the
            ' string literal in the filter expression.
            table.Filter = "SupplyName like '%" & parm.Replace("'", "''") & "%' or sendPlace like '%" & parm.Replace("'", "''") & "%' "
        else
            ' "1=1" is true for every row, so an empty search shows the whole table.
            table.Filter = "1=1 "
        End If           
    End Sub

    Sub AGIQhH0Z9D0JXEb2r(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("id").value=Vars.Var("窗口传递参数文本")
    End Sub

    Sub A2jJphUskpZ5jsf92(ByVal e As Foxtable.ControlEventArgs)
        Dim form = e.Form        
        Dim r As Foxtable.DataRow
        Dim meeting1 = CInt(form.Controls("meeting1").value)
        Dim meeting2 = CInt(form.Controls("meeting2").value)
        Dim meeting3 = CInt(form.Controls("meeting3").value)
        Dim V200 As Integer
        Dim V300 As Integer
        Dim V350 As Integer
        Dim V400 As Integer
        Dim V500 As Integer
        Dim V800 As Integer
        Dim V1000 As Integer
        Dim V5000 As Integer
        Dim str As String
        Dim chunkSql As String
        Dim vTotal As Integer = CInt(form.Controls("vTotal").value)
        ' Each meeting level removes a fixed sum first, for example 30000 with meeting1=1 and
        ' meeting2=1 leaves 30000-5000-10000=15000.
        vTotal=vTotal-5000*meeting1-10000*meeting2-15000*meeting3
        If vTotal<= 0 Then
            MsgBox("金额不足,请调整")          
        ElseIf vTotal>60000 Then
            MsgBox("去除会议后金额不得超过6万")
        ElseIf vTotal mod 100 <> 0 Then
            MsgBox("仅支持百位数字")
        Else
            Dim total = vTotal
            Dim curTotal As Integer
            ' ORDER BY NEWID() picks one random undeleted row whose Vtotal equals the chunk. This
            ' assumes such a row exists for each chunk value.
            str = "select top 1 * from lyg_sales_values_set where Vtotal = *Vtotal* and beDel =0  order by  NEWID() "
            ' Splits the amount into chunks: 10000 is taken while more than 12000 remains, and
            ' then the rest is taken at once. For 35000 the chunks are 10000, 10000, 10000, 5000.
            ' For 21000 they are 10000 and 11000. The 60000 limit needs at most six passes: five
            ' of 10000, then 10000.
            For i As Integer = 1 To 6
                If total>12000 then
                    curTotal=10000
                    total=total-curTotal
                Else
                    curTotal=total
                    total=total-curTotal
                End If
                chunkSql=str.Replace("*Vtotal*",curTotal)
                r = Functions.Execute("SQLExecuteReader",chunkSql).DataRows(0)
                ' The count columns of each chunk's row are added up, so the controls show totals
                ' over all chunks.
                V200+=r("V200")
                V300+=r("V300")
                V350+=r("V350")
                V400+=r("V400")
                V500+=r("V500")
                V800+=r("V800")
                V1000+=r("V1000")
                V5000+=r("V5000")
                If total=0 then Exit For
            Next
            
            form.Controls("V200").value=v200
            form.Controls("V300").value=v300
            form.Controls("V350").value=v350
            form.Controls("V400").value=v400
            form.Controls("V500").value=v500
            form.Controls("V800").value=v800
            form.Controls("V1000").value=v1000
            form.Controls("V5000").value=v5000            
        End If 
    End Sub

    Sub Aw21Y7AvO99P4Ki8v(ByVal e As Foxtable.ControlEventArgs)
        ' SQLFind looks up the party-category row named in the current contract. Its quotes are
        ' doubled like the filters.
        Dim r = DataTables("劳资人事_劳动合同_甲方类别").SQLFind("甲方类别 = '" & Convert.ToString(Tables("劳资人事_劳动合同").Current("甲方类别")).Replace("'", "''") & "'")
        ' The four company fields are copied only when a matching category row exists; otherwise
        ' the contract keeps its values.
        if r isnot Nothing then
            Tables("劳资人事_劳动合同").Current("法定代表人") = r("法定代表人")
            Tables("劳资人事_劳动合同").Current("单位名称") = r("单位名称")
            Tables("劳资人事_劳动合同").Current("单位地址") = r("单位地址")
            Tables("劳资人事_劳动合同").Current("单位邮政编码") = r("单位邮政编码")
        End if        
    End Sub

    Sub AFBzgQM5Vka51p9bl(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()     
    End Sub

    Sub AhtzHSrdZ7rbxb5Zq(ByVal e As Foxtable.ControlEventArgs)
        Dim parm As String = e.Form.Controls("parm").Text
        Dim table As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' With empty text each LIKE pattern becomes '%%', which matches every row whose column is
        ' not null.
        table.Filter = "storageName like '%" & parm.Replace("'", "''") & "%' or managerStaffName like '%" & parm.Replace("'", "''") & "%' or createName like '%" & parm.Replace("'", "''") & "%' "       
    End Sub

    Sub A7k6IZF9uVSYPYyHj(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Foxtable.Table = Tables(Vars.Var("通用模块_数据导入_表名"))
        '选择导入
        Dim isDele As String
        Dim ExcelTable As Foxtable.Table = e.Form.Controls("Table1").Table        
        Dim filepath As String = e.Form.Controls("TextBox1").value
        Dim sheetName As String = e.Form.Controls("ComboBox1").value
        Dim progresBar1 As Foxtable.WinForm.ProgressBar = e.Form.Controls("ProgressBar1")
        ' The import stops without a message when no file or sheet has been chosen.
        If filepath = "" OrElse sheetName = "" Then Exit Sub
        Dim book As New Foxtable.XLS.Book(filepath)
        Dim sheet As Foxtable.XLS.Sheet = book.Sheets(sheetName)
        ' In manual mode each row j of the mapping grid pairs sheet column j with the target
        ' column named in its second item. The grid's row order must therefore follow the sheet's
        ' column order, and every row must be filled in before anything is imported.
        If e.Form.Controls("CheckBox1").checked = False Then
            For Each ExcelRow As Foxtable.Row In ExcelTable.Rows
                If ExcelRow.IsNull("来源字段") OrElse ExcelRow.IsNull("接收字段") Then
                    MessageBox.Show("字段匹配未完成!")
                    Exit Sub
                End If
            Next
            DataTables(Vars.Var("通用模块_数据导入_表名")).DeleteFor("  ")
            DataTables(Vars.Var("通用模块_数据导入_表名")).load()
            progresBar1.Visible = True
            progresBar1.Maximum = sheet.Rows.Count - 1
            ' Sheet row 0 holds headers, so data starts at row 1. The progress bar's maximum
            ' matches the last data row index.
            For i As Integer = 1 To sheet.Rows.Count - 1
                Dim r As Foxtable.Row = table.AddNew
                For j As Integer = 0 To ExcelTable.Rows.Count - 1
                    r(ExcelTable.Rows(j).Item(1)) = sheet(i, j).Value
                Next
                progresBar1.Value = i
            Next
        Else
            ' In automatic mode, header names in sheet row 0 are matched to target columns.
            ' file_cloume and file_index stay parallel: for headers A, B, C where only A and C
            ' exist, they become "A,C" and [0,2].
            Dim file_cloume As String
            Dim file_index As New List(Of Integer)
            For j As Integer = 0 To sheet.Cols.Count - 1
                If table.Cols.Contains(sheet(0, j).Value) Then
                    If file_cloume = "" Then
                        file_cloume = sheet(0, j).Value
                    Else
                        file_cloume = file_cloume & "," & sheet(0, j).Value
                    End If
                    file_index.Add(j)
                End If
            Next
            If file_cloume = "" Then
                MessageBox.Show("对不起,没有匹配字段!")
                Exit Sub
            Else
                ' Choosing No ends the handler without importing or saving anything.
                Dim x As DialogResult = MessageBox.Show("是否只导入匹配字段?", "询问", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If x = DialogResult.Yes Then
                    DataTables(Vars.Var("通用模块_数据导入_表名")).DeleteFor("  ")
                    DataTables(Vars.Var("通用模块_数据导入_表名")).load()
                    progresBar1.Visible = True
                    progresBar1.Maximum = sheet.Rows.Count - 1
                    For i As Integer = 1 To sheet.Rows.Count - 1
                        Dim r As Foxtable.Row = table.AddNew
                        ' Position j in the comma list and in file_index refer to the same sheet
                        ' column, which keeps each value under its own header.
                        For j As Integer = 0 To file_cloume.Split(",").Length - 1
                            r(file_cloume.Split(",")(j)) = sheet(i, file_index(j)).Value
                        Next
                        progresBar1.Value = i
                    Next
                Else
                    Exit Sub
                End If
            End If
        End If

        ' Saving comes before the cleanup below, so the delete condition runs against rows that
        ' are already stored.
        table.DataTable.Save()
        ' This builds one condition over all columns. Columns with a default value must hold it or
        ' be null, and all other columns must be null. Rows matching the condition are deleted
        ' after saving.
        For Each col As Foxtable.Col In Tables(Vars.Var("通用模块_数据导入_表名")).Cols
            ' Under text comparison, DefaultValue > "" is true for any non-empty default.
            If col.DataCol.DefaultValue>"" Then
                isDele = isDele & "and (" & col.Name & " = '" & Replace(col.DataCol.DefaultValue & "", "'", "''") & "' or " & col.Name & " is null )"
            Else
                isDele = isDele & "and " & col.Name & " is null "
            End IF
        Next 
        ' Substring(3) removes the leading "and". Columns X with default 0 and Y without one give
        ' "(X = '0' or X is null )and Y is null ".
        DataTables(Vars.Var("通用模块_数据导入_表名")).DeleteFor(isDele.Substring(3,isDele.Length-3))
        MessageBox.Show("数据导入完毕!")
        ' The table name is cleared so that a later import cannot reuse a stale target.
        Vars.Var("通用模块_数据导入_表名") = ""
        e.Form.Close()
    End Sub

    Sub A2UWP8swlvsGtRMa3(ByVal e As Foxtable.ControlEventArgs)
        ' A row is kept when any of the three columns contains the typed text.
        Tables(e.Form.Name & "_table1").Filter = "公司邮箱 like '%" & e.Sender.text.Replace("'", "''") & "%'  or 员工编号 like '%" & e.Sender.text.Replace("'", "''") & "%' or 员工姓名 like '%" & e.Sender.Text.Replace("'", "''") & "%' " 
    End Sub

    Sub AACj7MSIjnSRu2B3h(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table1").Filter  = "  医院名称  Like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'      "        
    End Sub

    Sub AOXztukPpkeRZBTk5(ByVal e As Foxtable.ControlEventArgs)        
        ' AddNew makes the new row current, so the assignments that follow fill that row.
        Tables(e.Form.Name & "_Table4").AddNew()
        Tables(e.Form.Name & "_Table4").Current("员工编号") = e.Form.Controls("员工编号").text        
        Tables(e.Form.Name & "_Table4").Current("状态")="正常"
        Tables(e.Form.Name & "_Table4").Current("type")="职业技能"        
    End Sub

    Sub AcZl5rqwsnFBdNCdJ(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub An0uavcFVHdJV9UNR(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table4").Current("人员需求")="强烈缺人"
        ' Saving right after the change writes the status without waiting for a table-level save.
        Tables(e.Form.Name & "_Table4").Current.Save()                
    End Sub

    Sub AabhD442Wj9JZmjrV(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法","生产_电力监控_电能报表",1)    
    End Sub

    Sub AlHrJfQ3x0znlSJ8H(ByVal e As Foxtable.ControlEventArgs)        
        ' The basic payment is derived from the contract part plus the allowance part each time
        ' this event fires.
        e.Form.Controls("paymentBasic").value = e.Form.Controls("paymentBasicContract").value + e.Form.Controls("paymentBasicAllowance").value 
    End Sub

    Sub AC5Wh18LzBjn2bZrx(ByVal e As Foxtable.ControlEventArgs)
        Dim sStatus As String = e.Form.Controls("sStatus").text
        Dim table As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        if sStatus = "" then
            table.filter = "1=1"
            table.Sort ="createTime desc"
        else                
            ' A comma-separated status list becomes an IN list: "a,b" gives status in ('a','b').
            ' Both branches sort newest first.
            table.filter = "status in ('" & sStatus.replace(",","','") & "')"
            table.Sort ="createTime desc"
        end if
    End Sub

    Sub AuNlfoW61JLOotfoP(ByVal e As Foxtable.ControlEventArgs)
        Dim sf As New System.Windows.Forms.SaveFileDialog        
        sf.Filter = "Excel文件|*.xls"
        ' Nothing is exported when the dialog is cancelled.
        If sf.ShowDialog = DialogResult.OK Then
            Dim f As New Foxtable.SaveExcelFlags            
            f.RowNumber = True
            f.CellStyle = True
            ' Only visible rows are written, so the workbook reflects the table's current filter.
            f.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sf.FileName, "Sheet1", f)
            ' The saved file is started as a process so that it opens in the program associated
            ' with .xls.
            Dim p As New Foxtable.Process            
            p.File = sf.FileName            
            p.Start()
        End If
    End Sub

End Module
