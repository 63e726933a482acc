' Draws a lime progress bar in columns m1 to m12 from the pipe-separated statuses in each one's
' "Status" column, styles extended-device-info columns, and re-sizes rows after filtering.
Option Compare Text
Imports Foxtable
Imports System.Math
Public Module UserCode
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        ' 要画的列名集合
        Dim targetCols() As String = {"m1", "m2", "m3", "m4", "m5", "m6", "m7", "m8", "m9", "m10", "m11", "m12"}

        '将数组放到列表里
        Dim list As New List(Of String)
        list.AddRange(targetCols)

        ' Column m3 reads its statuses from m3Status.
        If list.Contains(e.Col.Name) Then
            '取当前单元格对应的状态值
            Dim statusStr As String = e.Row(e.Col.Name + "Status")

            '计算总数
            Dim sumCount As Integer = statusStr.Split("|").Length
            '已完成的数量
            Dim doneCount As Integer = 0
            '将字符串拆分并遍历
            For Each sub1 As String In statusStr.Split("|")
                If sub1 = "已完成" Then
                    doneCount += 1
                End If
            Next
            ' Split returns at least one item, so sumCount is never zero; "已完成|进行中|已完成" at width
            ' 100 gives 67.
            Dim doneWidth As Integer = CInt(e.Width * doneCount / sumCount)
            e.Graphics.FillRectangle(Brushes.Lime, e.X + 1, e.Y + 1, doneWidth, e.Height - 2)
        End If

        If e.Col.Caption.Contains("设备拓展信息") Then
            e.Style = "设备拓展信息"
        End If
    End Sub
    Public Sub AfterFilter(ByVal e As Foxtable.FilterEventArgs)
        ' Rows re-size after each filter.
        e.Table.AutoSizeRows(2)
    End Sub
End Module
