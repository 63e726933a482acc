' Foxtable event handlers for a table view: one styles each drawn cell from its row's "state"
' text, and one is an empty hook before the right-click menu opens. Option Compare Text makes the
' Select Case string matches case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Imports Foxtable
Imports System.Data.OleDb
Imports Foxtable.Utils
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Math
Namespace My
Partial Friend Class MyApplication

End Class
End Namespace

Public Module UserCode

    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
            '根据前行数据设置样式名称
            ' e.DataRow 代表当前行对象（e.Row也可以）
            ' e.DataCol 代表当前列对象（e.Col也可以）
            Select Case e.Row("state")
                ' A state matching none of the four cases leaves e.Style as it was.
                Case "计划数已提交"
                    e.Style = "计划数已提交"
                Case "计划数修改中"
                    e.Style = "计划数修改中"
                Case "计划数已初步确认"
                    e.Style = "计划数已初步确认"
                Case "计划数已最终确认"
                    e.Style = "计划数已最终确认"
            End Select

    End Sub

    ''' <summary>
    ''' Left empty, so the menu appears unchanged.
    ''' </summary>
    Public Sub BeforeShowContextMenu(ByVal e As Foxtable.BeforeShowContextMenuEventArgs)
        '此方法在每次显示表格右键菜单前执行
        '在这里可以修改菜单项的Text，Visible，Enable等，也可以创建全新的菜单（创建全新菜单时e.Menu为空）

    End Sub

End Module
