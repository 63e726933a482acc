' On form load, clicks 同步数据 and then 刷新, so the refresh handler runs after the sync handler.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub AbbMDuerOCczAlvDd(ByVal e As Foxtable.FormEventArgs) '窗体加载后

        e.Form.Controls("同步数据").PerformClick()
        e.Form.Controls("刷新").PerformClick()

    End Sub

End Module
