' Event handlers for Foxtable forms. They fill a candidate form from the current table row on
' open, lock the sales level for management job titles, and pick the job-title list by staff
' identity. They also filter, export and batch-process a staff table, and close or open forms. The
' handlers keep no shared state and work only through the event's form and the global Tables,
' Forms and Functions collections. Option Compare Text makes the string "=" tests here ignore
' case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Copies each column of the current row of 销售协调市场管理_Table4 into the control of the same name.
    ''' The 姓名 column fills both 姓名 and 姓名2.
    ''' </summary>
    Public Sub AHdVBaWAoSItGiKPi(e As Foxtable.FormEventArgs) '销售协调市场管理.Open 生命周期 打开
        e.Form.Controls("录入").text = Tables("销售协调市场管理_Table4").Current("录入")
        e.Form.Controls("日期").text = Tables("销售协调市场管理_Table4").Current("日期")
        e.Form.Controls("简历来源").text = Tables("销售协调市场管理_Table4").Current("简历来源")
        e.Form.Controls("联系电话").text = Tables("销售协调市场管理_Table4").Current("联系电话")
        e.Form.Controls("职位").text = Tables("销售协调市场管理_Table4").Current("职位")
        e.Form.Controls("籍贯").text = Tables("销售协调市场管理_Table4").Current("籍贯")
        e.Form.Controls("姓名").text = Tables("销售协调市场管理_Table4").Current("姓名")
        e.Form.Controls("姓名2").text = Tables("销售协调市场管理_Table4").Current("姓名")
        e.Form.Controls("性别").text = Tables("销售协调市场管理_Table4").Current("性别")
        e.Form.Controls("学校").text = Tables("销售协调市场管理_Table4").Current("学校")
        e.Form.Controls("专业").text = Tables("销售协调市场管理_Table4").Current("专业")
        e.Form.Controls("最高学历").text = Tables("销售协调市场管理_Table4").Current("最高学历")
        e.Form.Controls("QQ").text = Tables("销售协调市场管理_Table4").Current("QQ")
        e.Form.Controls("毕业时间").text = Tables("销售协调市场管理_Table4").Current("毕业时间")
        e.Form.Controls("可分配地点").text = Tables("销售协调市场管理_Table4").Current("可分配地点")
        e.Form.Controls("预计到岗时间").text = Tables("销售协调市场管理_Table4").Current("预计到岗时间")

        e.Form.Controls("招聘地点").text = Tables("销售协调市场管理_Table4").Current("招聘地点")
        e.Form.Controls("安排省份").text = Tables("销售协调市场管理_Table4").Current("安排省份")
        e.Form.Controls("安排城市").text = Tables("销售协调市场管理_Table4").Current("安排城市")
        e.Form.Controls("安排医院").text = Tables("销售协调市场管理_Table4").Current("安排医院")
        e.Form.Controls("安排科室").text = Tables("销售协调市场管理_Table4").Current("安排科室")
        e.Form.Controls("状态").text = Tables("销售协调市场管理_Table4").Current("状态")
        e.Form.Controls("安排情况备注").text = Tables("销售协调市场管理_Table4").Current("安排情况备注")
        e.Form.Controls("培训期数").text = Tables("销售协调市场管理_Table4").Current("培训期数")
        e.Form.Controls("三方情况").text = Tables("销售协调市场管理_Table4").Current("三方情况")
        e.Form.Controls("毕业时间").text = Tables("销售协调市场管理_Table4").Current("毕业时间")
        e.Form.Controls("安排跟踪").text = Tables("销售协调市场管理_Table4").Current("安排跟踪")
        e.Form.Controls("拜1").text = Tables("销售协调市场管理_Table4").Current("拜1")
        e.Form.Controls("拜2").text = Tables("销售协调市场管理_Table4").Current("拜2")
        e.Form.Controls("拜3").text = Tables("销售协调市场管理_Table4").Current("拜3")
        e.Form.Controls("拜4").text = Tables("销售协调市场管理_Table4").Current("拜4")

        e.Form.Controls("行为记录1").text = Tables("销售协调市场管理_Table4").Current("行为记录1")
        e.Form.Controls("行为记录2").text = Tables("销售协调市场管理_Table4").Current("行为记录2")
        e.Form.Controls("行为记录3").text = Tables("销售协调市场管理_Table4").Current("行为记录3")
        e.Form.Controls("行为记录4").text = Tables("销售协调市场管理_Table4").Current("行为记录4")
        e.Form.Controls("行为记录5").text = Tables("销售协调市场管理_Table4").Current("行为记录5")
        e.Form.Controls("积极性事例").text = Tables("销售协调市场管理_Table4").Current("积极性事例")
        e.Form.Controls("负因素").text = Tables("销售协调市场管理_Table4").Current("负因素")
        e.Form.Controls("日常信息").text = Tables("销售协调市场管理_Table4").Current("日常信息")
        e.Form.Controls("积极性评价").text = Tables("销售协调市场管理_Table4").Current("积极性评价")
        e.Form.Controls("学术成绩").text = Tables("销售协调市场管理_Table4").Current("学术成绩")
        e.Form.Controls("销售拜访成绩").text = Tables("销售协调市场管理_Table4").Current("销售拜访成绩")
        e.Form.Controls("拜访经理").text = Tables("销售协调市场管理_Table4").Current("拜访经理")
    End Sub

    Public Sub AB9qhSoKaLS7BG0iy(e As Foxtable.ControlEventArgs) '职位.TextChanged 事件
        ' Any of the four management titles locks 销售级别 to 销售管理层. Any other title clears the field
        ' and re-enables it, so moving away from a management title drops the locked value.
        If e.Form.Controls("职位").text = "销售总监" Or e.Form.Controls("职位").text = "销售经理" Or e.Form.Controls("职位").text = "区域经理" Or e.Form.Controls("职位").text = "销售组长" Then
            e.Form.Controls("销售级别").text = "销售管理层"
            e.Form.Controls("销售级别").enabled = False
        Else
            e.Form.Controls("销售级别").Text = ""
            e.Form.Controls("销售级别").Enabled = True
        End If
    End Sub

    Public Sub AIA8XmNioDc1TjWOK(e As Foxtable.ControlEventArgs) '点击 事件
        ' The combo list is set on the 劳资模块_人员档案_编辑员工 form, not on e.Form. The 销售 list holds the
        ' same four management titles that the 职位 TextChanged handler checks.
        If e.Form.Controls("职员身份").value = "销售" Then
            CType(Forms("劳资模块_人员档案_编辑员工").Controls("职位"), Foxtable.WinForm.ComboBox).ComboList = "销售总监|销售经理|区域经理|销售组长|协调代表|销售代表"
        Else
            CType(Forms("劳资模块_人员档案_编辑员工").Controls("职位"), Foxtable.WinForm.ComboBox).ComboList = "总经理|副总经理|董事会秘书|总监|副总监|经理|副经理|主管|副主管|组长|副组长|助理|员工"
        End If
    End Sub

    Public Sub AoDaNXjoHmYN2hyHi(e As Foxtable.ControlEventArgs) '查询.TextChanged 事件
        Dim c as string = e.sender.text
        Dim filter as String
        ' Builds one like-clause per column, each with a leading " or ", giving " or 员工姓名 like
        ' '%x%' or 员工编号 like '%x%'…". Single quotes are doubled, so typing O'Neil yields like
        ' '%O''Neil%'. An empty box yields like '%%' on every column.
        For each s as String in {"员工姓名","员工编号", "公司邮箱", "部门名称"}
            filter += " or " & s & " like '%" & c.Replace("'", "''") & "%'"
        next
        ' Trim() turns " or 员工姓名…" into "or 员工姓名…". Trim("o") then leaves "r 员工姓名…", and Trim("r")
        ' leaves " 员工姓名…". The end is unaffected because the string ends in "%'".
        filter = filter.Trim().Trim("o").trim("r")
        Tables(e.Form.Name & "_Table1").Filter = filter
    End Sub

    Public Sub AkHN8g5ZqGHoTzGKr(e As Foxtable.ControlEventArgs) '批量生成.Click 事件
        dim row as Row
        ' Rows whose status is already 已生成 are skipped; each remaining row is processed in table
        ' order.
        For Each row In Tables(e.Form.Name & "_Table1").Rows
            if row("status") = "已生成" then
                Continue for
            end if
            ' Selecting the row makes it current, so the Click code of button5 and then button6
            ' acts on it. DoEvents lets the window handle pending messages before the next row.
            Tables(e.Form.Name & "_Table1").Select(row.Index,0)
            e.Form.Controls("button5").performClick()
            e.Form.Controls("button6").performClick()
            Application.DoEvents()

        Next
    End Sub

    Public Sub AmFK41oOa3bve2aOz(e As Foxtable.ControlEventArgs) '导出.Click 事件
        ' Nothing is written if the dialog is cancelled.
        Dim dialog As New SaveFileDialog
        dialog.Filter = "Excel文件|*.xls"
        If dialog.ShowDialog = DialogResult.Ok Then
            ' Saves only the visible rows of the form's Table1, with row numbers and cell styles,
            ' to the sheet 人员档案. The file is then opened with the program associated with it.
            Dim flags as new SaveExcelFlags
            flags.RowNumber = true
            flags.CellStyle = true
            flags.VisibleOnly = true
            Tables(e.Form.Name & "_Table1").SaveExcel(dialog.Filename,"人员档案",flags)
            dim p as new Foxtable.Process
            p.file= dialog.FileName
            p.Start
        End If
    End Sub

    Public Sub AK2upNmFde1UhXMkm(e As Foxtable.ControlEventArgs) '提交培训.Click 事件
        ' Both fields get a single space rather than an empty value.
        e.Form.Controls("xszz").Value = " "
        e.Form.Controls("xszzStaffId").Value = " "
    End Sub

    Public Sub A5B76Gjv5Y9awsqrl(e As Foxtable.ControlEventArgs) '提前关闭.Click 事件
        e.Form.close
    End Sub

    Public Sub AVPtiQZWfdGLCG8Qc(e As Foxtable.ControlEventArgs) '市场按钮.Click 事件
        ' Opens the form 设备维护_年度计划 through the shared function 打开窗口通用方法, passing 1 as its extra
        ' argument.
        Functions.Execute("打开窗口通用方法","设备维护_年度计划",1)
    End Sub

    ''' <summary>
    ''' Same action as 提前关闭: closes the current form.
    ''' </summary>
    Public Sub A0F0ffaQq6Bmqfa8F(e As Foxtable.ControlEventArgs) '本月提前关闭.Click 事件
        e.Form.close
    End Sub

End Module
