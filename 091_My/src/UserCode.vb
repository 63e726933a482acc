' Two grid event handlers for picker forms: DoubleClick copies fields of the current row of the
' form's Table1 into controls on the form named in shared Vars, then clears those Vars and closes
' itself; Click reloads the form's Table2 by the clicked row's hospital and, when present,
' department.
Option Compare Text
Imports System.Data.OleDb
Imports Foxtable
Public Module UserCode

#Region "表格双击选择"
    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        Dim sourceFieldText, targetControlText As String, N As Integer
        sourceFieldText = Vars("G通用模块_来源字段")
        targetControlText = Vars("G通用模块_接收字段")
        Dim sourceFields(), targetControls() As String
        sourceFields = sourceFieldText.Split("|")
        targetControls = targetControlText.Split("|")
        ' Fields and controls pair by position, so "A|B" with "t1|t2" fills t1 from A and t2 from
        ' B.
        For N = 0 To sourceFields.Length - 1 Step 1
            Forms(Vars("G通用模块_窗口名称")).Controls(targetControls(N)).Text = Tables(e.Form.Name & "_Table1").Current(sourceFields(N))
        Next
        ' The three Vars are cleared, so each new picker needs them set again.
        Vars("G通用模块_窗口名称") = ""
        Vars("G通用模块_来源字段") = ""
        Vars("G通用模块_接收字段") = ""
        e.Form.Close()
    End Sub
#End Region

#Region "使用表格单击事件做选择的时候的终端医院"
    Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
        If e.Row("科室") = "" Then
            ' Single quotes are doubled so a value like O'Neil stays inside the filter's quoted
            ' literal.
            Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = " 终端医院名称 = '" & Replace(e.Row("医院") & "", "'", "''") & "'"
            Tables(e.Form.Name & "_Table2").DataTable.Load()
        Else
            Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = " 终端医院名称 = '" & Replace(e.Row("医院") & "", "'", "''") & "'  and  科室= '" & Replace(e.Row("科室") & "", "'", "''") & "'    "
            Tables(e.Form.Name & "_Table2").DataTable.Load()
        End If

    End Sub
#End Region

End Module
