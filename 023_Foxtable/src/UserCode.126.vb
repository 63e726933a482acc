' Loads 周计划明细表 records that match the hospital and department of the current row in
' 销售模块_客户信息_Table3.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub A9FQrcwLXqvRRTxIf(ByVal e As Foxtable.ControlEventArgs) '加载过滤代表


        ' Quotes are doubled before each value is placed in the filter.
        DataTables("销售模块_周计划明细表").LoadFilter = " 医院 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("终端医院名称")).Replace("'", "''") & "' and 科室  = '" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current("科室名称")).Replace("'", "''") & "'  "
        DataTables("销售模块_周计划明细表").Load()


    End Sub

End Module
