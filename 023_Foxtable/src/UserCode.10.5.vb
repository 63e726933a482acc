' When the form loads, sets the WXDepId control to one more than the largest WXDepId in
' DepartmentList, read through the SQLExecuteReader function.
Imports Newtonsoft.Json
Imports C1.C1Zip

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Foxtable
Partial Module UserCode
    Sub ApBqzXHQVNj69qWEf(ByVal e As Foxtable.FormEventArgs)
        '获取最大的微信部门id
        e.Form.Controls("WXDepId").value = Functions.Execute("SQLExecuteReader", "select max(WXDepId) as WXDepId from DepartmentList").DataRows(0)("WXDepId") + 1
    End Sub

End Module
