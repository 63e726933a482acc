' The search button filters the form's three tables with the same text, matching name, ID, group
' or department name; empty input clears all three filters.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
    '控件 按钮【查询】 的单击事件
    Sub AJ1USNSmRBW9ThgTP(ByVal e As Foxtable.ControlEventArgs)
        Dim str As String
        str = e.Form.Controls("筛选").text
        If str <> "" Then
            ' Doubling single quotes keeps input such as O'Neil from ending the quoted literal
            ' early.
            str = str.Replace("'", "''")
            Dim Tb1, Tb2, Tb3 As Table
            '设置筛选
            Tb1 = Tables(e.Form.Name & "_Table1")
            ' Each column is a substring match, e.g. input 张 yields staffName like '%张%' or
            ' staffId like '%张%' and so on.
            Tb1.Filter = "staffName like '%" & str & "%' or staffId like '%" & str & "%' or 部门分组 like '%" & str & "%' or 部门名称 like '%" & str & "%'"
            Tb2 = Tables(e.Form.Name & "_Table2")
            Tb2.Filter = "staffName like '%" & str & "%' or staffId like '%" & str & "%' or 部门分组 like '%" & str & "%' or 部门名称 like '%" & str & "%' "
            Tb3 = Tables(e.Form.Name & "_Table3")
            Tb3.Filter = "staffName like '%" & str & "%' or staffId like '%" & str & "%' or 部门分组 like '%" & str & "%' or 部门名称 like '%" & str & "%' "
            Exit Sub
        Else
            '取消筛选
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
            Tables(e.Form.Name & "_Table2").Filter = "1=1"
            Tables(e.Form.Name & "_Table3").Filter = "1=1"
            Exit Sub
        End If
    End Sub

End Module
