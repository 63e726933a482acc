' When a row is clicked, loads the form's matching detail rows and shows the row's content and
' remark in two text boxes.
Option Compare Text
Imports Foxtable

Public Module UserCode
    Sub Click(e As RowColEventArgs)
        Dim i As Integer = e.Row("id")
        Dim t = Tables(e.Form.Name & "_Table4")
        ' The filter is built as text, so an id of 7 gives "mainId =7" and loads only rows with
        ' that mainId.
        t.DataTable.LoadFilter = "mainId =" & i
        t.DataTable.Load()
        e.Form.Controls("textBox3").text = e.row("content")
        e.Form.Controls("textBox4").text = e.row("remark")
    End Sub
   
End Module
