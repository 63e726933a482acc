' On a row click, reloads three tables named after the form with records matching the clicked
' row's 员工编号, two sorted newest submission first.
Option Compare Text

Imports Foxtable

Public Module UserCode
    Public Sub Click(e As RowColEventArgs)
        ' Appending "" turns a null cell into text, and doubling single quotes keeps a quote in
        ' the value from ending the filter literal early.
        Tables(e.Form.Name & "_下属待审计划").DataTable.LoadFilter = " 代表工号 ='" & Replace(e.Row("员工编号") & "", "'", "''") & "'  "
        Tables(e.Form.Name & "_下属待审计划").DataTable.Load(True, Nothing)
        Tables(e.Form.Name & "_下属待审计划").Sort = "提交日期 Desc"

        Tables(e.Form.Name & "_下属管理计划").DataTable.LoadFilter = " 代表工号 ='" & Replace(e.Row("员工编号") & "", "'", "''") & "'  "
        Tables(e.Form.Name & "_下属管理计划").DataTable.Load(True, Nothing)
        Tables(e.Form.Name & "_下属管理计划").Sort = "提交日期 Desc"

        ' This table matches on 市场负责员工编号 instead of 代表工号 and gets no sort.
        Tables(e.Form.Name & "_下属的市场").DataTable.LoadFilter = " 市场负责员工编号 ='" & Replace(e.Row("员工编号") & "", "'", "''") & "'  "
        Tables(e.Form.Name & "_下属的市场").DataTable.Load(True, Nothing)
    End Sub
End Module
