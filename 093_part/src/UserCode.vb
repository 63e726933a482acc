' Styles school rows by their contact and arrangement flags, opens the edit form for a
' double-clicked school, and on a click reloads the form's Table2 and Table3 for that school's id.
Option Compare Text

Imports System.Data.OleDb
Imports Foxtable


Public Module UserCode

    ''当表格中显示的单元格内容需要根据内容定制时，请使用DrawCell事件，该事件会在单元格准备被绘制时自动触发，详细说明请参阅Foxtable帮助中关于"DrawCell"事件的说明
    Public Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Col.Name <> "省份" And e.Col.Name <> "城市" Then
            ' Arrangement is tested first, so an arranged row gets "已安排好" even when it is also
            ' marked contacted.
            If e.Row("是否已安排好") = "是" Then
                e.Style = "已安排好"
            ElseIf e.Row("是否已联系") = "是" Then
                e.Style = "已联系"
            Else
                e.Style = "普通"
            End If
        End If
    End Sub

    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        Static LastTime As DateTime = Nothing

        Dim ts As TimeSpan = Date.Now - LastTime
        LastTime = Date.Now

        ' A double-click within one second of the previous one is ignored. LastTime starts at
        ' DateTime.MinValue, so the first one always passes.
        If ts.TotalMilliseconds < 1000 Then


        Else


            Functions.Execute("进入前关闭表格", "学校档案_信息编辑_Table1")
            Functions.Execute("进入前关闭表格", "学校档案_信息编辑_Table2")
            Functions.Execute("进入前关闭表格", "学校档案_信息编辑_Table3")


            ' The edit form picks up the school id from this shared variable.
            Vars.Var("学校id") = e.Row("id")
            Forms("学校档案_信息编辑").Show(Integer.MaxValue, Integer.MaxValue)

        End If
    End Sub
    Public Sub Click(ByVal e As RowColEventArgs)

        '单击表一左边表格，右边表二，三跟着转
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = "学校id = " & e.Row("id")
        Tables(e.Form.Name & "_Table2").DataTable.Load(True, CType(Nothing, OleDbDataAdapter))

        Tables(e.Form.Name & "_Table3").DataTable.LoadFilter = "b.学校id = " & e.Row("id")
        Tables(e.Form.Name & "_Table3").DataTable.Load(True, CType(Nothing, OleDbDataAdapter))

    End Sub

End Module
