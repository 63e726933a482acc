' Checks a double-clicked row's result length, answer length and start date, then copies its
' summary and identifier into two form controls.
Option Compare Text

Imports Foxtable

Public Module UserCode
    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        Dim row = e.Row
        ' Each failed check shows a message and returns before any control is changed.
        If row("结果").length <> 40 Then
            MsgBox("四型测试数据异常,需要40个字符,无法选择该数据")
            Return
        End If
        If row("ai_answer").length <> 16 Then
            MsgBox("AI测试数据异常,需要16个英文字符,无法选择该数据")
            Return
        End If
        ' A row started seven months ago is rejected, because start plus six months falls before
        ' now.
        If CDate(row("开始时间")).AddMonths(6) < Now() Then
            MsgBox("无法选择半年前的数据")
            Return
        End If
        e.Form.Controls("新四型结果").text = row("结果统计")
        e.Form.Controls("testId").text = row("_Identify")
    End Sub
End Module
