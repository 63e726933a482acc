' When the current row changes, the matching department row and hospital row are selected in two
' archive tables, with the hospital table first reloaded so it holds only that hospital; clicking
' reloads a sales table with the rows for the hospital and department of another table's current
' row.
Option Compare Text
Imports Foxtable

Public Module UserCode

    Public Sub CurrentChanged(ByVal e As Foxtable.TableEventArgs)
        '行指针改变时触发
        If (e.Table.Current Is Nothing) Then Exit Sub

        Dim row As Foxtable.DataRow = DataTables("基础档案_终端科室").Find(" [终端医院名称] = '" & SqlText(e.Table.Current("终端医院名称")) & "' and [科室名称] = '" & SqlText(e.Table.Current("科室名称")) & "'   ", "", 0)
        Dim row2 As Foxtable.DataRow
        If row IsNot Nothing Then
            ' FindRow gives a negative index when the row is not shown in the table, so the
            ' position only moves to a visible row.
            Dim index As Integer = Tables("基础档案_终端科室").FindRow(row)
            If index >= 0 Then
                Tables("基础档案_终端科室").Position = index
            End If
        End If

        ' Reloading with this filter means the Find below searches only this hospital's rows.
        DataTables("基础档案_终端医院").LoadFilter = "[终端医院名称] = '" & SqlText(e.Table.Current("终端医院名称")) & "'  "
        DataTables("基础档案_终端医院").Load(True, Nothing)

        row2 = DataTables("基础档案_终端医院").Find("[终端医院名称] = '" & SqlText(e.Table.Current("终端医院名称")) & "'  ", "", 0)
        If row2 IsNot Nothing Then
            Dim index2 As Integer = Tables("基础档案_终端医院").FindRow(row2)
            If index2 >= 0 Then
                Tables("基础档案_终端医院").Position = index2
            End If
        End If

    End Sub

    Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
        '单击时触发
        Tables("销售模块_销售工作台_Table2").DataTable.LoadFilter = " 终端医院名称 = '" & SqlText(Tables("销售模块_销售工作台_Table13").Current("终端医院名称")) & "' and  科室名称 = '" & SqlText(Tables("销售模块_销售工作台_Table13").Current("科室名称")) & "'   "
        Tables("销售模块_销售工作台_Table2").DataTable.Load(True, Nothing)
    End Sub

    Private Function SqlText(ByVal value As Object) As String
        ' Prefixing an empty string turns Nothing into empty text, and doubling single quotes
        ' keeps a name containing an apostrophe inside the quoted filter literal.
        Return CStr("" & value).Replace("'", "''")
    End Function

End Module
