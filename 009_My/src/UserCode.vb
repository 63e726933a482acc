' Gives the loaded table's columns Chinese captions and rebuilds its header, and on a cell
' double-click stores an edit request with the row's wId before calling a shared window-opening
' function.
Option Compare Text

Imports Foxtable

Public Module UserCode

    '请在此过程中添加初始化代码(表格载入之后，可以在此编写操作表格的代码)
    Public Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)

        Dim arr As String()

        arr = New String(3) {}
        arr(0) = "wName"
        arr(1) = "wKeeperName"
        arr(2) = "location"
        arr(3) = "remarks"

        Dim captions As String()
        captions = New String() {"仓库名", "仓库管理员", "位置", "备注"}

        ' Names and captions pair by index, so both arrays must keep the same length and order.
        For i As Integer = 0 To arr.Length - 1
            e.DataTable.DataCols(arr(i)).Caption = captions(i)
        Next
        ' Rebuilds the header so the new captions show.
        e.DataTable.BuildHeader()

    End Sub

    '双击单元格之后
    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        ' For wId 5 this stores "编辑|5". It is set before Execute so the opened window can read it.
        Vars.Var("窗口传递参数文本") = "编辑|" & e.Row("wId")

        Functions.Execute("打开窗口通用方法", "仓库管理_新增编辑仓库", 1)
    End Sub


End Module
