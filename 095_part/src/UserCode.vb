' Event handlers for a form's "_table1" grid that block in-grid editing, highlight the current
' row, show its 记录 on double-click, and toggle controls on click.
Option Compare Text
Imports Foxtable

Public Module UserCode

    Public Sub PrepareEdit(ByVal e As RowColEventArgs) '禁止修改，只能通过表格新增、修改内容
        ' Cancelling here blocks every cell edit in the grid.
        e.Cancel = True
    End Sub

    Public Sub CurrentChanged(ByVal e As TableEventArgs)
        Dim Currentstyle As Style
        ' The grid is found by form name plus "_table1", so the form must own a table with that
        ' name.
        Currentstyle = Tables(e.Form.Name & "_table1").DataTable.SysStyles("CurrentRow")
        Currentstyle.BackColor = Color.SkyBlue
        Tables(e.Form.Name & "_table1").ListMode = True
    End Sub

    Public Sub DoubleClick(ByVal e As RowColEventArgs) '双击查看记录
        MessageBox.Show(CurrentTable.Current("记录"))
    End Sub

    Public Sub Click(ByVal e As RowColEventArgs)
        ' A row without a 公司邮箱 disables 启用.
        If Tables(e.Form.Name & "_table1").Current("公司邮箱") = "" or Tables(e.Form.Name & "_table1").Current("公司邮箱") is nothing then 
            e.Form.Controls("启用").enabled = False
        else
            e.Form.Controls("启用").enabled = true
        End if
        ' 密码 stays editable only while the row has no 员工密码.
        If Tables(e.Form.Name & "_table1").Current("员工密码") = "" or Tables(e.Form.Name & "_table1").Current("员工密码") is nothing then 
            e.Form.Controls("密码").enabled = true 
        else 
            e.Form.Controls("密码").enabled = false
        End if
    End Sub

End Module
