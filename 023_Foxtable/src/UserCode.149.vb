Option Compare Text
Imports Foxtable
Imports Foxtable.Data
Imports Foxtable.Win
Imports C1.C1Excel
Imports System.Data.OleDb
Imports Foxtable.Message
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Web
Imports System.IO
Partial Public Module UserCode

    ''' <summary>
    ''' Prints the second grid as a landscape A4 attendance sheet scaled to one page width. The
    ''' title is built from the "y" and "m" controls, and the subtitle names the employee in the
    ''' current row of the first grid. If the first grid has no current row, the subtitle lookup
    ''' fails.
    ''' </summary>
    Public Sub AjY85xbDVQPq6h9yy(ByVal e As Foxtable.ControlEventArgs)
        Dim yearText As String = e.Form.Controls("y").text
        Dim m As String = e.Form.Controls("m").text
        With Tables(e.Form.Name & "_Table2").PrintInfo
            .Title = yearText & "年" & m & "月考勤表"
            .SubTitle = "考勤主管:" & Tables(e.Form.Name & "_Table1").Current("员工姓名")
            .LandScape = True
            .PaperKind = Printing.PaperKind.A4
            .FitIntoPage = True
        End With
        Tables(e.Form.Name & "_Table2").Print(True, True)

    End Sub

    Public Sub A6A8EKMxqNN35OqlU(ByVal e As Foxtable.ControlEventArgs)
        Forms("医易网_订单查询_查询条件").Show
    End Sub

    ''' <summary>
    ''' When the sender gets any non-empty text, it clears the coordinator and province controls so
    ''' the other conditions do not stay combined with it. Clearing the sender back to empty leaves
    ''' them as they are.
    ''' </summary>
    Public Sub AZqD00DItMuFX1T8M(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.text <> "" Then
            e.Form.Controls("协调人员").text = ""
            e.Form.Controls("省份").text = ""
        End If
    End Sub

    ''' <summary>
    ''' Runs the same header-localising function on both grids of the form, which are named form
    ''' name plus "_Table1" and "_Table2".
    ''' </summary>
    Public Sub AdHSWBxxgIvdkjk1n(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table2")
    End Sub

    ''' <summary>
    ''' Reuses the handler of button2 by raising its click rather than repeating its logic here.
    ''' </summary>
    Public Sub AJvvUisHjSgB6F1PJ(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button2").PerformClick
    End Sub

    Public Sub AoQ7BWBOtTByxXMHd(ByVal e As Foxtable.ControlEventArgs)
        ' Shows the start date value wrapped in quotes, so an empty or padded value is visible in
        ' the message.
        MsgBox("开始日期 = '" & e.Sender.value & "'")
    End Sub

    ''' <summary>
    ''' If the social security change form is open, clicking its button2 updates it before this form
    ''' closes.
    ''' </summary>
    Public Sub AC9srztq9apuM9q5a(ByVal e As Foxtable.ControlEventArgs)
        If Forms("薪资模块_社保公积金变更管理").Opened Then
            Forms("薪资模块_社保公积金变更管理").Controls("button2").performClick
        End If
        e.Form.Close()
    End Sub

    Public Sub AJZAFFGPKKxPu40MT(ByVal e As Foxtable.ControlEventArgs)
        Dim sql As String = e.Form.Controls("sqlBasic").text

        ' Appends the current year and month, and the two company names, to the base query taken
        ' from the sqlBasic control. The base query must alias its source as "a" and must not
        ' already contain a WHERE clause.
        Dim currentSQL As String = sql & " where a.belongedYear =" & Now.Year & " and a.belongedMonth = " & Now.Month & " and (a.belongedCompany = '示范集团' or a.belongedCompany = '示范集团沪分部') "

        ' Wraps the filtered query as derived table f and counts rows for each pair of department
        ' category and status.
        currentSQL = "select f.部门大类,f.状态,count(*) as 人数 from (" & currentSQL & ") f group by f.部门大类,f.状态"

        Tables(e.Form.Name & "_table1").Fill(currentSQL,"精武门最高数据源",true)

        Tables(e.Form.Name & "_table1").Sort = "部门大类"
        Dim colVisibleWidth As String

        colVisibleWidth = "部门大类|60|状态|60|人数|40|"

        ' The string lists column name and width pairs separated by "|".
        Tables(e.Form.Name & "_table1").SetColVisibleWidth(colVisibleWidth)
        With Tables(e.Form.Name & "_table1")
            ' Cross-table merge joins adjacent cells that share the same 部门大类, so each category
            ' shows once above its status rows.
            .MergeMode = MergeModeEnum.CrossTable
            .MergeCols.Clear
            .MergeCols.Add("部门大类")
            .MergeSort = "部门大类"
             .AllowMerge = True
        End With

        ' Builds one subtotal level that sums 人数 per 部门大类. GroupAboveData False puts each "{0} 小计"
        ' row after its group's rows.
        With Tables("薪资模块_统计_Table1")
            .SubtotalGroups.Clear
            .GroupAboveData = False
            .TreeVisible  = True
            .SpillNode = True 
            Dim currentSubGroup1 As SubtotalGroup = new SubtotalGroup 
                    
            currentSubGroup1.Aggregate = AggregateEnum.Sum
            currentSubGroup1.GroupOn = "部门大类"
            currentSubGroup1.TotalOn = "人数"
            currentSubGroup1.Caption  = "{0} 小计"
            
            .SubtotalGroups.Add (currentSubGroup1)                     
            .Subtotal (False)

        End With

    End Sub

    Public Sub AbUSMg1ntDrSwJxKW(ByVal e As Foxtable.ControlEventArgs)
        ' Continues only when the ZMQX function grants the named permission. Otherwise it warns
        ' the user and stops before any form opens.
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_非销入职通知模板编辑") Then
        Else
            MessageBox.Show("你没有权限")
            Exit Sub
        End If
        ' The template form reads this shared variable to know which template to edit, so the
        ' variable must be set before Show.
        Vars.Set("窗口传递参数文本", "非销入职邮件模板")
       
        Forms("通用邮件模板新").Show
    End Sub

    Public Sub ATI3JOMDaLiZKDxY3(ByVal e As Foxtable.ControlEventArgs)
        ' Opens the PDF whose base name is typed in fileName, using the default viewer. A missing
        ' file makes Start fail.
        Dim n As string = e.Form.Controls("fileName").Value
        Dim p As New Process
        p.File = "\\10.0.1.4\营销中心\销售协调部\YcFile\" & n & ".pdf"
        p.Start
    End Sub

    ''' <summary>
    ''' Exports only visible rows, with row numbers and cell styles, to an .xls file the user picks,
    ''' then opens it. Cancelling the dialog does nothing.
    ''' </summary>
    Public Sub Abe8vPNTD340IDIMr(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = DialogResult.OK Then
            Dim sef As New SaveExcelFlags
            sef.RowNumber = True '是否导出行号
            sef.CellStyle = True
            sef.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "销售考勤通报记录", sef)
            Dim pp As New Process
            pp.File = sfd.FileName
            pp.Start
        End If
    End Sub

    Public Sub ATwZW9KnO0sfxGWXu(ByVal e As Foxtable.ControlEventArgs)
        ' Doubling single quotes keeps typed text inside the string literal. The same text is
        ' matched by substring against name, department group and company email.
        Tables("基础档案_权限管理_table1").Filter = "员工姓名  like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 部门分组  like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%' or 公司邮箱  like '%" & e.Form.Controls("TextBox1").text.Replace("'", "''") & "%'"
    End Sub

    Public Sub AxFSRa1n9rp2fEbCT(ByVal e As Foxtable.ControlEventArgs)
            e.Form.Close
    End Sub

    ''' <summary>
    ''' Builds " or field like '%x%'" for four fields, then strips the leading " or ".
    ''' </summary>
    Public Sub A2ZgZCjXupf3PCKdi(ByVal e As Foxtable.ControlEventArgs)
        Dim name As String = e.Sender.text
        Dim filter As String = ""
        Dim fieldArray As String() = {"province", "storageName", "city", "fullname"}
        For Each field As String In fieldArray
            filter &= " or " & field & " like '%" & name.Replace("'", "''") & "%'"
        Next
    
    ' For example, " or province like '%a%' or ..." becomes "or province..." after Trim, then "r
    ' province..." after removing o, then " province..." after removing r. This works because the
    ' string always ends with a quote, so only leading characters are stripped.
    filter = filter.Trim.Trim("o"c).Trim("r"c)
    Tables(e.Form.Name & "_Table1").Filter = filter

    End Sub

    Public Sub AeXHILvqOOERK7e7w (ByVal e As Foxtable.ControlEventArgs)
        ' Val reads non-numeric or empty text as 0. A total of "-50" is copied to 扣款, while "30"
        ' or "" clears it. The review field always mirrors the total.
        If Val(e.Form.Controls("合计").text) < 0 Then
       e.Form.Controls("扣款").text = e.Form.Controls("合计").text
    Else
        e.Form.Controls("扣款").text = ""
    End If  
    e.Form.Controls("一级营销中心审核").text = e.Form.Controls("合计").text
    End Sub

    ''' <summary>
    ''' Passes "畅迪" through the shared variable for the sales report review form, which reads it
    ''' when shown.
    ''' </summary>
    Public Sub Axcmwh41E2I95l5PG(ByVal e As Foxtable.ControlEventArgs)
        Vars.Set("窗口传递参数文本", "畅迪")
        Forms("销售模块_销量上报审核").Show
    End Sub

    ''' <summary>
    ''' Adds four subtotal levels in the order department, company, social security type, status.
    ''' Each level sums the same fourteen numeric columns. GroupAboveData True places each "{0} 小计"
    ''' row before its group's rows.
    ''' </summary>
    Public Sub Ap6sL23W38KbFnQ3R(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            .SubtotalGroups.Clear
            .GroupAboveData = True
            .TreeVisible  = True
            .SpillNode = True 
            Dim currentSubGroup1 As SubtotalGroup = new SubtotalGroup 
     
            currentSubGroup1.Aggregate = AggregateEnum.Sum
            currentSubGroup1.GroupOn = "部门"
            currentSubGroup1.TotalOn = "recordNum,SS_basic,SS_old_company,SS_old_person,SS_job_company,SS_job_person,SS_med_company,SS_med_person,SS_other_company,SS_damage_company,SS_total_company,SS_total_person,SS_total,SS_basic_medical"
            currentSubGroup1.Caption  = "{0} 小计"
             .GroupAboveData = True 
            .SubtotalGroups.Add (currentSubGroup1)
            Dim currentSubGroup2 As SubtotalGroup = new SubtotalGroup 

            currentSubGroup2.Aggregate = AggregateEnum.Sum
            currentSubGroup2.GroupOn = "belongedCompany"
            currentSubGroup2.TotalOn = "recordNum,SS_basic,SS_old_company,SS_old_person,SS_job_company,SS_job_person,SS_med_company,SS_med_person,SS_other_company,SS_damage_company,SS_total_company,SS_total_person,SS_total,SS_basic_medical"
            currentSubGroup2.Caption  = "{0} 小计"
         
            .GroupAboveData = True 
            .SubtotalGroups.Add (currentSubGroup2)
            Dim currentSubGroup3 As SubtotalGroup = new SubtotalGroup 
    
            currentSubGroup3.Aggregate = AggregateEnum.Sum
            currentSubGroup3.GroupOn = "socialSecurityType"
            currentSubGroup3.TotalOn = "recordNum,SS_basic,SS_old_company,SS_old_person,SS_job_company,SS_job_person,SS_med_company,SS_med_person,SS_other_company,SS_damage_company,SS_total_company,SS_total_person,SS_total,SS_basic_medical"
            currentSubGroup3.Caption  = "{0} 小计"
          
            .GroupAboveData = True 
            .SubtotalGroups.Add (currentSubGroup3)
            Dim currentSubGroup4 As SubtotalGroup = new SubtotalGroup 
 
            currentSubGroup4.Aggregate = AggregateEnum.Sum
            currentSubGroup4.GroupOn = "status"
            currentSubGroup4.TotalOn = "recordNum,SS_basic,SS_old_company,SS_old_person,SS_job_company,SS_job_person,SS_med_company,SS_med_person,SS_other_company,SS_damage_company,SS_total_company,SS_total_person,SS_total,SS_basic_medical"
            currentSubGroup4.Caption  = "{0} 小计"
    
            .GroupAboveData = True 
            .SubtotalGroups.Add (currentSubGroup4)
            .Subtotal (False)

        End With
    End Sub

    ''' <summary>
    ''' Reloads the internal import table and appends Sheet1 of every chosen Excel file. Then it
    ''' saves, even if the dialog was cancelled.
    ''' </summary>
    Public Sub AhFsNcPvr7WSF2ugc(ByVal e As Foxtable.ControlEventArgs)
        DataTables("流向匹配模板导入内部表").DeleteFor("  ")
        DataTables("流向匹配模板导入内部表").Load(True)
    
        Dim ofd As New OpenFileDialog
        ofd.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        ofd.Multiselect = True
        If ofd.ShowDialog = DialogResult.OK Then
            For Each OpenFileName As String In ofd.FileNames 
                Dim merger As New Merger
                merger.SourcePath = OpenFileName
                ' The format is chosen from the extension: ".xlsx" anywhere in the lowercased path
                ' selects Excel2007, and anything else is read as legacy Excel.
                If OpenFileName.ToLower.Contains(".xlsx") Then
                    merger.Format = "Excel2007"
                Else 
                    merger.Format = "Excel"
                End If
                merger.SourceTableName = "Sheet1$"
                merger.DataTableName = "流向匹配模板导入内部表"
                merger.Merge()
            Next
        End If
        DataTables("流向匹配模板导入内部表").Save()
    End Sub

    Public Sub AaYqpweNsbKjXCkYG(ByVal e As Foxtable.ControlEventArgs)
        ' Sets 是否选中 to 1 on the rows currently shown in the second grid, then applies the
        ' collected condition text to that grid. The first grid is then filtered on 是否选中 = 1.
        For Each row As Foxtable.Row In Tables(e.Form.Name & "_Table2")
            row.Item("是否选中") = 1
        Next
        Tables(e.Form.Name & "_Table2").Filter = e.Form.Controls("条件汇总").text
        Tables(e.Form.Name & "_Table1").Filter = "是否选中 = 1"
    End Sub

    Public Sub ABXslBRBzzC5dLLYW(ByVal e As Foxtable.ControlEventArgs)
        ' The total is the sum of the three count controls. An empty control can make this
        ' addition fail.
        e.Form.Controls("总数量").value = e.Form.Controls("粉尘螨").value + e.Form.Controls("阳性对照").value + e.Form.Controls("阴性对照").value
    End Sub

    Public Sub ASIcFQX9ZMX0vemqN(ByVal e As Foxtable.ControlEventArgs)
        ' Blank or spaces-only input clears the filter. Input "张" gives "岗位 Like '%张%' OR 需求部门分组
        ' Like '%张%'".
        Dim name As String = Replace(e.Sender.text.trim, "'", "''")
        Dim filter As String
        Dim fiedA As String() = {"岗位", "需求部门分组"}
        Dim parts As List(Of String) = new List(Of String)()

        If name = "" Then
            filter = ""
        Else
            For Each field As String In fiedA
                parts.Add(field & " Like '%" & name &"%'")
            Next
            filter = String.Join(" OR ", parts.ToArray)
        End If
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub AOKAbNcSf6CALStew(ByVal e As Foxtable.ControlEventArgs)
        ' Tells the generic person lookup form which form to fill and which source fields go to
        ' which controls, listed in matching "|" order: 员工编号 to 分管副总工号 and 员工姓名 to 分管副总姓名.
        Vars.Set ("通用模块_传递窗口名称","个人模块_年终总结表编辑")
        Vars.Set("通用模块_传递数据来源字段",  "员工编号|员工姓名")
        Vars.Set("通用模块_传递控件接收字段", "分管副总工号|分管副总姓名")

        Forms("通用模块_人员信息_查询").Open
    End Sub

    ''' <summary>
    ''' On each call, copies the editor frame's HTML into the 操作内容 control. The 编辑器校验 flag makes the
    ''' placeholder text get written only once per editing session. The save handler resets the flag
    ''' to 0, so the next session starts with the placeholder again.
    ''' </summary>
    Public Sub AQzuj7tL2tvOs8owa(ByVal e As Foxtable.FormEventArgs)
        If e.Form.ExistControl("WebBrowser2") Then
            If e.Form.Controls("WebBrowser2").basecontrol.Document.Window.Frames.Count > 0 Then
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser2").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = "这里输入评估内容……"
                      Vars.set("编辑器校验", 1)
                End If
                e.Form.Controls("操作内容").text = e.Form.Controls("WebBrowser2").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub

    Public Sub Ahrpue86Ka8zhipji(ByVal e As Foxtable.ControlEventArgs)
        Forms("固定资产管理_快速修改存放位置").Show
    End Sub

    ''' <summary>
    ''' Unlocks the current row of the second grid and saves only that row. With no current row, or
    ''' a row already at 0, it only shows a message.
    ''' </summary>
    Public Sub AtJT9HJI10XDNteLA(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_Table2").Current Is nothing then
            MsgBox("未选中行")
        Else 
            If Tables(e.Form.Name & "_Table2").Current("beLocked") = 0 then
                MsgBox("未锁定,无需重复解锁")
            Else 
                Tables(e.Form.Name & "_Table2").Current("beLocked") = 0
                Tables(e.Form.Name & "_Table2").Current.Save
            End If
        End If
    End Sub

 
    ''' <summary>
    ''' Loads the record whose _Identify matches the passed ID from the table named in the shared
    ''' variable. It writes the edited text into ABOUT for CMS_NEWS, or into 岗位介绍 for any other
    ''' table, and saves. The first returned row is assumed to exist.
    ''' </summary>
    Public Sub A1W0c33dSmpwR3IFb(ByVal e As Foxtable.ControlEventArgs)
        Dim cmd As New SqlCommand
        cmd.ConnectionName = "官网数据源"
        Dim id As Integer = Vars("官网招聘编辑传递ID")
        cmd.CommandText = "Select * from " & Vars("官网招聘编辑传递表名") & " where _Identify = " & id & ""
        Dim dt As Foxtable.DataTable = cmd.ExecuteReader(True)
        Dim ColName As String
        if  Vars("官网招聘编辑传递表名") = "CMS_NEWS" then
        ColName = "ABOUT"
            Else 
            ColName = "岗位介绍"
         End if
        dt.DataRows(0).Item(ColName) = e.Form.Controls("TextBox1").text        
        dt.Save
        ' Resetting the flag and stopping the timer here keep the form timer from overwriting the
        ' next session's editor contents. Clearing both passing variables leaves no stale ID for
        ' the next open.
        Vars.Set("编辑器校验", 0)
        MessageBox.Show("保存成功!")
        e.Form.TimerEnabled = false
        Vars.Set("官网招聘编辑传递ID", "")'赋一个空值           
        Vars.Set("官网招聘编辑传递表名", "")         
        e.Form.Close
    End Sub

    ''' <summary>
    ''' Shows only rows whose is_default is 0.
    ''' </summary>
    Public Sub AIxZuwGRRNHvl73Eb(ByVal e as Foxtable.ControlEventArgs)
        Tables(e.form.name & "_Table1").Filter ="is_default = 0"
    End Sub

    ''' <summary>
    ''' Clicking button2 lets this control share that button's handler.
    ''' </summary>
    Public Sub AvbNuoCsLWrDjEWrv (byVal e as Foxtable.ControlEventArgs)
         e.Form.Controls("button2").PerformClick
    End Sub

End Module
