' Handles a button click by opening the form for creating an audit stocktake log.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub AjzNxq7oCQlioesnO(ByVal e As Foxtable.ControlEventArgs) '创建盘点日志

        Forms("系统_账号密码管理_审计盘点日志_创建盘点日志").Show()

    End Sub

End Module
