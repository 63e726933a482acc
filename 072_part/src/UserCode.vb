' Form event handlers: one restyles the form's "_table2" grid when the current row changes, the
' other reloads four plan tables for the clicked employee.
Option Compare Text

Imports Foxtable

Public Module UserCode

    Public Sub CurrentChanged(ByVal e As Foxtable.TableEventArgs)
        e.Form.Tables(e.Form.Name + "_table2").DataTable.SysStyles("CurrentRow").BackColor = Color.SkyBlue
        e.Form.Tables(e.Form.Name + "_table2").ListMode = True
    End Sub
    Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
        ' Each filter embeds the clicked row's employee number through SqlText; Table6 and Table7
        ' match it against differently named columns.
        Tables("内勤模块_代表计划管理_Table3").DataTable.LoadFilter = " 代表工号 ='" & SqlText(e.Row("员工编号")) & "'  "
        Tables("内勤模块_代表计划管理_Table3").DataTable.Load()

        Tables("内勤模块_代表计划管理_Table5").DataTable.LoadFilter = " 代表工号 ='" & SqlText(e.Row("员工编号")) & "'  "
        Tables("内勤模块_代表计划管理_Table5").DataTable.Load()


        Tables("内勤模块_代表计划管理_Table6").DataTable.LoadFilter = " 员工编号='" & SqlText(e.Row("员工编号")) & "'  "
        Tables("内勤模块_代表计划管理_Table6").DataTable.Load()

        Tables("内勤模块_代表计划管理_Table7").DataTable.LoadFilter = " 负责员工编号='" & SqlText(e.Row("员工编号")) & "'  "
        Tables("内勤模块_代表计划管理_Table7").DataTable.Load()
    End Sub

    Private Function SqlText(ByVal value As Object) As String
        ' Appending "" turns Nothing into an empty string before single quotes are doubled, so
        ' O'Neil becomes O''Neil.
        Return CStr(value & "").Replace("'", "''")
    End Function

End Module
