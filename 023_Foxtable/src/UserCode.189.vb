' Event handlers for Foxtable forms and controls that read values from controls or from the shared
' Vars store, load and configure tables named after the form plus "_Table1" or "_Table2", or open
' other forms. Handlers that open another form pass it data through Vars entries, so those entries
' must be set before the target form opens and reads them. Option Compare Text makes string
' comparisons in this module case-insensitive.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
    Public Sub A0VguBi7s6uB6G3V6(ByVal e As Foxtable.ControlEventArgs) '
        Dim sql$
        ' The "y" and "m" texts are converted to Integer, so empty or non-numeric text throws
        ' before anything loads.
        Dim Year As Integer = e.Form.Controls("y").text
        Dim Mouth As Integer = e.Form.Controls("m").text

        ' The working-day count covers the whole month; for y=2024 and m=2 the range is Feb 1 to
        ' Feb 29, because DaysInMonth accounts for leap years.
        e.Form.Controls("Label11").text = "共" & Functions.Execute("工作日天数计算", New Date(Year, Mouth, 1), New Date(Year, Mouth, DateTime.DaysInMonth(Year, Mouth))) & "个工作日"
        e.Form.Controls("Label1").text = Year & "年" & Mouth & "月销售考勤数据"
        e.Form.Text = Year & "年" & Mouth & "月销售考勤"
        ' The year is compared as quoted text and the month as a number, and this filter uses the
        ' "a." prefix while the Table2 filter does not.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = sql & " a.belongedYear = '" & Year & "' and a.belongedMonth = " & Mouth & " and staffType = '销售'"
        Tables(e.Form.Name & "_Table1").DataTable.Load()

        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "belongedYear = '" & Year & "' and belongedMonth = " & Mouth & "  and staffType = '销售'"
        Tables(e.Form.Name & "_Table2").DataTable.Load()
        ' Sorting by 在职状态 comes after Load so that the newly loaded rows are ordered.
        Tables(e.Form.Name & "_Table2").Sort = "在职状态"
    End Sub

    Public Sub AFrllFIQcbPAccMxC(ByVal e As Foxtable.FormEventArgs) '
        '进销存_原材料供应商结算信息
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")
        Tables(e.Form.Name & "_Table1").DataTable.DataCols.Add("导入结果", GetType(String), 100)
        Tables(e.Form.Name & "_Table1").DataTable.DataCols.Add("匹配结果", GetType(String), 100)
    End Sub

    Public Sub AIjPNAkj0zCOkUmmu(ByVal e As Foxtable.ControlEventArgs) '
        ' The checkbox switches two controls into opposite states: checked disables GroupBox3 and
        ' enables button1, and unchecked does the reverse.
        If e.Sender.Checked Then
            e.Form.Controls("GroupBox3").Enabled = False
            e.Form.Controls("button1").Enabled = True
        Else
            e.Form.Controls("GroupBox3").Enabled = True
            e.Form.Controls("button1").Enabled = False
        End If

    End Sub

    Public Sub AnAOFFMzLXsr0012z(ByVal e As Foxtable.ControlEventArgs) '
        e.Form.Close()
    End Sub

    Public Sub ARFFzaLOroRmYLfGp(ByVal e As Foxtable.ControlEventArgs) '
        Dim sList$
        ' Years run downward from three years after the current one to 1995, and each year is
        ' preceded by "|"; in 2024 the list starts "|2027|2026".
        For i = Now.Year + 3 To 1995 Step -1
            sList += "|" & i.ToString
        Next
        e.Sender.ComboList = sList
    End Sub

    Public Sub Azp7HFLfWZk2rjE2A(ByVal e As Foxtable.ControlEventArgs) '
        Dim sd As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        sd.Filter = "Excel文件|*.xls"
        sd.FileName = "进出存上传模板"
        If (sd.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            ' The template from the project's Attachments folder overwrites any file at the chosen
            ' path and is then opened with its associated program, but only after the user
            ' confirms the dialog.
            FileSys.CopyFile(ProjectPath & "Attachments\进出存上传模板.xls", sd.FileName, True)
            Dim psi As Foxtable.Process = New Foxtable.Process
            psi.File = sd.FileName
            psi.Start()
        End If
    End Sub

    Public Sub AGLNb6lapdhFe4oLb(ByVal e As Foxtable.FormEventArgs) '
        '进销存_出库单明细_添加_表单
        Dim iID As Integer = Vars("窗口传递参数数字")
        e.Form.Controls("id").value = iID
    End Sub

    Public Sub AXusaYfyCYHJSUfuo(ByVal e As Foxtable.FormEventArgs) '
        '绝对按的元素：dDateStart,dDateEnd

        e.Form.Controls("dDateStart").value = Now.Date.AddMonths(-1)
        e.Form.Controls("dDateEnd").value = Now.Date
        '进销存_入库单明细_新查询全部_表单
        Dim dStart As Date = e.Form.Controls("dDateStart").value
        Dim dEnd As Date = e.Form.Controls("dDateEnd").value
        '相应table设置,进销存_入库单明细_新查询全部_Table1

        Dim tb As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        Dim sFields() As String = Split("cCode|cEnterTime|cVenName|cInvCode|cInvName|cInvUnit|cInvStd|cInvNum|cInvCompany|iUnitCost|iSum", "|")
        Dim sHeader() As String = Split("入库单号|入库时间|供应商名称|存货编码|存货名称|单位|规格|实收|所属公司|不含税单价|总价", "|")

        ' Field names and captions pair by index, so both lists must keep the same count and
        ' order.
        For i As Integer = 0 To sFields.Length - 1
            tb.Cols(sFields(i)).Caption = sHeader(i)
        Next
        tb.DataTable.BuildHeader()
        tb.DataTable.LoadFilter = "cEnterTime >'" & dStart & "'"
        tb.DataTable.Load()
        tb.Sort = "cEnterTime desc"
        ' Which columns are visible, and their widths, come from the text of the "header" control.
        Tables(e.Form.Name & "_Table1").SetColVisibleWidth(e.Form.Controls("header").text)

        ' Registers a style named 已调用 with lime and black colors for rows that are given that
        ' style.
        tb.DataTable.AddUserStyle("已调用", Color.Lime, Color.Black)
    End Sub

    Public Sub A20n3oRU7BqpNBrtu(ByVal e As Foxtable.ControlEventArgs) '
        Forms("行政模块_档案管理_文件提醒").Open()
    End Sub

    Public Sub AZvH6DoPJZJabCoLv(ByVal e As Foxtable.ControlEventArgs) '
        '选择控件绑定下的DateTimePicker()单击
        '绝对按的元素：DateTimePicker1
        '绝对按的元素：DateTimePicker1
        Dim pickedDate As Date = e.Form.Controls("DateTimePicker1").value
        If e.Form.Controls("DateTimePicker1").value Is Nothing Then
            MsgBox(1)

        End If
    End Sub

    Public Sub AFJjg5xwoSh0pJTON(ByVal e As Foxtable.ControlEventArgs) '
        ' The lookup form reads these three entries to know which form and controls to fill. The
        ' two field lists pair by position, so 员工编号 goes to staffId and 员工姓名 goes to staffName.
        Vars("通用模块_传递窗口名称") = e.Form.Name
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "staffId|staffName"
        Forms("通用模块_人员信息_查询").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AdI0yxPsQ4gzFOq5h(ByVal e As Foxtable.ControlMouseEventArgs) '
        ' An empty context menu plus disabled shortcuts block right-click and keyboard copy and
        ' paste on the underlying control.
        e.Sender.Basecontrol.ContextMenu = New ContextMenu
        e.Sender.BaseControl.ShortcutsEnabled = False
    End Sub

    Public Sub AMn8c1HYH4vT9Lkf7(ByVal e As Foxtable.ControlEventArgs) '
        MsgBox("功能关闭")
    End Sub

    Public Sub AzqXs38bfq2LRYs9p(ByVal e As Foxtable.ControlEventArgs) '
        ' Only when the permission check returns true is the template name passed through Vars and
        ' the editor shown.
        If Functions.Execute("ZMQX", "招聘_人才中心_简历库_录用通知模板编辑") Then
            Vars("窗口传递参数文本") = "应届生非销校园大使录用模板"
            Forms("通用邮件模板新").Show()
        Else
            MessageBox.Show("您没有权限")
        End If
    End Sub

    Public Sub Al46mzeJks2lSvwJV(ByVal e As Foxtable.FormEventArgs) '
        Dim obs As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        obs.Address = "http://www.editor-host.example/skin/ueditor/_examples/index.html?pwd=YOUR_PASSWORD"
    End Sub

    Public Sub AFrS3S6hAgXR1BvMs(ByVal e As Foxtable.ControlEventArgs) '
        MsgBox("暂时关闭")
    End Sub

    Public Sub AiYFmlAzUsvW0TP27(ByVal e As Foxtable.FormEventArgs) '
        ' Expects the Vars text as "lng|lat", with longitude first. Text without "|" throws when
        ' index 1 is read.
        Dim sLng As String = Vars("窗口传递参数文本").split("|")(0)
        Dim sLat As String = Vars("窗口传递参数文本").split("|")(1)
        Dim obs As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        obs.Address = ProjectPath & "Attachments\amap-syretia.html?lat=" & sLat & "&lng=" & sLng

    End Sub
End Module
