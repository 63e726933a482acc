' Event handlers for forms in a Foxtable application, gathered in one shared module. Each handler
' answers one control or form event: it filters a table from typed text, deletes the current row,
' opens a form, prints a mid-year review or keeps an HTML editor in step with a text box. Handlers
' share state through the Vars collection and reach tables and forms by string name, often built
' as the form name plus "_Table1". Option Compare Text makes string comparisons in this module
' case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports System.Drawing
Imports Foxtable
Imports C1.C1Excel
Imports Foxtable.Util
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports prt = C1.C1Preview

Partial Public Module UserCode

    Public Sub EmployeeSearchBox_TextChanged(e As Foxtable.ControlEventArgs)
        ' Single quotes are doubled and * % [ ] are bracketed, so typed text cannot end the filter
        ' literal early or act as a wildcard. For example, O'Brien becomes O''Brien.
        Dim searchText As String = EscapeLikeFilterText(e.Sender.text)
        ' The table name comes from the calling form, so form "X" filters table "X_Table1"; the
        ' handler can be reused on any form that follows that naming.
        Dim table As Table = Tables(e.Form.Name & "_Table1")
        ' A row stays visible if any of the four columns contains the text. An empty box gives
        ' like '%%', which matches any non-null value.
        table.Filter = "员工编号 like '%" & searchText & "%' or 员工姓名 like '%" & searchText & "%' or 公司邮箱 like '%" & searchText & "%' or 部门分组 like '%" & searchText & "%'"
    End Sub

    Public Sub HospitalMapForm_Refresh(e As FormEventArgs)
    End Sub

    Public Sub DeleteCurrentRowButton_Click(e As Foxtable.ControlEventArgs)
        ' Checking Current first means that pressing the button with no row selected does nothing,
        ' instead of failing.
        If Tables(e.Form.Name & "_Table1").Current IsNot Nothing Then
            Tables(e.Form.Name & "_Table1").Current.Delete()
        End If
    End Sub

    Public Sub DeletePermissionButton_Click(e As Foxtable.ControlEventArgs)
        If Tables("基础档案_权限目录").Current IsNot Nothing Then
            Tables("基础档案_权限目录").Current.Delete()
            ' Unlike the generic delete handler above, this one saves straight away, so the
            ' deletion is written back to the permission table at once.
            Tables("基础档案_权限目录").Save()
        End If
    End Sub

    Public Sub PositionTree_NodeSelected(e As Foxtable.TreeViewEventArgs)
        ' Root nodes are ignored, so only a child node selects a position and closes the picker.
        If e.Node.Level = 0 Then
        Else
            Dim fullPath As String = e.Node.FullPath
            Dim pathParts() As String
            ' FullPath joins node texts with a backslash. For example, "销售部\经理" gives pathParts(0)
            ' = "销售部" and pathParts(1) = "经理", which fill the two combo boxes.
            pathParts = fullPath.Split("\"c)
            ' The values are written only if the resume form is open, but the picker closes either
            ' way.
            If Forms("V招聘模块_简历查看").Opened Then
                Forms("V招聘模块_简历查看").Controls("comboBox5").value = pathParts(0)
                Forms("V招聘模块_简历查看").Controls("comboBox6").value = pathParts(1)
            End If
            e.Form.Close()
        End If
    End Sub

    Public Sub EditResignationMailTemplateButton_Click(e As Foxtable.ControlEventArgs)
        ' A false result from the permission function shows the message and returns before any
        ' template form opens.
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_非销入职通知模板编辑") Then
        Else
            MessageBox.Show("你没有权限")
            Return
        End If
        ' The template name travels through Vars("窗口传递参数文本"), so it must be set before Show for
        ' the opened form to read it.
        Vars("窗口传递参数文本") = "销售离职通知邮件模板"
        Forms("通用邮件模板新").Show()
    End Sub

    Public Sub PrintMidYearReviewButton_Click(e As Foxtable.ControlEventArgs)
        ' One PrintDoc gathers a title and a form table for every row of the current table, and
        ' the whole document is then previewed once.
        Dim doc As New PrintDoc
        For Each r As Row In CurrentTable.Rows
            Dim title As New prt.RenderText
            title.Text = "2017年年中总结"
            title.Style.Font = New Font("宋体", 18, FontStyle.Bold)
            title.Style.Spacing.Top = 6
            title.Style.TextAlignHorz = prt.AlignHorzEnum.Center
            title.Style.TextAlignVert = prt.AlignVertEnum.Center
            doc.Body.Children.Add(title)

            Dim rt As New prt.RenderTable
            rt.Style.GridLines.All = New prt.LineDef
            rt.CellStyle.Spacing.All = 1
            rt.Rows.Count = 16
            rt.Cols.Count = 6
            rt.Style.Spacing.Top = 4
            rt.Style.Spacing.Bottom = 10
            rt.Cells(0, 0).Text = "姓名:"
            rt.Cells(0, 1).Text = r("被考核者")
            rt.Cells(0, 2).Text = "工号:"
            rt.Cells(0, 3).Text = r("工号")
            rt.Cells(0, 4).Text = "部门:"
            rt.Cells(0, 5).Text = r("部门")
            rt.Rows(0).Height = 6
            rt.Rows(1).Height = 6
            rt.Cells(1, 0).Text = "职位:"
            rt.Cells(1, 1).Text = r("职位")
            rt.Cells(1, 2).Text = "考核者:"
            rt.Cells(1, 3).Text = r("考核者")
            rt.Cells(1, 4).Text = "入职日期:"
            rt.Cells(1, 5).Text = r("日期")
            rt.Cells(2, 0).Text = "评估项目"
            ' Each row spans six columns: here the label takes 2 and the supervisor heading takes
            ' 4.
            rt.Cells(2, 0).SpanCols = 2
            rt.Cells(2, 2).Text = "直属上级意见"
            rt.Cells(2, 2).SpanCols = 4
            rt.Rows(2).Height = 6
            rt.Cols(0).Width = 12
            rt.Cols(1).Width = 24
            rt.Cells(3, 0).Text = "工作积极性"
            rt.Cells(3, 0).SpanCols = 2
            ' Rows 3 to 8 follow one layout: the label in columns 0–1, the example text spanning
            ' columns 2–4, and the second note in column 5.
            rt.Cells(3, 2).SpanCols = 3
            rt.Cells(3, 2).Text = "评估结果及具体事例:" & vbCrLf & r("积极性1")
            rt.Cells(3, 5).Text = "评估结果及说明:" & vbCrLf & r("积极性2")
            rt.Cells(4, 0).Text = "工作能力"
            ' Spanning four rows merges column 0 over rows 4–7, so "工作能力" appears once beside its
            ' four sub-items in column 1.
            rt.Cells(4, 0).SpanRows = 4
            rt.Cells(4, 1).Text = "学习能力"
            rt.Cells(4, 2).Text = "评估结果及具体事例:" & vbCrLf & r("学习能力1")
            rt.Cells(4, 2).SpanCols = 3
            rt.Cells(4, 5).Text = "评估结果及说明:" & vbCrLf & r("学习能力2")
            rt.Cells(5, 1).Text = "交流沟通能力"
            rt.Cells(5, 2).Text = "评估结果及具体事例:" & vbCrLf & r("沟通能力1")
            rt.Cells(5, 2).SpanCols = 3
            rt.Cells(5, 5).Text = "评估结果及说明:" & vbCrLf & r("沟通能力2")
            rt.Cells(6, 1).Text = "执行力"
            rt.Cells(6, 2).Text = "评估结果及具体事例:" & vbCrLf & r("执行力1")
            rt.Cells(6, 2).SpanCols = 3
            rt.Cells(6, 5).Text = "评估结果及说明:" & vbCrLf & r("执行力2")
            rt.Cells(7, 1).Text = "认真仔细,同时处理多样事务能力"
            rt.Cells(7, 2).Text = "评估结果及具体事例:" & vbCrLf & r("并发能力1")
            rt.Cells(7, 2).SpanCols = 3
            rt.Cells(7, 5).Text = "评估结果及说明:" & vbCrLf & r("并发能力2")
            rt.Cells(8, 0).Text = "特殊关注事件(生活习惯,行为习惯,个人生活情况等)"
            rt.Cells(8, 0).SpanCols = 2
            rt.Cells(8, 2).SpanCols = 3
            rt.Cells(8, 2).Text = "是否有需要特殊关注的事件,如有,请指出具体事例:" & vbCrLf & r("特殊关注1")
            rt.Cells(8, 5).Text = "评估结果及说明:" & vbCrLf & r("特殊关注2")
            rt.Cells(9, 0).SpanCols = 2
            rt.Cells(9, 2).SpanCols = 4
            rt.Cells(9, 0).Text = "上级领导考评"
            rt.Cells(9, 2).Text = "评估结果及说明:" & vbCrLf & r("领导评语记录")
            rt.Cells(10, 0).Text = "对考核结果的意见(被考核者填写):" & vbCrLf & r("被考核者意见")
            rt.Cells(10, 0).SpanCols = 6
            rt.Cells(11, 0).Text = "是否同意上述评价结果:" & r("是否同意考评") & vbCrLf & "本人说明:" & r("本人说明")
            rt.Cells(11, 0).SpanCols = 6
            rt.Cells(12, 0).Text = "对主管和公司其他部门的意见建议(被考核者填写):" & vbCrLf & r("本人对公司建议")
            rt.Cells(12, 0).SpanCols = 6
            ' A page break after every table starts each record on its own page.
            rt.BreakAfter = prt.BreakEnum.Page
            doc.Body.Children.Add(rt)

            Dim header As New prt.RenderTable
            header.Cells(0, 0).Text = Year(Date.Today)
            header.Cells(0, 1).Text = "示范企业集团"
            header.Cells(0, 2).Text = "第[PageNo]页,共[PageCount]页"
            header.Cols(0).Style.TextAlignHorz = prt.AlignHorzEnum.Left
            header.Cols(1).Style.TextAlignHorz = prt.AlignHorzEnum.Center
            header.Cols(2).Style.TextAlignHorz = prt.AlignHorzEnum.Right
            header.Style.Borders.Bottom = New prt.LineDef
            header.CellStyle.Spacing.Bottom = 0.5
            header.Style.FontSize = 8
            ' The header is rebuilt on every pass, and only the last assignment remains. [PageNo]
            ' and [PageCount] are tags the preview fills with page numbers.
            doc.PageHeader = header
        Next
        doc.Preview()
    End Sub

    Public Sub AddTrainingCourseButton_Click(e As Foxtable.ControlEventArgs)
        Vars("窗口传递参数文本") = "新增"
        Forms("人事模块_员工业务卡_新增培训课程").Show()
    End Sub

    Public Sub RefreshButton_Click(e As Foxtable.ControlEventArgs)
        ' Refresh reuses the "获取数据" button's click logic rather than duplicating it.
        e.Form.Controls("获取数据").PerformClick()
    End Sub

    Public Sub HtmlEditorSync(e As FormEventArgs)
        ' Nothing happens until WebBrowser1 exists and has loaded at least one frame, because the
        ' editor body lives in Frames(0).
        If e.Form.ExistControl("WebBrowser1") AndAlso e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
            ' Vars("编辑器校验") acts as a once-only flag. On the first call with the flag at 0, the 内容
            ' text is pushed into the editor. Later calls only read back.
            If Vars("编辑器校验") = 0 Then
                e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = e.Form.Controls("内容").text
                Vars("编辑器校验") = 1
            End If
            ' Every call copies the editor HTML into 内容, so the text box follows the user's edits.
            e.Form.Controls("内容").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
        End If
    End Sub

    Public Sub UnfinishedFeatureButton_Click(e As Foxtable.ControlEventArgs)
        MsgBox("该功能还没有做好")
    End Sub

    Public Sub AddAuthorizationCardButton_Click(e As Foxtable.ControlEventArgs)
        ' The parameter is set to empty so the opened form does not see a value left by an earlier
        ' opener.
        Vars("窗口传递参数文本") = ""
        Forms("销售模块_授权卡管理_新增授权卡").Show()
    End Sub

    Public Sub GenerateRandomStringButton_Click(e As Foxtable.ControlEventArgs)
        ' Fills the box with a new 32-character random string on each click.
        e.Form.Controls("textbox1").text = Rand.NextString(32)
    End Sub

    Public Sub MarketManagerFilter_TextChanged(e As Foxtable.ControlEventArgs)
        ' Only single quotes are doubled here, so * % [ ] typed into this box keep their meaning
        ' inside the like pattern.
        Tables("销售模块_客户信息_Table2").Filter = " 市场负责员工 like '%" & Replace(e.Sender.text, "'", "''") & "%' "
    End Sub

    Public Sub PersonDropDown_Changed(e As Foxtable.ControlEventArgs)
        Dim box As WinForm.DropDownBox = e.Sender
        If box.DroppedDown Then
        End If
    End Sub

    Public Sub PersonDropDown_KeyPress(e As ControlKeyPressEventArgs)
    End Sub

    Public Sub PersonDropDown_KeyDown(e As ControlKeyEventArgs)
        Dim box As WinForm.DropDownBox = e.Sender
        ' On Enter, the dropdown opens if it is closed, and the typed text is copied into TextBox1
        ' of the person-selection form.
        If e.KeyCode = Keys.Enter Then
            If Not box.DroppedDown Then
                box.OpenDropDown()
            End If
            Forms("通用模块_人员选择_单文本测试").Controls("TextBox1").text = e.Sender.text
        End If
    End Sub

    Public Sub ViewAttendanceButton_Click(e As Foxtable.ControlEventArgs)
        ' Opens the non-sales attendance form with no parameter passed.
        Forms("薪资模块_查看非销售考勤数据").Show()
    End Sub

End Module
