' Event handlers for Foxtable forms; most find their form's table by adding a suffix such as
' "_Table1" to the form name. The handlers load or filter table data, build filter expressions
' from text boxes, export tables to Excel and open the file, set up styles when a form opens, and
' pass values between forms through Vars. Several load handlers click buttons themselves, so that
' data is fetched only after default values are set. Option Compare Text makes string comparisons
' here ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Components
Imports Foxtable.WinForm
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO

Partial Public Module UserCode
    
   
 

    ''' <summary>
    ''' Random search over 1001 outer passes (j runs 0 to 1000). For rows 0 to 39, it gives row i a
    ''' new group in 第三列 from Rand.Next(1,5) and then rescores the table. The table needs at least
    ''' 40 rows.
    ''' </summary>
    Public Sub AXX1h9YICXzhS6JkS(ByVal e As Foxtable.ControlEventArgs)
        Dim table =  Tables(e.Form.Name & "_Table1") 
        dim m as double
        dim n as double
        ' a and b hold the target sums of 第一列 and 第二列 for each group; group k uses index k-1.
        dim a as double()={5.81754,7.87635,4.15466,3.34659}
        dim b as double()={4.74998,5.44296,2.43367,2.21646}
        dim j=0
        do until j>1000
        dim i=0
        Do Until i>39
            
        Tables(e.Form.Name & "_Table1").Rows(i).Item("第三列")=Rand.Next(1,5)
        m=0
        for k=1 to 4
        ' The score is summed over groups 1 to 4. Example: if group 1 sums to 5.0 in 第一列 and 4.0
        ' in 第二列, it adds (5.81754-5)^2 + (4.74998-4)^2 ≈ 0.6684 + 0.5625 ≈ 1.231.
        m=m + (a(k-1) -  table.Compute("sum(第一列)","第三列 ="&k))^2 +(b(k-1) -  table.Compute("sum(第二列)","第三列 ="&k))^2
        ' The controls n1–n4 and m1–m4 show each group's two squared terms separately.
        e.Form.Controls("n" & k).value =(a(k-1) -  table.Compute("sum(第一列)","第三列 ="&k))^2
        e.Form.Controls("m" & k).value =(b(k-1) -  table.Compute("sum(第二列)","第三列 ="&k))^2
        Next
        
        e.Form.Controls("a").value =m
        ' amin holds the best score so far and starts from whatever the control already shows. If
        ' it starts at or below every reachable score, 结果 is never written.
        n=e.Form.Controls("amin").value
        if m<n then
            e.Form.Controls("amin").value=m
            ' 第三列 keeps changing after this, so the best assignment found is copied into 结果.
            For Each row As Row In Tables(e.Form.Name & "_Table1").Rows
                row("结果")=row("第三列")
            Next
        end if
         ' DoEvents lets the form repaint the live scores during the 40,040 inner iterations.
         Application.DoEvents()
        i=i+1  
        Loop
        j=j+1
        Loop
 
    End Sub

''' <summary>
''' Saves only the visible rows to a chosen .xls file, with row numbers and cell styles, and then
''' opens the file.
''' </summary>
Public Sub AX14OYPzqXd5eqA5L(ByVal e As Foxtable.ControlEventArgs)
Dim dlg As New SaveFileDialog
dlg.Filter="Excel文件|*.xls"
If dlg.ShowDialog() = DialogResult.OK Then
    '定义保存选项
    Dim flags As New SaveExcelFlags
    flags.RowNumber = True
    flags.CellStyle = True      
    flags.VisibleOnly = True     
    '保存
    Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "流向匹配结果", flags)
    
    ' Opens the saved workbook with the program associated with its file type.
    Dim p As New Foxtable.Process
    p.File = dlg.FileName
    p.Start()
End If
 
End Sub

Public Sub AfPEVi7pTJ5krGVXl(ByVal e As Foxtable.ControlEventArgs)
     Dim table = Tables(e.Form.Name & "_Table1")

    ' 设置筛选条件
    table.DataTable.LoadFilter = "b.雇佣状态 = '在职' and a.beDel = 0" 
    ' Load queries the source again with the new LoadFilter and replaces the rows held in memory.
    table.DataTable.Load()
End Sub

''' <summary>
''' Writes the editor text into the current hospital row, saves only that row, resets 编辑器校验 to 0 and
''' closes the form. The table must have a current row.
''' </summary>
Public Sub AC7datOdmZKOjZPkm(ByVal e As Foxtable.ControlEventArgs)
     dim text=e.Form.Controls("TextBox1").text
     Tables("基础档案_终端医院").Current.Item("医院介绍")=text
     Tables("基础档案_终端医院").Current.Save()
     Foxtable.Vars("编辑器校验")=0
     e.Form.Close()
End Sub

Public Sub AgJlahByG3M7W6dJz(ByVal e As Foxtable.ControlEventArgs)
     ' Single quotes are doubled so that a quote typed in a box stays inside the filter's string
     ' literal.
     Dim text As String = Replace(CStr(e.Form.Controls("条件一").text), "'", "''")
     Dim text2 As String = Replace(CStr(e.Form.Controls("条件二").text), "'", "''")
     Dim text3 As String = Replace(CStr(e.Form.Controls("条件三").text), "'", "''")
     Dim text4 As String = Replace(CStr(e.Form.Controls("条件四").text), "'", "''")
     Dim text5 As String = Replace(CStr(e.Form.Controls("条件五").text), "'", "''")
     Dim text6 As String = Replace(CStr(e.Form.Controls("条件六").text), "'", "''")
     Dim columns() As String = {"员工编号", "员工姓名", "公司邮箱",
                               "省份", "城市", "劳动合同类型",
                               "人员类别", "职员身份", "性别"}
     ' These six strings start as Nothing. In VB, Nothing = "" is True, so the first column takes
     ' the branch without "or".
     Dim string1,string2,string3,string4,string5,string6 As String
    
    ' 遍历数组添加模糊匹配条件
    For Each col As String In columns
        ' 处理string1
        If string1 = ""
            ' Conditions one to three match the text as a substring of any of the nine columns. An
            ' empty box gives like '%%' for each column.
            string1 = string1 & col & " like '%" & text & "%' "
            
        Else
            string1 = string1 & " or " & col & " Like '%" & text & "%' "
        End If
        ' 处理string2
        If string2 = ""
            string2 = string2 & col & " like '%" & text2 & "%' "
            
        Else
            string2 = string2 & " or " & col & " Like '%" & text2 & "%' "
        End If
        ' 处理string3
        If string3 = ""
            string3 = string3 & col & " like '%" & text3 & "%' "
            
        Else
            string3 = string3 & " or " & col & " Like '%" & text3 & "%' "
        End If
        '用于处理其他的条件text不为空赋值
        If string4 = "" Then
            ' Conditions four to six need an exact match with any one of the nine columns.
            string4 = string4 & col & " = '" & text4 & "' "
        Else
            string4 = string4 & " or " & col & " = '" & text4 & "' "
        End If
        If string5 = "" Then
            string5 = string5 & col & " = '" & text5 & "' "
        Else
            string5 = string5 & " or " & col & " = '" & text5 & "' "
        End If
        If string6 = "" Then
            string6 = string6 & col & " = '" & text6 & "' "
        Else
            string6 = string6 & " or " & col & " = '" & text6 & "' "
        End If
    Next

    ' 给每个条件字符串加括号
    string1 = "(" & string1 & ")"
    string2 = "(" & string2 & ")"
    string3 = "(" & string3 & ")"
    string4 = "(" & string4 & ")"
    string5 = "(" & string5 & ")"
    string6 = "(" & string6 & ")"
    
    ' 拼接最终的查询字符串
   
        Dim filter="(是否选中 is null or 是否选中 <> 1 ) and " & string1 & " and " & string2 & " and " & string3
        If text4<>"" Then
            filter=filter & " and " & string4
        End If
        If text5<>"" Then
            filter=filter & " and " & string5
        End If
        If text6<>"" Then
            filter=filter & " and " & string6
        End If
    ' The filter is applied to _Table2, and the full expression is shown in 条件汇总 so it can be
    ' checked.
    tables(e.Form.Name & "_Table2").Filter=filter
    e.Form.Controls("条件汇总").text=filter
    
End Sub

Public Sub AwadtCmWgmWMLYRZF(ByVal e As Foxtable.FormEventArgs)
     ' Copies 证件号码 from the form 未入职人员档案_编辑, which must already be open.
     e.Form.Controls("证件号码").text=Forms("未入职人员档案_编辑").Controls("证件号码").text
End Sub

Public Sub A5yLjCKGEyGqMA0gT(ByVal e As Foxtable.FormEventArgs)
     Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("超限额",color.DarkOrange,color .Black)
     ' AddMonths(-1) gives the previous month; in January this yields December of the prior year.
     e.Form.Controls("y").Value=Date.Now.AddMonths(-1).Year	
     e.Form.Controls("m").Value=Date.Now.AddMonths(-1).Month	
     Functions.Execute("表头中文化函数",e.Form.Name & "_Table1")
    ' The click comes last so that the fetch uses the year and month set above.
    e.Form.Controls("获取数据").PerformClick()
End Sub

''' <summary>
''' The same export as the one above, but the sheet is named Sheet1.
''' </summary>
Public Sub AbSNgFgfnLH4dT4nL(ByVal e As Foxtable.ControlEventArgs)
Dim dlg As New SaveFileDialog
dlg.Filter="Excel文件|*.xls"
If dlg.ShowDialog() = DialogResult.OK Then
    '定义保存选项
    Dim flags As New SaveExcelFlags
    flags.RowNumber = True
    flags.CellStyle = True     
    flags.VisibleOnly = True  
    '保存
    Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", flags)   
    Dim p As New Foxtable.Process
    p.File = dlg.FileName
    p.Start()
End If

End Sub

Public Sub AOae8rL5aXIRZZsQT(ByVal e As Foxtable.ControlEventArgs)
    ' Saves every pending change in 销售模块_院外活动 before the form closes.
    Tables("销售模块_院外活动").Save()
    e.Form.Close()
End Sub

Public Sub AV17nhVSssJCjhfne(ByVal e As Foxtable.FormEventArgs)
    Dim table = Tables(e.Form.Name & "_table1")
    Functions.Execute("表头中文化函数", e.Form.Name & "_table1")
    ' The check keeps 导入结果 from being added twice when the form opens again.
    If Not table.Cols.Contains("导入结果") Then
        table.DataTable.DataCols.Add("导入结果", GetType(String), 100)
    End If
    For Each col As Col In table.Cols
        ' Date columns are set to show the time as well as the date.
        If col.IsDate() Then
            col.DataCol.SetDateTimeFormat(Foxtable.DateTimeFormatEnum.DateTime)
        End If
    Next
End Sub

Public Sub A3IjJo93EQVTy8O5O(ByVal e As Foxtable.FormEventArgs)
     DataTables(e.Form.Name & "_Table1").AddUserStyle("红",color.Red,color.Black)
     ' The style 红 is also made bold, on top of its colours.
     DataTables(e.Form.Name & "_Table1").Styles("红").FontBold=true
End Sub

Public Sub AodXWguwJmVP5Kuky(ByVal e As Foxtable.ControlEventArgs)
     e.Form.Close()
End Sub

Public Sub AuaErDbe81n5D9xd3(ByVal e As Foxtable.ControlEventArgs)
     Dim table = Tables(e.Form.Name & "_Table1")

    ' 设置筛选条件
    table.Filter = "是否已导入 = '否'"
End Sub

Public Sub ASWYNn7qWX0ci870O(ByVal e As Foxtable.ControlEventArgs)

     Forms("系统_运维管理_动态数据权限管理").Show (Integer.MaxValue, Integer.MaxValue)
End Sub

Public Sub AoAwGxaGIEm3uRLlz(ByVal e As Foxtable.FormEventArgs)
     Dim table = Tables(e.Form.Name & "_Table1")
     table.DataTable.AddUserStyle("已完成",color.Lime , color.Black)
End Sub

Public Sub AdHOO5IqqrcChc0fF(ByVal e As Foxtable.ControlEventArgs)
    '增加了销售帐号需要不同职位看不同内容
    If e.Form.Controls("TreeView1").SelectedNode.name.contains("01100103") Then
        Tables(e.Form.Name & "_Table1").Cols("销售职位").visible=true
    Else
        Tables(e.Form.Name & "_Table1").Cols("销售职位").visible=False
    End If
    ' Loads the active employees of the department whose code is the selected node's name.
    Tables(e.Form.Name & "_Table1").DataTable.LoadFilter="雇佣状态 = '在职' and 部门代码 = '"& e.Form.Controls("TreeView1").SelectedNode.name & "'" 
    Tables(e.Form.Name & "_Table1").DataTable.Load()
End Sub

Public Sub Ao7kbLEGSxuzWCtdd(ByVal e As Foxtable.ControlEventArgs)
     ' Unlocks the seven fields for editing, then disables this button and enables button2.
     e.Form.Controls("typeName").ReadOnly=Foxtable.BooleanEnum.False
     e.Form.Controls("remarks").ReadOnly=Foxtable.BooleanEnum.False
     e.Form.Controls("alias").ReadOnly=Foxtable.BooleanEnum.False
     e.Form.Controls("physicalType").ReadOnly=Foxtable.BooleanEnum.False
     e.Form.Controls("specialType").ReadOnly=Foxtable.BooleanEnum.False
     e.Form.Controls("temperatureType").ReadOnly=Foxtable.BooleanEnum.False
     e.Form.Controls("CAS").ReadOnly=Foxtable.BooleanEnum.False
     e.Sender.Enabled=false
     e.Form.Controls("button2").enabled=true
End Sub

Public Sub AaVWRz7gjflmyI3my(ByVal e As Foxtable.ControlEventArgs)
    Dim sqlTemplate As String, sql As String
    
     Dim text As String = e.Sender.text
     ' The button's text names the data source; its connection function runs before Fill uses that
     ' source.
     Functions.Execute("连接用友数据源全部",text)
    sqlTemplate = e.Form.Controls("sql").text
    ' The *条件* placeholder in the SQL template is replaced so that only rows with no rdrecords01
    ' match are fetched.
    sql = sqlTemplate.Replace("*条件*", "rdrecords01.autoId is null")
    Tables(e.Form.Name & "_Table1").Fill(sql, text,true)
    Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "rdrecords01.autoId is null"
    Tables(e.Form.Name & "_Table1").DataTable.Load()
     
End Sub

Public Sub AlzwyPAwa9QNyxPLY(ByVal e As Foxtable.ControlEventArgs)
     Dim tree As WinForm.TreeView = e.Form.Controls("TreeView1")
    ' 将焦点设置到树形控件
    tree.Select()
    ' 开始编辑选中的节点
    tree.BeginEdit()
End Sub

Public Sub A17smjQD0wuiB6NQ2(ByVal e As Foxtable.ControlEventArgs)
     ' Packs the school id and the mode 新增 into one string, separated by |, for the memo editing
     ' form.
     Vars("窗口传递参数文本") = e.Form.Controls("学校id").value & "|新增"
    Forms("学校档案_联系备忘录编辑").Show(Integer.MaxValue, Integer.MaxValue)
End Sub

Public Sub Afoj1cIXo39JOhOWb(ByVal e As Foxtable.FormEventArgs)
     If Vars("窗口传递参数数字") = 0 Then  '代表是窗体打开的，有数值，就是表内部打开的，为空
        MsgBox("参数错误")
        e.Form.Close()
    Else
        ' The record text comes from the 查询记录 function, using the number passed in Vars.
        e.Form.Controls("记录").text = Functions.Execute("查询记录", Vars("窗口传递参数数字"))
    End If
End Sub

Public Sub ANLtlmNezcAbKG24P(ByVal e As Foxtable.FormEventArgs)
     Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
    e.Form.Controls("st").Value = Now
    e.Form.Controls("et").Value = Now
    ' Data is fetched before the 未导入 filter is applied, so the filter works on fresh rows.
    e.Form.Controls("获取数据").PerformClick()
    e.Form.Controls("筛选未导入数据").PerformClick()

    Tables(e.Form.Name & "_Table1").DefaultRowHeight = 24
    Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("未导入", Color.LightGray, Color.Black)
    Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("已导入", Color.Lime, Color.Black)
End Sub

Public Sub AgZJragJ7sZ7kwbVP(ByVal e As Foxtable.ControlEventArgs)
     e.Form.Close()
End Sub

End Module
