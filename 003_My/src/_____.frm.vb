Option Compare Text

Imports Foxtable

Namespace My

    Partial Friend Class MyApplication
    End Class

End Namespace

Public Module UserCode


    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        '在此编写DrawCell事件代码
        If e.Row("雇佣状态") = "离职" Then
            e.Style = "离职"
        ElseIf e.Row("OACompany") <> e.Row("OA公司发票抬头") Then
            e.Style = "合同不一致"
        End If
        ' Checked after the row styles, so here a new hire's style replaces the left or mismatch
        ' style.
        If e.Col.Name = "员工姓名" Then
            Dim indate As Date = e.Row("入职日期")
            ' Year and month must both match the current date, so a hire date in the same month of
            ' an earlier year does not count as new.
            If indate.Year = Now.Year And indate.Month = Now.Month Then
                e.Style = "新入职"
            End If
        End If
        ' Skips tables lacking this column.
        If e.Col.Name = "直管干部" And e.Table.Cols.Contains("直管干部身份") Then
            Dim 身份 As String = e.Row("直管干部身份")
            If 身份 = "非销售" Then
                e.Style = "非销直管干部"
            End If
        End If
    End Sub


    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        '在此编写DoubleClick事件代码
        If Functions.Execute("ZM禁止连击") Then
            Exit Sub
        End If
        ' The employee ID is stored in the shared variable before Open, so it is already set when
        ' the form opens.
        Vars("窗口传递参数文本") = e.Row("员工编号")
        Forms("代表管理_办事处专员_详细信息").Open()
    End Sub


    Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
        '在此编写Click事件代码
        Tables(e.Form.Name & "_Table4").DataTable.LoadFilter = "a.staffId='" & Replace(e.Row("员工编号") & "", "'", "''") & "'"
        Tables(e.Form.Name & "_Table4").DataTable.Load()
    End Sub

End Module
