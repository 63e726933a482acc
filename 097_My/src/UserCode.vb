' Gives rows of departed employees the 已离职 style. On double-click, it fills the MK201_财务打款 payment
' form with that employee's payee details, then closes the form that was double-clicked.
Option Compare Text

Imports Foxtable


Public Module UserCode

    Public Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Row("雇佣状态") = "离职" Then e.Style = "已离职"
    End Sub

    Public Sub DoubleClick(ByVal e As RowColEventArgs)

        Forms("MK201_财务打款").Controls("收款人名称").text = e.Row("员工姓名")
        Forms("MK201_财务打款").Controls("收款人帐号").text = e.Row("卡号")
        Forms("MK201_财务打款").Controls("收款银行").text = e.Row("银行类型")
        Forms("MK201_财务打款").Controls("收款帐号开户行").text = e.Row("开户行")
        Forms("MK201_财务打款").Controls("打款类型").text = "对私"
        Forms("MK201_财务打款").Controls("staffId").text = e.Row("员工编号")
        ' The purpose list depends on the payer already set on the form: payer 示范集团交行 gets only
        ' three choices, and any other payer gets nine.
        If Forms("MK201_财务打款").Controls("付款人名称").text = "示范集团交行" Then
            Forms("MK201_财务打款").Controls("付款用途").ComboList = "报销|差旅费|借款"
        Else
            Forms("MK201_财务打款").Controls("付款用途").ComboList = "差旅|报销|借款|货款|运费|工资|房租|服务费|劳务费"
        End If

        e.Form.Close()
    End Sub

End Module
