' Handles form control events: loading or filtering a form's "_table1"/"_Table1" table from the
' form's own controls, opening the bid-price management form, closing forms, and filling a log box
' when a tab page is chosen. Each handler reads its inputs from e.Form or e.Sender, and no state
' is shared between them. Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text
Imports System.Timers
Imports System.Data.OleDb
Imports System.Drawing
Imports Foxtable
Imports Foxtable.Entities
Imports Foxtable.Print
Imports C1.C1Excel
Imports System.IO.Compression
Imports FoxPublic
Imports System.Web.HttpUtility
Imports System.Web.HttpContext
Imports System.Web.HttpBrowserCapabilities
Imports Foxtable.Objects
Imports AesForJwm.Aes
Imports System.Security.Cryptography

Partial Public Module UserCode
#Region "销售中标价格"
    Public Sub AkJ7Wh6ToMVElL4Xt(ByVal e As Foxtable.ControlEventArgs)
        Dim 年, 月 As Integer
        年 = e.Form.Controls("年").value
        月 = e.Form.Controls("月").value
        ' Loads only rows whose 离职日期 falls in the chosen year and whose 离职类别 is empty, replacing
        ' whatever the table held before Load.
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(离职日期)  = " & 年 & " and  离职类别 is null"
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        OO_00oOO.Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub ACHB84sWGWjyvQLg0(ByVal e As Foxtable.ControlEventArgs)
        ' Returns early when the "ZM禁止连击" function reports true, so a repeated click does not open
        ' the form again.
        If Functions.Execute("ZM禁止连击") Then
            Return
        End If
        Forms("商务模块_销售管理_中标价格管理").Show()

    End Sub
    Public Sub Ae6RK28sOwz9z2jCj(ByVal e As Foxtable.ControlEventArgs)
        ' The "1=1 " start lets each later condition be appended with a leading "and", whichever
        ' ones apply.
        Dim fillter As String = "1=1 "
        If e.Form.Controls("TextBox1").Text <> "" Then
            ' Doubling single quotes keeps a typed apostrophe from ending the SQL string literal.
            fillter += "and fullName like '%" & Replace(CStr(e.Form.Controls("TextBox1").Text), "'", "''") & "%'"
        End If
        If e.Form.Controls("ComboBox1").Value = "特殊配置" Then
            fillter += "and beLocked=1"
        End If
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = fillter
    End Sub
    Public Sub Ax0G6MIfCSyar5NhA(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Public Sub A2qMCnoaEUUgnb1eO(ByVal e As Foxtable.ControlEventArgs)
        Dim fillter As String
        Dim keyword As String = e.Sender.text
        fillter = ""
        Dim objs As String() = New String(2) {"cInvStd", "cInvName", "alias"}
        For Each o As String In objs
            fillter = fillter & " or " & o & " like '%" & Replace(keyword, "'", "''") & "%'"
        Next
        ' Strips the leading "or": " or cInvStd like…" trims to "or cInvStd…", then "r cInvStd…",
        ' then " cInvStd…".
        fillter = fillter.Trim().Trim("o"c).Trim("r"c)
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = fillter

    End Sub

    Public Sub AS1vkmjGQc5fg1Ks2(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub
#End Region
#Region "人员"
    Public Sub AiR1HE4GkX2Ia3cJK(ByVal e As Foxtable.ControlEventArgs)
        If e.Sender.SelectedPage.Text = "日志" Then
            Dim resourceId As Integer = e.Form.Controls("resourceId").value
            ' The log is queried only for a positive id.
            If resourceId > 0 Then
                e.Form.Controls("record").text() = Functions.Execute("查询记录", resourceId)
            End If

        ElseIf e.Sender.SelectedPage.Text = "关联候选人" Then

        End If
    End Sub
#End Region
End Module
