' Opens 生成年度考评 only for users passing either ZMQX permission check, and ignores repeat triggers
' within one second. The Static DateLast holds the previous call's time.
Imports Foxtable
Partial Public Module UserCode
    Sub A5aKNycZ0AvoKdp7Y(ByVal e As Foxtable.ControlEventArgs)
        Static DateLast As Date
        Dim timespan As TimeSpan = DateTime.Now - DateLast
        DateLast = DateTime.Now
        If timespan.TotalMilliseconds < 1000 Then Return

        If Functions.Execute("ZMQX", "劳资_评估_考评管理_劳资生成考评") Or Functions.Execute("ZMQX", "【劳资_评估_考评管理_BP】") Then
        Else
            MsgBox("你没有权限")
            Exit Sub
        End If

        Forms("生成年度考评").Show()

    End Sub

End Module
