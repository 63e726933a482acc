' Styles date cells by urgency and turns a row double-click into opening its link, confirming it,
' or opening an edit window. Text compare mode makes the column-name and empty-link checks
' case-insensitive.
Option Compare Text

Imports Foxtable
Imports Foxtable.Script

Public Module UserCode


    '重绘单元格
    Sub DrawCell(ByVal e As DrawCellEventArgs)

        '单元格重绘
        Dim checkEndTime, remindTime As Date

        ' A reminder that is already past gets 红色, one within the next month gets 橙色, and any
        ' other date keeps the default style.
        If e.Col.Name = "remindTime" Then
            remindTime = e.Row("remindTime")
            If remindTime = Nothing Then
                Exit Sub
            Else
                If remindTime < Now() Then
                    e.Style = "红色"
                    Exit Sub
                End If
                If remindTime < Now().AddMonths(1) Then
                    e.Style = "橙色"
                    Exit Sub
                End If

            End If
        ElseIf e.Col.Name = "checkTime" Then
            ' Dates are counted back from now: a check 25 days old is past the 23-day mark but not
            ' a month old, so it gets 橙色.
            checkEndTime = e.Row("checkTime")
            If checkEndTime = Nothing Then
                Exit Sub
            Else
                If checkEndTime < Now.AddMonths(-1) Then
                    e.Style = "红色"
                    Exit Sub
                End If
                If checkEndTime < Now.AddDays(-23) Then
                    e.Style = "橙色"
                    Exit Sub
                End If
            End If

        End If


    End Sub

    '双击单元格
    Sub DoubleClick(ByVal e As RowColEventArgs)

        '单元格双击
        Static lastTime As Date
        Dim elapsed As TimeSpan
        ' lastTime starts at the minimum date, so the first call passes; any call within 500 ms of
        ' the previous one is dropped.
        elapsed = Now - lastTime
        lastTime = Now
        If elapsed.TotalMilliseconds < 500 Then
            Exit Sub
        End If
        If e.Col.Name = "accountLink" Then
            Dim link As String = e.Row("accountLink")
            Dim p As Foxtable.Process

            If link = "" Then
                Exit Sub
            End If
            ' Only http or https links reach the process starter.
            If Not (link.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse link.StartsWith("https://", StringComparison.OrdinalIgnoreCase)) Then
                MsgBox("链接异常,请先在链接头部添加http://或者https://")
                Exit Sub
            End If
            p = New Foxtable.Process
            p.File = link
            p.Start()
            Exit Sub
        ElseIf e.Col.Name = "checkTime" Then
            Dim id As Integer = e.Row("id")
            If MessageBox.Show("是否对该账号进行确认操作?", "确认", MessageBoxButtons.OKCancel) = DialogResult.OK Then '确定
                ' The cell is stamped only if the called function returns True.
                If Functions.Execute("确认用户名密码", id) Then
                    e.Row("checkTime") = Now
                End If
            End If
            Exit Sub
        End If
        Dim openID As Integer = e.Row("id")
        ' The shared variable carries mode and id, e.g. "编辑|42", and must be set before the window
        ' opens.
        Vars("窗口传递参数文本") = "编辑" & "|" & openID
        Functions.Execute("打开窗口通用方法", "系统_账号密码管理_编辑", 1)


    End Sub


End Module
