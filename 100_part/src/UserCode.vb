' Two Foxtable grid event handlers for attendance records. DrawCell picks a cell style from
' sign-in and sign-out times, distances and employment status. Click shows the row's sign-in and
' sign-out photos in two picture boxes, downloading each photo into the project's RemoteFiles
' folder only when no local copy exists. Option Compare Text makes the string comparisons below
' case-insensitive.
Option Compare Text
Imports Foxtable
Imports Foxtable.Win32
Imports System.Data.SqlClient
Imports System.Web
Imports Foxtable.WinForm
Imports System.Net.NetworkInformation
Imports System.Data.Odbc
Imports System.Data.OracleClient
Imports System.Security.Cryptography
Imports Foxtable.Script
Imports Util = Foxtable.Util
Imports System.Web.Script.Serialization
Imports Foxtable.COM
Imports Foxtable.ShareLibriay

Public Module UserCode

    Sub DrawCell(e As DrawCellEventArgs)
        If e.Col.Name = "inCreateTime" Then
            Dim dt As Date = e.Row.Item("inCreateTime")
            ' The time becomes an HHmm number: 08:05 gives 805, which is over 800, so the cell is
            ' late; 08:00 gives 800, which is normal. A time of exactly 00:00 gives 0 and counts
            ' as not signed.
            Dim i As Integer = Val(Format(dt, "HHmm"))
            If i = 0 Then
                e.Style = "未签"
            ElseIf i > 800 Then
                e.Style = "迟到"
            Else
                e.Style = "正常"
            End If
        End If
        If e.Col.Name = "outCreateTime" Then
            Dim dt As Date = e.Row.Item("outCreateTime")
            Dim i As Integer = Val(Format(dt, "HHmm"))
            If i = 0 Then
                e.Style = "未签"
            ElseIf i < 1600 Then
                e.Style = "早退"
            Else
                e.Style = "正常"
            End If
        End If
        If e.Col.Name = "inAddress" Then
            ' Flagged when the distance is over 500, or both distance and hospital id are zero,
            ' but only when a photo path is present.
            If (e.Row.Item("inDistance") > 500 Or (e.Row.Item("inDistance") = 0 And e.Row.Item("inHospitalId") = 0)) And e.Row.Item("inImgPath") <> "" Then
                e.Style = "距离过远"
            End If
        End If
        If e.Col.Name = "outAddress" Then
            If (e.Row.Item("outDistance") > 500 Or (e.Row.Item("outDistance") = 0 And e.Row.Item("outHospitalId") = 0)) And e.Row.Item("outImgPath") <> "" Then
                e.Style = "距离过远"
            End If
        End If
        If e.Col.Name = "雇佣状态" Then
            If e.Row.Item("雇佣状态") = "离职" Then
                e.Style = "离职"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both boxes are cleared first, so a row without photos never shows the previous row's images.
    ''' </summary>
    Sub Click(e As RowColEventArgs)
        Dim PictureBox1 As PictureBox = e.Form.Controls("PictureBox1")
        Dim PictureBox2 As PictureBox = e.Form.Controls("PictureBox2")
        Dim pictureurl1 As String
        Dim pictureurl2 As String
        PictureBox1.ImageFile = ""
        PictureBox2.ImageFile = ""
        If e.Row("inImgPath") <> "" Then
            pictureurl1 = e.Row("inImgPath")
            ' Any download or load error is swallowed, leaving the box blank.
            Try
                ' The local path replaces the URL prefix with a folder name, so a repeated click
                ' reuses the saved file.
                Dim fileName As String = ProjectPath & "RemoteFiles\" & e.Row("inImgPath").replace("https://files.example", "salesSign")

                If Not FileSys.FileExists(fileName) Then Network.DownloadFile(pictureurl1, fileName, "", "", False, 100000, True)

                PictureBox1.ImageFile = fileName
                PictureBox1.SizeMode = ImageSizeMode.Stretch
            Catch ex As Exception

            End Try
            ' Lets the form repaint before the second photo loads.
            Application.DoEvents()
        Else
            PictureBox1.ImageFile = ""
        End If

        If e.Row("outImgPath") <> "" Then
            Application.DoEvents()
            pictureurl2 = e.Row("outImgPath")
            Try
                Dim fileName As String = ProjectPath & "RemoteFiles\" & e.Row("outImgPath").replace("https://files.example", "salesSign")

                If Not FileSys.FileExists(fileName) Then Network.DownloadFile(pictureurl2, fileName, "", "", False, 100000, True)

                PictureBox2.ImageFile = fileName
                PictureBox2.SizeMode = ImageSizeMode.Stretch
            Catch ex As Exception

            End Try
            Application.DoEvents()
        Else
            PictureBox2.ImageFile = ""
        End If


    End Sub
End Module
