' Grid event handlers: rows with bePrimary = 1 get a highlight style, a double-click opens the
' matching hospital or office edit form with its target passed through Vars, and a click reloads a
' related table for that officeId.
Option Compare Text

Imports Foxtable

Public Module UserCode
    Public Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Row("bePrimary") = 1 Then
            e.Style = "主科室"
        End If
    End Sub
    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        If e.Col.Name="fullname" then
            Vars("窗口传递参数") = "编辑|" & e.Row("id")
            Forms("市场管理_新增编辑医院").show
        else
            ' The parameter joins mode, id and officeId with "|", and officeId is also stored on
            ' its own.
            Vars("窗口传递参数") = "编辑|" & e.Row("id") &"|"& e.Row("officeId")
            Vars("窗口传递参数数字") = e.Row("officeId") 
            Forms("市场管理_新增编辑科室").show
        End If 
    End Sub
    Public Sub Click(ByVal e As RowColEventArgs)
        ' For officeId 5 the filter becomes "beDel = 0 and officeId = 5"; Load then applies it.
        Tables(e.Form.Name & "_Table66").DataTable.LoadFilter="beDel = 0 and officeId = " &e.Row("officeId")
        Tables(e.Form.Name & "_Table66").DataTable.Load()
    End Sub
End Module
