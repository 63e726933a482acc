' Paints a status bar inside cells of the 状态 column, with a fill width and colour that depend on
' the row's status text.
Option Compare Text
Imports Foxtable
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports belrilin.Public

Public Module UserCode

Public Sub DrawCell(ByVal e As DrawCellEventArgs)
    If e.Col.Name = "状态" Then
        Dim w As Integer
        ' Any status not listed below leaves the cell without a bar.
        Select Case e.Row("状态")
            Case "暂存"
                w = 1
                e.Graphics.FillRectangle(Brushes.Red, e.X + 1, e.Y + 1, w, e.Height - 2)
            Case "提交"
                ' The bar fills a share of the cell width less a one-pixel margin on each side,
                ' with integer division; a 102-pixel cell gives 100*25\100 = 25 pixels.
                w = (e.Width - 2) * 25 \ 100
                e.Graphics.FillRectangle(Brushes.Red, e.X + 1, e.Y + 1, w, e.Height - 2)
            Case "初审"
                w = (e.Width - 2) * 50 \ 100
                e.Graphics.FillRectangle(Brushes.Red, e.X + 1, e.Y + 1, w, e.Height - 2)
            Case "终审"
                w = (e.Width - 2) * 75 \ 100
                ' From 终审 onward the bar turns green instead of red.
                e.Graphics.FillRectangle(Brushes.Green, e.X + 1, e.Y + 1, w, e.Height - 2)
            Case "完成"
                w = (e.Width - 2) * 100 \ 100
                e.Graphics.FillRectangle(Brushes.Green, e.X + 1, e.Y + 1, w, e.Height - 2)
        End Select
    End If
End Sub

End Module
