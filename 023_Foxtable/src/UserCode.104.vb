' Event handlers for Foxtable forms that read values from form controls, check them, and then
' filter, load or export the forms' tables. Handlers pass values to other forms through shared
' Vars entries and then open those forms. Several handlers trigger other buttons with
' performClick, so that button's own handler does part of the work. Filter text is built by
' joining strings, and user input has its apostrophes doubled first. Option Compare Text makes
' string comparisons case-insensitive, including the Select Case matching on relation names.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

    Sub 添加条件_ControlButtonClick(ByVal e As Foxtable.ControlEventArgs)
        Dim fieldName As String
        Dim conditionBox As Foxtable.WinForm.ComboBox
        Dim condition As String, relation As String, parameter As String
        Dim newRow As Foxtable.Row
        Dim dt As Foxtable.Table = Tables(CStr(e.Form.Controls("tableName").text))
        fieldName = e.Form.Controls("fieldName").text
        conditionBox = e.Form.Controls("fieldCondition")
        condition = fieldName
        relation = conditionBox.Text
        ' Doubling apostrophes keeps the input inside its quoted literal, e.g. O'Neil becomes
        ' O''Neil.
        parameter = Replace(e.Form.Controls("fieldParameter").text, "'", "''")

        If fieldName = "" Then
            MsgBox("字段不能为空")
        ElseIf relation = "" Then
            MsgBox("关系不能为空")
        ElseIf parameter = "" Then
            MsgBox("条件参数不能为空")
        Else
            ' Numeric and date columns accept the five comparison relations, and the parameter is
            ' still wrapped in quotes. String columns accept only equality or a like '%...%'
            ' contains match.
            If dt.Cols(fieldName).IsNumeric() Or dt.Cols(fieldName).IsDate() Then
                If dt.Cols(fieldName).IsNumeric() Then
                    If Not IsNumeric(parameter) Then
                        MsgBox("条件参数需要是数值")
                        Exit Sub
                    End If
                ElseIf dt.Cols(fieldName).IsDate() Then
                    If Not IsDate(parameter) Then
                        MsgBox("条件参数需要是日期,日期格式为xxxx-xx-xx")
                        Exit Sub
                    End If
                End If

                ' Example: field 金额, relation 大于, parameter 100 gives the condition 金额>'100'.
                Select Case relation
                    Case "大于"
                        condition = condition & ">'" & parameter & "'"
                    Case "大于等于"
                        condition = condition & ">='" & parameter & "'"
                    Case "等于"
                        condition = condition & "='" & parameter & "'"
                    Case "小于等于"
                        condition = condition & "<='" & parameter & "'"
                    Case "小于"
                        condition = condition & "<'" & parameter & "'"
                    Case Else
                        MsgBox("状态错误")
                        Exit Sub
                End Select
            ElseIf dt.Cols(fieldName).IsString() Then
                Select Case relation
                    Case "等于"
                        condition = condition & "='" & parameter & "'"
                    Case "包含"
                        condition = condition & " like '%" & parameter & "%'"
                    Case Else
                        MsgBox("状态错误")
                        Exit Sub
                End Select
            End If

            ' The built expression is shown in the condition control and then copied into the new
            ' row. The other three cells take the raw control texts, not the escaped parameter.
            e.Form.Controls("condition").text = condition
            ' Each valid click appends one row to the form's _Table2.
            newRow = Tables(e.Form.Name & "_Table2").AddNew()
            newRow("fieldName") = e.Form.Controls("fieldName").text
            newRow("fieldCondition") = e.Form.Controls("fieldCondition").text
            newRow("fieldParameter") = e.Form.Controls("fieldParameter").text
            newRow("condition") = e.Form.Controls("condition").text
        End If
    End Sub

    Sub 连接数据库_FormOpen(e As Foxtable.FormEventArgs)
        ' Clicking 刷新人员 runs that button's handler before the header setup and the date defaults.
        e.Form.Controls("刷新人员").performClick()
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        ' Start date is day 1 of the previous month. In month 1, AddMonths(-1) moves to month 12
        ' of the prior year.
        e.Form.Controls("startDate").Value = New Date(System.DateTime.Now.AddMonths(-1).Year, System.DateTime.Now.AddMonths(-1).Month, 1).ToString("yyyy-MM-dd")
        ' DaysInMonth gives the last day of the current month, so the range ends at month end.
        e.Form.Controls("endDate").Value = New Date(System.DateTime.Now.Year, System.DateTime.Now.Month, System.DateTime.DaysInMonth(System.DateTime.Now.Year, System.DateTime.Now.Month)).ToString("yyyy-MM-dd")

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table2")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table3")
        ' 查看全部 is clicked only after both dates are set, so its handler sees the default range.
        e.Form.Controls("查看全部").performClick()
        ' Registers the named row styles 调休 (cyan) and 加班 (lime), each with black text, on
        ' _Table2's data table.
        Tables(e.Form.Name & "_Table2").DataTable.AddUserStyle("调休", Color.Cyan, Color.Black)
        Tables(e.Form.Name & "_Table2").DataTable.AddUserStyle("加班", Color.Lime, Color.Black)
    End Sub

    Sub 考勤表_FormOpen(e As Foxtable.FormEventArgs)
        ' The current salary month comes from a shared function's result, parsed with CDate, and
        ' only its year and month go into the button caption.
        Dim salaryDate As Date = CDate(Functions.Execute("返回当前薪资年月"))
        Dim salaryMonth As Integer
        Dim salaryYear As Integer = salaryDate.Year
        salaryMonth = salaryDate.Month
        e.Form.Controls("Button6").text = "生成/查看" & salaryYear & "年" & salaryMonth & "月销售员工考勤表"
    End Sub

    Sub 选择直属上级_ControlClick(e As Foxtable.ControlEventArgs)
        ' Names the receiving form and two pipe-separated field lists, matched by position, for
        ' the person query form to read when it opens.
        Vars("通用模块_传递窗口名称") = "个人模块_年终总结表填报"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "直属上级工号|直属上级姓名"
        Forms("通用模块_人员信息_查询").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Sub 权限控制_ControlEnter(e As Foxtable.ControlEventArgs)
        ' If the permission function returns a true value nothing changes; otherwise the control
        ' entered becomes read-only.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调主管") Then
        Else
            e.Sender.ReadOnly = Foxtable.BooleanEnum.True
        End If
    End Sub

    Sub weekReportEnd_ControlValidating(e As Foxtable.ControlEventArgs)
        ' The end week must be from 1 to 52, not before the start week, and at most 5 after it.
        ' Example: start 10 and end 16 is rejected, while end 15 is accepted.
        If e.Sender.value < 1 Or e.Sender.value > 52 Then
            MsgBox("周数要在1到52之间")
            e.Cancel = True
        Else
            Dim endWeek As Integer
            Dim startWeek As Integer = e.Form.Controls("weekReportStart").value
            endWeek = e.Sender.value
            If endWeek < startWeek Then
                MsgBox("结束周不能小于开始周")
                e.Cancel = True
            ElseIf endWeek - startWeek > 5 Then
                MsgBox("统计的周数不能超过5周")
                e.Cancel = True
            End If
        End If
    End Sub

    Sub 请假_ControlClick(e As Foxtable.ControlEventArgs)
        Dim staffName As String, staffNum As String
        Dim startTime As Date
        Dim msg As String
        Dim endTime As Date
        Dim leaveDays As String, leaveNote As String

        ' Lists the 日期 value of each checked row, one per line. With no rows checked the message
        ' shows only its label.
        For Each r As Foxtable.Row In Tables(e.Form.Name & "_Table1").Rows
            If r.Checked Then
                leaveDays = leaveDays & vbCrLf & r("日期")
            End If
        Next

        staffNum = e.Form.Controls("员工编号").text
        staffName = e.Form.Controls("员工姓名").text
        startTime = e.Form.Controls("开始时间").value
        endTime = e.Form.Controls("结束时间").value
        leaveNote = e.Form.Controls("请假说明").text
        msg = "请假的日子:" & leaveDays
        MessageBox.Show(msg)
    End Sub

    Sub 归零联动_ControlClick(e As Foxtable.ControlEventArgs)
        e.Form.Controls("归零").performClick()
    End Sub

    Sub 中标价格管理_ControlClick(e As Foxtable.ControlEventArgs)
        ' When the function returns a true value the click is ignored; otherwise the price form is
        ' shown.
        If Functions.Execute("ZM禁止连击") Then
        Else
            Forms("商务模块_销售管理_中标价格管理").Show(Int32.MaxValue, Int32.MaxValue)
        End If
    End Sub

    Sub _AButton1_ControlButtonClick(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub 修改考勤状态_FormLoaded(e As Foxtable.FormEventArgs)
        ' The control must exist and have at least one frame before frame 0's document is touched.
        If e.Form.ExistControl("WebBrowser2") AndAlso e.Form.Controls("WebBrowser2").basecontrol.Document.Window.Frames.Count > 0 Then
            ' Vars("编辑器校验") works as a flag, so the placeholder text is written only while it is
            ' 0.
            If Vars("编辑器校验") = 0 Then
                e.Form.Controls("WebBrowser2").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = "这里输入评估内容……"
                Vars("编辑器校验") = 1
            End If
            ' Copies the editor frame's HTML into 操作内容 on each load.
            e.Form.Controls("操作内容").text = e.Form.Controls("WebBrowser2").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
        End If
    End Sub

    Sub 搜索_ControlButtonClick1(e As Foxtable.ControlEventArgs)
        Dim s1 As String
        Dim dic1 As Specialized.ListDictionary
        Dim filterStatement As String, keyWords As String, filterVar As String
        Dim dt1 As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        filterVar = e.Form.Controls("submitStatus").text
        keyWords = Replace(e.Form.Controls("keyWords").text, "'", "''")
        dic1 = New Specialized.ListDictionary

        ' Maps the status labels shown on the form to the values stored in submitStatus.
        dic1.Add("已提交", "submit")
        dic1.Add("已审核", "processed")
        dic1.Add("已拒绝", "rejected")
        If Not filterVar = "" Then
            filterStatement = "submitStatus ='" & dic1(filterVar) & "'"
        End If
        If Not keyWords = "" Then

            ' Each keyword clause is prefixed with " or ", giving e.g. " or sAssetNum  like '%k%'
            ' or sAssetName like '%k%'..." before trimming.
            For Each i As String In {"sAssetNum ", "sAssetName", "sDeviceNum", "sStyle"}

                s1 = s1 + " or " + i + " like '%" + keyWords + "%'"

            Next

            ' Trim removes the outer spaces, then Trim("o") and Trim("r") remove the leading "or".
            ' The closing quote at the end is left untouched.
            s1 = s1.Trim().Trim("o").Trim("r")
            ' An unassigned String compares equal to "" in VB, so this branch runs when no status
            ' was chosen.
            If filterStatement = "" Then
                filterStatement = s1
            Else
                ' The keyword clauses are parenthesised so the or-group is ANDed as a whole with
                ' the status test.
                filterStatement = filterStatement & " and (" & s1 & ")"
            End If
        End If

        dt1.Filter = filterStatement

    End Sub

    Sub 新Form2_FormOpen(e As Foxtable.FormEventArgs)
        e.Form.Controls("button1").performclick()
    End Sub

    Sub 历史记录_ControlValueChanged(e As Foxtable.ControlEventArgs)

        Dim yearCurrent As Integer = Now.Year
        Dim s1 As String = ""

        ' Builds a pipe-separated list of years, counting down from the current year to 2023.
        For t As Integer = Now.Year To 2023 Step -1

            s1 = s1 + "|" + CStr(t)

        Next

        e.Sender.ComboList = s1
    End Sub


    Sub WebBrowser1_ControlDoubleClick(e As Foxtable.ControlEventArgs)
        Vars("通用模块_传递数据来源字段") = "url"
        ' Passes the control's image file path to the shared image viewer through Vars.
        Vars("窗口传递参数文本") = e.Sender.ImageFile
        Forms("通用窗口_图片查看").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Sub 问必答工作台_ControlClick(e As Foxtable.ControlEventArgs)
        Forms("销售模块_工作台_提交有问必答").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Sub 取消变更_ControlClick(e As Foxtable.ControlEventArgs)
        ' The change-management form's button2 is triggered only if that form is open; this form
        ' closes either way.
        If Forms("薪资模块_社保公积金变更管理").Opened Then
            Forms("薪资模块_社保公积金变更管理").Controls("button2").performclick()
        End If

        e.Form.Close()

    End Sub

    Sub 删除该行_ControlButtonClick(ByVal e As Foxtable.ControlEventArgs)
        ' Deletes the current row only when one exists, so a click on an empty table does nothing.
        If Tables("商务模块_客户管理_编辑客户_Table1").Current IsNot Nothing Then
            Tables("商务模块_客户管理_编辑客户_Table1").Current.Delete()
        End If
    End Sub

    Sub receivedFilter_ControlValueChanged(e As Foxtable.ControlEventArgs)
        ' Reloads _Table1 from the data source with only the chosen repair status, newest
        ' createTime first.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "repairStatus='" & Replace(CStr(e.Sender.Value), "'", "''") & "'"
        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "createTime desc"
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub

    Sub 机构_FormOpen(e As Foxtable.FormEventArgs)
        ' An empty LoadFilter loads the whole table.
        DataTables("基础档案_终端科室").LoadFilter = ""
        DataTables("基础档案_终端科室").Load(True)
    End Sub

    Sub 品名筛选_FormOpen(e As Foxtable.FormEventArgs)
        ' Loads only rows that have an _Identify value.
        DataTables("商务模块_品名矫正").LoadFilter = " [_Identify] is not null"
        DataTables("商务模块_品名矫正").Load(True)
    End Sub

    Sub transferExcel_ControlButtonClick(e As Foxtable.ControlEventArgs)
        ' Create a new SaveFileDialog and set its properties.
        Dim saveFileDialog1 As New SaveFileDialog With {
        .Filter = "Excel文件|*.xls"}

        ' Show the dialog and wait for the user to close it.
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            ' Specify the Excel save options.
            Dim flags As New Foxtable.SaveExcelFlags()
            flags.RowNumber = True
            flags.CellStyle = True
            flags.VisibleOnly = True

            ' Save the data to the Excel file.
            Tables(e.Form.Name & "_Table1").SaveExcel(saveFileDialog1.FileName, "Sheet1", flags)

            ' Open the Excel file.
            Dim proc As New Foxtable.Process()
            ' Starting a process on the saved file opens it in the program associated with .xls
            ' files.
            proc.File = saveFileDialog1.FileName
            proc.Start()
        End If
    End Sub

End Module
