' Foxtable event handlers for an employee grid and its form: cells get named styles from contract
' end date, employment status and contract type, editing is blocked, the form's table gets a
' highlighted current row and list mode, and a debounced double-click passes the current
' employee's identifier through a shared variable before opening the edit window. Option Compare
' Text makes the "=" string tests ignore case.
Option Compare Text

Imports System
Imports System.Drawing
Imports System.Data
Imports Foxtable


Public Module UserCode

#Region "表格/窗口事件"

    Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Col.Name = "endDate" Then
            Dim dt As Date = e.Row(e.Col.Name)
            ' Only dates after 1 Jan 1990 get a style.
            If dt > #1/1/1990# Then
                If dt <= Now.Date Then
                    e.Style = "合同已到期"
                ElseIf dt <= Now.AddMonths(1).Date Then
                    e.Style = "合同将到期"
                End If
            End If
        ElseIf e.Col.Name.Contains("雇佣状态") Then
            If e.Row(e.Col.Name) = "离职" Then
                e.Style = "离职"
            End If
        ElseIf e.Col.Name = "劳动合同类型" Then
            '销售的劳动合同不是本公司的就是特殊公司
            If e.Row("职员身份") = "销售" Then
                ' Sales contracts containing "valmefen" keep the default style.
                If e.Row(e.Col.Name).contains("valmefen") Then
                Else
                    e.Style = "特殊公司"
                End If
            End If
        End If
    End Sub

    Sub PrepareEdit(e As Foxtable.RowColEventArgs)
        ' Every edit is cancelled, so the grid stays read-only.
        e.Cancel = True
    End Sub

    Sub CurrentChanged(e As TableEventArgs)

        Dim tb As Table = Tables(e.Form.Name + "_table1")
        tb.DataTable.SysStyles("CurrentRow").BackColor = Color.SkyBlue
        tb.ListMode = True
    End Sub

    Sub DoubleClick(ByVal e As RowColEventArgs)
        ' Static keeps the last click time between calls; on the first call it is the minimum
        ' date, so the window opens.
        Static lastClick As Date
        Dim NowTime As Date = Date.Now
        Dim diff As TimeSpan = NowTime - lastClick
        lastClick = NowTime
        ' A repeat within 1000 ms returns, so the window is not opened twice.
        If diff.TotalMilliseconds < 1000 Then
            Return
        End If
        Vars.Var("劳资模块_人员档案_传递员工编号") = Tables("劳资模块_人员档案_员工管理_table1").Current("_identify")
        Functions.Execute("打开窗口通用方法", "劳资模块_人员档案_编辑员工", 7)
    End Sub
#End Region


End Module
