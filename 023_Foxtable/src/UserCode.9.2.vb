' On form load, adds three virtual columns to the data table behind Table1: an Integer day count
' and two Double money columns.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub Ap11broguCGlyFijb(ByVal e As Foxtable.FormEventArgs) '增加虚拟字段

        Dim table As Table = Tables(e.Form.Name & "_Table1")
        table.DataTable.DataCols.Add("公司天数", Gettype(Integer)) '增加虚拟字段
        table.DataTable.DataCols.Add("薪资", Gettype(Double)) '增加虚拟字段
        table.DataTable.DataCols.Add("社保公积金", Gettype(Double)) '增加虚拟字段

    End Sub

End Module
