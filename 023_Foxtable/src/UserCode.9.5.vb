' Filters _Table2 to rows whose 姓名, 工号 or 公司邮箱 contains the 查询1 text, with single quotes doubled
' to keep the filter valid.
Imports C1.C1Zip
Imports Newtonsoft.Json
Imports Foxtable
Partial Public Module UserCode
    Sub Acjj7I1r9q87LokzG(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_Table2").Filter = "  姓名  Like '%" & Replace(e.Form.Controls("查询1").text, "'", "''") & "%'  or  工号  Like '%" & Replace(e.Form.Controls("查询1").text, "'", "''") & "%' or 公司邮箱  Like '%" & Replace(e.Form.Controls("查询1").text, "'", "''") & "%'   "
    End Sub

End Module
