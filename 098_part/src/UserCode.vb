' Highlights large percentages and, on a double-click, reloads the current row and opens the edit
' form after unloading that form's old table.
Option Compare Text

Imports Foxtable

Public Module UserCode

    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        ' A value of 0.12 gets the 红 style; exactly 0.1 does not.
        If e.Col.Name = "百分比" And e.Row("百分比") > 0.1 Then e.Style = "红"
    End Sub

    Sub DoubleClick(ByVal e As RowColEventArgs)
        Static lastClick As Date
        Dim elapsed As TimeSpan = Date.Now - lastClick
        lastClick = Date.Now
        ' The timestamp updates on every call, so any call within 1.5 seconds of the previous one
        ' is ignored.
        If elapsed.TotalMilliseconds < 1500 Then Exit Sub
        '双击事件，带表名，带窗体名。
        If DataTables.Contains("G销售协调_W费用管理_编辑_Table1") Then
            DataTables.Unload("G销售协调_W费用管理_编辑_Table1")
        End If

        Tables("G销售协调_W费用管理_Table1").Current.Load(True)
        Forms("G销售协调_W费用管理_编辑").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

End Module
