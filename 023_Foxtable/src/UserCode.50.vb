' Event handlers for Foxtable forms: button clicks, value changes, form load and form close. Most
' handlers find their grid through the form's own name plus "_Table1" or "_Table2", so each form
' needs tables named that way. Handlers pass data to the forms they open by setting shared Vars
' entries first and then calling Show. Option Compare Text makes the Select Case matches and the =
' and <> string tests here ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

  ''' <summary>
  ''' Assigns the current person of V招聘模块_招聘人才库 to a department and hospital. It checks the database
  ''' over connection "hrnew", adds a line to the lbHK list box, then inserts the row with the same
  ''' SQLCommand.
  ''' </summary>
  Public Sub AKQfBIHHX4cHS9YUV(ByVal e As Foxtable.ControlEventArgs)
    '更新分配表
    '取窗体上医院控件的值
    Dim HospitalValue As String = Foxtable.Forms("AssignMarketing").Controls("txtHospital").value
    '取窗体上科室控件的值
    Dim KValue As String = Foxtable.Forms("AssignMarketing").Controls("comboK").value

    '获取医院ID
    Dim HospitalID As String
    '获取科室ID
    Dim DepartmentID As String
    ' OrElse stops at the first true test, so Contains is never called on a Nothing value.
    If HospitalValue Is Nothing OrElse KValue Is Nothing OrElse Not HospitalValue.Contains(".") OrElse Not KValue.Contains(".") Then
      Exit Sub
      '如果医院或者科室为空就退出程序
    Else
      ' Both values are expected as "ID.Name", e.g. "12.Name" gives ID "12" and name "Name". A
      ' value without a dot, an empty one too, ends the handler above.
      HospitalID = HospitalValue.Split(".")(0)
      '医院ID
      Dim HospitalName As String = HospitalValue.Split(".")(1)
      '医院名称
      DepartmentID = KValue.Split(".")(0)
      '科室ID
      Dim DepartmentName As String = KValue.Split(".")(1)
      '科室名称

      Dim recordId As Integer = Tables("V招聘模块_招聘人才库").Current("_Identify")
      ' The current row's _Identify, 工号 and 姓名 become the ID, 工号 and 姓名 columns of the inserted
      ' row.
      Dim EmployeeNumber As Integer = Tables("V招聘模块_招聘人才库").Current("工号")
      Dim EmployeeName As String = Tables("V招聘模块_招聘人才库").Current("姓名")

      ' Both IDs go into the SQL without quotes, so they must be numeric. "12.X" passes, while
      ' "A1.X" ends the handler before any query runs.
      If Not IsNumeric(DepartmentID) Or Not IsNumeric(HospitalID) Then
        Exit Sub
      End If

      '先创建数据库连接
      Dim cmd As New SQLCommand
      cmd.ConnectionName = "hrnew"
      '先 检查待插入数据是否重复
      cmd.CommandText = "select ID from 基础档案_销售人员分配市场表 where 科室编号 = " & DepartmentID & " and (ID = " & recordId & " Or 工号 = " & EmployeeNumber & ")"
      Dim Bdst As Foxtable.DataTable
      ' A row counts as a duplicate when it has the same 科室编号 and either the same ID or the same
      ' 工号. For example, if department 12 already holds 工号 1001, nothing is added to the list or
      ' the table.
      Bdst = cmd.ExecuteReader(False)
      If Bdst.DataRows.Count > 0 Then
        Exit Sub
      End If

      '向列表控件中添加记录
      Dim lb As Foxtable.WinForm.ListBox
      lb = Forms("AssignMarketing").Controls("lbHK")
      ' The list entry has the form department ID, dot, department name, bar, hospital name, for
      ' example "12.X|Y".
      lb.Items.Add(DepartmentID & "." & DepartmentName & "|" & HospitalName)

      ' Single quotes in the name are doubled so the name stays inside its SQL string literal. The
      ' three numeric values are inserted without quotes.
      cmd.CommandText = "insert into 基础档案_销售人员分配市场表 (ID,工号,姓名,科室编号,医院编号) values (" & recordId & "," & EmployeeNumber & ",'" & Replace(EmployeeName, "'", "''") & "'," & DepartmentID & "," & HospitalID & ")"
      cmd.ExecuteNonQuery()
    End If
  End Sub

  Public Sub Ak02fQSVBOLTE82W5(ByVal e As Foxtable.ControlEventArgs)
    Forms("医易网_代表助理对照表").Show(Int32.MaxValue, Int32.MaxValue)
  End Sub

  Public Sub ARL5XgAv5RQ8raIwC(ByVal e As Foxtable.ControlEventArgs)
    ' The field list, the header spec (column name and number, alternating), the filter and the
    ' caller's form name are all placed in Vars before the query form opens.
    Vars("窗口传递人员字段") = "员工姓名,员工编号,部门分组,职员身份"
    Vars("窗口传递人员字段表头") = "员工姓名|100|员工编号|80|部门分组|100|职员身份|100"
    Vars("窗口传递人员字段条件") = "(moneyBeClear = 0  )  "
    Vars("通用模块_传递窗口名称") = e.Form.Name
    Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
    ' The receiving control names line up by position with the source fields on the line above:
    ' 员工编号 goes to keepStaffId and 员工姓名 to keepStaffName.
    Vars("通用模块_传递控件接收字段") = "keepStaffId|keepStaffName"
    Forms("通用模块_人员信息_全自定义查询").Show(Int32.MaxValue, Int32.MaxValue)
  End Sub

  Public Sub AVNQZbVfCVQp5w5Ku(ByVal e As Foxtable.ControlEventArgs)
    ' With no current row there is nothing to delete, so the handler returns.
    If Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
    Tables(e.Form.Name & "_Table1").Current.Delete()
  End Sub

  Public Sub AmvbEGU7e8UB5cDAk(ByVal e As Foxtable.FormEventArgs)
    '窗体关闭时
    Vars("刷新组织架构") = 0
  End Sub

  Public Sub ASDPtuDClF3Kkd4Fb(ByVal e As Foxtable.ControlEventArgs)
    Foxtable.Forms("G劳资模块_销售离职流程表_生成待离职成员").Show(Int32.MaxValue, Int32.MaxValue)
  End Sub

  Public Sub A2YGeSlP9fa8FHDo2(ByVal e As Foxtable.ControlEventArgs)
    ' Reject throws away unsaved edits to the current row before the form closes.
    Tables("商务模块_客户管理_Table1").Current.Reject()
    e.Form.Close()
  End Sub

  Public Sub ACIAUpzD4qWm9CFBy(ByVal e As Foxtable.ControlEventArgs)
    Dim Value As String = e.Sender.text
    ' Each named card type fills in its bank name and locks the 银行类型 control. 消费卡 clears the
    ' control and unlocks it for typing. Any other value leaves the control as it is.
    Select Case Value
      Case "工行卡"
        e.Form.Controls("银行类型").text = "中国工商银行"
        e.Form.Controls("银行类型").enabled = False
      Case "建行卡"
        e.Form.Controls("银行类型").text = "中国建设银行"
        e.Form.Controls("银行类型").enabled = False
      Case "交行卡"
        e.Form.Controls("银行类型").text = "中国交通银行"
        e.Form.Controls("银行类型").enabled = False
      Case "招行卡"
        e.Form.Controls("银行类型").text = "中国招商银行"
        e.Form.Controls("银行类型").enabled = False
      Case "中信卡"
        e.Form.Controls("银行类型").text = "中信银行"
        e.Form.Controls("银行类型").enabled = False
      Case "消费卡"
        e.Form.Controls("银行类型").text = Nothing
        e.Form.Controls("银行类型").enabled = True
    End Select
  End Sub

  Public Sub AsJfOqzavj4Gx8qnS(ByVal e As Foxtable.ControlEventArgs)
    e.Form.Controls("TextBox1").text = ""
  End Sub

  Public Sub Au2QGzE8DTPLHQZF5(ByVal e As Foxtable.FormEventArgs)
    '窗体载入时
    e.Form.Controls("status").Text = Vars("窗口传递参数文本")
  End Sub

  ''' <summary>
  ''' Removes one permission. Its token is stripped from every 权限集 in Table2, the Table2 changes are
  ''' saved, and then the selected Table1 row is deleted and saved.
  ''' </summary>
  Public Sub A6vo1TprCmUpHqT6h(ByVal e As Foxtable.ControlEventArgs)
    '删除权限
    Dim Group As String
    Dim ClassValue As String
    Dim windows As String
    Dim Permission As String
    Dim oldstr As String
    If Not Tables(e.Form.Name & "_Table1").Current Is Nothing Then
      Group = Tables(e.Form.Name & "_Table1").Current("分组")
      ClassValue = Tables(e.Form.Name & "_Table1").Current("模块")
      windows = Tables(e.Form.Name & "_Table1").Current("窗口")
      Permission = Tables(e.Form.Name & "_Table1").Current("权限")

      If Group <> "" And ClassValue <> "" And windows <> "" And Permission <> "" Then
        ' This builds the token as it appears in 权限集, e.g. "【A_B_C_D】". If any of the four parts
        ' is empty, oldstr stays unset and no 权限集 is changed.
        oldstr = "【" & Group & "_" & ClassValue & "_" & windows & "_" & Permission & "】"
      End If

      For Each r As Foxtable.Row In Tables(e.Form.Name & "_Table2").Rows

        ' Replace removes every copy of the token inside one 权限集 string.
        If oldstr <> "" Then r("权限集") = r("权限集").replace(oldstr, "")


      Next

      Tables(e.Form.Name & "_Table2").Save()
      Tables(e.Form.Name & "_Table1").Current.Delete()
      Tables(e.Form.Name & "_Table1").Save()

      ' Table2 is reloaded so that it holds only rows whose _Identify is null.
      Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "_Identify is null"
      Tables(e.Form.Name & "_Table2").DataTable.Load(True, Nothing)
      MessageBox.Show("成功删除权限!")
    Else
      MessageBox.Show("没有选择的数据!")
      Exit Sub
    End If
  End Sub

  Public Sub ArPrg8glISEtc8iU5(ByVal e As Foxtable.ControlEventArgs)
    ' The current row is moved to one place above its present position and saved at once.
    Tables(e.Form.Name & "_Table1").Current.Move(Tables(e.Form.Name & "_Table1").Position - 1)
    Tables(e.Form.Name & "_Table1").Current.Save()
  End Sub

  Public Sub ARRQ0qXQCzBVuOJTh(ByVal e As Foxtable.ControlEventArgs)
    ' "1=1 " lets the search clause be added with "and". With an empty box, every row is loaded.
    ' Typing 张 adds realname like '%张%' or hospital like '%张%'.
    Dim loadFilter As String = "1=1 "
    If e.Form.Controls("textBox1").Value <> "" Then
      loadFilter += "and (realname like '%" & Replace(e.Form.Controls("textBox1").Value, "'", "''") & "%' or hospital like '%" & Replace(e.Form.Controls("textBox1").Value, "'", "''") & "%' ) "
    End If

    Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = loadFilter
    Tables(e.Form.Name & "_Table1").DataTable.Load(True, Nothing)
  End Sub

  Public Sub AKdHt6FyCWE1otFTt(ByVal e As Foxtable.ControlEventArgs)
    ' The full table is reloaded before each page switch. The 近期待办 page then reloads it again with
    ' its own filter.
    DataTables("直销系统_办事处管理").LoadFilter = ""
    DataTables("直销系统_办事处管理").Load(True, Nothing)

    Dim navbar As Foxtable.WinForm.NavBar = e.Sender
    Select Case navbar.SelectedPage.ButtonText
      Case "办事处管理 按提醒时间"
        Tables("直销系统_办事处管理").Sort = "下次支付日期 DESC"
      Case "办事处管理 按合同结束时间"
        Tables("直销系统_办事处管理").Sort = "合同结束时间 DESC"
      Case "办事处管理 按负责内勤"
        Dim FZly As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        ' The tree groups rows by 负责内勤, and a "全部" node is added after the tree is built.
        FZly.ResumeRedraw()
        FZly.BuildTree("直销系统_办事处管理", "负责内勤", "", "")
        Dim RootNode As Foxtable.WinForm.TreeNode = FZly.Nodes.Add("全部", "全部")
      Case "办事处管理 按区域"
        Dim QYly As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView3")
        QYly.ResumeRedraw()
        ' "省区|地区" builds two levels: provinces, with their areas below them.
        QYly.BuildTree("直销系统_办事处管理", "省区|地区", "", "")
        Dim RootNode As Foxtable.WinForm.TreeNode = QYly.Nodes.Add("全部", "全部")
      Case "办事处管理 按状态"
      Case "办事处管理 近期待办"
        ' Keeps rows whose 状态 is 正常 and whose payment falls due within 7 days or whose contract
        ' ends within 15 days, past dates included. For example, 下次支付日期 = today+5 gives today-2 <=
        ' today, so the row is included. Today+10 gives today+3, so it is excluded unless its
        ' contract date matches.
        DataTables("直销系统_办事处管理").LoadFilter = "  状态='正常'  and  (DateAdd(""d"",-7,下次支付日期) <= '" & Date.Today & "'  Or DateAdd(""d"",-15,合同结束时间) <= '" & Date.Today & "'   ) "
        DataTables("直销系统_办事处管理").Load(True, Nothing)
      Case Else

    End Select
  End Sub

  Public Sub AguNmZ5skWpskotCA(ByVal e As Foxtable.ControlEventArgs)
    Functions.Execute("打开窗口通用方法", "采购管理_请购执行进度表_通知管理", 1)
  End Sub

  Public Sub AhQgI1qqGzKyZcVWv(ByVal e As Foxtable.ControlEventArgs)
    '窗体打印时,必须删全部，它会导出表格过滤条件筛选的数据
    Dim Table As Foxtable.Table
    Table = Tables(e.Form.Name & "_Table1")
    ' "1=1" matches every row, which clears any filter on the grid.
    Table.Filter = "1=1"
  End Sub

  Public Sub A7soXBFsGZnT7wkUV(ByVal e As Foxtable.ControlEventArgs)
    Dim dialog As New SaveFileDialog
    dialog.Filter = "Excel文件|*.xls"
    If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
      ' The whole Table1 grid is written to the chosen .xls file under the sheet name 点刺领料单.
      Tables(e.Form.Name & "_Table1").SaveExcel(dialog.FileName, "点刺领料单", Nothing)
    End If
  End Sub

  Public Sub A4TobAbKyHUd4BLsO(ByVal e As Foxtable.ControlEventArgs)
    Dim strvalue As String = e.Sender.text
    ' The filter matches a substring in either the name or the number. Quotes are doubled, and
    ' empty text gives '%%', which matches every row.
    Tables(e.Form.Name & "_Table1").Filter = "员工姓名 like '%" & Replace(strvalue, "'", "''") & "%' or 员工编号 like '%" & Replace(strvalue, "'", "''") & "%'"
  End Sub

  Public Sub A5cYCM9L25neSr7uy(ByVal e As Foxtable.ControlEventArgs)
    ' The largest id is passed together with the mode, for example 57 becomes "57|新增".
    Dim Value As Integer = Tables(e.Form.Name & "_Table1").Compute("Max(id)")
    Vars("窗口传递参数") = Value & "|新增"
    Forms("招标动态跟踪_编辑").Show(Int32.MaxValue, Int32.MaxValue)
  End Sub

  Public Sub ANDSx4dxhEfRkMgRL(ByVal e As Foxtable.ControlEventArgs)
    Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 状态  = '正常' "
    Tables(e.Form.Name & "_table1").DataTable.Load(True, Nothing)
  End Sub

  Public Sub AiX7UzrkfbDkVG0zz(ByVal e As Foxtable.ControlEventArgs)
  End Sub

  Public Sub AII47z6raAr3X4HWj(ByVal e As Foxtable.ControlEventArgs)
    ' Only when the old market is handed over (是) within the same province (省内调整) is the old
    ' province copied into 现省份.
    If e.Form.Controls("原市场是否交接").text = "是" AndAlso e.Form.Controls("调岗类型").text = "省内调整" Then
      e.Form.Controls("现省份").value = e.Form.Controls("原省份").value
    End If

  End Sub

  Public Sub AFYyZU8gr6cMARweX(ByVal e As Foxtable.FormEventArgs)
    ' After loading, rows are sorted by sortId, position and contractType. Adjacent equal cells in
    ' the position and contractType columns are then merged by column.
    Tables(e.Form.Name & "_table1").DataTable.Load(True, Nothing)
    With Tables(e.Form.Name & "_Table1")
      .MergeMode = Foxtable.MergeModeEnum.byColumn
      .MergeCols.Clear()
      .MergeCols.Add("position")
      .MergeCols.Add("contractType")
      .MergeSort = "sortId,position,contractType"
      .AllowMerge = True
    End With
  End Sub

  Public Sub AxAWz8x8qyXBt7Lta(ByVal e As Foxtable.ControlEventArgs)
    ' A random 12-character string is encrypted with the two password keys and saved straight to
    ' the current row.
    Tables(e.Form.Name & "_table1").Current("员工密码") = EncryptText(Rand.NextString(12), staffPasswordKey1, staffPasswordKey2)
    Tables(e.Form.Name & "_table1").Current.Save()
  End Sub

  Public Sub AI4VsE0vJ0LVwMfVj(ByVal e As Foxtable.FormEventArgs)
    e.Form.Controls("PlanInvOnStart").value = Now.Date
    e.Form.Controls("PlanInvOnEnd").value = Now.Date
  End Sub

  Public Sub Ae5NzDBzS8RIOUpLp(ByVal e As Foxtable.ControlEventArgs)
    ' The employee table is loaded only when it is not already present, so opening the selection
    ' form again does not reload it.
    If Not DataTables.Contains("基础档案_员工") Then
      DataTables.Load("基础档案_员工")
    End If
    Forms("基础档案_组织架构_负责人选择").Open(Int32.MaxValue, Int32.MaxValue)
  End Sub
End Module
