' Handles a button click by opening the 企业微信_文件操作记录 form.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub AjHRMrGoDejEw6ICO(ByVal e As Foxtable.ControlEventArgs) '操作记录

        Forms("企业微信_文件操作记录").Show()

    End Sub

End Module
