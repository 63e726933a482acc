Option Compare Text
Imports Foxtable
Imports Newtonsoft.Json.Linq

''' <summary>The application's social-insurance and housing-fund functions, called through Functions.Execute.
''' A change record (lyg_hr_social_security_change: id, belongedYear, belongedMonth, staffId, staffName,
''' belongedCompany, changeType, statusSS, statusAF, socialSecurityType, SS_basic, accumulateFundType, AF_basic,
''' beDel) is processed into the staff's payroll basics (lyg_hr_payment_basic: staffId, belongedCompany,
''' socialSecurityType, SS_basic, accumulateFundType, AF_basic).</summary>
Public Module 社保函数
    Friend Const 变更表 As String = "lyg_hr_social_security_change"
    Friend Const 基础表 As String = "lyg_hr_payment_basic"

    ''' <summary>All rows of the table Args(0) of the main data source, editable.</summary>
    Friend Function 全表(ByVal name As String) As Foxtable.DataTable
        Return FindTableTrue(DtSourceOne, name, "*", "1 = 1")
    End Function

    ''' <summary>A value as a quoted literal of a row filter.</summary>
    Friend Function 文本值(ByVal value As Object) As String
        Return "'" & Replace(CStr(value & ""), "'", "''") & "'"
    End Function

    ''' <summary>The answer the processing windows parse: {code, error}, code 0 a failure.</summary>
    Private Function 结果(ByVal code As Integer, ByVal message As String) As String
        Return New JObject From {{"code", code}, {"error", message}}.ToString()
    End Function

    ''' <summary>Processes the change record id for social insurance (SS) or the housing fund (AF): an addition
    ''' (增员) or a base adjustment (基数调整) writes the record's type and base into the staff's payroll basics,
    ''' a removal (减员) clears them; the record's status becomes status. Only a pending (待处理) record of that
    ''' kind is processed.</summary>
    Private Function 处理变更(ByVal id As Object, ByVal prefix As String, ByVal kind As String, ByVal status As String) As String
        Dim change As Foxtable.DataRow = 全表(变更表).Find("id = " & CLng(id))
        If change Is Nothing Then Return 结果(0, "变更记录不存在")
        If change("status" & prefix) <> "待处理" Then Return 结果(0, "当前的数据已处理")
        If Not CStr(change("changeType")).Contains(kind) Then Return 结果(0, "变更类型不是" & kind)
        Dim typeCol As String = If(prefix = "SS", "socialSecurityType", "accumulateFundType")
        Dim basics As Foxtable.DataTable = 全表(基础表)
        Dim basic As Foxtable.DataRow = basics.Find("staffId = " & 文本值(change("staffId")))
        If basic Is Nothing Then
            If kind = "减员" Then Return 结果(0, change("staffName") & "没有参保信息")
            basic = basics.AddNew()
            basic("staffId") = change("staffId")
        End If
        If kind = "减员" Then
            basic(typeCol) = Nothing
            basic(prefix & "_basic") = 0
        Else
            If kind = "增员" Then basic(typeCol) = change(typeCol)
            If kind = "增员" AndAlso change("belongedCompany") > "" Then basic("belongedCompany") = change("belongedCompany")
            basic(prefix & "_basic") = change(prefix & "_basic")
        End If
        basic.Save()
        change("status" & prefix) = status
        change.Save()
        Return 结果(1, "")
    End Function

    ''' <summary>Social-insurance removal of the change record Args(0); Args(1) the status it takes (default
    ''' 已操作). Returns JSON {code, error}.</summary>
    Public Function 社保减员(ByVal ParamArray Args() As Object) As Object
        Return 处理变更(Args(0), "SS", "减员", If(Args.Length > 1, CStr(Args(1)), "已操作"))
    End Function

    ''' <summary>Housing-fund removal of the change record Args(0); Args(1) the status it takes (default 已操作).
    ''' Returns JSON {code, error}.</summary>
    Public Function 公积金减员(ByVal ParamArray Args() As Object) As Object
        Return 处理变更(Args(0), "AF", "减员", If(Args.Length > 1, CStr(Args(1)), "已操作"))
    End Function

    ''' <summary>Social-insurance addition of the change record Args(0). Returns JSON {code, error}.</summary>
    Public Function 社保增员(ByVal ParamArray Args() As Object) As Object
        Return 处理变更(Args(0), "SS", "增员", "已操作")
    End Function

    ''' <summary>Housing-fund addition of the change record Args(0). Returns JSON {code, error}.</summary>
    Public Function 公积金增员(ByVal ParamArray Args() As Object) As Object
        Return 处理变更(Args(0), "AF", "增员", "已操作")
    End Function

    ''' <summary>Social-insurance base adjustment of the change record Args(0). Returns JSON {code, error}.</summary>
    Public Function 社保基数调整(ByVal ParamArray Args() As Object) As Object
        Return 处理变更(Args(0), "SS", "基数调整", "已操作")
    End Function

    ''' <summary>Housing-fund base adjustment of the change record Args(0). Returns JSON {code, error}.</summary>
    Public Function 公积金基数调整(ByVal ParamArray Args() As Object) As Object
        Return 处理变更(Args(0), "AF", "基数调整", "已操作")
    End Function

    ''' <summary>Records the removal of the leaver Args(0) (员工编号) from social insurance and the housing fund
    ''' for the payroll month Args(1)/Args(2) (without them, the month of the leaving date, or this month): a
    ''' change record 离职减员, pending (待处理) for what the staff is insured in and 无需操作 for the rest. False
    ''' when the staff is unknown or the month has the removal already.</summary>
    Public Function 离职社保公积金减员(ByVal ParamArray Args() As Object) As Object
        Dim staffId As String = CStr(Args(0))
        Dim staff As Foxtable.DataRow = 全表("基础档案_员工").Find("员工编号 = " & 文本值(staffId))
        If staff Is Nothing Then Return False
        Dim month As Date = If(Args.Length > 2, New Date(CInt(Args(1)), CInt(Args(2)), 1), If(staff.IsNull("离职日期"), Date.Today, CDate(staff("离职日期"))))
        Dim changes As Foxtable.DataTable = 全表(变更表)
        If changes.Find("staffId = " & 文本值(staffId) & " And belongedYear = " & month.Year & " And belongedMonth = " & month.Month & " And changeType Like '%减员%' And beDel = 0") IsNot Nothing Then Return False
        Dim basic As Foxtable.DataRow = 全表(基础表).Find("staffId = " & 文本值(staffId))
        Dim change As Foxtable.DataRow = changes.AddNew()
        change("belongedYear") = month.Year
        change("belongedMonth") = month.Month
        change("staffId") = staffId
        change("staffName") = staff("员工姓名")
        change("changeType") = "离职减员"
        change("beDel") = 0
        For Each prefix As String In {"SS", "AF"}
            Dim insured As Boolean = basic IsNot Nothing AndAlso basic(prefix & "_basic") > 0
            change("status" & prefix) = If(insured, "待处理", "无需操作")
            change(prefix & "_basic") = If(insured, basic(prefix & "_basic"), 0)
        Next
        If basic IsNot Nothing Then change("belongedCompany") = basic("belongedCompany")
        change.Save()
        Return True
    End Function

    ''' <summary>Generates the social-insurance and housing-fund data of the month Args(0)/Args(1)
    ''' (lyg_hr_social_security_data): the month's rows are made afresh, one for each staff insured in either
    ''' (lyg_hr_payment_basic, whose columns of the same names it copies: type, base, amounts) and employed in that month (入职日期 not after its last day, 离职日期 not before
    ''' its first). Returns the number of rows made.</summary>
    Public Function 生成社保数据(ByVal ParamArray Args() As Object) As Object
        Dim year As Integer = CInt(Args(0)), month As Integer = CInt(Args(1))
        Dim first As New Date(year, month, 1)
        Dim last As Date = first.AddMonths(1).AddDays(-1)
        Dim data As Foxtable.DataTable = 全表("lyg_hr_social_security_data")
        For Each r As Foxtable.DataRow In data.DataRows
            If r("belongedYear") = year AndAlso r("belongedMonth") = month Then r.BaseRow.Delete()
        Next
        Dim staffs As Foxtable.DataTable = 全表("基础档案_员工")
        Dim basics As Foxtable.DataTable = 全表(基础表)
        Dim count As Integer = 0
        For Each basic As Foxtable.DataRow In basics.DataRows
            If basic("SS_basic") <= 0 AndAlso basic("AF_basic") <= 0 Then Continue For
            Dim staff As Foxtable.DataRow = staffs.Find("员工编号 = " & 文本值(basic("staffId")))
            If staff Is Nothing OrElse staff.IsNull("入职日期") OrElse CDate(staff("入职日期")).Date > last Then Continue For
            If Not staff.IsNull("离职日期") AndAlso CDate(staff("离职日期")).Date < first Then Continue For
            Dim r As Foxtable.DataRow = data.AddNew()
            r("belongedYear") = year
            r("belongedMonth") = month
            r("staffId") = basic("staffId")
            r("staffName") = staff("员工姓名")
            For Each col As System.Data.DataColumn In data.BaseTable.Columns
                If col.ColumnName <> "id" AndAlso r.IsNull(col.ColumnName) AndAlso basics.DataCols.Contains(col.ColumnName) Then r(col.ColumnName) = basic(col.ColumnName)
            Next
            count += 1
        Next
        data.Save()
        Return count
    End Function

    ''' <summary>Rate columns of a social-insurance type (lyg_hr_social_security_type: socialSecurityType and these
    ''' shares) and the amount columns SS_*_company/SS_*_person of the payroll basics that they give.</summary>
    Private ReadOnly 社保项目 As String() = {"old_company", "old_person", "job_company", "job_person", "med_company", "med_person", "born_company", "damage_company"}

    ''' <summary>Recomputes each staff's social-insurance amounts in the payroll basics from the rates of the
    ''' staff's type: each item is its base times its rate, to the cent (the medical items on SS_basic_medical
    ''' when it is set, the others on SS_basic), with company, personal and whole totals. A staff without a
    ''' known type pays nothing. Returns the number of rows computed.</summary>
    Public Function 计算社保基础数据(ByVal ParamArray Args() As Object) As Object
        Dim types As Foxtable.DataTable = 全表("lyg_hr_social_security_type")
        Dim basics As Foxtable.DataTable = 全表(基础表)
        For Each basic As Foxtable.DataRow In basics.DataRows
            Dim rate As Foxtable.DataRow = types.Find("socialSecurityType = " & 文本值(basic("socialSecurityType")))
            Dim company As Double = 0, person As Double = 0
            For Each item As String In 社保项目
                Dim base As Double = If(item.StartsWith("med") AndAlso basic("SS_basic_medical") > 0, basic("SS_basic_medical"), basic("SS_basic"))
                Dim amount As Double = If(rate Is Nothing, 0, Math.Round(base * rate(item), 2, MidpointRounding.AwayFromZero))
                basic("SS_" & item) = amount
                If item.EndsWith("company") Then company += amount Else person += amount
            Next
            basic("SS_total_company") = company
            basic("SS_total_person") = person
            basic("SS_total") = company + person
        Next
        basics.Save()
        Return basics.DataRows.Count
    End Function

    ''' <summary>Recomputes each staff's housing-fund amounts in the payroll basics from the company and personal
    ''' rates of the staff's type (lyg_hr_accumulate_fund_type: accumulateFundType, company, person): AF_basic
    ''' times each rate, to the yuan as housing funds are paid, and their total. A staff without a known type
    ''' pays nothing. Returns the number of rows computed.</summary>
    Public Function 计算公积金基础数据(ByVal ParamArray Args() As Object) As Object
        Dim types As Foxtable.DataTable = 全表("lyg_hr_accumulate_fund_type")
        Dim basics As Foxtable.DataTable = 全表(基础表)
        For Each basic As Foxtable.DataRow In basics.DataRows
            Dim rate As Foxtable.DataRow = types.Find("accumulateFundType = " & 文本值(basic("accumulateFundType")))
            basic("AF_company") = If(rate Is Nothing, 0, Math.Round(basic("AF_basic") * rate("company"), MidpointRounding.AwayFromZero))
            basic("AF_person") = If(rate Is Nothing, 0, Math.Round(basic("AF_basic") * rate("person"), MidpointRounding.AwayFromZero))
            basic("AF_total") = basic("AF_company") + basic("AF_person")
        Next
        basics.Save()
        Return basics.DataRows.Count
    End Function

    ''' <summary>Imports this month's third-party service fees (lyg_hr_third_party_service_fee: belongedCompany,
    ''' fee, what the agency of that company charges a head a month) into this month's insurance data: each
    ''' row's payment_service is its company's fee, 0 when the company has none. Returns the number of rows
    ''' that got a fee.</summary>
    Public Function 导入当月社保公积金第三方服务费(ByVal ParamArray Args() As Object) As Object
        Dim fees As Foxtable.DataTable = 全表("lyg_hr_third_party_service_fee")
        Dim data As Foxtable.DataTable = 全表("lyg_hr_social_security_data")
        Dim count As Integer = 0
        For Each r As Foxtable.DataRow In data.DataRows
            If r("belongedYear") <> Date.Today.Year OrElse r("belongedMonth") <> Date.Today.Month Then Continue For
            Dim fee As Foxtable.DataRow = fees.Find("belongedCompany = " & 文本值(r("belongedCompany")))
            r("payment_service") = If(fee Is Nothing, 0, fee("fee"))
            If fee IsNot Nothing Then count += 1
        Next
        data.Save()
        Return count
    End Function
End Module
