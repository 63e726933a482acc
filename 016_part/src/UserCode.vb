' Event handlers for a warehouse grid: recently stocktaken rows get a highlight style, a loaded
' column is captioned, and a double-click stores an edit key before opening the edit form.
Option Compare Text
Imports Foxtable
Public Module UserCode
Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
Dim stocktakeDate As Date = e.Row("盘点日期")
' The comparison is strict, so a stocktake exactly two months ago keeps the default style.
If stocktakeDate > Now.Date.AddMonths(-2) Then
 e.Style = "已盘点"
End If
End Sub
Public Sub AfterLoad(ByVal e As Foxtable.LoadEventArgs)
Dim ColNames, Captions As String()
dim i as integer
ColNames = New String() {"wName"}
Captions = New String() {"仓库名称"}
For i =0 To ColNames.Length - 1
 e.DataTable.DataCols(ColNames(i)).Caption = Captions(i)
Next
e.DataTable.BuildHeader()
End Sub
Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
   ' The key is "编辑|" followed by the row's wId, for example "编辑|5".
   OO_00oOO.Vars.Var("窗口传递参数文本") = "编辑|" & e.Row("wId")
   OO_00oOO.Functions.Execute("进入前关闭表格","仓库管理_新增编辑仓库_Table1")
   OO_00oOO.Forms("仓库管理_新增编辑仓库").Show(2147483647,2147483647)
End Sub
Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
 e.Form.Controls("button12").performClick()
End Sub
End Module
