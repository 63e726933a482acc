' Keeps related record tables in step with the row the user moves to, and opens detail forms on
' double-click. CurrentChanged takes the hospital, department and employee number from the current
' row and builds quoted filters through SqlText. It then moves each related table's position to
' the matching row. The hospital and employee tables are reloaded with a filter first, while the
' department table is searched only among rows already loaded.
Option Compare Text

Imports Foxtable

Public Module UserCode

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted filter literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    Public Sub CurrentChanged(ByVal e As TableEventArgs)

        ' Without a current row there are no values to match, so nothing is synced.
        If e.Table.Current Is Nothing Then Exit Sub

        Dim dr As Foxtable.DataRow = DataTables("基础档案_终端科室").Find("[终端医院名称] = '" & SqlText(e.Table.Current("终端医院名称")) & "' and [科室名称] = '" & SqlText(e.Table.Current("科室名称")) & "'   ", "", 0)

        If dr IsNot Nothing Then

            Dim index As Integer = Tables("基础档案_终端科室").FindRow(dr)

            ' A negative index means the view does not show that row, so the position stays
            ' unchanged.
            If index >= 0 Then

                Tables("基础档案_终端科室").Position = index

            End If

        End If

        ' Reloading with this filter means the Find below only searches rows for this hospital.
        DataTables("基础档案_终端医院").LoadFilter = "[终端医院名称] = '" & SqlText(e.Table.Current("终端医院名称")) & "'  "

        DataTables("基础档案_终端医院").Load(True, Nothing)

        Dim dr2 As Foxtable.DataRow = DataTables("基础档案_终端医院").Find("[终端医院名称] = '" & SqlText(e.Table.Current("终端医院名称")) & "'  ", "", 0)

        If dr2 IsNot Nothing Then

            Dim index As Integer = Tables("基础档案_终端医院").FindRow(dr2)

            If index >= 0 Then

                Tables("基础档案_终端医院").Position = index

            End If

        End If

        DataTables("基础档案_员工").LoadFilter = "[员工编号] = '" & SqlText(e.Table.Current("市场负责员工编号")) & "'  "

        DataTables("基础档案_员工").Load(True, Nothing)

        Dim dr3 As Foxtable.DataRow = DataTables("基础档案_员工").Find("[员工编号] = '" & SqlText(e.Table.Current("市场负责员工编号")) & "'  ", "", 0)

        If dr3 IsNot Nothing Then

            Dim index As Integer = Tables("基础档案_员工").FindRow(dr3)

            If index >= 0 Then

                Tables("基础档案_员工").Position = index

            End If

        End If

    End Sub

    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        ' Option Compare Text makes these column-name cases match regardless of letter case.
        Select Case e.Col.Name
            Case "科室名称"
                Forms("销售模块_市场管理_科室信息").Open(Integer.MaxValue, Integer.MaxValue)
            Case "市场负责员工"
                Forms("销售模块_市场管理_代表信息").Open(Integer.MaxValue, Integer.MaxValue)
            Case "终端医院名称"
                Forms("销售模块_市场管理_医院信息").Open(Integer.MaxValue, Integer.MaxValue)
        End Select
    End Sub

    Public Sub Click(ByVal e As RowColEventArgs)

    End Sub

End Module
