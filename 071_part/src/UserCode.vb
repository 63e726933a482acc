' Foxtable event handlers that keep the department base table on the row selected in Table3, open
' a department form, and reload Table4 for the selected row.
Option Compare Text
Imports Foxtable
Public Module UserCode
    Sub CurrentChanged(ByVal e As Foxtable.TableEventArgs)
        If Tables("销售模块_市场管理_Table3").Current Is Nothing Then Return

        Dim dr As Foxtable.DataRow = e.Table.Current.DataRow
        ' FindRow gives a negative index when no matching row exists, and then Position stays
        ' unchanged.
        Dim Index As Integer = Tables("基础档案_终端科室").FindRow(dr)
        If Index >= 0 Then
            Tables("基础档案_终端科室").Position = Index
        End If
    End Sub


    Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        Forms("销售模块_市场管理_科室信息").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub


    Sub Click(ByVal e As Foxtable.RowColEventArgs)
        ' Single quotes are doubled so that names containing apostrophes still give a valid
        ' filter.
        Tables("销售模块_市场管理_Table4").DataTable.LoadFilter = " 终端医院名称 = '" & Convert.ToString(Tables("销售模块_市场管理_Table3").Current("终端医院名称")).Replace("'", "''") & "' and  科室名称 = '" & Convert.ToString(Tables("销售模块_市场管理_Table3").Current("科室名称")).Replace("'", "''") & "'   "
        Tables("销售模块_市场管理_Table4").DataTable.Load(True, Nothing)
    End Sub

End Module
