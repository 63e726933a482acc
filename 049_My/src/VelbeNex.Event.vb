' Draws and hover handlers style data columns by finding the limit row in the form's "_Table2"
' table that matches the cell's device_id and column name. DrawCell styles the cell from that row,
' and MouseEnterCell shows its range as a tooltip.
Option Compare Text
Imports Foxtable
Imports Foxtable.Web
Imports Foxtable.Events
Imports Foxtable.Sys
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports Control.Util
Imports System.Reflection
Imports System.Linq
Imports System.Uri
Imports System.Web.HttpUtility
Imports Control.VelbeNex.Util

Public Module UserCode

    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If (e.Col.Name.Contains("data")) Then
            Dim rowIndex As Integer
            Dim dataCol = e.Col.Name
            Dim oTable = Tables(e.Form.Name + "_Table2")
            Dim dataRow As Row

            ' Apostrophes in device_id are doubled so the filter literal stays valid. A result of
            ' -1 means there is no limit row, and the cell keeps its default style.
            rowIndex = oTable.FindRow("device_id ='" & Convert.ToString(e.Row("device_id")).Replace("'", "''") & "' and data_col ='" & dataCol & "'")

            If rowIndex = -1 Then
                Exit Sub
            End If
            dataRow = Tables(e.Form.Name + "_Table2").Rows(rowIndex)

            ' When be_valid is not 1, the cell gets the invalid style whatever its value. When
            ' enable is not 1, the style is left alone.
            If dataRow("be_valid") = 1 Then
                If dataRow("enable") = 1 Then
                    ' Both bounds are inclusive: with min 10 and max 20, the values 10 and 20 are
                    ' normal and 21 is abnormal.
                    If e.Row(e.Col.Name) >= dataRow("data_min") And e.Row(e.Col.Name) <= dataRow("data_max") Then
                        e.Style = "正常"
                    Else
                        e.Style = "异常"
                    End If
                End If
            Else
                e.Style = "无效"
            End If

        ElseIf e.Col.Name = "collect_time" Then
            ' Any collect_time older than twenty minutes before now is marked abnormal.
            If e.Row(e.Col.Name) < Now.AddMinutes(-20) Then
                e.Style = "异常"
            End If
        ElseIf e.Col.Name = "alarmEnabled" Or e.Col.Name = "alarmMobileEnabled" Then
            ' A numeric 1 or the yes word counts as yes, so redrawn text stays consistent.
            If (IsNumeric(e.Text) AndAlso e.Text = 1) Or e.Text = "是" Then
                e.Text = "是"
                e.Style = "正常"
            Else
                e.Text = "否"
            End If
        End If
    End Sub

    Public Sub MouseEnterCell(ByVal e As Foxtable.RowColEventArgs)
        If (e.Col.Name.Contains("data")) Then
            Dim rowIndex As Integer
            Dim dataCol = e.Col.Name
            Dim oTable = Tables(e.Form.Name + "_Table2")
            Dim dataRow As Row

            ' Only enabled limit rows give a tooltip, unlike DrawCell.
            rowIndex = oTable.FindRow("enable = 1 and device_id ='" & Convert.ToString(e.Row("device_id")).Replace("'", "''") & "' and data_col ='" & dataCol & "'")

            If rowIndex = -1 Then
                Exit Sub
            End If
            dataRow = Tables(e.Form.Name + "_Table2").Rows(rowIndex)

            e.Table.ShowToolTip(dataRow("data_min") & "--" & dataRow("data_max"), e.Row, e.Col, 1500)

        End If
    End Sub

End Module
