' Copies the double-clicked row's payee details into the MK201_财务打款 form and presets it for a
' corporate transfer.
Option Compare Text
Imports Foxtable
Imports Foxtable.Entity
Imports Foxtable.Common.Services
Imports Foxtable.Report
Imports System.Data.OleDb
Imports System.IO.File

Public Module UserCode

#Region "代码模块的全局变量"



#End Region

#Region "事件（请不要修改或删除本注释行）"
   Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
       Foxtable.Forms("MK201_财务打款").Controls("收款人名称").text=e.Row("收款单位")
       Foxtable.Forms("MK201_财务打款").Controls("收款人帐号").text=e.Row("收款帐号")
       Foxtable.Forms("MK201_财务打款").Controls("收款银行").text=e.Row("收款银行")
       ' The row's 收款银行 value fills both the bank field and the account-bank field.
       Foxtable.Forms("MK201_财务打款").Controls("收款帐号开户行").text=e.Row("收款银行")
       Foxtable.Forms("MK201_财务打款").Controls("收款地区").text=e.Row("收款地区")
       Foxtable.Forms("MK201_财务打款").Controls("打款类型").text="对公"
       Foxtable.Forms("MK201_财务打款").Controls("付款用途").ComboList="差旅|报销|借款|货款|运费|工资|房租|服务费|劳务费"
       ' Blanking staffId keeps no staff value from an earlier fill.
       Foxtable.Forms("MK201_财务打款").Controls("staffId").text=""
       ' Closes the form that raised the double-click, after the payment form is filled.
       e.Form.Close
   End Sub

#End Region

End Module
