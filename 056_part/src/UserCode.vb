Option Compare Text
Imports Foxtable
Imports System
Imports System.Drawing

Public Module UserCode

    'Table1表 准备编辑事件:Table1_PrepareEdit
    Public Sub PrepareEdit(ByVal e As RowColEventArgs)
        ' Cancelling every edit keeps the table read-only.
        e.Cancel = True

    End Sub


    '表 当前行改变后事件:Table_CurrentChanged
    Public Sub CurrentChanged(ByVal e As TableEventArgs)
        Tables(e.Form.Name & "_table1").DataTable.SysStyles("CurrentRow").BackColor = Color.SkyBlue
        Tables(e.Form.Name & "_table1").ListMode = True


    End Sub


    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        ' Set on every double-click, whichever column was hit.
        Vars("通用模块_传递主数据编号") = Tables(e.Form.Name & "_table1").Current("_identify")

        If e.Col.Name <> "流向网址" Then
            Forms("商务模块_医药公司_编辑公司").Open(Integer.MaxValue, Integer.MaxValue)
        Else
            If e.Row("流向网址") <> "" Then

                Dim iii_string As String = e.Row("流向网址")
                Dim iii_uri As Uri = Nothing
                If Not Uri.TryCreate(iii_string.Trim(), UriKind.Absolute, iii_uri) Then
                    Uri.TryCreate("http://" & iii_string.Trim(), UriKind.Absolute, iii_uri)
                End If
                ' Only http and https addresses are started; other schemes, or text that parses
                ' neither way, are ignored.
                If iii_uri IsNot Nothing AndAlso (iii_uri.Scheme = Uri.UriSchemeHttp OrElse iii_uri.Scheme = Uri.UriSchemeHttps) Then
                    Dim ex As New Foxtable.Process
                    ex.File = iii_uri.AbsoluteUri
                    ex.Start()
                End If
            End If

        End If


    End Sub

    Public Sub Click(e As RowColEventArgs)
        If Functions.Execute("ZMQX", "商务_基础资料_医药公司_联系方式删除") Then
            e.Form.Controls("按钮:删除选中行").Enabled = True
        Else
            e.Form.Controls("按钮:删除选中行").Enabled = False
        End If
    End Sub
End Module
