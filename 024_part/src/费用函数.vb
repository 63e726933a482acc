Option Compare Text
Imports Foxtable
Imports System.Text.RegularExpressions

''' <summary>The application's special-fee functions, called through Functions.Execute. A special-fee rule
''' (lyg_sales_special_fee, and lyg_sales_special_fee_changhao for 畅皓: matchType, matchId, matchName, province,
''' city, rule, status, beDel) matches a sales row by its type, "医院匹配", "科室匹配" or "库存点匹配", on the row's
''' hospitalId, officeId or storageId; its rule is the formula the rule window builds ("c*p*r+..."), whose names
''' are the row's columns.</summary>
Public Module 费用函数
    Private ReadOnly 匹配列 As New Dictionary(Of String, String) From {{"医院匹配", "hospitalId"}, {"科室匹配", "officeId"}, {"库存点匹配", "storageId"}}

    ''' <summary>The value of the rule's formula on the row: each name is the row's column (a null counts 0).</summary>
    Private Function 计算规则(ByVal rule As String, ByVal row As Foxtable.DataRow) As Double
        If rule.Trim() = "" Then Return 0
        Dim expression As String = Regex.Replace(rule, "[A-Za-z_\p{IsCJKUnifiedIdeographs}][\w\p{IsCJKUnifiedIdeographs}]*", Function(m)
            If Not row.BaseRow.Table.Columns.Contains(m.Value) Then Throw New InvalidOperationException("特殊费用规则引用了不存在的列:" & m.Value)
            Return "(" & Val(row(m.Value) & "").ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function)
        Return CDbl(New System.Data.DataTable().Compute(expression, ""))
    End Function

    ''' <summary>The special fee of the row: the sum of the formulas of the rules in force (status 生效中, not deleted)
    ''' of the table that match it, rounded to the cent; 0 when none does.</summary>
    Private Function 特殊费用(ByVal table As String, ByVal row As Foxtable.DataRow) As Double
        Dim fee As Double = 0
        For Each rule As Foxtable.DataRow In 参数命令(DtSourceOne, "Select matchType, matchId, rule From {" & table & "} Where status = @p0 And beDel = 0", "生效中").ExecuteReader().DataRows
            Dim col As String = Nothing
            If Not 匹配列.TryGetValue(CStr(rule("matchType")), col) OrElse Not row.BaseRow.Table.Columns.Contains(col) Then Continue For
            If CStr(row(col) & "") = "" OrElse CStr(row(col)) <> CStr(rule("matchId")) Then Continue For
            fee += 计算规则(CStr(rule("rule")), row)
        Next
        Return Math.Round(fee, 2)
    End Function

    ''' <summary>The special fee (tsFee) of the sales row Args(0) by the special-fee rules.</summary>
    Public Function 匹配与计算特殊费用(ByVal ParamArray Args() As Object) As Object
        Return 特殊费用("lyg_sales_special_fee", Args(0))
    End Function

    ''' <summary>The special fee (tsFee) of the 畅皓 sales row Args(0) by 畅皓's special-fee rules.</summary>
    Public Function 匹配与计算畅皓特殊费用(ByVal ParamArray Args() As Object) As Object
        Return 特殊费用("lyg_sales_special_fee_changhao", Args(0))
    End Function
End Module
