' Reorders Table1 rows by swapping qOrder, fills year drop-downs from the 获取下拉有效年 function, times
' repeated button clicks, opens a statistics form when the ZMQX check passes, and turns a year
' plus month into yyyy-MM text.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub AE0IiALDZ4MCW9fde(ByVal e As Foxtable.ControlEventArgs) '向上按钮

        '向上按钮
        Dim t As Table = Tables(e.Form.Name & "_Table1") '获取表格
        if t.Current Is Nothing Then
            MsgBox("未选中行")
            Return
        End If
        If t.Current.Index = 0 Then
            MsgBox("该行已经是最上层了")
            Return
        End If
        ' Swaps qOrder with the row above: if the row at index 3 has qOrder 4, it gets 3 and the
        ' row above gets 4; re-sorting on qOrder then moves it up, and Select(2) keeps it
        ' highlighted.
        Dim ide As Integer = t.Current.Index
        Dim s As Integer = t.Current("qOrder")
        t.Current("qOrder") = s - 1
        t.Rows(ide - 1)("qOrder") = s
        t.Sort = "qOrder"
        t.Select(ide - 1)

    End Sub

    Public Sub A3uhUq5WmHSOF0ZNL(ByVal e As Foxtable.ControlEventArgs) '模糊筛选	


        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2019 )

    End Sub

    Public Sub AE8Z1BQ2srs55yPEU(ByVal e As Foxtable.ControlEventArgs) '双击按钮事件

        Dim control As Foxtable.WinForm.Control = e.Sender
        If TypeOf control Is Foxtable.WinForm.Button Then
            ' Static keeps the last click time between calls; on the first click it is
            ' DateTime.MinValue, so the gap is far over one second.
            Static dt As DateTime
            Dim ts As TimeSpan = Date.Now - dt
            dt = Date.Now
            If ts.TotalMilliseconds < 1000 Then '1秒内连续点击按钮
            End If
        End If

    End Sub

    Public Sub AmPTEqZLbcY5TgP6x(ByVal e As Foxtable.ControlEventArgs) '统计数按钮


        ' Year and drug type are joined with | into one shared variable before the statistics form
        ' opens.
        if functions.execute("ZMQX", "销售协调_市场_销量计划数_总览") then
            Dim year as string = e.Form.Controls("planYear").value
            Dim druggType as string = e.Form.Controls("drugType").text
            Vars("窗口传递参数文本") = year & "|" & druggType
            Forms("销量计划数_统计新").Show()
        else
            msgbox("你没有权限")
        End If 

    End Sub

    Public Sub Ab0FaUsMhSX6EV7Lv(ByVal e As Foxtable.ControlEventArgs) '退货月份赋值到退货日期

        Dim monthN As Integer = e.Form.Controls("billingMonth").Value
        ' The sender supplies the year; a month outside 1 to 12 makes the DateTime constructor
        ' throw.
        Dim datet As New DateTime(e.Sender.Value, monthN, 1)
        e.Form.Controls("billingDate").Value = datet.ToString("yyyy-MM")


    End Sub

    Public Sub AfwGSKcnr1z2QAU2P(ByVal e As Foxtable.ControlEventArgs) '模糊筛选

        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2000)

    End Sub

End Module
