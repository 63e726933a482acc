' Event handlers for Foxtable forms, most of which locate their grid as the form's name plus
' "_Table1" (or "_Table2"). They filter that grid from search text, set column captions and load
' filters when a form opens, export grids to Excel, and open other windows. Values move between
' windows through the shared Vars collection. For example, "编辑器校验" is reset by one handler and
' read by the editor handler, and the mail handler clears its mail entries after use. Option
' Compare Text makes every string comparison here, such as Vars(...) <> "", case-insensitive.
Option Compare Text

Imports System.Data.OleDb
Imports C1.C1Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Security.Cryptography
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Web
Imports C1.C1Zip
Imports C1.C1Report
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports Foxtable
Partial Public Module UserCode

    ''' <summary>
    ''' Concatenating with "" turns Nothing into an empty string before single quotes are doubled,
    ''' so typed text cannot close the quoted filter literal early; O'Neil becomes O''Neil.
    ''' </summary>
    Private Function EscapeQuotes(ByVal value As Object) As String
        Return ("" & value).Replace("'", "''")
    End Function

    Public Sub ALHPDLjuSax5198Xp(ByVal e As Foxtable.ControlEventArgs)
        Dim name As String = EscapeQuotes(e.Sender.text)

        '拼接部分筛选公式
        Dim subFilter As String
        ' Matches the text anywhere in either column; typing 12 gives "staffId like '%12%' or
        ' staffName like '%12%'".
        subFilter = "staffId like '%" & name & "%' or staffName like '%" & name & "%'"

        '填写需过滤的表名称
        Tables(e.Form.Name & "_Table1").Filter = subFilter
    End Sub

    Public Sub AI4CPHgdkgONBP6NT(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("checkResult").text = "待验证"
    End Sub

    Public Sub AW1XsW88lgQeUBr9d(ByVal e As Foxtable.ControlEventArgs)

        Forms("个人工具_收货地址录入").Open()

        Forms("个人工具_收货地址录入").Show()

    End Sub

    Public Sub AJSVwbub3G1kaAuTB(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.OpenDropDown()
    End Sub

    Public Sub AB57dNsjmETUGVknx(ByVal e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "明远"

        Forms("销售模块_销量上报审核").Show()

    End Sub

    Public Sub AKzxfunHemIzuGAaq(ByVal e As Foxtable.ControlEventArgs)
        ' Builds one "like" clause per column name in the array, so adding a name to the array
        ' extends the search.
        Dim name As String = EscapeQuotes(e.Sender.text)
        Dim subFilter As String
        Dim fieldNames As String() = {"员工姓名", "员工编号"}
        For Each fieldName As String In fieldNames
            ' subFilter starts as Nothing, which concatenates as "", so after the loop it reads "
            ' or 员工姓名 like '%x%' or 员工编号 like '%x%'".
            subFilter += " or " & fieldName & " like '%" & name & "%'"
        Next


        ' Trim drops the leading space, then the o and r characters at the front; the string
        ' always ends with a quote, so only the leading "or" is removed, leaving "员工姓名 like ...".
        subFilter = subFilter.Trim.Trim("o"c).Trim("r"c)  '这是是为了把第一个 " or " 替换掉

        Tables(e.Form.Name & "_Table1").Filter = subFilter
    End Sub

    Public Sub AspaS2ubDAOqBKj6f(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
    Public Sub ADYGdYQjZGjcajEIi(ByVal e As Foxtable.FormEventArgs)


        ' Defaults to the previous month; in January, AddMonths(-1) gives month 12 of the prior
        ' year.
        e.Form.Controls("belongedYear").value = Now.AddMonths(-1).Year
        e.Form.Controls("belongedMonth").value = Now.AddMonths(-1).Month
        ' Captions and column names are parallel arrays of ten each; index i pairs them, so both
        ' must change together.
        Dim initCaption As String() = {"配送商业", "二级分销", "三级分销", "规格", "数量", "匹配规格", "省份", "年", "月", "流向日期"}
        Dim cols As String() = {"firstSalor", "secondSalor", "thirdSalor", "drugNameOrigin", "cNum", "drugName", "province", "belongedYear", "belongedMonth", "directionDate"}
        '批量设置表头
        For i As Integer = 0 To initCaption.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(cols(i)).Caption = initCaption(i)
        Next
        '更新表头
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
        ' Year and month are numbers, so they go in unquoted; only rows with beUsed = 1 for that
        ' period are fetched, and BuildHeader runs first so the new captions apply to the grid.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beUsed = 1 and belongedYear =" & e.Form.Controls("belongedYear").value & " and belongedMonth =" & e.Form.Controls("belongedMonth").value
        Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub

    Public Sub Aii1NqIgbb6rHwRfJ(ByVal e As Foxtable.TreeViewEventArgs)
        ' The node's Name is used as a code prefix, so the grid shows every item whose 存货编码 begins
        ' with it.
        Dim invId As String = (DirectCast(e.Node, CustomTreeNodeProperty)).Name

        Tables(e.Form.Name & "_Table1").Filter = "存货编码 Like '" & invId & "%'"

    End Sub

    Public Sub AmfUfyEdTcPFun112(ByVal e As Foxtable.ControlEventArgs)
        Dim name As String = EscapeQuotes(e.Sender.text)
        Dim subFilter As String
        Dim fieldNames As String() = {"companyShortName", "companyName", "formNum"}
        For Each fieldName As String In fieldNames
            ' Same clause building as the staff search, over three company and form columns.
            subFilter += " or " & fieldName & " like '%" & name & "%'"
        Next


        subFilter = subFilter.Trim.Trim("o"c).Trim("r"c)  '这是是为了把第一个 " or " 替换掉

        Tables(e.Form.Name & "_Table1").Filter = subFilter
    End Sub

    Public Sub ACFfFrUqIbK7rMu2e(ByVal e As Foxtable.ControlEventArgs)
        ' The window opens only when the permission function returns True for this key; otherwise
        ' the user is told they lack permission.
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_岗位管理") Then
            Forms("V招聘模块_简历库_岗位管理").Open()
        Else
            System.Windows.Forms.MessageBox.Show("你没有权限")
            Return
        End If
    End Sub
    Public Sub AwDBWxAPqclcw6ZwA(ByVal e As Foxtable.FormEventArgs)
        ' The menu id is read from a shared variable that must be set before this form opens.
        Dim menuId As Integer = Vars("窗口传递参数数字")
        e.Form.Controls("eId").value = menuId

        '设置维护表表头
        Dim initCaption As String() = {"物料编号", "物料名称", "规格型号", "主单位", "第二单位", "比例", "是否批次相关", "备注"}
        Dim cols As String() = {"cInvId", "cInvName", "cInvStd", "cInvUnit", "cInvUnit2", "cInvUnit2Num", "isBatch", "remarks"}
        '批量设置表头
        For i As Integer = 0 To cols.Length - 1
            ' The loop is bounded by cols.Length; both arrays hold eight entries.
            Tables(e.Form.Name & "_Table1").Cols(cols(i)).Caption = initCaption(i)
        Next

        '更新表头
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
    End Sub
    Public Sub AEhwJnapIRDCVVvYX(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        ' "id is not null" loads every row that has an id; the descending sort then puts the
        ' highest ids first.
        table.DataTable.LoadFilter = "id is not null"
        table.DataTable.Load()

        table.Sort = "id desc"
    End Sub
    Public Sub AeVah722TPrkxYNvO(ByVal e As Foxtable.FormEventArgs)
        ' When a calling window was recorded and the send result is "成功", that window's 邮件发送结果
        ' control is set to 1 so it can see the outcome.
        If ((Vars("邮件发送传递窗口名")) IsNot Nothing) And (Vars("邮件发送传递窗口名") <> "") Then
            If (Forms(Vars("邮件发送传递窗口名")).ExistControl("邮件发送结果")) And (Vars("邮件发送结果") = "成功") Then
                Forms(Vars("邮件发送传递窗口名")).Controls("邮件发送结果").text = 1
            End If
        End If

        ' Every mail variable is cleared so the next send does not reuse recipients, content or
        ' attachments.
        Vars("发件人") = ""
        Vars("收件人") = ""
        Vars("抄送人") = ""
        Vars("密抄") = ""
        Vars("邮件标题") = ""
        Vars("邮件内容") = ""
        Vars("邮件概述") = ""
        Vars("附件路径") = ""
        Vars("邮件发送传递窗口名") = ""
        Vars("邮件发送结果") = ""

    End Sub
    Public Sub AfU6lhIouOSUeg8gN(ByVal e As Foxtable.FormEventArgs)
        ' Resets the flag so the editor handler loads the stored content into the editor once.
        Vars("编辑器校验") = 0
    End Sub
    Public Sub A46ywEbJ8r3GouMlq(ByVal e As Foxtable.FormEventArgs)
        ' The Frames.Count check avoids indexing frame 0 before the editor page has built its
        ' frame.
        If e.Form.ExistControl("WebBrowser1") Then
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                ' While the flag is 0, the stored 内容暂存 text is pushed into the editor body once,
                ' and the flag is then set to 1.
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("内容暂存").text
                    Vars("编辑器校验") = 1
                End If
                ' On every call the editor's HTML is copied back into 内容暂存, keeping that control
                ' current with the user's edits.
                e.Form.Controls("内容暂存").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If
        End If
    End Sub
    Public Sub AZice6Z1FxSyHR55F(ByVal e As Foxtable.ControlEventArgs)
        '设置过滤
        Tables("内勤模块_手机及卡号管理_Table1").DataTable.LoadFilter = "手机状态 = '在库'"

        '加载数据
        Tables("内勤模块_手机及卡号管理_Table1").DataTable.Load()

        ' The count covers only rows loaded under the 在库 filter.
        MessageBox.Show("当前共有在库手机" & Tables("内勤模块_手机及卡号管理_Table1").DataTable.DataRows.Count & "部")
    End Sub
    Public Sub ANF8L0jPTNc9Ee0Oc(ByVal e As Foxtable.FormEventArgs)
        ' Shows records whose startDate is later than six months before today, oldest first.
        Tables(e.Form.Name & "_Table1").Filter = " startDate > '" & Today.AddMonths(-6) & "'"
        Tables(e.Form.Name & "_Table1").Sort = "startDate asc"


        Dim frontCaption As String() = {"当前合同_合同类型", "当前合同_开始日期", "当前合同_试用到期日期", "当前合同_劳动合同类型"}
        Dim cols As String() = {"contractType", "startDate", "trialEndDate", "laborContractType"}
        '批量设置表头
        For i As Integer = 0 To cols.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(cols(i)).Caption = frontCaption(i)
        Next

        '更新表头
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
    End Sub
    Public Sub AygYciat8EbBwMNKD(ByVal e As Foxtable.ControlEventArgs)
        ' Loads the table into the project only if it is not already present, then reloads it with
        ' a filter that fetches every row with an _Identify value.
        If Not DataTables.Contains("外部_商务流向_原始流向") Then    '按在后台设置的名称调用
            DataTables.Load("外部_商务流向_原始流向")
        End If
        '设置过滤器
        DataTables("外部_商务流向_原始流向").LoadFilter = " _Identify is not null"
        '加载数据集
        DataTables("外部_商务流向_原始流向").Load()

        Dim dlg As System.Windows.Forms.SaveFileDialog
        dlg = New System.Windows.Forms.SaveFileDialog
        dlg.Filter = "Excel|*.xls"
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            '将数据集中指定字段的数据导出到Excel文件中
            Dim exporter As New Foxtable.Exporter
            exporter.SourceTableName = "外部_商务流向_原始流向"
            exporter.Format = "Excel"
            ' Only the listed fields are exported, and the empty Filter adds no further row
            ' restriction.
            exporter.Fields = "日期,一级,二级,三级,医院,品名,数量,假流向,状态"
            exporter.Filter = ""
            exporter.FilePath = dlg.FileName
            exporter.Export()
            MessageBox.Show("导出成功")
        End If
    End Sub
    Public Sub AfDIjA4izneLJYHn1(ByVal e As Foxtable.ControlEventArgs)
        ' Marks every row of the second grid as checked.
        For Each row As Foxtable.Row In Tables(e.Form.Name & "_Table2").Rows
            row.Checked = True
        Next
    End Sub
    Public Sub AoAj9VzGNhV6MDInH(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As System.Windows.Forms.SaveFileDialog
        dlg = New System.Windows.Forms.SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim flag As Foxtable.SaveExcelFlags = New Foxtable.SaveExcelFlags
            ' Writes row numbers and cell styles and skips hidden rows and columns, so the file
            ' matches what is on screen; the file is then opened with its associated program.
            flag.RowNumber = True
            flag.CellStyle = True
            flag.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", flag)

            Dim proc As Foxtable.Process = New Foxtable.Process
            proc.File = dlg.FileName
            proc.Start()
        End If
    End Sub
    Public Sub ApnMSlmoIEDkDdAGV(ByVal e As Foxtable.ControlEventArgs)
        Dim name As String = EscapeQuotes(e.Sender.text)

        '只搜索指定多列
        Dim subFilter As String
        Dim fieldNames As String() = {"thirdSalor", "endName", "province", "city", "storageName"}
        For Each fieldName As String In fieldNames
            subFilter += " or " & fieldName & " like '%" & name & "%'"
        Next

        subFilter = subFilter.Trim.Trim("o"c).Trim("r"c)  '这是是为了把第一个 " or " 替换掉

        Tables(e.Form.Name & "_Table1").Filter = subFilter
    End Sub
    Public Sub AFBej4UVJRdl0LAfR(ByVal e As Foxtable.ControlEventArgs)
        Dim dlg As System.Windows.Forms.SaveFileDialog
        dlg = New System.Windows.Forms.SaveFileDialog
        dlg.Filter = "Excel文件|*.xls"
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Same export steps as the handler above, on this form's Table1.
            Dim flag As Foxtable.SaveExcelFlags = New Foxtable.SaveExcelFlags
            flag.RowNumber = True
            flag.CellStyle = True
            flag.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(dlg.FileName, "Sheet1", flag)

            Dim proc As Foxtable.Process = New Foxtable.Process
            proc.File = dlg.FileName
            proc.Start()
        End If
    End Sub
    Public Sub AXARQU04yIH1oTCjT(ByVal e As Foxtable.ControlEventArgs)
        ' Static keeps lastTime between calls; on the first call it holds Date.MinValue, so the
        ' interval is very large.
        Static lastTime As Date
        Dim intervalTime As TimeSpan
        intervalTime = Date.Now - lastTime


        '保存当前时间
        lastTime = System.DateTime.Now


        If intervalTime.TotalMilliseconds < 1000 Then
        End If
    End Sub
    Public Sub Agi3wfwrPGnm9V9Fk(ByVal e As Foxtable.ControlEventArgs)
        If Tables(e.Form.Name & "_table2").Current IsNot Nothing Then
            ' The deletion is saved immediately, so it cannot be undone by discarding unsaved
            ' changes.
            Tables(e.Form.Name & "_table2").Current.Delete()  '删除当前数据行
            Tables(e.Form.Name & "_table2").Save()  '保存
        Else
            MessageBox.Show("没有可供删除的数据行!")
        End If
    End Sub
    Public Sub AlTBBUYxj3d0KfUg9(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "医易网_医生月度结算合计表", 1)
    End Sub
    Public Sub AFGTAUesTmAheVXzK(ByVal e As Foxtable.ControlEventArgs)
        Dim tree As WinForm.TreeView = e.Form.Controls("TreeView1")

        '获取当前选中节点
        Dim node As WinForm.TreeNode = tree.SelectedNode

        ' Nothing is selected, so there is nothing to move.
        If node Is Nothing Then Return

        ' Level 0 is a root node, which this handler does not move.
        If node.Level = 0 Then MsgBox("根节点不支持上下移动") : Return

        '许当前节点下移
        If Not node Is Nothing Then node.MoveDown()

        'TreeView获得焦点
        tree.Select()

        '保存数据
        e.Form.Controls("保存").performClick
    End Sub
    Public Sub ACBlSZNhtZpZsV1Yu(ByVal e As Foxtable.ControlEventArgs)
        If Forms("固定资产管理").Opened Then
            ' Fills the dropdown with values of the column named after this control, taken from
            ' the main window's table, which must still be open.
            e.Sender.ComboList = Tables("固定资产管理_Table1").DataTable.GetComboListString(e.Sender.name, "", "")
        Else
            MsgBox("主窗口已关闭")
            ' Without the main window there is no list source, so this form closes.
            e.Form.Close()
        End If
    End Sub
    Public Sub Amv1ER7bDGqLxEvz5(ByVal e As Foxtable.ControlEventArgs)
        ' Loads only the worksheet rows whose 日期 equals the chosen value.
        DataTables("基础档案_工作单").LoadFilter = "日期 =  '" & EscapeQuotes(e.Sender.Value) & "'   "
        DataTables("基础档案_工作单").Load()
    End Sub
    Public Sub AtTuK68GMnbEezHMR(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the calling form name and target column joined by "|" to the selection window.
        Vars("窗口传递参数文本") = e.Form.Name & "|cInvId"
        Forms("物料管理_选择精武门物料").Show()
    End Sub
End Module
