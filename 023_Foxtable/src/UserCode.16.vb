' Event handlers for forms in a sales and staff management module, wired up by their generated
' names. Most handlers build a filter string from form controls and apply it to the form's "<form
' name>_Table1" table. Some open other forms or execute named functions. One pair of handlers
' passes a selection between forms through shared Foxtable.Vars entries: the caller stores the
' target form, source field and receiving control names before showing a picker, and the TreeView
' handler reads them back, writes the value and then clears them. Option Compare Text makes string
' comparisons here case-insensitive.
Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms


Partial Public Module UserCode
    
    Sub A8uocjc81eiZXfkTw(ByVal e As Foxtable.ControlEventArgs)
    
    ' The manager text is expected as "name/id", because both parts are split out of it further
    ' down.
    Dim managerStaff As String = e.Form.Controls("managerName").text
    If managerStaff="" then 
    MsgBox("请选择要变更的人员")
    exit sub
     End if
    
      If e.Form.Controls("id").value=0 then 
    MsgBox("请先选择节点")
    exit sub
     End if
    Dim managerStaffId,ManagerStaffName,name  As String
    Dim treeView1 As Foxtable.WinForm.TreeView = e.Form.Controls("treeView1")
    Dim currentNode As Foxtable.WinForm.TreeNode = treeView1.SelectedNode
    ' Only top-level nodes (level 0) ask for confirmation; changes to deeper nodes go ahead
    ' without a prompt.
    If  currentNode.Level = 0 Then
        Dim result As DialogResult = MessageBox.Show("是否确认变更?", "确认", MessageBoxButtons.OKCancel)
        If result <> DialogResult.OK  Then 
        Exit Sub
        End If
    End If
        
      Dim  id As Integer = e.Form.Controls("id").value
      ' Index 1 of the split is the staff id, so "Li/17" gives "17" here and "Li" below; text
      ' without a "/" throws at this point.
      managerStaffId=managerStaff.Split("/"c)(1)
       ManagerStaffName=managerStaff.Split("/"c)(0)

        Dim requestBody As New JObject
        requestBody("id") = CStr(id)
        requestBody("managerStaffId") = managerStaffId
        

        ' The request goes out as JSON text and the reply is parsed as JSON, with "code" 200
        ' meaning success and "errmsg" holding the failure text.
        Dim responseText=Foxtable.Functions.Execute("畅皓进销存设置省市管理人员",{requestBody.ToString})
        
         dim responseJson =JObject.Parse(responseText)

      If CInt(responseJson("code")) = 200 Then
        
        ' 2.刷新节点显示
           currentNode.Text =  currentNode.DataRow.item("areaName") & "(" &  ManagerStaffName & ")"
        ' On success the selected node shows "areaName(managerName)". Its direct children, whose
        ' parentId equals the node id, are reset to their bare areaName.
        e.Form.Controls("currentManagerName").text =  ManagerStaffName
        
        name = requestBody("trName")
        
          ' 3. 更新子节点显示
        For Each node In treeView1.AllNodes
           If  node.DataRow.item("parentId")=id Then
             node.Text = node.DataRow.item("areaName") 
           End If
        Next
        
      Else
         MsgBox(responseJson("errmsg"))
         Exit Sub
      End If
        
    End Sub
    
    Sub AciviX7l9zyHIiATF(ByVal e As Foxtable.TreeViewEventArgs)
    ' These Vars were filled by the form that opened this picker. The number of "|"-separated
    ' source fields decides how many receiving controls get written.
    Dim  sourceItem As String= Foxtable.Vars("通用模块_传递数据来源字段")
    Dim itemTableName As String
    
    
    itemTableName=Foxtable.Vars("通用模块_传递控件接收字段")
   
    Dim sourceItemArr() As String=sourceItem.Split("|"c)
    Dim itemTableNameArr()  As String = itemTableName.Split("|"c)
    
    For i As Integer = 0 To sourceItemArr.Length - 1 step 1 
        ' Every listed receiving control gets the same value, the selected node's Name. The
        ' receiver list needs at least as many entries as the source list.
        Foxtable.Forms(Foxtable.Vars("通用模块_传递窗口名称")).Controls(itemTableNameArr(i)).text=e.Form.Controls("TreeView1").Selectednode.name
    Next
       
    ' The shared Vars are cleared before closing, so a later picker session starts without stale
    ' targets.
    Foxtable.Vars("通用模块_传递窗口名称")=""
    Foxtable.Vars("通用模块_传递数据来源字段")=""
     Foxtable.Vars("通用模块_传递控件接收字段")=""
    e.Form.Close()
End Sub
    
    
    Sub AnSPTqMUw8dE3xjGe(ByVal e As Foxtable.ControlEventArgs)
      Foxtable.Forms("市场安排总览").Show(Integer.MaxValue,Integer.MaxValue)
    End Sub
    
    Sub AzdbzkbhnUr684FgR(ByVal e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled so typed text stays inside the literal. The filter matches
        ' rows whose staff number or staff name contains the text.
        Foxtable.Tables(e.Form.Name & "_Table1").Filter="  员工编号  Like '%" & Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''") & "%'  or 员工姓名  Like '%" &     Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''") &  "%'     "
        
    End Sub
    
    Sub AFHpeiGqDny17AeD9(ByVal e As Foxtable.ControlEventArgs)
       Foxtable.Functions.Execute("打开窗口通用方法",{"销售模块_库存管理_上传初始库存",1})
        
    End Sub
    
    Sub AyAdygKUyX7YZVl9X(ByVal e As Foxtable.ControlEventArgs)
        
        '设置过滤方式
    Dim openFileDialog1 = New OpenFileDialog
            
    openFileDialog1.Filter = "EXCEL文件|*.xls|EXCEL文件|*.xlsx"

            
    ' Everything below runs only after a file is picked; cancelling just shows a message.
    If openFileDialog1.ShowDialog() = DialogResult.OK Then
    
    ' 打开工作簿和第一个工作表
        Dim Book1 As New Foxtable.XLS.Book(openFileDialog1.FileName)
        
        Dim Sheetx As Foxtable.XLS.Sheet = Book1.Sheets(0)
        Foxtable.Tables(e.Form.Name & "_Table1").StopRedraw()  ' 停止绘制以提高性能
        Try
        
    ' The column order must match the sheet: sheet column j fills table column implantsExcel(j),
    ' so columns 0 to 5 map to date through quantity.
    Dim implantsExcel As String()={
            "日期",
            "一级",
            "二级",
            "三级",
             "规格",
            "数量"
             }
            
     Foxtable.Forms("进度条").Show(Integer.MaxValue,Integer.MaxValue)
            Dim ProgressBar1 As Foxtable.WinForm.ProgressBar = Foxtable.Forms("进度条").Controls("ProgressBar1")
            ProgressBar1.Maximum = Sheetx.Rows.Count
            ProgressBar1.Minimum = 1
            ProgressBar1.Value = 1
            
        ' Row 0 is treated as the header and skipped. Rows whose column 1 (the first-level
        ' category) is empty are not imported, though the progress bar still advances for them.
        For i As Integer = 1 To Sheetx.Rows.Count - 1
            If Sheetx(i, 1).Value <> "" Then
                ' 创建新行
                Dim newRow As Foxtable.Row = Foxtable.Tables(e.Form.Name & "_Table1").AddNew
                ' 填充数据到表格
                For j = 0 To implantsExcel.Length - 1
                    newRow.Item(implantsExcel(j))= Trim( Sheetx(i,j).Value)
                Next
                ' 保存新行
                newRow.Save()
            End If
             ' 更新进度条
             ProgressBar1.Value += 1
             ' DoEvents lets the progress form repaint during the loop.
             Application.DoEvents()
             
        Next
        
        Finally
        ' The Finally block restores table redraw and closes the progress form even if a row
        ' fails. The success message after it is skipped when an exception escapes.
        Foxtable.Tables(e.Form.Name & "_Table1").ResumeRedraw()
        Foxtable.Forms("进度条").Close()
        End Try
        MessageBox.Show("文件已导入")
        
        Else 

        MessageBox.Show("已取消")
    End If
        
    End Sub
    
    Sub AcavYgUKznIuJxV0Z(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Functions.Execute("打开窗口通用方法",{"物料管理_出库选择库存物料",1})
    End Sub
    
    Sub An8QHM9ex1KcxS2nI(ByVal e As Foxtable.ControlEventArgs)
           '全列搜索
    Dim s As String = Replace(CStr(e.Sender.Text), "'", "''")
    
    Dim result = "" 
    Dim searchCols = {"hName","staffName","staffId"}
    
    
    for  each c in  searchCols 
        ' For s = "ab", this produces " or hName like '%ab%' or staffName like '%ab%' or staffId
        ' like '%ab%'".
        result = result &" or " & c & " like '%" & s & "%'" 
    next
    
    ' Trimming spaces, then 'o', then 'r' strips the leading " or ". The string always ends with
    ' "'", so the tail is untouched.
    result = result.Trim.Trim("o"c).Trim("r"c)
      '取得Table并赋值 这里在VB.Net需要用下面的代码
  
    Foxtable.Tables(e.Form.Name & "_Table1").Filter=result
    End Sub
    
    Sub A5yZ716R3gfStkmf6(ByVal e As Foxtable.ControlEventArgs)
       ' These Vars configure the staff picker: its columns, header widths and a filter for active
       ' sales staff. The three general-module Vars are the ones the TreeView handler reads back,
       ' so the chosen value lands in this form's "staffId" control.
       Foxtable.Vars("窗口传递人员字段")="员工编号,员工姓名"
        Foxtable.Vars("窗口传递人员字段表头")="员工编号|100|员工姓名|100"
        
        
        Foxtable.Vars("窗口传递人员字段条件")="雇佣状态='在职' and 职员身份='销售' "
        
        Foxtable.Vars("通用模块_传递窗口名称")=e.Form.Name
        Foxtable.Vars("通用模块_传递数据来源字段")="员工编号"
        Foxtable.Vars("通用模块_传递控件接收字段")="staffId"
        Foxtable.Forms("通用模块_人员信息_全自定义查询").Show(Integer.MaxValue,Integer.MaxValue)
        
    End Sub
    
   Sub AuZJTV31uv7lfa5tF(ByVal e As Foxtable.ControlEventArgs)
       ' At least one of the manager name and location is required. When both are filled, the
       ' manager name wins and the location is ignored.
       If   e.Form.Controls("分组管理人姓名").text=""  And  e.Form.Controls("工作地点").text=""  Then 
            MessageBox.Show("没有设置任何条件,无法执行筛选")
            Exit Sub
        Else
            Dim result As String 
                
     If e.Form.Controls("分组管理人姓名").text="" Then
    
    result = " 职员身份='销售' and 工作地点 like '%"&    Replace(CStr(e.Form.Controls("工作地点").text), "'", "''") & "%' "
    Else
    result = " 职员身份='销售' and 架构 like '%"&    Replace(CStr(e.Form.Controls("分组管理人姓名").text), "'", "''") & "%' "
    End if
    
    ' "全部" adds no employment-status clause. The other two options append one; the preceding text
    ' ends in a space, so "and" joins correctly.
    If e.Form.Controls("全部").checked=true Then
       
       result=result
       
    Elseif  e.Form.Controls("在职").checked=True Then
        result =result &"and 雇佣状态='在职'"

    Elseif  e.Form.Controls("离职").checked=True Then
        result =result &"and 雇佣状态='离职'"
    End if
    
                        ' The order and filter are set before Load(), so the table is reloaded
                        ' from the data source with them instead of being filtered locally.
                        Foxtable.Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = " 员工编号 desc "
             Foxtable.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter=result
             Foxtable.Tables(e.Form.Name & "_Table1").DataTable.Load()
             
        End if
        
    End Sub 
    
    Sub AhDlO4X5rrCk769qM(ByVal e As Foxtable.ControlEventArgs)
        ' The opening form is shown only when the executed function returns True for this
        ' permission tag.
        If Foxtable.Functions.Execute("ZMQX",{"【销售协调_人员_办事处_编辑】"}) Then
        Foxtable.Forms("办事处_新增办事处").Show(Integer.MaxValue,Integer.MaxValue)
        Else
        MessageBox.Show("您好,您没有增加办事处的权限,请联系管理员!")
        End If
    End Sub
    
    Sub AlAMSN4VVkbXGMM70(ByVal e As Foxtable.ControlEventArgs)
    
          With Foxtable.Tables(e.Form.Name & "_Table1")
              ' The table is reloaded to keep only rows whose enabled field is 1.
              .DataTable.LoadFilter="enabled = 1"
              .DataTable.Load()
        End With
    End Sub
    
    Sub AohFKksMBdPs3UYrB(ByVal e As Foxtable.ControlEventArgs)
         e.Form.Close()
    End Sub
    
    Sub ACqXC5mDWIMzwkCv6(ByVal e As Foxtable.ControlEventArgs)
    End Sub
    
    '当省份选择为"请选择省"时,清空匹配的那一行的省市区镇字段
Sub ATBQOKhq2AG9D6EVv(ByVal e As Foxtable.ControlEventArgs)
    e.Form.Controls("matchName").text = ""
    ' matchId is set to Nothing, so it has no value rather than zero.
    e.Form.Controls("matchId").value = Nothing
   '同理取消表格的行政区域赋值
   e.Form.Controls("province").text = ""
End Sub
    
    Sub AjYxoEx8hmbAjxNH2(ByVal e As Foxtable.ControlEventArgs)
        ' Hand-over records ("新老交接") keep whatever ratio they already have.
        If e.Form.Controls("method").Value = "新老交接" Then
        Exit Sub
        End If
        
    '保证我计算需要标准天数,也就是我提成比例和标准天数才能计算
     Dim standardDay As Integer = e.Form.Controls("standardDay").Value
         ' 检查我的文本框值是否有效
     If standardDay > 0 AndAlso e.Sender.Text <> "" AndAlso e.Sender.Text >= 0 Then 
     e.Form.Controls("commissionRatio").Value = Math.Round(e.Sender.Text / standardDay, 2)
     End If
    End Sub
    
     Sub ADh8hx4MOrHoSIhUL(ByVal e As Foxtable.FormEventArgs)
        Foxtable.Functions.Execute("表头中文化函数", {e.Form.Name & "_Table1"})
        ' The first seven columns stay frozen when scrolling.
        Foxtable.Tables(e.Form.Name & "_Table1").Cols.Frozen = 7
               Foxtable.Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("不结算", System.Drawing.Color.Gray, System.Drawing.Color.Black)
                Foxtable.Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("我武线下", System.Drawing.Color.Orange, System.Drawing.Color.Black)
               Foxtable.Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("连山线下", System.Drawing.Color.Yellow, System.Drawing.Color.Black)
       
        ' The refresh button is clicked only after the header and styles are set up, so data loads
        ' into a prepared table.
        e.Form.Controls("刷新").PerformClick()
    End Sub
    
    Sub Amf4HQMID9KDQ9NAy(ByVal e As Foxtable.ControlEventArgs)
         ' The table is loaded only once; later clicks reuse the loaded copy.
         If Not Foxtable.DataTables.Contains("商务模块_终端流向") Then
            Foxtable.DataTables.Load("商务模块_终端流向")
        End If
         Foxtable.Forms("商务模块_流向管理_终端流向").Show(Integer.MaxValue,Integer.MaxValue)
    End Sub
    
    Sub AjUG5rFYLwlG1WgWf(ByVal e As Foxtable.ControlEventArgs)
         e.Form.Close()
    End Sub
    
    Sub ALi5OkwiakQQ5BxCj(ByVal e As Foxtable.ControlEventArgs)
        
       Dim year As Integer = Microsoft.VisualBasic.Now.Year
       Dim ss As String = ""  ' 声明一个空字符串，用于拼接年份
       
       ' 循环添加年份
    For i As Integer = Microsoft.VisualBasic.Now.Year To 2023 Step -1
        ss &= "|" & i  ' 将每个年份添加到字符串末尾
    Next
    
    e.Sender.ComboList = ss
    End Sub
    
End Module
