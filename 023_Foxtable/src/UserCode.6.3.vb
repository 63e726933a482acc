' Switches the form into edit mode by enabling the 一类, 二类 and 三类 number and name fields, 类名 and
' Button2, and disabling Button1.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub AnC2h47guUrmL6o4o(ByVal e As Foxtable.ControlEventArgs) '修改时

        e.Form.Controls("二类编号").enabled = True
        e.Form.Controls("二类名称").enabled = True
        e.Form.Controls("类名").enabled = True
        e.Form.Controls("一类编号").enabled = True
        e.Form.Controls("一类名称").enabled = True
        e.Form.Controls("Button2").enabled = True
        e.Form.Controls("三类编号").enabled = True
        e.Form.Controls("三类名称").enabled = True
        e.Form.Controls("Button1").enabled = False

    End Sub

End Module
