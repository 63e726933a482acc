Imports Foxtable

Partial Public Module UserCode
    '生成卡片条码
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AGTMWtnWD7fBqhXxW(ByVal e As Foxtable.ControlEventArgs)
        '存放位置
        Forms("固定资产管理_固定资产卡片_存放位置").Show(2147483647,2147483647) 
    End Sub


End Module
