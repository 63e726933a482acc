' Row event handlers for a department grid: primary rows get their own style, a double-click
' stores edit parameters in global variables and then opens an edit window, a click reloads the
' form's Table3 with that row's undeleted records, and the context menu is suppressed.
Option Compare Text
Imports Foxtable
Imports Foxtable.Command
Imports Foxtable.Script
Imports Foxtable.Extension
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

Public Module UserCode

    Public Sub DrawCell(e As DrawCellEventArgs)

        If e.Row("bePrimary") = 1 Then

            e.Style = "主科室"

        End If

    End Sub
    Public Sub DoubleClick(e As RowColEventArgs)
        ' Pipe-delimited parameter string; for example, hospitalId 5 and id 12 give "编辑|5|12".
        ' Both variables are set before the window is opened.
        Var("窗口传递参数") = "编辑|" & e.Row("hospitalId") & "|" & e.Row("id")
        Var("窗口传递参数数字") = e.Row("id")

        Functions.Execute("打开窗口通用方法", "市场管理_新增编辑科室", 1)
    End Sub


  
    
    Public Sub Click(e As RowColEventArgs)
        ' The table key is built from the form name, so each form reloads only its own Table3.
        Tables(e.Form.Name & "_" & "Table3").DataTable.LoadFilter = "beDel = 0 and officeId = " & e.Row("id")
        '过滤Table3
        Tables(e.Form.Name & "_" & "Table3").DataTable.Load(True, Nothing)


    End Sub

 
    Public Sub BeforeShowContextMenu(e As BeforeShowContextMenuEventArgs)
        e.Cancel=true
    End Sub

End Module
