' Sets display styles for cells in a payroll attendance grid and opens detail forms when leave or
' penalty cells are double-clicked. DrawCell checks its rules in order, so a later style
' assignment replaces an earlier one. DoubleClick puts a parameter text into a shared variable
' before showing the target form.
Option Compare Text

Imports Foxtable
Imports Foxtable.Web.Controls

Public Module UserCode
    
    Sub DrawCell(e as Foxtable.DrawCellEventArgs) 
        '已锁定状态，只允许人事经理处理
        If Tables(e.Form.Name & "_Table1").Current IsNot Nothing Then
            ' When the current row's status equals this value, the locked style is skipped.
            If Tables(e.Form.Name & "_Table1").Current("status") ="协调主管已复核" Then
            ElseIf e.Row("beLocked") = 1 Then
                If e.Col.Name = "员工姓名" Then
                    e.Style = "已锁定"
                End If
            End If
        End If
        
        '专员可编辑列设定
        Dim Cols As String
        Cols = "在职状态,出勤天数,计薪天数,旷工天数,平时加班小时数,离职日期,周末加班小时数,国假加班小时数,值班天数,餐补次数,备注,迟到扣款,旷工扣款,周计划扣款,考试扣款,考试成绩,工资结算建议"
        ' Substring test, so any column name found anywhere in the list text matches, not only
        ' whole entries.
        If Cols.Contains(e.Col.Name) Then
            e.Style = "专员可编辑"
        End If
        
         '纠正
        If e.Col.Name = "在职状态" Then
            If e.Row("beSpecialCompany") Then
                e.Style = "特殊离职"
            ElseIf e.Row("在职状态")="新入职" Or e.Row("在职状态")="离职" Or e.Row("在职状态")="入离职" Or e.Row("在职状态")="产假" Or e.Row("在职状态")="离职结算" Then
                e.Style = e.Row("在职状态")
            End If
        End If
        
        '计薪天数
        If e.Col.Name = "计薪天数" Then
            ' 计薪天数 is also in Cols, so its 专员可编辑 style is replaced here.
            e.Style = "计薪天数"
        End If
        
        '假期列设定
        Dim Cols2 As String
        Cols2 = "产假天数,事假天数,年假天数,病假天数,其他带薪假天数,罚扣合计"
        If Cols2.Contains(e.Col.Name) Then
            e.Style="假期"
        End If
        
        '协调主管列备注标记
        If e.Col.Name = "协调主管备注" Then
            ' With an empty note the cell keeps any earlier style.
            If e.Row("协调主管备注") ="" Then
                Exit Sub
            Else
                e.Style ="协调主管标记"
            End If
        End If
        
    End Sub

    Sub AfterEdit(e as Foxtable.RowColEventArgs) 
        
    End Sub

    Sub DoubleClick(e as Foxtable.RowColEventArgs) 
        Dim Cols As String
        Cols = "产假天数,事假天数,年假天数,病假天数,其他带薪假天数"
        If Cols.Contains(e.Col.Name) Then
            ' Text is employee ID, "|", then a filter with the year quoted and the month unquoted.
            Vars.Var("窗口传递参数文本") = e.Row("员工编号") & "|belongedYear = '" & e.Row("belongedYear") & "' and belongedMonth =" & e.Row("belongedMonth")
            Forms("假期管理_假期查看").Show()
        ElseIf e.Col.Name = "罚扣合计" Then
            Vars.Var("窗口传递参数文本") = e.Row("员工编号")
            Forms("考勤管理_查看考勤通报").Show()
        Else
        End If
    End Sub

    Sub BeforeShowContextMenu(e as Foxtable.BeforeShowContextMenuEventArgs) 
        
    End Sub


End Module
