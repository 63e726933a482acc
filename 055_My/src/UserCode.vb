' Handlers keep Foxtable tables in step with the current customer row. A row change moves the
' terminal department table to the matching row. A click reloads Table3 with that hospital and
' department's rows and merges them. A double click loads the drug table first, then opens a form.
Option Compare Text
Imports Foxtable

Public Module UserCode


Public Sub CurrentChanged(e As Foxtable.TableEventArgs)
    If Tables("销售模块_客户信息_Table2").Current IsNot Nothing Then
        Dim dr As Foxtable.DataRow = e.Table.Current.DataRow
        ' FindRow gives a negative index when no match exists, so Position moves only on a match.
        Dim index As Integer = Tables("基础档案_终端科室").FindRow(dr)
        If index >= 0 Then
            Tables("基础档案_终端科室").Position = index
        End If
    End If
End Sub


Public Sub DoubleClick(e As Foxtable.RowColEventArgs)
    If DataTables.Contains("基础档案_进院药品") = False Then
        DataTables.Load("基础档案_进院药品")
    End If
    Forms("销售模块_客户信息_科室信息").Open(Integer.MaxValue, Integer.MaxValue)
End Sub

Public Sub Click(e As Foxtable.RowColEventArgs)
    ' Doubling single quotes keeps names with apostrophes valid inside the filter's quoted
    ' literals.
    Tables("销售模块_客户信息_Table3").DataTable.LoadFilter = " 终端医院名称 = '" & Convert.ToString(Tables("销售模块_客户信息_Table2").Current("终端医院名称")).Replace("'", "''") & "' and 科室名称 = '" & Convert.ToString(Tables("销售模块_客户信息_Table2").Current("科室名称")).Replace("'", "''") & "' "
    Tables("销售模块_客户信息_Table3").DataTable.Load(True)
    
    With Tables("销售模块_客户信息_Table3")
        .MergeMode = Foxtable.MergeModeEnum.Cols
        .MergeCols.Clear()
        .MergeCols.Add("终端医院名称")
        .MergeCols.Add("科室名称")
        .MergeSort = "终端医院名称,科室名称"
        .AllowMerge = True
    End With

End Sub

End Module
