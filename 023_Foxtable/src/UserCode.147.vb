' Handlers for a rent-query form. One reloads Table1 with confirmed records for the entered
' staffId and updates Label1. Another switches TabControl1 to its second tab when a checkbox is
' ticked. Two load-time handlers click 查询 and preset the 数据源 text.
Imports Foxtable

Partial Public Module UserCode


    '代表客户数据导出按钮
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub A49wV4au6P6ivoZDF(ByVal e As Foxtable.ControlEventArgs)
        Dim strYear As String = e.Form.Controls("rentYear").text
        Dim strMonth As String = e.Form.Controls("rentMonth").text

        ' Single quotes in the staff ID are doubled, so the value stays inside the filter's string
        ' literal.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "status1= '已确认' and staffId = '" & Replace(Convert.ToString(e.Form.Controls("staffId").text), "'", "''") & "'"

        Tables(e.Form.Name & "_Table1").DataTable.Load()
        e.Form.Controls("Label1").text = "当前显示的是工号为" & e.Form.Controls("staffId").text & "的房租情况"
    End Sub
  
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub As8JkZ2Fj0yw4fvAn(ByVal e As Foxtable.ControlEventArgs)
        Dim tabCtl As Foxtable.WinForm.TabControl = e.Form.Controls("TabControl1")
        If e.Sender.checked Then
            ' Index 1 is the second tab; unticking leaves the current tab unchanged.
            tabCtl.SelectedIndex = 1
        End If
    End Sub

    '请将宏挂接到加载后事件
    'arg.Form 为事件所在的窗体
    Public Sub AlSYrsdDYqwIv0xkR(ByVal e As FormEventArgs)
        e.Form.Controls("查询").PerformClick
    End Sub

    '请将宏挂接到加载后事件
    'arg.Form 为事件所在的窗体
    Public Sub AvxQDmTyyVb2VF1Bk(ByVal e As FormEventArgs)
        e.Form.Controls("数据源").text = "浙江我武生物科技股份有限公司"
    End Sub

End Module
