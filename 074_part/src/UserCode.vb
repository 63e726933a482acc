' Event handlers for a read-only staff grid: cells are styled by job title or a primary flag,
' editing is refused, the current row is highlighted in list mode, and rows resize after
' filtering.
Option Compare Text
Imports System.Drawing
Imports Foxtable
Imports Foxtable.Utilities.SimpleJson
Imports System.Web

Public Module UserCode
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If e.Col.Name = "员工姓名" Then
            Dim jobTitle As Object = e.Row("职位")
            ' Text comparison mode makes these title matches case-insensitive, and each known
            ' title maps to the style of the same name.
            If jobTitle = "销售总监" Then
                e.Style = "销售总监"
            ElseIf jobTitle = "销售经理" Then
                e.Style = "销售经理"
            ElseIf jobTitle = "区域经理" Then
                e.Style = "区域经理"
            ElseIf jobTitle = "销售组长" Then
                e.Style = "销售组长"
            ElseIf jobTitle = "协调代表" Then
                e.Style = "协调代表"
            Else
                If e.Row("bePrimary") = 1 Then
                    e.Style = "主科室"
                End If
            End If
        Else
            If e.Row("bePrimary") = 1 Then
                e.Style = "主科室"
            End If
        End If
    End Sub

    Sub PrepareEdit(ByVal e As Foxtable.RowColEventArgs)
        ' Cancelling here blocks every cell edit.
        e.Cancel = True
    End Sub

    Sub CurrentChanged(ByVal e As Foxtable.TableEventArgs)
        Tables(e.Form.Name & "_table1").DataTable.SysStyles("CurrentRow").BackColor = Color.SkyBlue
        Tables(e.Form.Name & "_table1").ListMode = True
    End Sub

    Public Sub AfterFilter(ByVal e As FilterEventArgs)
        e.Table.AutoSizeRows(2)
    End Sub

End Module
