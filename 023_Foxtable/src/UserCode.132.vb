' Event handlers for Foxtable forms: each sub answers a button click, text change, link click,
' mouse entry or form load. Handlers reach a form's grid tables by the name "<form name>_Table1"
' (or _Table2, _Table3) through OO_00oOO.Tables. Values for the next form are put in shared
' OO_00oOO.Vars entries before that form is opened. Several actions first pass a permission check
' through Functions.Execute("ZMQX", key). Other handlers build row filters or load filters from
' control text, and one rebuilds a grid's columns and rows from an Excel sheet.
Option Compare Text
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports C1.C1Excel
Imports Foxtable
Imports Foxtable.Util
Imports System.Collections.Generic
Imports System.Reflection
Imports System.IO.File
Imports Foxtable.Printing.Engine
Imports C1.C1Report
Imports System.Web.HttpUtility
Imports System.Web
Imports Microsoft.Office.Interop
Imports System.Math
Imports Newtonsoft.Json

Partial Public Module UserCode

    Public Sub AUOykxr7aOZ11r57S(ByVal e As Foxtable.ControlEventArgs) '按钮1_行单击
        
        ' Nothing happens while Button1 is disabled; after that the permission check and a
        ' confirmation must both pass before the field is cleared.
        If e.Form.Controls("Button1").enabled = "True" Then
        
            If Functions.Execute("ZMQX", "【招聘_人才中心_简历库_清除信息】") = True Then
            
                Dim answer As DialogResult = MessageBox.Show("是否确认清除该数据?", "确认", MessageBoxButtons.OKCancel)
                If answer = DialogResult.OK Then   '选择确定
                    
                    ' Only the current row's 电话沟通人 is blanked; this handler does not save the row.
                    OO_00oOO.Tables("V招聘模块_招聘人才库").Current.Item("电话沟通人") = ""
                    
                    Exit Sub
                Else
                    Exit Sub
                End If
                
            End If
            
        End If
        
    End Sub

    Public Sub AgiI0UhWjHpiS8YSE(ByVal e As Foxtable.ControlEventArgs) '按钮3_单击

        If Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") = True Then
            ' Without a current row there is nothing to mark, so the handler leaves before writing
            ' or saving.
            If OO_00oOO.Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
            OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Item("人员类别") = "粉色"
            OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If

    End Sub

    Public Sub AtDvzFUweDLo0IyGo(e As Foxtable.TopicLinkEventArgs) '标签_主题链接单击
        ' The page is checked before the link name, so on the 黑匣子数据 page every link only fills
        ' table_name and label1. The other link names act only on other pages.
        If e.Page.Text = "黑匣子数据" Then

            e.Form.Controls("table_name").text = e.Link.Name
            e.Form.Controls("label1").text = e.Link.Text


        ElseIf e.Link.Name = "导入字段表" Then
            e.Form.Controls("button2").performClick

        ElseIf e.Link.Name = "重置数据库" Then
            e.Form.Controls("button3").performClick

        ElseIf e.Link.Name = "导入字典表" Then
            e.Form.Controls("button5").performClick

        ElseIf e.Link.Name = "导入记录" Then
            Functions.Execute("打开窗口通用方法", "生产中心_黑匣子_导入记录", 1)
        End If


    End Sub

    Public Sub ASonePldkslpcJ1uB(ByVal e As Foxtable.ControlEventArgs) '按钮1_单击
        ' The two pipe-separated field lists name the source fields and the receiving fields in
        ' the same order, two entries each.
        OO_00oOO.Vars("通用模块_传递窗口名称") = "部门管理编辑节点"
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "营销中心管理干部工号|营销中心管理干部姓名"
        OO_00oOO.Forms("通用模块_人员信息_查询").Open()

    End Sub

    Public Sub AYXHLk2KYfuuvKW7T(ByVal e As Foxtable.ControlEventArgs) '按钮1_单击
        Dim logisticsstr = e.Form.Controls("logistics").Value
        If logisticsstr = "" Then
            MessageBox.Show("请先选择物流公司！")
            Exit Sub
        End If
        Dim table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        Dim ofd As New OpenFileDialog
        ofd.Filter = "Excel文件|*.xls;*.xlsx"
        Dim filename As String
        If ofd.ShowDialog = DialogResult.OK Then
            filename = ofd.FileName
        Else
            Return '没有选择文件退出
        End If
        ' The filter is reset and every row deleted before the columns are dropped, so the grid
        ' starts empty with no old fields.
        table.Filter = "1=1"
        table.DataTable.DeleteFor("1=1")
        ' Column names are copied into a list first, so the columns are not deleted while
        ' table.Cols is being enumerated.
        Dim cols As List(Of String) = New List(Of String)
        For Each tableCol As Foxtable.Col In table.Cols
            cols.Add(tableCol.Name)
        Next
        For Each n In cols
            table.DataTable.DataCols.Delete(n) '删除list的列
        Next

        Dim rowcountmax = 1000
        Dim book As Foxtable.XLS.Book = New Foxtable.XLS.Book(filename)
        Dim sheetindex = 0
        Dim sheet = book.Sheets(sheetindex)
        Dim dictionary As New Dictionary(Of Integer, String)
        Dim row, col, columncount
        Dim xlsValue As String = ""  '缓存Excel的值
        ' Header row 0 is scanned from column 0 to column 50 and stops at the first blank header.
        ' The dictionary maps each sheet column index to the new field name that receives it.
        For col = 0 To 50
            xlsValue = sheet(0, col).Text.Trim
            If xlsValue = "" Then
                columncount = col
                Exit For
            End If
            dictionary.Add(col, xlsValue)
            table.DataTable.DataCols.Add(xlsValue, GetType(String), 255) '添加字段，默认字符串，长度255，注意如果已有则抛出异常
        Next

        ' The two result fields are added only when the sheet's header row did not already create
        ' them.
        If table.DataTable.DataCols.Contains("匹配结果") Then
        Else
            table.DataTable.DataCols.Add("匹配结果", GetType(String), 255) '添加字段，默认字符串，长度255，注意如果已有则抛出异常
        End If
        If table.DataTable.DataCols.Contains("关联Id") Then
        Else
            table.DataTable.DataCols.Add("关联Id", GetType(String), 255) '添加字段，默认字符串，长度255，注意如果已有则抛出异常
        End If

        ' The data-row count is found from the first blank cell in column 0. If rows 1–3 hold data
        ' and row 4 is blank, rowcountmax becomes 3. If none of rows 1–1000 is blank, it stays
        ' 1000 and later rows are not read.
        For row = 1 To rowcountmax
            If sheet.Item(row, 0).Text = "" Then
                rowcountmax = row - 1
                Exit For
            End If
        Next


        Dim tableRow As Foxtable.Row
        ' A zero count means the first cell of sheet row 1 is blank, so there is no data to
        ' import.
        If rowcountmax = 0 Then
            MessageBox.Show("文件数据异常！")
            Exit Sub
        End If
        ' The table was emptied above, so the new rows take positions 0 to N-1. Sheet row r
        ' therefore goes to table row r-1, and the header row is skipped.
        table.AddNew(rowcountmax)
        For row = 1 To rowcountmax
            tableRow = table.Rows(row - 1)
            For col = 0 To dictionary.Count - 1
                tableRow.Item(dictionary(col)) = sheet(row, col).Text
            Next

        Next


    End Sub

    Public Sub AwtJtNwGZrBv31rUJ(ByVal e As Foxtable.ControlEventArgs) '按钮1_单击
        Dim fil As String
        Dim nian = e.Form.Controls("年度").text
        Dim yue = e.Form.Controls("月份").text

        
        
        fil = "年度= " & nian & " and 月份 = " & yue & " and 员工姓名 like '%" & e.Sender.Text & "%'"
        ' Year and month go into the filter unquoted, so those controls must hold numeric text.
        ' Search text, with its quotes doubled, is matched against name or 工号. Empty text filters
        ' by period only. All three tables get the same filter, so each needs these columns.
        If e.Sender.Text <> "" Then
            fil = "年度= " & nian & " and 月份 = " & yue & " and (员工姓名 like '%" & e.Sender.Text.Replace("'", "''") & "%' or 工号 like '%" & e.Sender.Text.Replace("'", "''") & "%')"
        Else 
            fil = "年度= " & nian & " and 月份 = " & yue 
            
        End If

        
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = fil
        OO_00oOO.Tables(e.Form.Name & "_Table2").Filter = fil
        OO_00oOO.Tables(e.Form.Name & "_Table3").Filter = fil
    End Sub

    Public Sub AVRId58xibTQeulfc(ByVal e As Foxtable.ControlEventArgs) '保存1_单击
        Dim table As Foxtable.Table
        table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        If table.Current Is Nothing Then
            MsgBox("未选中数据")
            Exit Sub
        End If

        Dim doctor_idv = e.Form.Controls("doctor_id").value
        Dim currentRow = table.Current
        ' is_default marks one row per table as the default, and the current row is only promoted
        ' if it is not already the default.
        If currentRow.Item("is_default") = 1 Then
            MsgBox("已经是默认数据,无需变更")
            Exit Sub
        End If
        Dim oldIndex = table.FindRow("is_default = 1")
        If oldIndex = -1 Then
        Else
            ' The timestamp is written before the flag is cleared because each line looks the row
            ' up again with FindRow("is_default = 1"). If the flag were cleared first, the second
            ' lookup would return -1.
            table.Rows(table.FindRow("is_default = 1")).Item("last_update_time") = Now
            table.Rows(table.FindRow("is_default = 1")).Item("is_default") = 0
        End If

            
        currentRow.Item("is_default") = 1
        currentRow.Item("last_update_time") = Now
        table.Save()
       
        ' After saving, the doctor_id value is passed to 更新医生类型, and button1 is clicked so its
        ' handler runs again.
        Functions.Execute("更新医生类型", doctor_idv)
        e.Form.Controls("button1").performClick
    End Sub

    Public Sub ABPMbJsjEXmua4qT4(ByVal e As Foxtable.ControlEventArgs) '按钮2_单击
        OO_00oOO.Forms("市场管理_日报自定义列").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub ApNj9HK7tNGu90mKg(ByVal e As Foxtable.ControlEventArgs) '文本框数据 _文本改变事件

        Dim value = EscapeLikeFilterText(e.Sender.text)

        Dim filterStr As String
        ' Each column adds " or <col> like '%text%'", so the string starts with a spare " or ".
        For Each col As String In {"cInvName", "cInvStd", "alias", "CAS"}
            filterStr &= " or " & col & " like '%" & value & "%'"
        Next
        ' Trimming removes that lead: the space goes first, then the leading "o", then the "r".
        ' This leaves " cInvName like …", where the remaining space is harmless. The trailing
        ' quote stops the trims from touching the end.
        filterStr = filterStr.Trim.Trim("o").Trim("r")
        Dim wName As String = e.Form.Controls("wName").text
        Dim wNameFilter As String
        ' With 全部, wNameFilter stays unset and the filter is just the bracketed text condition.
        If wName = "全部" Then
            '不需要过滤
        Else
            wNameFilter = " and wName = '" & wName & "'"
        End If

        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "(" & filterStr & ")" & wNameFilter

    End Sub

    Public Sub AIOZRwkQTRq1TPp2J(ByVal e As Foxtable.FormEventArgs) '窗体_加载
        ' The type text and id are taken from Vars that the opening form set beforehand.
        e.Form.Controls("fType").text = OO_00oOO.Vars("窗口传递参数文本")
        e.Form.Controls("wId").text = OO_00oOO.Vars("窗口传递参数数字")

        Dim fType = e.Form.Controls("fType").text
        If fType = "退库单" Then
            e.Form.Controls("退库单说明").text = "退库单供应商和 " & vbCrLf & "公司非必填"
        Else
            e.Form.Controls("退库单说明").text = ""
        End If
        
    End Sub

    Public Sub AoPui1tWEN0obZSli(ByVal e As Foxtable.ControlEventArgs) '非销离职邮件_点击
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_非销入职通知模板编辑") = True Then
        Else
            MessageBox.Show("你没有权限")
            Exit Sub
        End If

        ' The template name is placed in Vars before the template form is shown.
        OO_00oOO.Vars("窗口传递参数文本") = "非销离职邮件模板"
        OO_00oOO.Forms("通用邮件模板新").Show(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub Ay1Q8l6unSglBrAcC(ByVal e As Foxtable.ControlEventArgs) '搜索_文本改变事件
        ' Each text change reloads the active sales staff whose number or name holds the text,
        ' earliest hire date first.
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 劳资雇佣状态  = '在职' and 职员身份='销售' and (员工编号 like '%" & e.Sender.Text.Replace("'", "''") & "%' or 员工姓名 like '%" & e.Sender.Text.Replace("'", "''") & "%') "
        ' The load order is set before Load so that one reload applies both the filter and the
        ' order.
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 入职日期 asc "
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub A8v9F3zWEkpPbF6gf(ByVal e As Foxtable.FormEventArgs) '窗体_加载
        ' _Identify comes from Vars, and the header function is called on all three tables, with a
        ' table name passed for Table1 and Table3 only.
        e.Form.Controls("_Identify").value = OO_00oOO.Vars("窗口传递参数数字")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1", "lyg_hr_evaluate_result_brief")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table3", "lyg_hr_evaluate_result_brief")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table2")
    End Sub

    Public Sub AlJKjqJIWfAJionCn(ByVal e As Foxtable.ControlEventArgs) '标准状态_单击
        Dim row As Row
        ' Clears the check mark on every row of Table1.
        For Each row In OO_00oOO.Tables(e.Form.Name & "_Table1").Rows
            row.Checked = False
        Next
    End Sub

    Public Sub AhHu2nxovoklzhcfK(ByVal e As Foxtable.ControlEventArgs) '批量修改_单击
        Dim table As Foxtable.Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' The 状态 column must exist before the loop writes to it, so it is added when missing.
        If table.Cols.Contains("状态") Then
        Else
            table.DataTable.DataCols.Add("状态", GetType(String), 50)
        End If
        Dim row As Foxtable.Row
        For Each row In table.Rows

            row.Item("状态") = "编辑"

        Next
        ' button6 is clicked only after every row is marked 编辑, so its handler sees them all
        ' marked.
        e.Form.Controls("button6").performClick

    End Sub

    Public Sub AqTpz956p9EhY2PjO(ByVal e As Foxtable.ControlEventArgs) '_文本改变事件 _文本改变事件
        ' 费用 can be edited only when the sender's text is 非固定; any other value disables it.
        If e.Sender.text = "非固定" Then
            e.Form.Controls("费用").Enabled = True
        Else
            e.Form.Controls("费用").Enabled = False
        End If
    End Sub

    Public Sub AtGzOIobQDPCUvW1s(ByVal e As Foxtable.ControlEventArgs) '11_单击
    OO_00oOO.Forms("销售模块_提成特殊计算规则配置_列表").Show( Integer.MaxValue,  Integer.MaxValue)

    End Sub

    Public Sub AvbKcrHNDQUgSm3Y2(ByVal e As Foxtable.ControlEventArgs) '10_单击
    MsgBox("暂不支持")

    End Sub

    Public Sub AuFBby90pPl7RifGZ(ByVal e As Foxtable.ControlEventArgs) '_文本改变事件 _文本改变事件
        ' The total is recomputed from the three count controls each time this handler runs.
        e.Form.Controls("总数量").value = e.Form.Controls("粉尘螨").value + e.Form.Controls("阳性对照").value + e.Form.Controls("阴性对照").value
    End Sub

    Public Sub AH1Q9l6151xUz2ILe(ByVal e As Foxtable.ControlEventArgs) '选择出库单_单击
        ' The current wId is handed through Vars to the outbound-order picker before it opens.
        OO_00oOO.Vars("窗口传递参数数字") = e.Form.Controls("wId").value
        Functions.Execute("打开窗口通用方法", "物料管理_退库选择出库单信息", 1)

    End Sub

    Public Sub AhofQ9u9sMFleVsPb(ByVal e As Foxtable.ControlEventArgs) '结余三_鼠标进入
        e.Sender.ShowToolTip("该数据自动计算,为当年计划数同比上年预估数增长率", 1500)
    End Sub

    Public Sub AIz66GFG6E5DuWboS(ByVal e As Foxtable.ControlEventArgs) '添加_单击
        ' Field names are comma-separated, while the header list pairs each field with a column
        ' width, separated by pipes.
        OO_00oOO.Vars("窗口传递人员字段") = "员工编号,员工姓名"
        OO_00oOO.Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100"
        OO_00oOO.Vars("窗口传递人员字段条件") = "雇佣状态='在职' and 职员身份='销售' "
        
        ' The current form is named as the receiver, so the chosen 员工编号 goes back to this form's
        ' staffId control.
        OO_00oOO.Vars("通用模块_传递窗口名称") = e.Form.Name
        OO_00oOO.Vars("通用模块_传递数据来源字段") = "员工编号"
        OO_00oOO.Vars("通用模块_传递控件接收字段") = "staffId"
        OO_00oOO.Forms("通用模块_人员信息_全自定义查询").Show( Integer.MaxValue,  Integer.MaxValue)

    End Sub

    Public Sub Ay7L92Co9fA06fZxc(ByVal e As Foxtable.FormEventArgs) '窗体_加载
        ' Only rows whose ydd.beDel is 0 are loaded when the form opens.
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "ydd.beDel=0 "
        OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub AEbgzeZGew3K9pmeE(ByVal e As Foxtable.ControlEventArgs) '按钮3_单击
    OO_00oOO.Forms("商务模块_客户管理_新增客户").Open( Integer.MaxValue,  Integer.MaxValue)

    End Sub

    Public Sub AFFmetEy5iztRQhw0(ByVal e As Foxtable.ControlEventArgs) '标准状态_单击
    ' Reloads Table1 with every row whose _Identify has a value.
    OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
    OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
    End Sub

    Public Sub AWRiBg6uVv3oF51d1(ByVal e As Foxtable.ControlEventArgs) '按钮33_单击
        ' The permission result is used as the condition directly; without the permission, only a
        ' refusal message is shown.
        If Functions.Execute("ZMQX", "【劳资_日常工作_特殊销售再离职流程表_劳资专员】") Then
            MsgBox("请前往人员档案模块中发送销售离职交接清单")
        Else
            MessageBox.Show("当前的操作人不是你,无权操作!")
        End If


        
  
    End Sub

End Module
