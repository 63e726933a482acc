' Form and control event handlers for a Foxtable application. Each handler receives the event's
' form and sender, and works through the shared OO_00oOO object to reach tables, forms, variables
' and named functions. Many handlers locate their grid by the form name plus "_Table1" or
' "_Table2", so a form's tables must follow that naming. Data passes between forms through the
' variable 窗口传递参数文本: one handler writes it before showing a form, and form-load handlers split it
' on "|" to fill controls. Other handlers set button state from a status, export, filter or reload
' a grid, or check permissions.
Option Compare Text
Imports System.Windows.Forms
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Each check exits before anything is stored. The employee number is written to the shared
    ''' variable before Show, so it is already in place when the SMS form opens.
    ''' </summary>
    Public Sub ArNSpyjviS5OmSjpH(ByVal e As Foxtable.ControlEventArgs)
        If OO_00oOO.Tables(e.Form.Name & "_Table2").Current Is Nothing Then
            MsgBox("未选中行")
            Exit Sub
        End If
        If OO_00oOO.Tables(e.Form.Name & "_Table2").Current.Item("公司邮箱") = "" Then
            MsgBox("公司邮箱为空格,请先开通邮箱")
            Exit Sub
        End If
        OO_00oOO.Vars.Var("窗口传递参数文本") = OO_00oOO.Tables(e.Form.Name & "_Table2").Current.Item("员工编号")
        OO_00oOO.Forms("系统_发送入职通知短信").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    ''' <summary>
    ''' Maps the sender's status text to which of button1 to button9 are enabled and whether
    ''' applyDate and remarks are editable. An unrecognised text changes nothing. For example, "已提交"
    ''' disables 1 to 6, enables 8 and 9, and leaves button7 as it was.
    ''' </summary>
    Public Sub AS4AowxCIhq7dRvft(ByVal e As Foxtable.ControlEventArgs)
        Dim text As String = e.Sender.text
        If text = "暂存" Then
            For a As Integer = 1 To 7
                e.Form.Controls("button" & a).Enabled = True
            Next
            e.Form.Controls("button8").Enabled = False
            e.Form.Controls("button9").Enabled = False
            e.Form.Controls("applyDate").ReadOnly = False
            e.Form.Controls("remarks").ReadOnly = False
        ElseIf text = "已提交" Then
            For a As Integer = 1 To 5
                e.Form.Controls("button" & a).Enabled = False
            Next
            e.Form.Controls("button6").Enabled = False
            e.Form.Controls("button8").Enabled = True
            e.Form.Controls("button9").Enabled = True
            e.Form.Controls("applyDate").ReadOnly = True
            e.Form.Controls("remarks").ReadOnly = True
        ElseIf text = "已领料" Then
            For a As Integer = 1 To 6
                e.Form.Controls("button" & a).Enabled = False
            Next
            ' For "已领料", button7 is again left untouched while every other button is disabled.
            For a As Integer = 8 To 9
                e.Form.Controls("button" & a).Enabled = False
            Next
            e.Form.Controls("applyDate").ReadOnly = True
            e.Form.Controls("remarks").ReadOnly = True
        ElseIf text = "作废" Then
            For a As Integer = 1 To 9
                e.Form.Controls("button" & a).Enabled = False
            Next
            e.Form.Controls("applyDate").ReadOnly = True
            e.Form.Controls("remarks").ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' A cancelled dialog does nothing. Otherwise the visible rows of Table1, with row numbers,
    ''' cell styles and merged ranges, are saved to a sheet named 人员架构.
    ''' </summary>
    Public Sub ApiYIRPB3Pmq4Kpdn(ByVal e As Foxtable.ControlEventArgs)
        Dim xlsFileDialog As New SaveFileDialog
        xlsFileDialog.Filter = "Excel文件|*.xls"
        If xlsFileDialog.ShowDialog = DialogResult.OK Then
            Dim f As New SaveExcelFlags
            f.RowNumber = True
            f.CellStyle = True
            f.VisibleOnly = True
            f.MergedRanges = True
            OO_00oOO.Tables(e.Form.Name & "_Table1").SaveExcel(xlsFileDialog.FileName, "人员架构", f)

            ' After saving, the written file is opened with its associated program.
            Dim p As New Foxtable.Process
            p.File = xlsFileDialog.FileName
            p.Start()
        End If
    End Sub

    ''' <summary>
    ''' Expects "form|control" or "form|control|ids". With fewer than two parts, index (1) throws.
    ''' Parts beyond the third are ignored.
    ''' </summary>
    Public Sub Acy2yG7EIncEr7le6(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("来源窗口名").text = OO_00oOO.Vars.Var("窗口传递参数文本").split("|")(0)
        e.Form.Controls("来源控件名").text = OO_00oOO.Vars.Var("窗口传递参数文本").split("|")(1)
        If OO_00oOO.Vars.Var("窗口传递参数文本").split("|").length = 2 Then
            e.Form.Controls("来源选项").text = ""
        Else
            e.Form.Controls("来源选项").text = OO_00oOO.Vars.Var("窗口传递参数文本").split("|")(2)

            ' With a third part, it is read as comma-separated device ids, and every row of Table1
            ' is checked or unchecked to match. For example, "A|B|3,7" checks only rows whose 设备id
            ' is 3 or 7.
            Dim 源表 As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
            Dim 设备idList As New List(Of String)
            设备idList.AddRange(e.Form.Controls("来源选项").text.split(","))
            For Each dr As Row In 源表.Rows
                ' List.Contains matches exact strings, so "3, 7" yields " 7" and leaves the row
                ' with id 7 unchecked.
                If 设备idList.Contains(dr.Item("设备id")) Then
                    dr.Checked = True
                Else
                    dr.Checked = False
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the current row of the 基础工具快递管理_Table1 grid, so that table needs a current row when
    ''' this form loads.
    ''' </summary>
    Public Sub AhSevmYsgDFxNu358(ByVal e As Foxtable.FormEventArgs)
        ' Both labels are cleared first, so Label01 stays empty when the address is short.
        e.Form.Controls("Label11").text = ""
        e.Form.Controls("Label01").text = ""
        Dim sjdz As String = OO_00oOO.Tables("基础工具快递管理_Table1").Current.Item("收件地址")
        ' Splits the address at 17 characters. A 20-character address puts 17 characters in
        ' Label11 and the last 3 in Label01. At 17 or fewer, all of it goes to Label11.
        If sjdz.Length > 17 Then
            e.Form.Controls("Label11").text = sjdz.Substring(0, 17)
            e.Form.Controls("Label01").text = sjdz.Substring(17, sjdz.Length - 17)
        Else
            e.Form.Controls("Label11").text = sjdz
        End If

        '寄件
        e.Form.Controls("寄件人").text = OO_00oOO.Tables("基础工具快递管理_Table1").Current.Item("寄件人")
        e.Form.Controls("寄件单位").text = OO_00oOO.Tables("基础工具快递管理_Table1").Current.Item("寄件单位")
        e.Form.Controls("寄件地址").text = OO_00oOO.Tables("基础工具快递管理_Table1").Current.Item("寄件地址")
        e.Form.Controls("寄件人联系电话").text = OO_00oOO.Tables("基础工具快递管理_Table1").Current.Item("寄件人联系电话")

        '收件
        e.Form.Controls("收件人").text = OO_00oOO.Tables("基础工具快递管理_Table1").Current.Item("收件人")
        e.Form.Controls("收件单位").text = OO_00oOO.Tables("基础工具快递管理_Table1").Current.Item("收件单位")
        e.Form.Controls("收件人联系电话").text = OO_00oOO.Tables("基础工具快递管理_Table1").Current.Item("收件人联系电话")
    End Sub

    Public Sub Azc38Q1ZdwEWNjKOZ(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("销量模块_畅皓查询未报量市场").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AXylEm3gNqqqjrRQa(ByVal e As Foxtable.ControlEventArgs)
        Dim text As String = e.Sender.text
        Dim tbl As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Matches the text anywhere in 学校 or 安排招聘人员. Single quotes are doubled so the filter
        ' expression stays valid: O'Neil becomes 'O''Neil'.
        tbl.Filter = "学校 like '%" & text.Replace("'", "''") & "%' or 安排招聘人员 like '%" & text.Replace("'", "''") & "%'"
    End Sub

    Public Sub ApMDhLdAOSMNEP5OE(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub AwAmsGW6fg92upMYg(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("label1").text = e.Sender.text
    End Sub

    Public Sub AbQgLPuKGEJZ6EBXF(ByVal e As Foxtable.ControlEventArgs)
        ' The clicked control's name, not its text, becomes the status value.
        OO_00oOO.Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
        e.Form.Close()
    End Sub

    Public Sub AL4dL8HeipkhXdTGi(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("抄送人工号").Value = ""
        e.Form.Controls("抄送人姓名").Value = ""
    End Sub

    Public Sub A9AQQSoFdjp6bdnil(ByVal e As Foxtable.ControlEventArgs)
        ' The ZMQX function gates the edit. With permission, a missing current row returns
        ' silently; otherwise 人员类别 is set and the row is saved at once.
        If OO_00oOO.Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            If OO_00oOO.Tables(e.Form.Name & "_Table1").Current Is Nothing Then Exit Sub
            OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Item("人员类别") = "黄色"
            OO_00oOO.Tables(e.Form.Name & "_Table1").Current.Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub

    Public Sub AGMKhRcDKDgXPMi3k(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ComboList = OO_00oOO.Functions.Execute("获取下拉有效年", 2019)
    End Sub

    Public Sub AFNjjRop1rVflrEtb(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("市场管理_查看未填写日汇报人员").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub AGe7BvkiDPkMHpwFr(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub Az4nptfqByxA8ohAv(ByVal e As Foxtable.FormEventArgs)
        ' Fields are filled only when the variable holds "|", and any text after a second "|" is
        ' ignored.
        If OO_00oOO.Vars.Var("窗口传递参数文本").contains("|") Then
            e.Form.Controls("personName").text = OO_00oOO.Vars.Var("窗口传递参数文本").split("|")(0)
            e.Form.Controls("customerBankNum").text = OO_00oOO.Vars.Var("窗口传递参数文本").split("|")(1)
        End If
    End Sub

    Public Sub A0OuC8M7XCjQw63se(ByVal e As Foxtable.ControlEventArgs)
        ' The window opens only after the ZMQX permission check passes.
        If OO_00oOO.Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_查看岗前人员") Then
            OO_00oOO.Functions.Execute("打开窗口通用方法", "市场安排总览_查看岗前人员", 1)
        Else
            MsgBox("你没有权限")
        End If
    End Sub

    Public Sub Ak2zrDbimY1vAK3NT(ByVal e As Foxtable.ControlEventArgs)
        ' Builds the load filter from optional parts joined with AND. An empty device id adds no
        ' condition.
        Dim dId As String = e.Form.Controls("device_id").text.trim
        Dim filterList As New List(Of String)
        If dId = "" Then
        Else
            filterList.Add("device_id like '%" & dId.Replace("'", "''") & "%'")
        End If
        If e.Form.Controls("startDate").value IsNot Nothing Then
            ' The start bound is strict, so records exactly at startDate are excluded.
            filterList.Add("creation_date > '" & e.Form.Controls("startDate").value & "'")
        End If
        If e.Form.Controls("endDate").value IsNot Nothing Then
            ' Adding one day to endDate includes the whole end day. For example, an end of the 5th
            ' becomes "< the 6th".
            filterList.Add("creation_date < '" & e.Form.Controls("endDate").value.adddays(1) & "'")
        End If
        ' This condition is always present, so the joined filter is never empty.
        filterList.Add("id is not null")

        Dim tbl As Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        tbl.DataTable.LoadFilter = String.Join(" AND ", filterList.ToArray)
        tbl.DataTable.LoadOrder = "id desc"
        ' With LoadOrder "id desc", this loads the 5000 highest ids. The grid is then re-sorted by
        ' creation_date for display.
        tbl.DataTable.LoadTop = 5000
        tbl.DataTable.Load()
        tbl.Sort = "creation_date desc"
    End Sub

End Module
