' When a row is clicked, replaces the last comma-separated entry in the 收件人 box with that row's
' quoted name and mailbox address, then hides Panel1.
Option Compare Text
Imports Foxtable
Imports Foxtable.Util
Imports System.IO.Ports
Imports Foxtable.Database
Imports Foxtable.Command
Imports System.Net.Mail

Public Module UserCode
    Public Sub Click(e As Foxtable.RowColEventArgs)
        Dim str As String = e.Form.Controls("收件人").text

        Dim sList() As String = str.Split(",")

        ' For example, "a,b" becomes "a,"Name"<mail>". Empty text gives just the new entry,
        ' because Split returns one empty element.
        sList(sList.Length - 1) = """" & e.Row("员工姓名") & """<" & e.Row("公司邮箱") & ">"

        e.Form.Controls("收件人").text = String.Join(",", sList)

        e.Form.Controls("Panel1").visible = False

    End Sub

End Module
