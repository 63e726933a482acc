' Event handlers for Foxtable form controls. They filter a table from typed text, show and hide a
' tooltip, switch a unit label and limit by a checkbox, fill a text template from other controls,
' and reject out-of-range numbers. Handlers reach controls by name on e.Form and share state
' through Vars.
Option Compare Text
Imports System.Windows.Forms
Imports Foxtable
Imports System.Web.HttpUtility
Imports System.DateTime
Imports System.Math
Imports System.io
Imports Excel = Microsoft.Office.Interop.Excel
Imports AesForJwm
Imports Newtonsoft.Json
Imports System.Drawing.Color
Imports Newtonsoft.Json.Linq
Imports System.Environment
Imports System.Net.Mail
Imports C1.C1Zip
Imports C1.C1Excel
Imports System.Data.OleDb

Partial Public Module UserCode

    Public Sub AYVKkXkuE0h0btj3P(e As Foxtable.ControlEventArgs)
        ' Doubling single quotes keeps a typed apostrophe from ending the filter's string literal,
        ' so O'Neil becomes O''Neil.
        Dim s As String = Replace(e.Sender.text, "'", "''")
        ' The table name comes from the form name, so form X filters X_Table1; a row stays if any
        ' of the four columns contains the text.
        Tables($"{e.Form.Name}_Table1").Filter = $"员工编号 like '%{s}%' or 员工姓名 like '%{s}%' or 公司邮箱 like '%{s}%' or 部门分组 like '%{s}%'"
    End Sub

    Public Sub ANPlHkjlKhwUKNT1v(e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("此处填写上月实际新增数,单位个!")
    End Sub

    Public Sub ApafK1eyHRIkloXC9(e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Public Sub ATGuDZwC2TcgubIis(e As Foxtable.ControlEventArgs)
        If e.Sender.checked = True Then
            e.Form.Controls("单位类别").text = "第二单位"
            ' The checked state picks the limit: maxNum2 with the second-unit label, otherwise
            ' maxNum1 with the label cleared.
            e.Form.Controls("数量范围").text = "数量不超过" & e.Form.Controls("maxNum2").value
        Else
            e.Form.Controls("单位类别").text = ""
            e.Form.Controls("数量范围").text = "数量不超过" & e.Form.Controls("maxNum1").value
        End If
    End Sub

    Public Sub A1jmPniY6DRuMNb1J(e As Foxtable.ControlEventArgs)
        Dim s As String = e.Form.Controls("操作类型").text
        ' Clearing then restoring the text makes the control go through a change even though its
        ' final text is unchanged.
        e.Form.Controls("操作类型").text = ""
        e.Form.Controls("操作类型").text = s
        ' Each Replace substitutes every occurrence of its placeholder in the template text.
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级编号]", e.Form.Controls("上级编号").value)
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[上级姓名]", e.Form.Controls("上级姓名").value)
        e.Form.Controls("基础模板").text = e.Form.Controls("基础模板").text.replace("[生效日期]", Format(e.Form.Controls("生效日期").value, "yyyy年MM月dd日"))
        e.Form.Controls("TextBox1").text = e.Form.Controls("基础模板").text
        ' The flag is reset only after TextBox1 receives the filled template.
        Vars("编辑器校验") = 0
    End Sub

    Public Sub ArtjdvOUZG9U7C0c0(e As Foxtable.ControlEventArgs)
        ' Only values from 0 up to 1 pass; anything else cancels the entry.
        If e.Sender.value >= 1 Or e.Sender.value < 0 Then
            e.Cancel = True
            MsgBox("该数字应小于1")
        End If
    End Sub

    Public Sub AEofGGq1wuKh6mzAe(e As Foxtable.ControlEventArgs)

    End Sub


End Module
