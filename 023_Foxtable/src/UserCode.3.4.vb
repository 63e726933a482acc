' One handler opens 点刺_流向数据查看 showing only rows with beMultiSales = 1. The other reloads Table1
' for the OA form chosen in a dropdown, newest first.
Imports Foxtable

Partial Public Module UserCode

    '请将宏挂接到“二次分销查询”按钮的点击事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AUuWHUAYC65FyyWDn(ByVal e As Foxtable.ControlEventArgs)
        Forms("点刺_流向数据查看").Show()
        Tables("点刺_流向数据查看_Table1").filter="beMultiSales = 1"
    End Sub

    '请将宏挂接到下拉框的值改变事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象
    Public Sub AgI9AGE8pmWffM1eZ(ByVal e As Foxtable.ControlEventArgs)
        ' Quotes in the chosen value are doubled so it stays inside the literal.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "OAform='" & Replace(Convert.ToString(e.Sender.value), "'", "''") & "' "
        Tables(e.Form.Name & "_Table1").DataTable.LoadOrder = "createTime desc "
        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
    End Sub
End Module
