' Shows the form's table1 row count in 总笔数 and the sum of its 金额 column in 总金额.
Imports Foxtable

Partial Public Module UserCode

   
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AGTNr5ZbB2p2pOOqo(ByVal e As FormEventArgs)
        e.Form.Controls("总笔数").value=Tables(e.Form.Name & "_table1").Rows.Count
        e.Form.Controls("总金额").value=Tables(e.Form.Name & "_table1").Compute("Sum(金额)")

    End Sub


End Module
