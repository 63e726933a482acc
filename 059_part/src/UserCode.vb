' On a row click, shows the row's keeper name and id on the form, then reloads the form's _Table2
' with that keeper's records whose 雇佣状态 is 在职.
Imports Foxtable

Public Module UserCode
    Public Sub Click(ByVal e As RowColEventArgs)
        Dim 基本信息卡 = Tables(e.Form.Name + "_Table2")
        ' Single quotes in this id are doubled before it is placed inside the quoted load filter.
        Dim sKeeperStaffId As String = e.Row("sKeeperStaffId")

        e.Form.Controls("sKeeperName").text = e.Row("固定资产保管人")
        e.Form.Controls("sKeeperId").text = e.Row("sKeeperStaffId")

        基本信息卡.DataTable.LoadFilter = "a.sKeeperId = '" & sKeeperStaffId.Replace("'", "''") & "' and b.雇佣状态 = '在职'"
        基本信息卡.DataTable.Load()
    End Sub

End Module
