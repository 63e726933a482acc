' Reloads the form's table1 from the backend, keeping only rows whose 是否共库存 column is '是'.
Imports Foxtable

Partial Public Module UserCode

   
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AXmPqsqoyKudVwqtZ(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 是否共库存 = '是' "
        Tables(e.Form.Name & "_table1").DataTable.load
    End Sub


End Module
