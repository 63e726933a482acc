' Filters the form's Table1 to rows whose 架构 contains the clicked tree node's text anywhere.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub AOLKPETlKsiBRUIDk(ByVal e As Foxtable.TreeViewEventArgs) '单击树型控件

        Tables(e.Form.Name & "_Table1").Filter = " 架构 like '%" & e.Node.Text & "%' "


    End Sub

End Module
