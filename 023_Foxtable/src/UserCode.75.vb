' Event handlers for Foxtable forms: they turn search text, combo selections and region codes into
' filter strings, reload or page table data, export a table to Excel, and reset or close forms.
' Most handlers find their tables by joining the form name with a suffix such as "_Table1", so
' each form must name its tables that way. Option Compare Text makes string comparisons such as
' SelectedValue = "全部" ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Events
Imports foxtable.fxWebUtil
Imports System.IO
Imports System.Web
Imports foxtable.file
Imports Foxtable.Mobile
Imports foxtable.ShortDateList
Imports FoxTable.Direct
Imports System.Math
Imports Newtonsoft.Json
Imports System.Web.UI

Partial Public Module UserCode

#Region " 请将过程写在此行之下 "
    '代表可选客户搜索=========================================================================================
    Sub AakuIbhI5KxTl44rP(ByVal e As Foxtable.ControlEventArgs)
        '输入搜索关键词函数
        Dim ss As String = e.Sender.text.ToString.Replace("'", "''")
        Dim filter, filter1, filter2 As String
        ' An empty keyword becomes "1=1", which matches every row and still gives a valid clause
        ' when "and" is joined to it below.
        If ss = "" Then
            filter = "1=1"
        Else
            filter = "(员工编号 like '%" & ss & "%' or 部门分组 like '%" & ss & "%' or 部门名称 like '%" & ss & "%' or 员工姓名 like '%" & ss & "%' or 公司邮箱 like '%" & ss & "%' )"
        End If
        ' When Table1 has a current row, employees already listed in Table2 are left out of the
        ' choices in Table3.
        If Not Tables(e.Form.Name & "_Table1").Current Is Nothing Then '非新建状态
            filter2 = Tables(e.Form.Name & "_Table2").DataTable.GetComboListString("员工编号")
            ' GetComboListString joins the values with "|", so "A01|A02" becomes "(员工编号 not in
            ' ('A01','A02'))".
            filter2 = "(员工编号 not in ('" & filter2.Replace("|", "','") & "'))"
            filter1 = filter2 & " and " & filter
        Else
            filter1 = filter
        End If
        Tables(e.Form.Name & "_Table3").Filter = filter1

    End Sub

    '重置
    Sub AgzAHDKFezIekdkET(ByVal e As Foxtable.ControlEventArgs)
        ' Reset empties both the blind-copy ID and name fields together, so they stay in step.
        e.Form.Controls("密抄人工号").Value = ""
        e.Form.Controls("密抄人姓名").Value = ""
    End Sub
    '合作中供应商列表赋值
    Sub AekUA6CchTqHPT5po(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 合作状态 ='合作中'"
        ' Load must follow the new LoadFilter, or the table keeps its previously loaded rows.
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub
    'projectTypeList组合搜索
    Sub AqgdSsImnfpIAzzcR(ByVal e As Foxtable.ControlEventArgs)
        Dim str As String = e.Sender.text.ToString.Replace("'", "''")
        Dim filter As String
        Dim fieldList() As String = {"员工编号", "员工姓名", "部门分组", "部门名称"}
        For Each item As String In fieldList
            ' Every field adds a leading " or ", so the first one has to be removed afterwards;
            ' filter starts as Nothing, which &= treats as an empty string.
            filter &= " or " & item & " like '%" & str & "%'"
        Next
        ' For " or 员工编号 like '%a%' or …", Trim gives "or 员工编号…", Trim("o") gives "r 员工编号…", and
        ' Trim("r") gives " 员工编号…", a valid clause. The last character is always a quote, so the
        ' end is not cut.
        filter = filter.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub
    '员工信息管理App==========================================================================================
    '员工所属公司的过滤
    Sub AtPd1BP6bmcm2TMdv(ByVal e As Foxtable.ControlEventArgs)
        ' "全部" clears the filter, and "空" matches blank or null companies. Any other value matches
        ' that company exactly.
        If e.Sender.SelectedValue = "全部" Then
            Tables(e.Form.Name & "_Table1").Filter = ""
        ElseIf e.Sender.SelectedValue = "空" Then
            Tables(e.Form.Name & "_Table1").Filter = "所属公司 = '' or 所属公司 is null "
        Else
            Tables(e.Form.Name & "_Table1").Filter = "所属公司 ='" & e.Sender.SelectedValue & "'"
        End If

    End Sub
    '根据地区编码自动带出国省市区==============================================================================
    Sub AySqsfu1CkiuUNz75(ByVal e As Foxtable.ControlEventArgs)
        ' The code length picks the depth. "11010105" looks up "11", "1101", "110101" and
        ' "11010105" in turn, and shorter codes clear the lower levels. Lengths other than 2, 4, 6
        ' or 8 leave all four fields as they are.
        If e.sender.text.length = 2 Then
            e.Form.Controls("国").text = RegionName(e.sender.text.Substring(0, 2))
            e.Form.Controls("省").text = ""
            e.Form.Controls("市").text = ""
            e.Form.Controls("县").text = ""
        ElseIf e.sender.text.length = 4 Then
            e.Form.Controls("国").text = RegionName(e.sender.text.Substring(0, 2))
            e.Form.Controls("省").text = RegionName(e.sender.text.Substring(0, 4))
            e.Form.Controls("市").text = ""
            e.Form.Controls("县").text = ""
        ElseIf e.sender.text.length = 6 Then
            e.Form.Controls("国").text = RegionName(e.sender.text.Substring(0, 2))
            e.Form.Controls("省").text = RegionName(e.sender.text.Substring(0, 4))
            e.Form.Controls("市").text = RegionName(e.sender.text.Substring(0, 6))
            e.Form.Controls("县").text = ""
        ElseIf e.sender.text.length = 8 Then
            e.Form.Controls("国").text = RegionName(e.sender.text.Substring(0, 2))
            e.Form.Controls("省").text = RegionName(e.sender.text.Substring(0, 4))
            e.Form.Controls("市").text = RegionName(e.sender.text.Substring(0, 6))
            e.Form.Controls("县").text = RegionName(e.sender.text.Substring(0, 8))
        End If
    End Sub
    Sub AsU6oO6WCVW3afk2f(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("表头中文化函数", Tables(e.Form.Name & "_Table1").Name)
    End Sub
    '内勤模块代表计划改时间App================================================================================
    '根据代表姓名赋值filter
    Sub AGN0zxMV2hPzLFnjU(ByVal e As Foxtable.ControlEventArgs)
        ' Single quotes in the rep name are doubled so the name can sit inside the quoted filter
        ' literal.
        Tables("内勤模块_代表计划管理_Table5").DataTable.LoadFilter = " 代表姓名 ='" & Replace(CStr(e.Form.Controls("combobox1").Text), "'", "''") & "'  "
        Tables("内勤模块_代表计划管理_Table5").DataTable.Load()
    End Sub

    ' 工资条查询 ========================================================================================
    Sub AamFCNSNDm4CbnDB0(ByVal e As Foxtable.FormEventArgs)
        Dim table As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        Dim table2 As Foxtable.Table = Tables(e.Form.Name & "_Table2")
        ' Only rows with moneyBeClear = 0 are loaded into Table1 and Table2 before their filter,
        ' style and sort are set.
        table.DataTable.LoadFilter = "a.moneyBeClear = 0"
        table.DataTable.Load()
        table.Filter = "_Identify is null"
        table.DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        table2.DataTable.LoadFilter = " moneyBeClear = 0 "
        table2.DataTable.Load()
        table2.Sort = "部门名称,省份"
        ' The refresh button's handler is run last, after both tables have loaded.
        e.Form.Controls("刷新项目树").performClick()
    End Sub

    '工资条查询=========================================================================================
    Sub A5FoooJxqFL8iaWpo(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_table1").DataTable.AllowEdit = False
    End Sub
    Sub Ap45F8JUvTnSVX94p(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As DataTable = DataTables("基础档案_快递管理")
        ' LoadPage counts from zero, so a move happens only below the last page. With 5 pages and
        ' LoadPage 3 it goes to 4 and shows "【5/5】". At 4 nothing changes.
        If dt.LoadPage < dt.TotalPages - 1 Then
            dt.LoadPage += 1
            dt.Load()
            e.Form.Controls("TextBox1").Value = "【" & (dt.LoadPage + 1) & "/" & dt.TotalPages & "】"
        End If
        dt = Nothing
    End Sub


    Sub ABhz9D0lgny06gEuj(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
    '薪资查询中薪资数据表导出=============================================================================
    Sub AQQ5KbYv8EE1oEQsQ(ByVal e As Foxtable.ControlEventArgs)
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog = DialogResult.OK Then
            ' The export adds row numbers, keeps cell styles and writes only visible rows and
            ' columns.
            Dim f As New SaveExcelFlags
            f.RowNumber = True
            f.CellStyle = True
            f.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "薪资数据", f)
            ' The saved file is then opened with the program the system links to that file type.
            Dim p As New Process
            p.File = sfd.FileName
            p.Start()
        End If
    End Sub

    '工资条查询区搜索=========================================================
    Sub AtDjjZNN9otgR81oM(ByVal e As Foxtable.ControlEventArgs)
        Dim ss As String = e.Sender.text.ToString.Replace("'", "''")
        Dim filter As String
        Dim fieldList() As String = {"员工编号", "员工姓名", "email"}
        For Each item As String In fieldList
            ' This is the same " or " join and trim as the employee search above, over ID, name
            ' and email.
            filter &= " or " & item & " like '%" & ss & "%'"
        Next
        filter = filter.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table2").Filter = filter
    End Sub
    '打开窗口通用方法================================
    Sub AhlbIBj4uYno0vmOe(ByVal e As Foxtable.ControlEventArgs)
        ' The named shared function gets the target form name and the number 1.
        Functions.Execute("打开窗口通用方法", "设备维护_维护计划明细管理", 1)
    End Sub
    Sub AL00Hpfpudk2Hvtw4(ByVal e As Foxtable.ControlMouseEventArgs)
        ' An empty ContextMenu takes the place of the default right-click menu, and turning off
        ' ShortcutsEnabled also blocks keyboard shortcuts such as copy and paste.
        e.Sender.Basecontrol.ContextMenu = New ContextMenu
        e.Sender.BaseControl.ShortcutsEnabled = False
    End Sub
#End Region

End Module
