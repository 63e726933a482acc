Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    ''' <summary>
    ''' Fills each named control on the form from the current row of 招聘培训_用人申请总览_table1, then locks
    ''' all of them. Every read goes through Current, so the table must have a current row when the
    ''' form event fires.
    ''' </summary>
    Public Sub AbZO1S79ITIXfzoR0(ByVal e As Foxtable.FormEventArgs) '给控件赋值

        ' Each control copies the column of the same name from the current request row of table1.
        e.Form.Controls("岗位职责").text = Tables("招聘培训_用人申请总览_table1").Current("岗位职责")
        ' Each cell value is turned into the control's text by Visual Basic's implicit conversion
        ' on assignment, so dates and numbers show in that conversion's default format.
        e.Form.Controls("人事部经理意见").text = Tables("招聘培训_用人申请总览_table1").Current("人事部经理意见")
        e.Form.Controls("期望到岗日期").text = Tables("招聘培训_用人申请总览_table1").Current("期望到岗日期")
        e.Form.Controls("任职要求_工作地点").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_工作地点")
        e.Form.Controls("任职要求_工作经验及年限").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_工作经验及年限")
        e.Form.Controls("任职要求_户籍要求").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_户籍要求")
        e.Form.Controls("任职要求_年龄范围").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_年龄范围")
        e.Form.Controls("任职要求_其他").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_其他")
        e.Form.Controls("任职要求_全职or兼职").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_全职or兼职")
        e.Form.Controls("任职要求_性别").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_性别")
        e.Form.Controls("任职要求_学历").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_学历")
        e.Form.Controls("任职要求_专业").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_专业")
        e.Form.Controls("任职要求_专业资格").text = Tables("招聘培训_用人申请总览_table1").Current("任职要求_专业资格")
        e.Form.Controls("申请人").text = Tables("招聘培训_用人申请总览_table1").Current("申请人")
        e.Form.Controls("申请时间").text = Tables("招聘培训_用人申请总览_table1").Current("申请时间")
        e.Form.Controls("用人部门").text = Tables("招聘培训_用人申请总览_table1").Current("用人部门")
        e.Form.Controls("用人部门总监or副总意见").text = Tables("招聘培训_用人申请总览_table1").Current("用人部门总监or副总意见")
        e.Form.Controls("招聘人数").text = Tables("招聘培训_用人申请总览_table1").Current("招聘人数")
        e.Form.Controls("招聘岗位").text = Tables("招聘培训_用人申请总览_table1").Current("招聘岗位")
        e.Form.Controls("招聘原因").text = Tables("招聘培训_用人申请总览_table1").Current("招聘原因")
        ' The table is looked up by its name on every line, so renaming the table or a column
        ' means changing each of these lines and the list below.
        e.Form.Controls("总经理意见").text = Tables("招聘培训_用人申请总览_table1").Current("总经理意见")

        '下列控件设为不可编辑
        Dim CtrNamelist As String() = {"岗位职责", "期望到岗日期", "人事部经理意见", "任职要求_工作地点", "任职要求_工作经验及年限", "任职要求_户籍要求", "任职要求_年龄范围", "任职要求_其他", "任职要求_全职or兼职", "任职要求_性别", "任职要求_学历", "任职要求_专业", "任职要求_专业资格", "申请人", "申请时间", "用人部门", "用人部门总监or副总意见", "招聘岗位", "招聘原因", "招聘人数", "总经理意见"}
        ' This list must name every control filled above, or that field stays editable.
        Dim Ctr As String
        ' Locking runs only after every value is assigned. List order does not matter, because
        ' each control is disabled on its own.
        For Each Ctr In CtrNamelist
            ' The controls are disabled rather than cleared, so the copied values stay visible
            ' while the window is read-only.
            e.Form.Controls(Ctr).enabled = False
        Next


    End Sub

End Module
