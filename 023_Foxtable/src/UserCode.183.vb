' Option Compare Text makes string comparisons here case-insensitive. These are form event
' handlers that pass values to the next form through shared Vars entries, so each Vars entry is
' set before the matching Forms.Item(...).Open call. One handler checks a permission, then selects
' the 非销入职邮件模板 row in the template table and opens 通用邮件模板 with editing enabled. Another opens a
' staff quick-search form and tells it which source fields feed which controls. The query handler
' builds a filter from the form's controls, reloads that form's table with it and sorts the
' result.
Option Compare Text
Imports System.Data.OleDb
Imports Foxtable
Imports Foxtable.Controls
Imports Foxtable.Data
Imports Foxtable.Font
Imports Foxtable.Command
Imports Foxtable.Forms
Imports Foxtable.Sys
Imports Foxtable.Expression
Imports Foxtable.Web
Imports Foxtable.XMLExcel
Imports Foxtable.Const
Imports Foxtable.Parsing
Imports Foxtable.Parsing.OQL
Imports System
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Foxtable.Util
Imports Foxtable.Chart
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports C1.C1Excel
Imports System.Text.Encoding

Partial Public Module UserCode

    Sub AA8X4VGFDmVHLeVIX(ByVal e As Foxtable.ControlEventArgs)'通用邮件模板信息浏览
        '警告：此事件代码可能会在重新生成窗体时被覆盖，建议复制到其他地方！！
        If OO_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_人员档案_非销入职通知模板编辑") Then

        Else
            MessageBox.Show("你没有权限")
            Exit Sub
        End If
        ' The table is loaded only when it is not already in DataTables, so repeat opens reuse the
        ' loaded data.
        If Not OO_00oOO.DataTables.Contains("ZM_基础档案_邮件模版") Then OO_00oOO.DataTables.Load("ZM_基础档案_邮件模版")
        With OO_00oOO.Tables("ZM_基础档案_邮件模版")
            ' When no row matches, r is -1, Position stays where it was, and -1 is still stored in
            ' Vars.
            Dim r As Integer = .Find("非销入职邮件模板", 0, "分类", False, True, False)
            If r > -1 Then .Position = r
OO_00oOO.Vars.Var("r")=r
        End With
OO_00oOO.Vars.Var("编辑权限")="是"
        OO_00oOO.Forms.Item("通用邮件模板").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub A6BbEiGqdQ4fnuyv2(ByVal e As Foxtable.ControlEventArgs)
        '警告：此事件代码可能会在重新生成窗体时被覆盖，建议复制到其他地方！！
        OO_00oOO.Vars.Var("通用模块_传递窗口名称")=e.Form.Name'窗口名称
        ' The two pipe lists pair by position: 员工编号 fills staffId and 员工姓名 fills staffName.
        OO_00oOO.Vars.Var("通用模块_传递数据来源字段")="员工编号|员工姓名"'窗口得到的数据来源字段
        OO_00oOO.Vars.Var("通用模块_传递控件接收字段")="staffId|staffName"'窗口接收数据的控件名称
        OO_00oOO.Forms.Item("通用模块_人员信息_快速查询").Open(Integer.MaxValue, Integer.MaxValue)'窗口打开
    End Sub

    Sub AEnRh5Um3rPw00lpE(ByVal e As Foxtable.FormEventArgs)'窗口打开完成后
        '警告：此事件代码可能会在重新生成窗体时被覆盖，建议复制到其他地方！！

        e.Form.Controls("belongedYear").value=Now.AddMonths(-1).Year
        ' AddMonths(-1) rolls the year back too, so in January this gives the previous year with
        ' month 12.
        e.Form.Controls("belongedMonth").value=Now.AddMonths(-1).Month
        e.Form.Controls("button1").performClick
    End Sub

    Sub AuR7YokpOkNX18KP8(ByVal e As Foxtable.ControlEventArgs)'文本框值改变后
        '警告：此事件代码可能会在重新生成窗体时被覆盖，建议复制到其他地方！！

    End Sub

    Sub AvMSuf6FUiIKNBlrm(ByVal e As Foxtable.ControlEventArgs)'查询
        '警告：此事件代码可能会在重新生成窗体时被覆盖，建议复制到其他地方！！
        If e.Form.Controls("开始日期").value IsNot Nothing And e.Form.Controls("结束日期").value isnot nothing _
        andAlso e.Form.Controls("开始日期").value > e.Form.Controls("结束日期").value then
            ' This runs only when both dates are set and the start date is later than the end
            ' date.
            MsgBox("开始日期不能大于结束日期")
            exit sub
        end if

        Dim Filter=""
        Dim LoadFields As String() = {"姓名","手机","招聘地点"}
        Dim lst As List(Of String) = New List(Of String)    '创建一个列表
        For Each LoadField As String In LoadFields          '循环获取条件字符串并添加到列表
            If e.Form.Controls(LoadField).text = ""  Then       '当文本空格为空时继续，否则不会跳过直接使用了括号内的函数
                Continue For
            End If
            ' Doubling single quotes keeps input such as O'Neil inside the literal, giving for
            ' example 姓名 Like '%O''Neil%'.
            lst.Add(LoadField & " Like '%" & CStr(e.Form.Controls(LoadField).text).Replace("'", "''") & "%'")
        Next

        if e.Form.Controls("开始日期").value IsNot nothing then
            lst.Add("开始时间 >= '" & e.Form.Controls("开始日期").value.Date & "'")
        end if
        if e.Form.Controls("结束日期").value IsNot nothing then
            ' The upper bound is the next day and is exclusive, so an end date of the 5th gives <
            ' the 6th and keeps every time on the 5th.
            lst.Add("开始时间 < '" & e.Form.Controls("结束日期").value.adddays(1).Date & "'")
        end if
        Filter = String.Join(" and ", lst.ToArray())        '使用and拼接列表

        Dim tb = OO_00oOO.Tables(e.Form.Name & "_Table1")  '获取你的主表表对象

        ' LoadFilter is set before Load(True) so that the reload fetches only the matching rows.
        tb.DataTable.LoadFilter = Filter

        tb.DataTable.Load(True)

        ' The loaded rows are shown newest first.
        tb.Sort = "开始时间 desc"
    End Sub
End Module
