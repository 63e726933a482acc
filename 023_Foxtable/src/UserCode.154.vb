' Fills the employee detail form from the current row of table G销售协调_销售员管理_Table1 when the form
' opens. Every value is read through that table's Current row, so the form shows whichever row was
' selected before it opened. Each of five dated milestones fills a date label and a caption label,
' and both are left blank when the date is null. The same dates then set the TrackBar position.
' The remaining controls are copied field by field, with null checks only on the date and phone
' fields.
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' 窗体打开后发生
    ''' 属于窗体事件
    ''' </summary>
    ''' <param name="e">事件参数</param>
    Public Sub 全国市场人员管理_Form_Opened(ByVal e As Foxtable.FormEventArgs)

        ' Identity fields are copied without a null check into controls named after their source
        ' columns.
        e.Form.Controls("员工编号").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("员工编号")


        e.Form.Controls("员工姓名").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("员工姓名")

        e.Form.Controls("协调人员").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("协调人员")


        '入职日期
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("入职日期") Then
            ' A non-null date is assigned to the Text property, so it appears in the value's
            ' string form. The caption label beside it is filled only when the date exists, so a
            ' milestone that has not been reached leaves both labels empty.
            e.Form.Controls("入职日期刻度").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("入职日期")
            e.Form.Controls("入职文字").text = "入职"
        Else
            e.Form.Controls("入职日期刻度").text = ""
            e.Form.Controls("入职文字").text = ""
        End If


        '提出离职时间
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("提出离职时间") Then
            ' This follows the same pattern as the hire date: a date label plus a caption, both
            ' cleared together when the column is null.
            e.Form.Controls("提出离职时间刻度").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("提出离职时间")
            e.Form.Controls("提出离职文字").text = "提出离职"
        Else
            e.Form.Controls("提出离职时间刻度").text = ""
            e.Form.Controls("提出离职文字").text = ""
        End If


        '人事通知离职
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("人事通知离职时间") Then
            e.Form.Controls("人事通知离职时间刻度").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("人事通知离职时间")
            e.Form.Controls("人事通知离职文字").text = "人事通知离职"
        Else
            e.Form.Controls("人事通知离职时间刻度").text = ""
            e.Form.Controls("人事通知离职文字").text = ""
        End If


        '离职递交财务
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("离职递交财务时间") Then
            e.Form.Controls("离职递交财务时间刻度").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("离职递交财务时间")
            e.Form.Controls("离职递交财务文字").text = "离职递交财务"
        Else
            e.Form.Controls("离职递交财务时间刻度").text = ""
            e.Form.Controls("离职递交财务文字").text = ""
        End If


        '工资结算日期
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("工资结算日期") Then
            e.Form.Controls("工资结算日期刻度").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("工资结算日期")
            e.Form.Controls("工资结算文字").text = "工资结算"
        Else
            e.Form.Controls("工资结算日期刻度").text = ""
            e.Form.Controls("工资结算文字").text = ""
        End If


        ' The bar is reset to 0 first, so a record with none of the four later dates shows the
        ' starting position.
        e.Form.Controls("TrackBar1").value = 0

        ' The four checks run in order and each later one overwrites the value, so the bar shows
        ' the furthest stage that has a date, not a count of dates. For example, if 提出离职时间 and
        ' 离职递交财务时间 are set and 人事通知离职时间 is null, the result is 3.
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("提出离职时间") Then e.Form.Controls("TrackBar1").value = 1
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("人事通知离职时间") Then e.Form.Controls("TrackBar1").value = 2
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("离职递交财务时间") Then e.Form.Controls("TrackBar1").value = 3
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("工资结算日期") Then e.Form.Controls("TrackBar1").value = 4

        ' These fields are assigned straight from the row with no IsNull test, unlike the date and
        ' phone blocks below.
        e.Form.Controls("省份").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("省份")
        e.Form.Controls("城市").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("城市")
        e.Form.Controls("销售经理").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("销售经理")
        e.Form.Controls("区域经理").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("区域经理")
        e.Form.Controls("销售组长").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("销售组长")
        e.Form.Controls("协调代表").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("协调代表")
        e.Form.Controls("雇佣状态").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("雇佣状态")
        e.Form.Controls("职位").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("职位")

        ' Here the date goes into its own input control, separate from the 刻度 label filled above;
        ' a null date sets Text to Nothing rather than to an empty string.
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("入职日期") Then
            e.Form.Controls("入职日期").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("入职日期")
        Else
            e.Form.Controls("入职日期").text = Nothing
        End If

        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("提出离职时间") Then
            e.Form.Controls("提出离职时间").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("提出离职时间")
        Else
            e.Form.Controls("提出离职时间").text = Nothing
        End If

        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("离职递交财务时间") Then
            e.Form.Controls("离职递交财务时间").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("离职递交财务时间")
        Else
            e.Form.Controls("离职递交财务时间").text = Nothing
        End If

        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("工资结算日期") Then
            e.Form.Controls("工资结算日期").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("工资结算日期")
        Else
            e.Form.Controls("工资结算日期").text = Nothing
        End If

        ' Phone numbers follow the same null-guarded pattern as the dates.
        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("公司电话") Then
            e.Form.Controls("公司电话").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("公司电话")
        Else
            e.Form.Controls("公司电话").text = Nothing
        End If

        If Not OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current.IsNull("通讯电话") Then
            e.Form.Controls("通讯电话").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("通讯电话")
        Else
            e.Form.Controls("通讯电话").text = Nothing
        End If

        ' The remaining fields are copied unguarded, like the earlier block of organisational
        ' fields.
        e.Form.Controls("办事处编号").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("办事处编号")
        e.Form.Controls("快递地址").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("快递地址")
        e.Form.Controls("劳动合同类型").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("劳动合同类型")
        e.Form.Controls("工资情况").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("工资情况")
        e.Form.Controls("人员类别").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("人员类别")
        e.Form.Controls("公司邮箱").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("公司邮箱")
        e.Form.Controls("市场分配").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("市场分配")
        e.Form.Controls("协调部备注").text = OO_00oOO.Tables("G销售协调_销售员管理_Table1").Current("协调部备注")
    End Sub

End Module
