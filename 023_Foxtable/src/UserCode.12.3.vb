' Focuses the Table4 grid, moves down one row, then saves the current table's current row.
Imports Foxtable

Partial Public Module UserCode
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AtW4sQ3zV7YwcEbvF(ByVal e As Foxtable.ControlEventArgs)
          e.Form.Controls("Table4").Select  
   
    Syscmd.Row.MoveDown()  
    CurrentTable.Current.Save

    End Sub

End Module
