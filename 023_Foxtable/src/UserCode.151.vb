' Event handlers for window buttons and load events in recruiting, HR, sales, asset and
' field-staff windows. Most of them read controls on the form that raised the event and work on
' the table named after that form plus "_Table1" or "_Table2". Values for other windows and user
' functions go through the shared Vars collection, so they are set before the target window opens.
' Load and query handlers build LoadFilter or Filter strings from control text and double single
' quotes in most text values. Option Compare Text makes string = and <> in this module
' case-insensitive.
Option Compare Text

Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Database

Partial Public Module UserCode

#Region "  严禁代码    禁止随意改动窗口和代码 "

#Region "招聘管理"

    ''' <summary>
    ''' For any type other than "新入职", the pre-hire wage and normal-pay date are hidden and also
    ''' cleared, so a hidden stale value is not kept; choosing "新入职" again shows them empty.
    ''' </summary>
    Sub Ax0Xq7v0yl71GcnVU(e As Foxtable.ControlEventArgs) '正式工薪资发放-控制信息不显示
        If e.Sender.text <> "新入职" Then
            e.Form.Controls("paymentBasicBefore").visible = False
            e.Form.Controls("dateNormalPayment").visible = False
            e.Form.Controls("label7").visible = False
            e.Form.Controls("label8").visible = False
            e.Form.Controls("dateNormalPayment").value = Nothing
            e.Form.Controls("paymentBasicBefore").value = Nothing
        Else
            e.Form.Controls("paymentBasicBefore").visible = True
            e.Form.Controls("dateNormalPayment").visible = True
            e.Form.Controls("label7").visible = True
            e.Form.Controls("label8").visible = True
        End If
    End Sub

    ''' <summary>
    ''' Overwrites any existing file at the chosen path with the template from the project's
    ''' Attachments folder, then opens the copy with its associated program.
    ''' </summary>
    Sub AUSsyAF7ZBB1thsQo(e As Foxtable.ControlEventArgs) '销售导入考核工资模板
        Dim MySaveDialog As New SaveFileDialog
        MySaveDialog.Filter = "Excel文件|*.xlsx"
        '显示保存文件对话框
        If (MySaveDialog.ShowDialog() = DialogResult.OK) Then
            ' 复制文件。   
            FileSys.CopyFile(ProjectPath + "Attachments\销售导入考核工资模板.xlsx", MySaveDialog.FileName, True)
            Dim myPrc As New Process
            myPrc.File = MySaveDialog.FileName
            myPrc.Start()
        End If
    End Sub

    Sub AD8ZYX0SLhsSuy5PO(e As Foxtable.ControlEventArgs) '押金管理-进入打开主表，批量导入生产日期（从上下关系的最后一个节点编号，到数据源-追溯管理-产品生产信息里抓取生产日期字段）

        ' Fills 生产日期 on each loaded row of the form's _Table2 from the value returned by the
        ' SQLGetValue function for that row's batch number.
        Dim  消耗表 As Foxtable.Table = Tables(e.Form.Name & "_Table2")
        Dim  BatchNo As String
        Dim  ProduceDateX As Date

        Dim Sql As String = "select ProductOn from E9_Track.dbo.TRC_WorkTask where BatchNo = '*BatchNo*'"
        '保存取过的值，避免重复计算
        Dim HashTable As New Dictionary(Of String, Date)
        For Each r As Row In 消耗表.Rows
            BatchNo = r("BatchNo")

            ' Batch numbers of five characters or fewer are skipped, and their 生产日期 is left
            ' unchanged.
            If BatchNo.Length <= 5 Then '临时增加
                Continue For
            End If

            ' The dictionary caches one date per distinct batch number, so ten rows sharing a
            ' batch cause one query and nine cache hits within a click.
            If HashTable.ContainsKey(BatchNo) Then
                r("生产日期") = HashTable(BatchNo)
            Else
                ProduceDateX = Functions.Execute("SQLGetValue", "嘉华数据源", Sql.Replace("*BatchNo*", BatchNo.Replace("'", "''")))
                r("生产日期") = ProduceDateX
                HashTable.Add(BatchNo, ProduceDateX)
            End If
        Next
    End Sub

    Sub AKiHhWYhuHrKjX1Y0(e As Foxtable.ControlEventArgs) '人资管理-进入人员主管家庭卡片

        Vars("窗口传递参数文本") = e.Form.Controls("员工编号").text
        ' The employee ID must be in Vars before the window opens, because the opened window reads
        ' it from there.
        Functions.Execute("打开窗口通用方法", "考勤管理_人员家庭卡片", 2)
    End Sub

    Sub A7nKILyXvMLubtKpW(e As Foxtable.ControlEventArgs) '固定资产-处置单列表-按钮

        Forms("固定资产管理_处置单列表").Show()
    End Sub

    Sub AfIolaPFYpqpmQJo2(e As Foxtable.ControlEventArgs) '新增-窗口锁定

        ' The window title always takes the sender's text, but controls change only for "新增",
        ' where the edit fields are unlocked and only save and submit stay usable.
        e.Form.Text = e.Sender.text
        If e.Sender.text = "新增" Then
            Dim ControlNames() As String = {"belongedCompany", "contractType", "wage1", "wage2", "wage1Month", "remarks", "allowance", "laborContractType", "socialInsuranceArea", "leader"}
            Dim ControlName As String
            For Each ControlName In ControlNames
                e.Form.Controls(ControlName).ReadOnly = False
            Next

            e.Form.Controls("保存").Enabled = True
            e.Form.Controls("提交").Enabled = True
            e.Form.Controls("审核").Enabled = False
            e.Form.Controls("驳回").Enabled = False
            e.Form.Controls("作废").Enabled = False
        End If
    End Sub

    Sub A0eOIkjEBZDwJhDVb(e As Foxtable.ControlEventArgs) '调入按鈕
        ' Stops when there is no current row or it is already first (position 0), since it has no
        ' row above to move to.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing OrElse Tables(e.Form.Name & "_Table1").Position <= 0 Then Exit Sub
        ' Moves the current row up one place and saves it at once, so the new order is written
        ' without a separate save.
        Tables(e.Form.Name & "_Table1").Current.Move(Tables(e.Form.Name & "_Table1").Position - 1)
        Tables(e.Form.Name & "_Table1").Current.Save()
    End Sub

    Sub AZU5n4vryzzU0vTTA(e As Foxtable.ControlEventArgs) '加载-状态筛选

        Dim MyStatus As String
        Dim MyTable As DataTable
        Dim MyLoadFilter As String

        MyStatus = e.Form.Controls("status").Value
        MyTable = Tables(e.Form.Name & "_Table1").DataTable
        ' Rows flagged beDel are always excluded; an empty status adds no status condition, and
        ' results load newest first.
        MyLoadFilter = "a.beDel=0 "

        If MyStatus <> "" Then
            MyLoadFilter &= "and a.status='" & MyStatus.Replace("'", "''") & "' "
        End If

        MyTable.LoadFilter = MyLoadFilter
        MyTable.LoadOrder = "a.createTime desc"
        MyTable.Load()
    End Sub

    Sub AOvYQX93wzqv5H4nq(e As Foxtable.ControlEventArgs) '窗口-从三级分销创建库存按钮
        Forms("销售模块_从三级分销创建库存").Show()

    End Sub


    Sub AP5eM7hfoPWvkMhZl(e As Foxtable.ControlEventArgs) ' 临时按钮-刷新主子表按钮

        Dim MyTable As Table = Tables(e.Form.Name & "_Table1")
        If MyTable.Current Is Nothing = True Then
            Exit Sub
        End If

        ' Reloads only the current row from the database, not the whole table.
        MyTable.Current.Load()

    End Sub

    Sub AGmugvhkDQgXVld0d(e As Foxtable.ControlEventArgs) '加载事件-findnode指定层级

        Dim MainId As String
        Dim DataType As String
        MainId = e.Form.Controls("mainId").Value
        DataType = e.Form.Controls("dataType").Value

        ' Val turns mainId text into a number, so "12" gives 12 and empty or non-numeric text
        ' gives 0, which keeps the condition numeric.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0 and mainId=" & Val(MainId) & " and dataType='" & DataType.Replace("'", "''") & "'"
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Sub AzehzInQSE5vNhbSK(e As Foxtable.FormEventArgs) '修改按钮
        Dim StaffId As String
        Dim StaffName As String
        ' Reads the employee from the current row of 年假管理_Table1, not this form's table, so that
        ' table needs a current row.
        StaffId = Tables("年假管理_Table1").Current("员工编号")
        StaffName = Tables("年假管理_Table1").Current("员工姓名")

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "员工编号 ='" & StaffId.Replace("'", "''") & "'"
        Tables(e.Form.Name & "_Table1").DataTable.Load()

        e.Form.Controls("Label1").text = StaffId
        e.Form.Controls("Label2").text = StaffName
        e.Form.Controls("员工编号").text = StaffId
        e.Form.Controls("员工姓名").text = StaffName
    End Sub

    Sub AwPGiG1IgZLByeTkV(e As Foxtable.ControlEventArgs) '取消按钮

        ' Reloads the patient-record table before the window closes.
        Tables("销售模块_患者档案").DataTable.Load(False)
        e.Form.Close()
    End Sub

    Sub AKWbRYrqQLXq6qOnV(e As Foxtable.ControlEventArgs) '过滤快速查询

        Dim keyWord As String
        Dim filterX As String
        Dim ListFilter As New List(Of String)

        Dim CondStatus As String = e.Form.Controls("sStatus").text

        If CondStatus = "" Then

        Else
            ' A comma list becomes an IN list: "a,b" gives status In ('a','b').
            filterX = "status In ('" & CondStatus.Replace(",", "','") & "')"
            ListFilter.Add(filterX)
        End If

        keyWord = e.Form.Controls("keyWord").text.trim

        Dim FieldNames() As String = {"hName", "staffName", "staffId"}
        Dim FieldName As String
        filterX = ""

        For Each FieldName In FieldNames

            ' Each pass prepends " or ", so keyword ab builds " or hName like '%ab%' or staffName
            ' like '%ab%' or staffId like '%ab%'".
            filterX = filterX & " or " & FieldName & " like '" & "%" & keyWord.Replace("'", "''") & "%" & "'"

        Next
        ' Trimming spaces, then 'o', then 'r' strips only the leading "or"; the string ends in a
        ' quote, so its end is untouched.
        filterX = filterX.Trim().Trim("o"c).Trim("r"c)

        If keyWord = "" Then
        Else
            ListFilter.Add("(" + filterX + ")")
        End If

        Dim provinceKeyWord As String = e.Form.Controls("province").text.trim
        If provinceKeyWord <> "" Then
            ListFilter.Add("province like '%" & provinceKeyWord.Replace("'", "''") & "%'")
        End If

        ' Conditions are joined with AND, so an empty list clears the filter and all loaded rows
        ' show.
        Tables(e.Form.Name & "_Table1").Filter = String.Join(" AND ", ListFilter.ToArray)
        Tables(e.Form.Name & "_Table1").Sort = "createTime desc"
    End Sub

    Sub AmcfRVTVRFApDw4D0(e As Foxtable.ControlEventArgs) '录入-新增下一节点按钮


        ' A tree node must be selected; Vars("窗口") is set before the child-node window opens so it
        ' can read it.
        If e.Form.Controls("TreeView1").SelectedNode Is Nothing Then
            MessageBox.Show("尚未选择节点!")

            Exit Sub
        End If

        Vars("窗口") = "组织架构管理"
        Forms("组织架构添加子节点").Open()
    End Sub

    Sub AAOUHF8KmVSipZMmF(e As Foxtable.ControlEventArgs) '同步易积分
        Dim MyTable As Table = Tables(e.Form.Name & "_Table1")

        For Each MyRow As Row In MyTable.Rows
            ' Every row is checked before anything is sent; the first unmatched row is selected
            ' and the sync stops with no calls made.
            If MyRow("匹配结果") <> "匹配成功" Then
                MsgBox("存在未匹配成功的数据,请先校验数据")
                MyTable.Select(MyRow.Index, 0)
                Exit Sub
            End If
        Next

        Forms("进度条").Open()

        Dim pb As WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")


        ' The bar runs from 0 to the row count and steps by one per row sent.
        pb.Maximum = MyTable.Rows.Count
        pb.Minimum = 0

        pb.Value = 0

        For Each SynRow As Row In MyTable.Rows
            pb.Value += 1


            Dim myParams As Newtonsoft.Json.Linq.JObject = New Newtonsoft.Json.Linq.JObject
            myParams("doctorId") = SynRow("doctor_id").ToString()
            ' Month is a four-digit year followed by a two-digit month, so month 7 becomes "07"
            ' after the year.
            myParams("month") = Format(SynRow("belongedYear"), "0000") & Format(SynRow("belongedMonth"), "00")
            myParams("moneyBeforeCerti") = SynRow("money").ToString()


            Dim result As String = Functions.Execute("医易网同步易积分", myParams)
            ' Only a response whose JSON code is 200 marks the row as synced with the current
            ' time.
            If CInt(Newtonsoft.Json.Linq.JObject.Parse(result)("code")) = 200 Then
                SynRow("synStatus") = "成功"
                SynRow("synTime") = Now
            End If
        Next

        Forms("进度条").Close()
        ' Sync status and time are saved together once, after all rows have been sent; a row the
        ' API did not accept (code other than 200) keeps its old status and is sent again next time.
        MyTable.Save()
    End Sub

    Sub ApT1pUMLos3JjItXu(e As Foxtable.ControlEventArgs) '缺采数据-查询按钮

        Dim MyTable As Table = Tables(e.Form.Name & "_Table1")
        ' Val makes non-numeric year or month text 0; rows with status 作废 are left out of the
        ' load.
        MyTable.DataTable.LoadFilter = "o.sYear = " & Val(e.Form.Controls("sYear").text) & " and sMonth = " & Val(e.Form.Controls("sMonth").text) & " and o.status <> '作废'"
        MyTable.DataTable.Load()
    End Sub

    Sub ASJW2LF9iuXhoFUDT(e As Foxtable.ControlEventArgs) '条件表格-导出Excel按钮

        ' Exports only visible rows, with row numbers and cell styles, to an .xls file and then
        ' opens it.
        Dim MySaveDialog As New SaveFileDialog
        MySaveDialog.Filter = "Excel文件|*.xls"
        If (MySaveDialog.ShowDialog() = DialogResult.OK) Then
            Dim mySaveFlags As New SaveExcelFlags
            mySaveFlags.RowNumber = True
            mySaveFlags.CellStyle = True
            mySaveFlags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(MySaveDialog.FileName, "Sheet1", mySaveFlags)
            Dim myPrc As New Process
            myPrc.File = MySaveDialog.FileName
            myPrc.Start()
        End If
    End Sub

    Sub AweZWu3jB1TuELMfs(e As Foxtable.ControlEventArgs) ' 生成面试候评表-导出Excel按钮


        ' Same export as the 条件表格 button, for this window's _Table1.
        Dim MySaveDialog As New SaveFileDialog
        MySaveDialog.Filter = "Excel文件|*.xls"
        If (MySaveDialog.ShowDialog() = DialogResult.OK) Then
            Dim mySaveFlags As New SaveExcelFlags
            mySaveFlags.RowNumber = True
            mySaveFlags.CellStyle = True
            mySaveFlags.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(MySaveDialog.FileName, "Sheet1", mySaveFlags)
            Dim myPrc As New Process
            myPrc.File = MySaveDialog.FileName
            myPrc.Start()
        End If
    End Sub

    Sub A2pF6Hxjjab4OXaka(e As Foxtable.ControlEventArgs) '录入-面试官按钮

        ' The picker window reads all of these Vars, so every one is set before it opens; the two
        ' pipe lists line up by position, 员工姓名 to interviewers and 员工编号 to interviewersStaffIds.
        Vars("通用模块_传递窗口名称") = e.Form.Name                                             '窗口传值
        Vars("通用模块_传递数据来源字段") = "员工姓名" & "|" & "员工编号"                       '窗口传值-传入内容为传出内容对应的字段名称
        Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份"                        '窗口传值
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80"                  '窗口传值
        Vars("窗口传递人员字段条件") = "雇佣状态  = '在职'  "                              '窗口传值-动态过滤条件（选填）不含where
        ' Already chosen interviewer IDs are passed so the picker can start with them selected.
        Vars("窗口传递人员初始数据") = e.Form.Controls("interviewersStaffIds").text           '窗口传值-传递选择过的-内容要和字段对应
        Vars("通用模块_传递控件接收字段") = "interviewers" & "|" & "interviewersStaffIds"       '窗口传值-传入内容为传出内容对应的控件名称

        Functions.Execute("打开窗口通用方法", "通用模块_人员选择_多人员选择", 1)
    End Sub

    Sub Ayoec0JgWlfxB1eXJ(e As Foxtable.ControlEventArgs) ' 人才中心-简历库-快速查询

        Dim MyTable As Table = Tables(e.Form.Name & "_table1")
        ' One keyword is matched against name, province, city and email with OR; empty text gives
        ' like '%%', which matches every non-null value.
        MyTable.Filter = " 员工姓名  like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%' or " &
            " 省份  like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%' or " &
            " 城市 Like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%' or " &
            " 公司邮箱 Like '%" & e.Form.Controls("textbox1").text.Replace("'", "''") & "%' "
    End Sub

    Sub AlwdmQyPr6z6Vh0eX(e As Foxtable.ControlEventArgs) '上移按钮
        ' Moves the row up through Syscmd, then saves the current row of CurrentTable.
        Syscmd.Row.MoveUp()
        CurrentTable.Current.Save()
    End Sub


    Sub ALP3Zftu0yOWp4avv(e As Foxtable.ControlEventArgs) ' 临时-加载

        ' Clicks button2 in code so its click handler runs as if the user had pressed it.
        e.Form.Controls("button2").performClick
    End Sub

    Sub AyvoMhFzZrvg1aN5J(e As Foxtable.ControlEventArgs) '无法进入时间

        ' Checks permission first, then requires the candidate's position to be classed as 销售, and
        ' stops with a message if either fails.
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_销售培训后待上岗状态") = False Then

            MsgBox("你没有权限,请联系人事主管开通开权限")
            Exit Sub
        End If
        If Functions.Execute("简历库判断销售非销售", Tables("V招聘模块_招聘人才库").Current("职位")) <> "销售" Then
            MsgBox ("该状态仅支持销售")
            Exit Sub
        End If

        ' Sets status code 17 and 通过培训 1 on the current candidate row; the handler closes the
        ' window without saving the table.
        Tables("V招聘模块_招聘人才库").Current("状态") = 17
        Tables("V招聘模块_招聘人才库").Current("通过培训") = 1
        e.Form.Close()


    End Sub

    Sub A4LM4J2bbs00x6uKA(e As Foxtable.ControlEventArgs) '加载

        ' Filter narrows the rows already loaded to those waiting for final review, unlike the
        ' LoadFilter used in other handlers.
        Tables(e.Form.Name & "_Table1").Filter = "status='待终审'"
    End Sub

    Sub AVy5ki62O7YJ1NGpA(e As Foxtable.ControlEventArgs) '费用计算_增加流向
        Forms("内勤模块_费用计算_增加流向").Open()
    End Sub

#End Region

#End Region


End Module
