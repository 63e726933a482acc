' Reloads the form's second table with only the records whose contact phone matches the clicked
' row's phone, but only if a validation function accepts it.
Imports System
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Util

Public Module UserCode
    Public Sub Click(ByVal e As Foxtable.RowColEventArgs)

        ' 输入表单中的 手机号码
        Dim number As String = e.Row("联系电话").split("@")(0)
        Dim t As Table = Tables(e.Form.Name & "_Table2")  ' 数据所在表
        ' 手机号码合规性校验
        Dim isValid As Boolean = Functions.Execute("手机号码合规性校验", number)
        ' If the number is rejected, the table keeps its current records.
        If isValid Then
            ' Doubling single quotes keeps the number inside the filter's quoted literal.
            t.DataTable.LoadFilter = "联系电话 = '" & number.Replace("'", "''") & "'"
            t.DataTable.Load()
        End If
    End Sub
End Module
