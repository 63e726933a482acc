' Gathers the event handlers for several Foxtable forms. The handlers load and edit records,
' rewrite button captions, normalise date and email inputs, add or mark table rows, and export or
' import Excel sheets. Forms are linked through the global Vars dictionary and through
' PerformClick calls on buttons. Grids are found by the naming pattern form name plus "_Table1" or
' "_Table2". Because of Option Compare Text, every string "=" comparison here ignores case, so
' "cms_news" also matches "CMS_NEWS".
Option Compare Text
Imports Foxtable
Imports System.Net.Mail
Imports System.Math
Imports Newtonsoft.Json

Partial Public Module UserCode

    Public Sub Akfk3x0UzTbeejWvA(ByVal e As Foxtable.FormEventArgs)
        Dim Cmd01 As New SQLCommand
        Cmd01.ConnectionName = "官网数据源"
        Dim dt As Foxtable.DataTable

        ' The record ID and the table name both come from Vars, which the opening form must set
        ' first. The ID is bound to the "?" placeholder, while the table name is joined into the
        ' SQL text.
        Dim ID01 As String = CType(Vars("官网招聘编辑传递ID"), String)
        Cmd01.CommandText = "Select * from " & Vars("官网招聘编辑传递表名") & " where _Identify = ?"
        Cmd01.Parameters.Add("@ID", ID01)
        dt = Cmd01.ExecuteReader()

        Dim bodyCol As String
        ' The body column depends on the source table: news rows keep their HTML in ABOUT, and
        ' recruitment rows keep it in 岗位介绍.
        If Vars("官网招聘编辑传递表名") = "CMS_NEWS" Then
            bodyCol = "ABOUT"
        Else
            bodyCol = "岗位介绍"
        End If

        If e.Form.ExistControl("WebBrowser1") Then
            ' The editor lives in the first frame of the page, so nothing happens until that frame
            ' has loaded.
            If e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames.Count > 0 Then
                ' Vars("编辑器校验") acts as a once-only flag. The record body is pushed into the
                ' editor the first time only, so later calls don't overwrite the user's edits.
                ' dt.DataRows(0) expects the query to return a row.
                If Vars("编辑器校验") = 0 Then
                    e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml = dt.DataRows(0)(bodyCol)
                    Vars("编辑器校验") = 1

                End If
                ' Runs on every call, copying the editor's current HTML back into TextBox1.
                e.Form.Controls("TextBox1").text = e.Form.Controls("WebBrowser1").basecontrol.Document.Window.Frames(0).Document.body.InnerHtml
            End If

        End If

    End Sub
    Public Sub AUwYWumADTqnieFKi(ByVal e As Foxtable.ControlEventArgs)
        ' Builds both captions from the chosen year and month, so the buttons always name the
        ' period they will act on.
        e.Form.Controls("button6").text = "汇总" & e.Form.Controls("belongedYear").value & "年" & e.Form.Controls("belongedMonth").value & "月流向数据"

        e.Form.Controls("button7").text = "导入" & e.Form.Controls("belongedYear").value & "年" & e.Form.Controls("belongedMonth").value & "月流向明细数据"
    End Sub
    Public Sub Albg0LaCAfbUcRlm5(ByVal e As Foxtable.FormEventArgs)
        ' Each detail form refreshes only if it is open, by clicking its own 刷新数据 button.
        If Forms.Item("生产_PLC监控_明细").Opened Then
            Forms.Item("生产_PLC监控_明细").Controls("刷新数据").performClick()
        End If
        If Forms.Item("生产_PLC监控_列表数据").Opened Then
            Forms.Item("生产_PLC监控_列表数据").Controls("刷新数据").performClick()
        End If
    End Sub
    Public Sub APHURbbBU5OOSepA7(ByVal e As Foxtable.ControlEventArgs)
        Forms("基础档案_人员管理_部门下拉选择窗口").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub AmFyRn8NwenaSKX07(ByVal e As Foxtable.ControlEventArgs)
        ' The quantity is filled with the maximum for whichever unit is currently selected.
        If e.Form.Controls("选择第二单位").checked = True Then
            e.Form.Controls("数量").value = e.Form.Controls("第二单位最大值").value
        Else
            e.Form.Controls("数量").value = e.Form.Controls("主单位最大值").value
        End If
    End Sub
    Public Sub ADsKCJxo2zmKLqPLJ(ByVal e As Foxtable.ControlEventArgs)
        ' Courier, recipient and phone are checked in that order. The first empty one stops the
        ' save, leaving the form open.
        If Tables("直销系统_快递管理").Current("快递公司") = "" Then
            MessageBox.Show("尚未选择快递公司!")
            Return
        End If
        If Tables("直销系统_快递管理").Current("收件人") = "" Then
            MessageBox.Show("没有填写收件人!")
            Return
        End If
        If Tables("直销系统_快递管理").Current("收件人联系电话") = "" Then
            MessageBox.Show("收件人联系电话不可为空!")
            Return
        End If
        '保存
        Tables("直销系统_快递管理").Current.Save()
        e.Form.Close()
    End Sub
    Public Sub AGyXYCa1cc681IrW7(ByVal e As Foxtable.ControlEventArgs)
        ' Tells the shared OA list form which form type to show. thisColShow alternates field name
        ' and column width, so "staffId|100|staffName|100" means staffId at 100 and staffName at
        ' 100.
        e.Form.Controls("thisOAForm").Value = "丝铠领料单"
        '需要列表中显示的字段，以|符号分隔，属性名称和宽度交替
        Dim thisColShow As String = "staffId|100|staffName|100|createTime|100|hospitalName|100|officeName|100|product|300|total|100|reason|300"
        e.Form.Controls("thisColShow").Value = thisColShow
    End Sub
    Public Sub AFZmtr4amZjFXmj8j(ByVal e As Foxtable.ControlEventArgs)
        Forms("考勤管理_确认销售结清人员").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Public Sub AFWsyqpZOuBiQnYsl(ByVal e As Foxtable.ControlEventArgs)
        ' Copies the sender's value into the form's title bar.
        Forms(e.Form.Name).Text = e.Sender.Value
    End Sub
    Public Sub A6kvREfxXBL8bZcfd(ByVal e As Foxtable.ControlEventArgs)
        ' A confirmed record is read-only. Otherwise the selected supplier row gets beChosen set
        ' to "否", and nothing happens when no row is selected.
        If e.Form.Controls("status").text = "已确认" Then
            MsgBox("当前状态已确认,无法进行修改")
            Return
        End If
        If Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MsgBox("请选择落选的供应商")
            Return
        End If
        Tables(e.Form.Name & "_Table1").Current("beChosen") = "否"
    End Sub
    Public Sub AS1kyMqDlc6Evl05U(ByVal e As Foxtable.ControlEventArgs)
        Dim v As Date = e.Sender.value
        ' Any date before 1 January 2000 is treated as empty and cleared.
        Select Case v
            Case Is < #1/1/2000#
                e.Sender.value = Nothing
        End Select
    End Sub
    Public Sub AyYfhsOyUpCFJHK92(ByVal e As Foxtable.ControlEventArgs)
        Dim v As Date = e.Sender.value
        ' Later dates snap to the first of their month, so the 17th becomes the 1st. A date of
        ' exactly 1 January 2000 is left as it is.
        Select Case v
            Case Is > #1/1/2000#
                e.Sender.value = New Date(v.Year, v.Month, 1)
        End Select
    End Sub
    Public Sub AfWwNJ2SzhEA8YKPC(ByVal e As Foxtable.ControlEventArgs)
        ' The company domain is added only when the text has no "@", so running the handler again
        ' never doubles the suffix. The status is then set to 正常.
        If e.Form.Controls("公司邮箱").text.contains("@") Then Return
        e.Form.Controls("公司邮箱").text = e.Form.Controls("公司邮箱").text & "@company.example"
        e.Form.Controls("公司邮箱状态").text = "正常"
    End Sub
    Public Sub AjcfzM1pgp7Qh4Xj1(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("公司邮箱").text.contains("@") Then Return
        e.Form.Controls("公司邮箱").text = e.Form.Controls("公司邮箱").text & "@company.example"
        e.Form.Controls("公司邮箱状态").text = "正常"
    End Sub
    Public Sub AhWPxcgOz7mpxmwAf(ByVal e As Foxtable.ControlEventArgs)

        Dim sf As New SaveFileDialog
        sf.Filter = "Excel文件|*.xls"
        ' Now carries the current time, so the HHmm part of the name shows the hour and minute.
        sf.FileName = "导出研发项目名单" + Format(Now, "yyyyMMddHHmm")
        If sf.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Exports only the visible columns of _Table1, with row numbers and cell styles. The
            ' saved file is then opened with its associated program.
            Dim flg As New SaveExcelFlags
            flg.RowNumber = True '将序号列导出
            flg.CellStyle = True '将格式一同导出
            flg.VisibleOnly = True '只导出显示的列
            Tables(e.Form.Name & "_Table1").SaveExcel(sf.FileName, "Sheet1", flg)
            Dim p As New Foxtable.Process
            p.File = sf.FileName
            p.Start()
        End If
    End Sub
    Public Sub AlDa3AjAPt6lr5FjY(ByVal e As Foxtable.ControlEventArgs)

        Dim sf As New SaveFileDialog
        sf.Filter = "Excel文件|*.xls"
        If sf.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim flg As New SaveExcelFlags
            flg.RowNumber = True '将序号列导出
            flg.CellStyle = True '将格式一同导出
            flg.VisibleOnly = True '只导出显示的列
            Tables(e.Form.Name & "_Table1").SaveExcel(sf.FileName, "Sheet1", flg)
            Dim p As New Foxtable.Process
            p.File = sf.FileName
            p.Start()
        End If

    End Sub
    Public Sub AzbuMndoBFd9RI9dg(ByVal e As Foxtable.ControlEventArgs)

        Dim tTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Passes the grid's visible column widths through Vars to the header form opened next.
        Vars("窗口传递参数文本") = tTable.GetColVisibleWidth()
        Forms("固定资产管理_固定资产表头").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub AhmZ7A5IUbVAxqQR2(ByVal e As Foxtable.ControlEventArgs)
        Dim t2 As Foxtable.Table = Tables(e.Form.Name & "_Table2")

        ' Adds a row stamped with today's date (Now.Date drops the time) and saves it straight
        ' away.
        t2.AddNew()
        t2.Current("createTime") = Now.Date

        t2.Current.Save()
    End Sub

    Public Sub AB5wYgtpTuky7P11A(ByVal e As Foxtable.FormEventArgs)
        ' Loading the form runs button1's handler.
        e.Form.Controls("button1").performClick()
    End Sub

    Public Sub ATTVvMOCz5k2Kl9gn(ByVal e As Foxtable.ControlEventArgs)
        ' The new row takes the employee number shown on the form and starts with status 正常. It is
        ' not saved here.
        Tables(e.Form.Name & "_Table2").AddNew()
        Tables(e.Form.Name & "_Table2").Current("员工编号") = e.Form.Controls("员工编号").text
        Tables(e.Form.Name & "_Table2").Current("状态") = "正常"
    End Sub

    Public Sub AgYwYvNn8UrioKnXe(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub A0CBB9bWdwkAclrge(ByVal e As Foxtable.FormEventArgs)
        '加载自动刷新数据
        Functions.Execute("连接德清工厂数据源")
        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")


        Tables(e.Form.Name & "_Table1").DataTable.DataCols("time").SetDateTimeFormat(DateTimeFormatEnum.DateYmdHms)
        e.Form.Controls("刷新").performClick
        Tables(e.Form.Name & "_Table1").DataTable.AddUserStyle("设备id", Color.Lime, Color.Black)
    End Sub

    Public Sub AcZIRxeZTtdaFp2cC(ByVal e As Foxtable.FormEventArgs)
        Dim wb As Foxtable.WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        ' Points the browser at a timeline page under the project's Attachments folder.
        wb.Address = ProjectPath & "Attachments/hplus/timeline_v2.html"
    End Sub

    Public Sub Aw1yhgnTLBO8H8iwv(ByVal e As Foxtable.ControlEventArgs)
        Dim vKeyword As String = e.Form.Controls("textBox1").Text
        ' "1=1 " gives a base that the keyword clause can append "and" to. An empty keyword leaves
        ' just "1=1", which shows every row. Single quotes are doubled so a keyword like O'Neil
        ' stays inside the string literal.
        Dim vFilter As String = "1=1 "
        If vKeyword <> "" Then
            vKeyword = vKeyword.Replace("'", "''")
            vFilter = vFilter & "and (sAssetName like '%" & vKeyword & "%' or sStyle like '%" & vKeyword & "%' or sDeviceNum like '%" & vKeyword & "%' or sAssetNum like '%" & vKeyword & "%' or sKeeper like '%" & vKeyword & "%')"
        End If
        Tables(e.Form.Name & "_Table1").Filter = vFilter
    End Sub

    Public Sub Axh4v7QvzJckrmqqJ(ByVal e As Foxtable.ControlEventArgs)
        Dim sf As New SaveFileDialog
        sf.Filter = "Excel文件|*.xls"
        If sf.ShowDialog = Windows.Forms.DialogResult.OK Then
            '保存窗口中表格控件显示的列到Excel
            Dim flg As New SaveExcelFlags
            flg.RowNumber = True '将序号列导出
            flg.CellStyle = True '将格式一同导出
            flg.VisibleOnly = True '只导出显示的列
            Tables(e.Form.Name & "_Table1").SaveExcel(sf.FileName, "Sheet1", flg)
            Dim p As New Foxtable.Process
            p.File = sf.FileName
            p.Start()
        End If
    End Sub

    Public Sub AjV50oKe4J3pcbXwm(ByVal e As Foxtable.ControlEventArgs)
        Dim tTable As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        Dim fd As New System.Windows.Forms.OpenFileDialog
        fd.Filter = "Excel文件|*.xls;*.xlsx"
        Dim filePath As String
        If fd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            filePath = fd.FileName
        Else
            Return '没有选择文件则返回
        End If

        '删除所有行
        tTable.DataTable.DeleteFor("")
        Dim listCol As New List(Of String)
        For Each dc As Col In tTable.Cols
            '将所有列名保存至listCol集合中
            listCol.Add(dc.Name)
        Next
        '删除所有列
        For Each name As String In listCol
            tTable.DataTable.DataCols.Delete(name)
        Next

        '打开文件，xls和xlsx均可使用
        Dim book As New Foxtable.XLS.Book(filePath)
        '设置导入excel范围--行
        Dim maxrow As Integer = 20000
        Dim sheetindex As Integer = 0
        Dim s As Foxtable.XLS.Sheet = book.Sheets(sheetindex)

        Dim dcs As New Dictionary(Of Integer, String)

        Dim i, n As Integer
        Dim c As String

        '添加列：可根据需求修改
        For i = 0 To 50
            '获取第一行中的字符
            c = s.Item(0, i).Text.Trim()
            If c = "" Then
                n = i
                Exit For
            End If
            '将第一行字符保存到集合中
            dcs.Add(i, c)
            '添加列
            tTable.DataTable.DataCols.Add(c, GetType(String), 100)
        Next

        Dim r As Integer
        Dim row As Foxtable.Row
        Dim j As Integer
        For r = 1 To maxrow
            '查找第一个空行
            If s.Item(r, 0).Text = "" Then Exit For
        Next

        ' r - 1 is the number of data rows, here 3. If that count is zero, the import stops after
        ' the columns are built.
        If r > 1 Then
            '添加行
            tTable.AddNew(r - 1)
        Else
            Return
        End If

        ' Sheet row i fills grid row i - 1, because the sheet's header row has no grid row.
        For i = 1 To r - 1
            '循环设置每行内容
            row = tTable.Rows(i - 1)
            For Each j In dcs.Keys
                '设置单元格的值
                row(dcs(j)) = s.Item(i, j).Text
            Next
        Next

        ' Headers of the key delivery columns are highlighted in lime wherever the imported sheet
        ' contains them.
        Dim tList As New List(Of String) From {"订单编号", "收件地址", "收件人", "收件电话"}
        For Each dc As Col In tTable.Cols
            '如果字段为订单编号、收件地址、收件人、收件电话则将表头背景修改为绿色
            If tList.Contains(dc.Name) Then
                tTable.SetHeaderCellBackColor(dc.Name, System.Drawing.Color.Lime, 0)
            End If
        Next
    End Sub

End Module
