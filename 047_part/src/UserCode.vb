' Handles grid events: styles rows whose code fails a format check, opens an edit form for a
' double-clicked row, and suppresses the context menu.
Option Compare Text
Imports Foxtable

Public Module UserCode

    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        ' A code passes if it contains "WW" or has exactly two dots, as in "A.B.C"; anything else
        ' gets the error style.
        If e.Row("code").contains("WW") Or e.Row("code").split(".").length = 3 Then
        Else
            e.Style = "医院编号有误"
        End If

    End Sub
    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        ' Builds the shared parameter "编辑|<id>" before the form is shown.
        Vars("窗口传递参数") = "编辑" & "|" & e.Row("id")
        Functions.Execute("进入前关闭表格", "市场管理_新增编辑医院_Table1") '如果用户没有点击x进行关闭而是直接点击二次修改按钮
        Forms("市场管理_新增编辑医院").Show()
    End Sub
    Public Sub BeforeShowContextMenu(ByVal e As Foxtable.BeforeShowContextMenuEventArgs)
        e.Cancel = True
    End Sub

End Module
