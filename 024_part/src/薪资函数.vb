Option Compare Text
Imports Foxtable

''' <summary>The application's payroll and contract functions, called through Functions.Execute. Contracts are
''' lyg_hr_contract_new (id, staffId, staffName, contractType, personType, belongedCompany, startDate, status,
''' isEnabled "是"/"否"); salary changes lyg_hr_salary_change (id, belongedYear, belongedMonth, staffId,
''' staffName, personType, changeType, formerCompany, company, paymentBasicChange, relateId, status, beDel).</summary>
Public Module 薪资函数
    Private Const 合同表 As String = "lyg_hr_contract_new"
    Private Const 薪资变更表 As String = "lyg_hr_salary_change"

    ''' <summary>Makes the audited (已审核) contract Args(0) the staff's effective one: it is marked 是, the staff's
    ''' other contracts 否, and the staff record points at it (enabledContractId). False when the contract is
    ''' unknown or not audited.</summary>
    Public Function 合同生效(ByVal ParamArray Args() As Object) As Object
        Dim contracts As Foxtable.DataTable = 全表(合同表)
        Dim contract As Foxtable.DataRow = contracts.Find("id = " & CLng(Args(0)))
        If contract Is Nothing OrElse contract("status") <> "已审核" Then Return False
        For Each r As Foxtable.DataRow In contracts.DataRows
            If r("staffId") = contract("staffId") Then r("isEnabled") = If(r("id") = contract("id"), "是", "否")
        Next
        contracts.Save()
        Dim staff As Foxtable.DataRow = 全表("基础档案_员工").Find("员工编号 = " & 文本值(contract("staffId")))
        If staff IsNot Nothing Then
            staff("enabledContractId") = contract("id")
            staff.Save()
        End If
        Return True
    End Function

    ''' <summary>Creates the salary change (status 提交) that the effective contract Args(0) brings, in the month
    ''' the contract starts: from the company of the staff's payroll basics to the contract's company. False
    ''' when the contract is unknown or not effective, or has its salary change already.</summary>
    Public Function 通过合同生成薪资变更(ByVal ParamArray Args() As Object) As Object
        Dim contract As Foxtable.DataRow = 全表(合同表).Find("id = " & CLng(Args(0)))
        If contract Is Nothing OrElse contract("isEnabled") <> "是" Then Return False
        Dim changes As Foxtable.DataTable = 全表(薪资变更表)
        If changes.Find("relateId = " & CLng(contract("id")) & " And status <> '已作废' And beDel = 0") IsNot Nothing Then Return False
        Dim basic As Foxtable.DataRow = 全表(基础表).Find("staffId = " & 文本值(contract("staffId")))
        Dim start As Date = If(contract.IsNull("startDate"), Date.Today, CDate(contract("startDate")))
        Dim change As Foxtable.DataRow = changes.AddNew()
        change("belongedYear") = start.Year
        change("belongedMonth") = start.Month
        For Each col As String In {"staffId", "staffName", "personType"}
            change(col) = contract(col)
        Next
        change("changeType") = contract("contractType")
        change("formerCompany") = If(basic Is Nothing, "", basic("belongedCompany"))
        change("company") = contract("belongedCompany")
        change("relateId") = contract("id")
        change("status") = "提交"
        change("beDel") = 0
        change.Save()
        Return True
    End Function

    ''' <summary>Checks the salary changes of the month Args(0)/Args(1) for staff with more than one that is not
    ''' void (已作废) or deleted, and names them in a message. Returns their staff ids, "|"-separated ("" when
    ''' there are none).</summary>
    Public Function 验证是否有重复薪资变更(ByVal ParamArray Args() As Object) As Object
        Dim counts As New Dictionary(Of String, Integer)
        For Each r As Foxtable.DataRow In 全表(薪资变更表).DataRows
            If r("belongedYear") = CInt(Args(0)) AndAlso r("belongedMonth") = CInt(Args(1)) AndAlso r("status") <> "已作废" AndAlso r("beDel") = 0 Then
                counts(r("staffId")) = If(counts.ContainsKey(r("staffId")), counts(r("staffId")), 0) + 1
            End If
        Next
        Dim repeated As String = String.Join("|", counts.Where(Function(p) p.Value > 1).Select(Function(p) p.Key))
        If repeated > "" Then MessageBox.Show("以下员工本月有重复薪资变更:" & repeated, "提示")
        Return repeated
    End Function

    ''' <summary>Imports the audited (已审核) salary changes of the month Args(0)/Args(1) into the staff's payroll
    ''' basics (made when missing): the company becomes the change's company and the basic pay (paymentBasic)
    ''' grows by the change's paymentBasicChange. Each change imported is marked 已导入, so none is imported
    ''' twice. Returns the number imported.</summary>
    Public Function 导入工资调整(ByVal ParamArray Args() As Object) As Object
        Dim changes As Foxtable.DataTable = 全表(薪资变更表)
        Dim basics As Foxtable.DataTable = 全表(基础表)
        Dim count As Integer = 0
        For Each change As Foxtable.DataRow In changes.DataRows
            If change("belongedYear") <> CInt(Args(0)) OrElse change("belongedMonth") <> CInt(Args(1)) OrElse change("status") <> "已审核" OrElse change("beDel") <> 0 Then Continue For
            Dim basic As Foxtable.DataRow = basics.Find("staffId = " & 文本值(change("staffId")))
            If basic Is Nothing Then
                basic = basics.AddNew()
                basic("staffId") = change("staffId")
            End If
            If change("company") > "" Then basic("belongedCompany") = change("company")
            basic("paymentBasic") = basic("paymentBasic") + change("paymentBasicChange")
            change("status") = "已导入"
            count += 1
        Next
        basics.Save()
        changes.Save()
        Return count
    End Function

    ''' <summary>Syncs the staff's personal information into the payroll of the month Args(0)/Args(1)
    ''' (lyg_hr_payment_month: belongedYear, belongedMonth, staffId, staffName, belongedCompany, 部门名称, 职员身份,
    ''' 入职日期, 离职日期): a row for each staff employed in the month (入职日期 not after its last day, 离职日期 not
    ''' before its first), made when missing, and its information taken afresh from the staff file (the company
    ''' is 劳动合同类型). Returns the number of rows made.</summary>
    Public Function 同步个人信息(ByVal ParamArray Args() As Object) As Object
        Dim year As Integer = CInt(Args(0)), month As Integer = CInt(Args(1))
        Dim first As New Date(year, month, 1)
        Dim payroll As Foxtable.DataTable = 全表("lyg_hr_payment_month")
        Dim made As Integer = 0
        For Each staff As Foxtable.DataRow In 全表("基础档案_员工").DataRows
            If staff.IsNull("入职日期") OrElse CDate(staff("入职日期")).Date >= first.AddMonths(1) Then Continue For
            If Not staff.IsNull("离职日期") AndAlso CDate(staff("离职日期")).Date < first Then Continue For
            Dim r As Foxtable.DataRow = payroll.Find("staffId = " & 文本值(staff("员工编号")) & " And belongedYear = " & year & " And belongedMonth = " & month)
            If r Is Nothing Then
                r = payroll.AddNew()
                r("belongedYear") = year
                r("belongedMonth") = month
                r("staffId") = staff("员工编号")
                made += 1
            End If
            r("staffName") = staff("员工姓名")
            r("belongedCompany") = staff("劳动合同类型")
            For Each col As String In {"部门名称", "职员身份", "入职日期", "离职日期"}
                r(col) = staff(col)
            Next
        Next
        payroll.Save()
        Return made
    End Function

    ''' <summary>Imports the audited (状态 已审核) allowances of the month Args(0)/Args(1) (lyg_hr_allowance:
    ''' belongedYear, belongedMonth, staffId, amount, 状态) into that month's payroll (lyg_hr_payment_month): each
    ''' row's allowance is the sum of its staff's, 0 when none. Returns the month's allowance total.</summary>
    Public Function 导入补贴数据(ByVal ParamArray Args() As Object) As Object
        Dim year As Integer = CInt(Args(0)), month As Integer = CInt(Args(1))
        Dim sums As New Dictionary(Of String, Double)
        For Each a As Foxtable.DataRow In 全表("lyg_hr_allowance").DataRows
            If a("belongedYear") <> year OrElse a("belongedMonth") <> month OrElse a("状态") <> "已审核" Then Continue For
            sums(CStr(a("staffId"))) = If(sums.ContainsKey(CStr(a("staffId"))), sums(CStr(a("staffId"))), 0) + CDbl(a("amount"))
        Next
        Dim payroll As Foxtable.DataTable = 全表("lyg_hr_payment_month")
        Dim total As Double = 0
        For Each r As Foxtable.DataRow In payroll.DataRows
            If r("belongedYear") <> year OrElse r("belongedMonth") <> month Then Continue For
            r("allowance") = If(sums.ContainsKey(CStr(r("staffId"))), sums(CStr(r("staffId"))), 0)
            total += r("allowance")
        Next
        payroll.Save()
        Return total
    End Function
End Module
