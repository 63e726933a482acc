Option Compare Text
Imports Foxtable

''' <summary>The application's payroll and contract functions, called through Functions.Execute. Contracts are
''' lyg_hr_contract_new (id, staffId, staffName, contractType, personType, belongedCompany, startDate, status,
''' isEnabled "是"/"否"); salary changes lyg_hr_salary_change (id, belongedYear, belongedMonth, staffId,
''' staffName, personType, changeType, formerCompany, company, relateId, status, beDel).</summary>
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
        Dim staffs As Foxtable.DataTable = 全表("基础档案_员工")
        Dim staff As Foxtable.DataRow = staffs.Find("员工编号 = " & 文本值(contract("staffId")))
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
End Module
