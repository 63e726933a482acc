' Click loads a saved filter's conditions into the form's second table and its text boxes;
' DoubleClick then applies that condition text as the Filter of the table named in tableName.
Option Compare Text

Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.Mail
Imports Foxtable
Imports Foxtable.Function
Imports Foxtable.Util
Imports Foxtable.Entities
Imports Foxtable.Extensions
Imports Foxtable.Sys
Imports System.math

Public Module UserCode

    'tableName 条件表
    'connectCondition 条件关系
    'conditionTotal 条件总和
    Sub DoubleClick(ByVal e As RowColEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table2")
        Dim condition As String = e.Form.Controls("connectCondition").text
        If e.Form.Controls("conditionTotal").text = "" Then
            MsgBox("未添加条件")
            Exit Sub
        End If
        ' The relation is only demanded when more than one condition row is loaded.
        If t.Rows.Count > 1 And condition = "" Then
            MsgBox("需要选择条件关系,是OR还是AND")
            Exit Sub
        End If
        Dim name As String = e.Form.Controls("tableName").text
        Tables(name).Filter = e.Form.Controls("conditionTotal").text
    End Sub

    '切换到筛选表
    Sub Click(ByVal e As RowColEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table2")
        ' Loads just the condition rows whose mainId equals the clicked row's id.
        t.DataTable.LoadFilter = "mainId = " & e.Row("id")
        t.DataTable.Load()
        e.Form.Controls("connectCondition").text = e.Row("connectCondition")
        e.Form.Controls("conditionTotal").text = e.Row("condition")
        e.Form.Controls("title").text = e.Row("筛选标题")
    End Sub
End Module
