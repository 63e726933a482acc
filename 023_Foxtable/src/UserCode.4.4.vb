Imports Foxtable

Partial Public Module UserCode


    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AvpoUk1MYqzp4h6rI(ByVal e As Foxtable.ControlEventArgs)
        Dim str1 as string 
        Dim str2 as string 
        str1 = e.Form.Controls("requestChiefHr").text
        str2 = e.Form.Controls("requestAssitHr").text
        Dim strResult as string 
        Dim strReplace as Char()
        ' Both sides are wrapped in commas so Contains matches a whole comma-separated item. An
        ' empty chief entry falls to the else branch, where Trim leaves the assistant text as is.
        if ("," & str2 & ",").Contains("," & str1 & ",") then 
            strResult = str2
        else 
            strResult = str1 & "," & str2
            ' Trim drops the comma left over when either side is empty, e.g. "A" & "," & "" gives
            ' "A".
            strResult = strResult.Trim(",")
        end if 
        e.Form.Controls("requestHr").text = strResult
    End Sub

    '请将宏挂接到“超期预警查询”按钮的点击事件
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AXGtGPKnzoN73vHwd(ByVal e As Foxtable.ControlEventArgs)
        ' The variable is pasted directly into IN (...), so it must already hold a complete value
        ' list.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = " [代表工号] In (" & Vars.Var("直接下属工号数组") & ")  and  审核状态 ='超期'    "
        Tables(e.Form.Name & "_Table2").DataTable.LoadOrder = "工作周 desc "
        Tables(e.Form.Name & "_Table2").DataTable.Load(True)
    End Sub

End Module
