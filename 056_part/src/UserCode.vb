' Event handlers for a Foxtable form's grid: edits are blocked, the current row is highlighted, a
' double-click opens an edit form or a web link, and a click sets the delete button's state.
' Option Compare Text makes string comparisons case-insensitive.
Option Compare Text
Imports Foxtable
Imports System
Imports System.Drawing

Public Module UserCode

    'Table1表 准备编辑事件:Table1_PrepareEdit
    Public Sub PrepareEdit(ByVal e As RowColEventArgs)
        ' Cancelling every edit makes the grid read-only.
        e.Cancel = True

    End Sub


    '表 当前行改变后事件:Table_CurrentChanged
    Public Sub CurrentChanged(ByVal e As TableEventArgs)
        Tables(e.Form.Name & "_table1").DataTable.SysStyles("CurrentRow").BackColor = Color.SkyBlue
        Tables(e.Form.Name & "_table1").ListMode = True


    End Sub


    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        ' The row key is stored before the form opens so the form can read it.
        Vars("通用模块_传递主数据编号") = Tables(e.Form.Name & "_table1").Current("_identify")

        If e.Col.Name <> "流向网址" Then
            Forms("商务模块_医药公司_编辑公司").Open(Integer.MaxValue, Integer.MaxValue)
        Else
            If e.Row("流向网址") <> "" Then

                Dim urlText As String = e.Row("流向网址")
                Dim url As Uri = Nothing
                If Not Uri.TryCreate(urlText.Trim(), UriKind.Absolute, url) Then
                    Uri.TryCreate("http://" & urlText.Trim(), UriKind.Absolute, url)
                End If
                ' Only http and https links are launched; other schemes are ignored.
                If url IsNot Nothing AndAlso (url.Scheme = Uri.UriSchemeHttp OrElse url.Scheme = Uri.UriSchemeHttps) Then
                    Dim proc As New Foxtable.Process
                    proc.File = url.AbsoluteUri
                    proc.Start()
                End If
            End If

        End If


    End Sub

    Public Sub Click(e As RowColEventArgs)
        ' The delete button is enabled only when this function returns True.
        If Functions.Execute("ZMQX", "商务_基础资料_医药公司_联系方式删除") Then
            e.Form.Controls("按钮:删除选中行").Enabled = True
        Else
            e.Form.Controls("按钮:删除选中行").Enabled = False
        End If
    End Sub
End Module
