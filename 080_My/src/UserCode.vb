' Styles grid cells from each row's status and changed columns, and on double-click passes the row
' id to a details form through a shared variable.
Option Compare Text

Imports Foxtable
Imports Foxtable.Font
Imports Foxtable.Command
Imports Foxtable.Extension
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Web


Public Module UserCode

    Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If (e.Col.Name = "staffId" Or e.Col.Name = "staffName" Or e.Col.Name = "product" Or e.Col.Name = "cYear" Or e.Col.Name = "cMonth" Or e.Col.Name = "staffStatus") And e.Row("status") = "待终审" Then
            e.Style = "锁定"
        End If
        If (e.Col.Name = "staffId" Or e.Col.Name = "staffName" Or e.Col.Name = "product" Or e.Col.Name = "cYear" Or e.Col.Name = "cMonth" Or e.Col.Name = "staffStatus") And e.Row("status") = "已完成" Then
            e.Style = "已完成"
        End If
        ' Checked last, so this style overrides both status styles; Contains is a substring test,
        ' so any column name inside that text matches.
        If e.Row("changeCols").Contains(e.Col.Name) Then
            e.Style = "修改"
        End If

    End Sub

    Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        ' Set before Show so the form can read the id when it opens.
        Var("窗口传递参数数字") = e.Row("id")
        Forms("销售模块_销售提成_详情").Show()
    End Sub

End Module
