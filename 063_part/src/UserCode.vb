' Event handlers for a form's grid: rows sourced from "非医院终端表" are drawn in a custom style, and a
' click reloads the form's Table2 by the row's endId, resizes that row and relabels button3.
' Option Compare Text makes the source tests ignore case.
Option Compare Text

Imports Foxtable

Public Module UserCode

    '编写前请先阅读 http://www.foxtable.com/help/topics/962.htm ，更多的教程请查看帮助文件其它章节或者 www.Foxtable.com

    Public Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Row.Item("source") = "非医院终端表" Then
            e.Style = "非医院终端"
        End If
    End Sub

    Public Sub DoubleClick(ByVal e As RowColEventArgs)

    End Sub

    Public Sub Click(ByVal e As RowColEventArgs)
        Dim detailTable As Table = OO_00oOO.Tables(e.Form.Name & "_" & "Table2")

        If e.Row.Item("source") = "医院表" Then
            Dim hid As Integer = e.Row.Item("endId")

            detailTable.DataTable.LoadFilter = "r.hid = " & hid

        Else

            ' A filter that matches no rows empties the detail grid instead of leaving the
            ' previous row's records.
            detailTable.DataTable.LoadFilter = "r.id is null"

        End If

        detailTable.DataTable.Load()

        Dim table1 As Table = OO_00oOO.Tables(e.Form.Name & "_" & "Table1")

        table1.AutoSizeRow(e.Row.Index)


        e.Form.Controls("button3").text = "点此创建【" & e.Row.Item("thirdSalor") & "】的新库存点"


    End Sub
End Module
