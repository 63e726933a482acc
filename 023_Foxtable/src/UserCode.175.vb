' Fills the current 快递管理 row's recipient details from the sales directory. The 收件人 name is matched
' among staff whose status is 在职 or 新入职. On a match, the row gets the address, both phones joined
' by a slash, and the province, and the address is split into province, city and district. An
' empty name or no match shows a message instead.
Option Compare Text
Imports Foxtable
Imports Foxtable.Util
Partial Public Module UserCode

    Sub AeiwlD4cqFP8O29J2(ByVal e As Foxtable.ControlEventArgs)
        If Tables("直销系统_快递管理").Current("收件人") <> "" Then
            ' Single quotes are doubled so a name containing ' cannot break the SQL filter.
            Dim 收件人 As String = Convert.ToString(Tables("直销系统_快递管理").Current("收件人")).Replace("'", "''")
            If DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & 收件人 & "' and (在职状态='在职' or 在职状态='新入职')    ") IsNot Nothing Then
                Tables("直销系统_快递管理").Current("收件地址") = DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & 收件人 & "' and (在职状态='在职' or 在职状态='新入职')    ")("地址")
                Tables("直销系统_快递管理").Current("收件人联系电话") = DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & 收件人 & "' and (在职状态='在职' or 在职状态='新入职')    ")("公司电话") & "/" & DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & 收件人 & "' and (在职状态='在职' or 在职状态='新入职')    ")("个人电话")
                Tables("直销系统_快递管理").Current("区域") = DataTables("直销系统_销售通讯录").SQLFind("   姓名 = '" & 收件人 & "' and (在职状态='在职' or 在职状态='新入职')    ")("省份")
                Dim 地址 As String = Tables("直销系统_快递管理").Current("收件地址")
                ' Example: 广东省深圳市南山区科技园 has 省 at 2, 市 at 5 and 区 at 8, giving 广东, Substring(3, 2)
                ' = 深圳 and Substring(6, 2) = 南山; the search for 区 starts at 市, so an earlier 区 is
                ' ignored.
                If 地址.Contains("省") And 地址.Contains("市") And 地址.Contains("区") AndAlso 地址.IndexOf("区", 地址.IndexOf("市")) >= 0 Then
                    Tables("直销系统_快递管理").Current("收件省") = 地址.Substring(0, 地址.IndexOf("省"))
                    Tables("直销系统_快递管理").Current("收件市") = 地址.Substring(地址.IndexOf("省") + 1, 地址.IndexOf("市") - 地址.IndexOf("省") - 1)
                    Tables("直销系统_快递管理").Current("收件区") = 地址.Substring(地址.IndexOf("市") + 1, 地址.IndexOf("区", 地址.IndexOf("市")) - 地址.IndexOf("市") - 1)
                ElseIf 地址.Contains("市") And 地址.Contains("区") AndAlso 地址.IndexOf("区", 地址.IndexOf("市")) >= 0 Then
                    Tables("直销系统_快递管理").Current("收件市") = 地址.Substring(0, 地址.IndexOf("市"))
                    Tables("直销系统_快递管理").Current("收件区") = 地址.Substring(地址.IndexOf("市") + 1, 地址.IndexOf("区", 地址.IndexOf("市")) - 地址.IndexOf("市") - 1)
                End If
            Else
                MessageBox.Show("不存在该员工,或该员工已离职")
            End If
        Else
            MessageBox.Show("没有联系人")
        End If
    End Sub

End Module
