' Event handlers for Foxtable forms, each wired to a control, menu item or form event. Most find
' their grid as the table named after the form plus a suffix such as "_Table1", then set a load
' filter or view filter, open another form, or write a value into a control. Permission checks,
' the click guard and system settings come from functions called through Functions.Execute, and
' some values pass between forms through the global Vars collection. Option Compare Text makes the
' "=" and "<>" string tests below ignore case.
Option Compare Text
Imports Foxtable
Imports System.Data.OleDb
Imports System.Windows.Forms

Partial Public Module UserCode

    ''' <summary>
    ''' Routes the menu item named "删除" to a click on the form's "删除" button, so the menu and the
    ''' button run the same code; other item names do nothing.
    ''' </summary>
    Public Sub A4lh32C29KPC6PbyO(ByVal e As Foxtable.StripItemEventArgs)   '右键菜单'
        Select Case e.StripItem.Name
            Case "删除"
                e.Form.Controls("删除").performclick()
        End Select
    End Sub


    Public Sub AFmzFYET0CDMfo14l(ByVal e As Foxtable.ControlEventArgs)  '固有代码'
        ' Static keeps the last click time between calls; it starts at Date's default value, so
        ' the first click always passes.
        Static 点的时间 As Date
        Dim 时间差 As TimeSpan = Now - 点的时间   '此处计算的是毫秒数
        点的时间 = Now
        If 时间差.TotalMilliseconds < 1000 Then   '毫秒必须大于1000，按钮才有效
        Else

            e.Form.Controls("button1").performClick()
        End If
    End Sub


    Public Sub A76LhEDrUZF9GtLJE(ByVal e As Foxtable.ControlEventArgs)  'TAB控件的窗体属性-（事件）标签页选中时-完整代码   
        ' Matches three columns against the current row of Table3, with the doctor column mapped
        ' to 姓名; quotes are doubled so names containing an apostrophe stay inside the literal, and
        ' a null field becomes an empty string.
        Dim fil As String = " 终端医院名称 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("终端医院名称")).Replace("'", "''") & "' and 科室名称 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("科室名称")).Replace("'", "''") & "' and  姓名 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("医生名称")).Replace("'", "''") & "' "
        ' LoadFilter has to be set before Load, so that only the matching rows are fetched.
        DataTables("销售模块_客户信息_编辑客户_Table1").LoadFilter = fil
        DataTables("销售模块_客户信息_编辑客户_Table1").Load
    End Sub


    Public Sub A9mWnH9z4Kzvv8pUC(ByVal e As Foxtable.ControlEventArgs)  '按钮的窗体属性-（事件）单击时-完整代码   
        Dim arrColName() As String = {"岗位职责", "期望到岗日期", "人事部经理意见", "任职要求_工作地点", "任职要求_工作经验及年限", "任职要求_户籍要求", "任职要求_年龄范围", "任职要求_其他", "任职要求_全职or兼职", "任职要求_性别", "任职要求_学历", "任职要求_专业", "任职要求_专业资格", "申请人", "申请时间", "用人部门", "用人部门总监or副总意见", "招聘岗位", "招聘原因", "招聘人数", "总经理意见"}
        Dim colNameItem As String
        ' Each listed name must be a control on the form; enabling them all unlocks the record,
        ' and then Button1 is enabled and Button3 disabled.
        For Each colNameItem In arrColName
            e.Form.Controls(colNameItem).enabled = True
        Next

        e.Form.Controls("Button1").enabled = True
        e.Form.Controls("Button3").enabled = False
    End Sub


    Public Sub AM2UoZreDMNwtQ20o(ByVal e As Foxtable.ControlEventArgs)  '供应商佣金底薪'
        Dim 年份, 月份 As Integer
        Dim Table As Table = Tables(e.Form.Name & "_Table1")
        年份 = e.Form.Controls("belongedYear").value
        月份 = e.Form.Controls("belongedMonth").value
        '权限过滤
        Dim fltList As List(Of String) = Functions.Execute("获取动态数据权限", "薪资-社保公积金基础数据")
        '超级用户无任何限制
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then fltList.Add("1=1") Else fltList.Add("1=0")
        ' Year and month are Integers joined in unquoted, as numeric comparisons.
        Table.DataTable.LoadFilter = "a.belongedYear = " & 年份 & " and a.belongedMonth = " & 月份 & "  And (" & String.Join(" Or ", fltList.ToArray) & ")"

        Table.DataTable.Load
        ' Runs after Load, so grand totals cover the freshly loaded rows.
        For Each Col As Col In Table.Cols
            If Col.IsNumeric Then Col.GrandTotal = True
        Next
        Table.GrandTotal = True
    End Sub


    Public Sub AqJc1A0xId3b6Sk8E(ByVal e As Foxtable.ControlEventArgs)  '人事关联上岗信息'
        ' Opens the form only when there is a current row with a non-empty 工号.
        If Tables("招聘人才库").Current IsNot Nothing AndAlso (Tables("招聘人才库").Current("工号") IsNot Nothing And Tables("招聘人才库").Current("工号") <> "") Then
            Forms("人事关联上岗信息").Open
        Else
            MessageBox.Show("查无此工号或暂无关联记录.")
        End If

    End Sub


    Public Sub A0gY8CtEFNSUJgerj(ByVal e As Foxtable.ControlEventArgs)   '加载未删除项'
        ' Reloads only rows whose beDel is 0.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "beDel=0"
        Tables(e.Form.Name & "_Table1").DataTable.Load
    End Sub


    Public Sub AGGVAOKsl5ygF6RZV(ByVal e As Foxtable.ControlEventArgs)  '报表导出'
        Dim Dialog As New SaveFileDialog
        Dialog.Filter = "Excel文件|*.xls"

        ' If the dialog is cancelled, nothing is written.
        If Dialog.ShowDialog = DialogResult.OK Then

            ' Row numbers and cell styles are exported, and only visible rows and columns are
            ' written to the sheet "销售离职流程表"; the saved file is then opened.
            Dim Flags As New SaveExcelFlags
            Flags.RowNumber = True
            Flags.CellStyle = True
            Flags.VisibleOnly = True
            Tables(e.Form.Name & "_Table2").SaveExcel(Dialog.FileName, "销售离职流程表", Flags)

            Dim p As New Foxtable.Process
            p.File = Dialog.FileName
            p.Start

        End If
    End Sub


    Public Sub ALNcDe1EfJTHGTVqM(ByVal e As Foxtable.ControlEventArgs)  '关闭'
        e.Form.Close()
    End Sub


    Public Sub AEAAayOC1flJcDuwG(ByVal e As Foxtable.ControlEventArgs)   '刷新三级分销表'
        Dim 销售纯销表 As Table = Tables("销售纯销表")
        Forms("进度条").Open
        Dim pbar As Foxtable.WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
        ' Maximum equals the row count, so the bar is full after the last row.
        pbar.Maximum = 销售纯销表.Rows.Count
        pbar.Minimum = 0
        pbar.Value = 0
        '进度条添加行数
        For Each Row As Row In 销售纯销表.Rows
            pbar.Value += 1
            ' Runs the function once per row, so a 三级分销 value repeated across rows is processed
            ' once for each of them.
            Functions.Execute("进销存通过三级分销创建库存点", Row("三级分销"))
            ' The caption shows the running count and the value being processed.
            Forms("进度条").Text = CInt(pbar.Value) & "|" & Row("三级分销")
        Next
        Forms("进度条").Close()
    End Sub

    Public Sub ApOWTCCD2kaADvZSs(ByVal e As Foxtable.ControlEventArgs)  '考勤打卡记录表'
        ' Stops when the guard function returns True.
        If Functions.Execute("ZM禁止连击") Then Exit Sub
        Forms("考勤管理_打卡记录").Show()
    End Sub


    Public Sub AQPecOgKgF1bE3vtY(ByVal e As Foxtable.FormEventArgs)   '定位 窗体属性-打开后-完整代码'
        ' The opener must set Vars("窗口传递参数数字") before opening this form.
        e.Form.Controls("requestId").value = Vars("窗口传递参数数字")
    End Sub


    Public Sub ApyI5OcHeDpP6XESW(ByVal e As Foxtable.ControlEventArgs)  '取消按钮'
        ' Reject drops the current row's unsaved edits before closing.
        Tables("内勤模块_费用管理_计算设定_Table1").Current.Reject()
        e.Form.Close()
    End Sub


    Public Sub AchO5MB7bYiVbdgNS(ByVal e As Foxtable.ControlEventArgs)   '(控件的窗体属性-事件-详细介绍见文档) 选项卡切换时-完整代码'
        e.Form.Controls("解锁").performClick
        ' The sender stays disabled after it has triggered 解锁 once.
        e.Sender.Enabled = False
    End Sub


    Public Sub AkjXpyv480QZuwY87(ByVal e As Foxtable.ControlEventArgs)   '销量申报汇总'
        Forms("点刺_销量申报汇总").Show()
    End Sub


    Public Sub APleMQdMA25jtmMW9(ByVal e As Foxtable.ControlEventArgs)  'T费一键计算'
        If e.Form.Controls("T费计算模式").value = "未查询到相关记录" Then
            MessageBox.Show("未查询到计算模式无法进行T费计算")
            Exit Sub
        End If

        Dim 今年纯销总金额 As Double = e.Form.Controls("今年纯销总金额").value
        Dim 去年纯销总金额 As Double = e.Form.Controls("去年纯销总金额").value
        Dim 计划销量 As Double = e.Form.Controls("计划销量").value

        Dim t计算结果 As String
        '正常流程
        If 去年纯销总金额 > 0 Then
            ' E.g. last year 100000 and this year 120000 gives 100000*0.05 + 20000*0.09 = 6800.00;
            ' this year 80000 gives 80000*0.04 = 3200.00.
            If 今年纯销总金额 >= 去年纯销总金额 Then

                t计算结果 = Format(去年纯销总金额 * 0.05 + (今年纯销总金额 - 去年纯销总金额) * 0.09, "0.00")
            Else
                t计算结果 = Format(今年纯销总金额 * 0.04, "0.00")
            End If
            '保底流程
        ElseIf 去年纯销总金额 = 0 Then
            ' Double division: plan 100000 and sales 75000 give 0.75, so the 0.05 rate applies
            ' (3750); a zero plan with positive sales gives Infinity, which takes the 0.07 rate.
            Dim 完成率 As Double = 今年纯销总金额 / 计划销量

            If 完成率 >= 0.8 Then
                ' This branch stores the raw Double without Format, so the result is not fixed to
                ' two decimals.
                t计算结果 = 今年纯销总金额 * 0.07
            ElseIf 完成率 < 0.8 And 完成率 >= 0.7 Then
                t计算结果 = 今年纯销总金额 * 0.05
            Else
                t计算结果 = 今年纯销总金额 * 0.04
            End If
            '数据异常
        Else
            MessageBox.Show("出现了去年纯销总金额为负的异常情况,运算停止!")
            Exit Sub
        End If

        e.Form.Controls("T费计算结果").value = t计算结果

    End Sub

    Public Sub AxiapBUxTZHxSH7FP(ByVal e As Foxtable.ControlEventArgs)   '编辑器校验'
        ' Sets a global flag that other code can read.
        Vars("编辑器校验") = 1
    End Sub


    Public Sub AV00Z1sSWWSpgrXmN(ByVal e As Foxtable.ControlEventArgs)  '标题栏-标题名称同步'
        ' Copies the sender's text into the title label Label12.
        e.Form.Controls("Label12").text = e.Sender.text
    End Sub


    Public Sub AqoGwHwKHJsRyHdxT(ByVal e As Foxtable.ControlEventArgs)  '加载完成时'
        Dim Table As Table = Tables(e.Form.Name & "_table1")
        ' Shows only rows where cInvNum differs from the log column.
        Table.Filter = "cInvNum <> log"
    End Sub

    Public Sub ACq2MROXYQa3lAACW(ByVal e As Foxtable.ControlEventArgs) '替换照片
        '判断权限
        If Functions.Execute("ZMQX", "劳资_日常工作_人员档案_人员信息编辑") Then

        Else
            MessageBox.Show("你没有权限修改照片")
            Exit Sub
        End If
        '初始化
        Dim 大头照存储路径 As String = Functions.Execute("获取系统参数", "员工大头照存储路径")

        Dim OpenFileDialog1 As New OpenFileDialog()
        OpenFileDialog1.Filter = "图片文件|*.jpg"

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            '将文件复制到
            FileSys.CopyFile(OpenFileDialog1.FileName, 大头照存储路径 & e.Form.Controls("员工编号").value & "_" & e.Form.Controls("员工姓名").value & ".jpg", True)
        End If
        ' The picture is reloaded from the same path even if the dialog was cancelled.
        Dim PIC As Foxtable.WinForm.PictureBox = e.Form.Controls("大头照")
        PIC.ImageFile = 大头照存储路径 & e.Form.Controls("员工编号").value & "_" & e.Form.Controls("员工姓名").value & ".jpg"

    End Sub


    Public Sub AiwgdAzEYMtvGVAVZ(ByVal e As Foxtable.FormEventArgs)  '新建'
        Tables("基础档案_权限目录").AddNew
    End Sub


    Public Sub A8hIydrMELjyiAV6V(ByVal e As Foxtable.ControlEventArgs)  '清除按钮'
        Dim result As Windows.Forms.DialogResult

        Dim UnReview As Integer = 0
        ' A single row with 状态 "已归档" blocks the whole clear.
        For Each Row As Row In Tables(e.Form.Name & "_Table1").Rows
            If Row("状态") = "已归档" Then
                UnReview = UnReview + 1
            End If
        Next
        If UnReview > 0 Then

            MessageBox.Show("当前存在已归档数据,无法执行清除操作!")

        Else
            result = MessageBox.Show("确认删除吗?点击是将删除当前显示的所有数据!", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                ' DeleteFor deletes the rows matching the table's current Filter, and Save then
                ' writes the deletions to the database.
                Tables(e.Form.Name & "_Table1").DataTable.DeleteFor(Tables(e.Form.Name & "_Table1").Filter)
                Tables(e.Form.Name & "_Table1").Save
                MessageBox.Show("已删除")
            Else
                MessageBox.Show("已取消")
            End If
        End If

    End Sub


    Public Sub A7pMhWsm9oRC8YRHo(ByVal e As Foxtable.ControlEventArgs)  '筛选请求'
        ' Starting with "1=1 " lets every later condition begin with "and".
        Dim filt As String = "1=1 "
        If e.Form.Controls("parm").Text <> "" Then
            ' Matches the text anywhere in doctorName or hospital, with quotes doubled.
            filt += "and (doctorName like '%" & e.Form.Controls("parm").Text.Replace("'", "''") & "%' or hospital like '%" & e.Form.Controls("parm").Text.Replace("'", "''") & "%') "

        End If
        '同步修改
        If e.Form.Controls("ComboBox1").Value = "已锁定" Then
            filt += "and beLocked=1 "
        ElseIf e.Form.Controls("ComboBox1").Value = "已修改" Then
            Dim colLib As New Dictionary(Of String, String)
            colLib.Add("money", "valid_money")
            colLib.Add("consult", "valid_consult")
            colLib.Add("channelSettle", "valid_channelSettle")
            colLib.Add("offline", "valid_offline")
            colLib.Add("online", "valid_online")
            colLib.Add("df", "valid_df")
            Dim colStr As String = ""
            ' Builds "money<>valid_money or consult<>valid_consult ..." so that a row matches when
            ' any pair differs; only unlocked rows are kept.
            For Each col As KeyValuePair(Of String, String) In colLib
                If colStr = "" Then
                    colStr = colStr & col.Key & "<>" & col.Value
                Else
                    colStr = colStr & " or " & col.Key & "<>" & col.Value
                End If
            Next
            filt += " and (" & colStr & ") and belocked=0 "
        End If
        If e.Form.Controls("y").Value <> "" Then
            ' Year and month are compared as quoted text.
            filt += "and belongedYear='" & e.Form.Controls("y").Value & "' "
        End If
        If e.Form.Controls("m").Value <> "" Then
            filt += "and belongedMonth='" & e.Form.Controls("m").Value & "' "
        End If
        Tables(e.Form.Name & "_Table1").Filter = filt
    End Sub


    Public Sub ATEwpxDvYGkn9mApR(ByVal e As Foxtable.FormEventArgs)
        ' Uses the year of the date two months back: in January or February this is the previous
        ' year, and from March the current year.
        e.Form.Controls("培训年度").value = (Now.AddMonths(-2)).Year
    End Sub


    Public Sub AXPf39OoqEYDMU4yU(ByVal e As Foxtable.ControlEventArgs)  ' 上一个按钮'
        ' Stops when there is no current row or it is already the first one.
        If Tables(e.Form.Name & "_Table1").Current Is Nothing OrElse Tables(e.Form.Name & "_Table1").Position <= 0 Then Exit Sub
        Tables(e.Form.Name & "_Table1").Position = Tables(e.Form.Name & "_Table1").Position - 1
        ' Saves the row that became current after the move.
        Tables(e.Form.Name & "_Table1").Current.Save
    End Sub


    Public Sub AffoDIz3krs6FfWsy(ByVal e As Foxtable.ControlEventArgs)   '状态切换'
        ' The sender's control name is the status value, so each button must be named after its
        ' status.
        e.Form.Controls("status").Value = e.Sender.Name
    End Sub


    Public Sub AHTqGQEAcn1rjiTSq(ByVal e As Foxtable.ControlEventArgs)  '筛选'
        e.Form.Controls("筛选").performClick
    End Sub


    Public Sub AXGO05gVa03cLb1sh(ByVal e As Foxtable.ControlEventArgs)   '其他省区对照表'
        Forms("商务模块_销售管理_其他省区对照表").Show()
    End Sub


    Public Sub AU75aB1ohzklx9pnt(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("ZM禁止连击") Then Exit Sub
        ' Or evaluates both checks, and either permission is enough to open the form.
        Dim powerList = Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤专员") Or Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_考勤架构管理")
        If powerList Then

        Else
            MsgBox("你没有权限")
            Exit Sub
        End If
        Forms("考勤管理_非销请假管理_查看").Show

    End Sub

End Module
