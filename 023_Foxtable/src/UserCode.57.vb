' Event handlers for Foxtable forms, mostly in payroll, recruiting and performance screens. The
' longest one emails each person's previous-month payslip from the 劳资人事_工资条 table. It skips rows
' already marked as sent, moves a progress bar forward, and saves each row's result as it goes.
' Other handlers switch controls between read-only and editable states, load or unload form
' tables, and create evaluation relationships between checked staff. Option Compare Text makes
' string comparisons such as the 发送成功 check ignore letter case.
Option Compare Text
Imports Foxtable
Imports System.Threading

Partial Public Module UserCode

    Public Sub AsF6U2Id68NzcLawf(ByVal e As Foxtable.ControlEventArgs)
        Dim staffNo As String
        Dim staffId As Integer
        Dim mon As Integer
        Dim yr As Integer
        Dim subject As String
        Dim pb As Foxtable.WinForm.ProgressBar
        Dim sentCount As Integer
        Dim body As String
        Dim i As Integer

        mon = Date.Today.Month
        yr = Date.Today.Year
        ' Works out the previous month: in January 2024 the slip is for 2023年12月, and in March
        ' 2024 it is for 2024年2月.
        If mon = 1 Then
            yr = yr - 1
            mon = 12
        Else
            yr = Date.Today.Year
            mon = Date.Today.Month - 1
        End If
        subject = "您的" & yr & "年" & mon & "月份工资条!"

        Forms("进度条").Open(2147483647, 2147483647)
        ' Lets the progress form paint before the long loop takes over the UI thread.
        Application.DoEvents()
        Dim t As Table = Tables("劳资人事_工资条")

        '获取PB控件
        pb = Forms("进度条").Controls("ProgressBar1")
        ' The maximum counts every row, including rows already sent, because those rows also move
        ' the bar forward, so it ends full.
        pb.Maximum = Tables("劳资人事_工资条").Rows.Count
        pb.Minimum = 0
        pb.Value = 0
        sentCount = 0

        For i = 0 To Tables("劳资人事_工资条").Rows.Count - 1
            ' A row marked 发送成功 is counted but not mailed again, so a rerun only resends rows that
            ' failed or were never sent.
            If Tables("劳资人事_工资条").Rows(i)("发送结果") = "发送成功" Then
                sentCount = sentCount + 1
                pb.Value = sentCount
            Else
                ' The body is HTML, with <br> as the line break. The explanation text comes from
                ' the current row of 劳资人事_工资说明 and is the same for every recipient.
                body = "<br>" & yr & "年" & mon & "月 工资明细" & "<br>" & "<br>" & Tables("劳资人事_工资说明").Current("销售员工资条说明") & "<br>" & "<br>" & "<br>" & _
                    "工号:" & Tables("劳资人事_工资条").Rows(i)("工号") & "<br>" & _
                    "姓名:" & Tables("劳资人事_工资条").Rows(i)("姓名") & "<br>" & _
                    "出勤天数:" & Tables("劳资人事_工资条").Rows(i)("出勤天数") & "<br>" & _
                    "基本工资:" & Tables("劳资人事_工资条").Rows(i)("基本工资") & "<br>" & _
                    "岗位津贴:" & Tables("劳资人事_工资条").Rows(i)("岗位津贴") & "<br>" & _
                    "缺勤应扣:" & Tables("劳资人事_工资条").Rows(i)("缺勤应扣") & "<br>" & _
                    "病假小时:" & Tables("劳资人事_工资条").Rows(i)("病假小时") & "<br>" & _
                    "病假工资:" & Tables("劳资人事_工资条").Rows(i)("病假工资") & "<br>" & _
                    "考勤扣罚:" & Tables("劳资人事_工资条").Rows(i)("考勤扣罚") & "<br>" & _
                    "工资调整(差额扣款):" & Tables("劳资人事_工资条").Rows(i)("工资调整") & "<br>" & _
                    "加班工资:" & Tables("劳资人事_工资条").Rows(i)("加班工资") & "<br>" & _
                    "考核工资:" & Tables("劳资人事_工资条").Rows(i)("考核工资") & "<br>" & _
                    "奖金:" & Tables("劳资人事_工资条").Rows(i)("奖金") & "<br>" & _
                    "其他:" & Tables("劳资人事_工资条").Rows(i)("其他") & "<br>" & _
                    "工资总额:" & Tables("劳资人事_工资条").Rows(i)("工资总额") & "<br>" & _
                    "社保:" & Tables("劳资人事_工资条").Rows(i)("社保") & "<br>" & _
                    "公积金:" & Tables("劳资人事_工资条").Rows(i)("公积金") & "<br>" & _
                    "个税:" & Tables("劳资人事_工资条").Rows(i)("个调税") & "<br>" & _
                    "其他代扣:" & Tables("劳资人事_工资条").Rows(i)("其他代扣") & "<br>" & _
                    "其他补贴:" & Tables("劳资人事_工资条").Rows(i)("其他补贴") & "<br>" & _
                    "实发工资:" & Tables("劳资人事_工资条").Rows(i)("实发工资")
                ' CInt throws if 工号 is not numeric, which stops the loop. Rows saved earlier keep
                ' their recorded result.
                staffId = CInt(Tables("劳资人事_工资条").Rows(i)("工号"))
                staffNo = Format(staffId, "00000")
                ' Turns CRLF pairs, such as those in the explanation text, into HTML line breaks.
                body = body.Replace(vbCrLf, "<br>")
                ' The result of sendMailAuto decides both the Boolean 发送状态 and the text 发送结果
                ' written back to the row.
                If Functions.Execute("sendMailAuto", subject, body, "hr@mail.example", Tables("劳资人事_工资条").Rows(i)("个人邮箱"), "工资条", "") Then
                    Tables("劳资人事_工资条").Rows(i)("发送状态") = True
                    Tables("劳资人事_工资条").Rows(i)("发送结果") = "发送成功"
                Else
                    Tables("劳资人事_工资条").Rows(i)("发送状态") = False
                    Tables("劳资人事_工资条").Rows(i)("发送结果") = "发送失败"
                End If
                ' Paces the mailing: 100 unsent rows take at least 155 seconds.
                Thread.Sleep(1550)
                sentCount = sentCount + 1
                pb.Value = sentCount
                ' Saving after each row keeps the sent status even if a later row throws, so a
                ' rerun does not mail duplicates.
                Tables("劳资人事_工资条").Save()
                Application.DoEvents()
            End If
        Next
        t = Nothing
        MessageBox.Show("销售员工资条发送完毕!")
        Forms("进度条").Close()
    End Sub

    Public Sub AalumEDUZTKdEcUG2(ByVal e As Foxtable.ControlEventArgs)
        ' Syncs clock-in times for the current calendar month, not the previous one.
        Functions.Execute("同步微信打卡时间分批次", Now.Year, Now.Month)

    End Sub

    Public Sub AY6zCfLy5GzeM7zhu(ByVal e As Foxtable.ControlEventArgs)

        Forms("费控_T费计算模式").Show(2147483647, 2147483647)
    End Sub

    Public Sub ANpqu1tnJKJsCYr6j(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub ARnqfdySI9fsmRkrM(ByVal e As Foxtable.ControlEventArgs)

        Dim Str As String = e.Sender.text
        ' A 销售 result shows the fifth tab and makes both combo boxes editable. Any other result
        ' hides the tab and locks them.
        If Functions.Execute("简历库判断销售非销售", Str) = "销售" Then
            e.Form.Controls("TabControl1").tabPages(4).visible = True
            e.Form.Controls("ComboBox10").readonly = Foxtable.BooleanEnum.False
            e.Form.Controls("ComboBox12").readonly = Foxtable.BooleanEnum.False
        Else
            e.Form.Controls("TabControl1").tabPages(4).visible = False
            e.Form.Controls("ComboBox10").readonly = Foxtable.BooleanEnum.True
            e.Form.Controls("ComboBox12").readonly = Foxtable.BooleanEnum.True
        End If

    End Sub

    Public Sub ALn5tHoNzkvC2SAQu(ByVal e As Foxtable.ControlEventArgs)
        If Forms("V招聘模块_职位选择窗口").Opened Then


        Else
            ' When the selection window is not open, its backing table is unloaded if present.
            ' When the window is open, nothing happens.
            If DataTables.Contains("V招聘模块_职位选择窗口_Table1") Then
                DataTables.Unload("V招聘模块_职位选择窗口_Table1")
            End If

        End If
    End Sub

    Public Sub Ay7VyeXMclnxbpvRf(ByVal e As Foxtable.ControlEventArgs)

        e.Sender.ShowToolTip("此处填写上月实际新增数,单位个!")
    End Sub

    Public Sub AxRH4me01Bb9GUFFQ(ByVal e As Foxtable.ControlEventArgs)

        e.Sender.HideToolTip()
    End Sub

    Public Sub AjvkjMnDUPW2WkoEL(ByVal e As Foxtable.ControlEventArgs)

        e.Form.Close()
    End Sub

    Public Sub ALyBJ5UO6CB0KxrOo(ByVal e As Foxtable.ControlEventArgs)

        ' Rejects the selected value when it equals staffId or staffId2 and is not empty, then
        ' blanks staffId3.
        If (e.Form.Controls("staffId").Value = e.Sender.Value Or e.Form.Controls("staffId2").Value = e.Sender.Value) And e.Sender.Value <> "" Then
            MessageBox.Show("无法选择重复的员工！")
            e.Form.Controls("staffId3").Value = ""
        End If

    End Sub

    Public Sub A8IPpgZpWdTU8UY39(ByVal e As Foxtable.FormEventArgs)

        ' Fills the form from whichever row is current in 协作系统开通_table2.
        e.Form.Controls("员工编号").text = Tables("协作系统开通_table2").Current.Item("员工编号")
        e.Form.Controls("员工姓名").text = Tables("协作系统开通_table2").Current.Item("员工姓名")
        e.Form.Controls("MAC").text = Tables("协作系统开通_table2").Current.Item("MAC")

    End Sub

    Public Sub AYHk4OL09pEuvu6mQ(ByVal e As Foxtable.ControlEventArgs)

        ' Leaves edit mode: the table becomes read-only and every button is enabled except 退出编辑模式.
        Tables(e.Form.Name & "_Table1").AllowEdit = False

        e.Form.Controls("清除未归档数据").Enabled = True
        e.Form.Controls("导入数据").Enabled = True
        e.Form.Controls("导出数据").Enabled = True
        e.Form.Controls("归档").Enabled = True
        e.Form.Controls("撤销归档").Enabled = True
        e.Form.Controls("增加").Enabled = True
        e.Form.Controls("删除").Enabled = True
        e.Form.Controls("进入编辑模式").Enabled = True
        e.Form.Controls("退出编辑模式").Enabled = False


    End Sub

    Public Sub AyMvjWVMNADpaofYN(ByVal e As Foxtable.FormEventArgs)

    End Sub

    Public Sub ArnleO81ce45LRQYk(ByVal e As Foxtable.ControlEventArgs)
        ' The filter and order must be set before Load, which then reloads only active non-sales
        ' staff, newest 员工编号 first.
        Tables(e.Form.Name & "_table2").DataTable.LoadFilter = "雇佣状态='在职' and 职员身份='非销售'"
        Tables(e.Form.Name & "_table2").DataTable.LoadOrder = " 员工编号 desc "
        Tables(e.Form.Name & "_table2").DataTable.Load(True)

    End Sub

    Public Sub AfiAAA8oqg9AIVfMO(ByVal e As Foxtable.ControlEventArgs)
        Dim sct As Table = Tables(e.Form.Name & "_Table1")
        Dim checkRows As List(Of Row) = sct.GetCheckedRows
        ' Relationships need at least two people, so zero or one checked row stops here.
        If checkRows.Count <= 1 Then
            MsgBox("请至少选择两人及以上")
            Exit Sub
        End If

        Dim templeteId As Integer = checkRows.Item(0).Item("selfEvaluateTempleteId")
        Dim targetStaffId As New Dictionary(Of Integer, String)
        For Each r As Row In checkRows
            ' A template id of 0 means none has been chosen. The check runs before the progress
            ' bar opens, so no relationships are created when any row fails it.
            If r.Item("selfEvaluateTempleteId") = 0 Then
                MsgBox(r.Item("姓名") & "尚未选择自评模板,请先选择自评模板")
                Exit Sub
            End If
            ' Keys are the row _Identify values, so each checked row appears once.
            targetStaffId.Add(r.Item("_Identify"), r.Item("工号"))
        Next

        Forms("进度条").Open(2147483647, 2147483647)

        '获取PB控件
        Dim PB As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
        '设置最大值
        PB.Maximum = checkRows.Count
        '设置最小值
        PB.Minimum = 0
        '设置初始值
        PB.Value = 0

        For Each r1 As Row In checkRows
            '每处理一行,进度条前进一步
            PB.Value = PB.Value + 1
            ' Calls 创建绩效评估关系 for every ordered pair of checked rows, each row paired with itself
            ' included. Three rows give 9 calls, while the bar advances only 3 steps.
            For Each key As Integer In targetStaffId.Keys
                Functions.Execute("创建绩效评估关系", targetStaffId(key), r1.Item("工号"), r1.Item("selfEvaluateTempleteId"), key, r1.Item("架构"))
            Next
        Next


        Forms("进度条").Close()



    End Sub


End Module
