Imports Foxtable

Partial Public Module UserCode
    '物料档案
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub A3q9TMu2Xx4hU7Mag(ByVal e As Foxtable.ControlEventArgs)
         '物料档案 
    Forms("仓库管理_物料档案").Show(2147483647,2147483647)
    End Sub

End Module
