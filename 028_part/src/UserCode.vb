' Sets cell display styles in a grid from each row's 雇佣状态 value and from how this month's 本月_
' columns compare with last month's 上月_ columns. Later checks overwrite e.Style set by earlier
' ones.
Option Compare Text
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.IO.Directory
Imports System.IO.DriveInfo
Imports System.text.RegularExpressions
Imports System.Math
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Public Module UserCode


    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If e.Col.Name.Contains("雇佣状态") Then
            If e.Row.Item(e.Col.Name) = "离职" Then
                e.Style = "离职"
            End If
        End If

        If e.Col.Name = "员工姓名" Then
            ' A zero 本月_租押金 with a nonzero 上月_租押金 gives 移出, and the reverse gives 新入. Equal
            ' zero-ness leaves the name cell unchanged.
            If e.Row.Item("本月_租押金") = 0 And e.Row.Item("上月_租押金") <> 0 Then
                e.Style = "移出"
            ElseIf e.Row.Item("本月_租押金") <> 0 And e.Row.Item("上月_租押金") = 0 Then
                e.Style = "新入"
            End If

        End If

        Dim listcol() As String = {"协调人员", "类型", "租金", "押金", "租押金"}
        For Each col As String In listcol
            If e.Col.Name.Contains(col) Then
                ' Rows missing either month's 租押金 are never marked 不同. For example, both 本月_租金 and
                ' 上月_租金 cells are styled when their values differ.
                If e.Row.Item("本月_租押金") = 0 Or e.Row.Item("上月_租押金") = 0 Then Continue For
                If e.Row.Item("本月_" & col) <> e.Row.Item("上月_" & col) Then
                    e.Style = "不同"
                End If
            End If
        Next



    End Sub

End Module
