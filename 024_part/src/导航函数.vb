Option Compare Text
Imports Foxtable
Imports System.Text.RegularExpressions

''' <summary>The application's navigation, usage and person-name functions, called through Functions.Execute.</summary>
Public Module 导航函数

    ''' <summary>Opens the module double-clicked in the main navigation: the form whose name or title is Args(0).
    ''' True when one opened.</summary>
    Public Function 主窗口双击(ByVal ParamArray Args() As Object) As Object
        For Each f As Foxtable.WinForm.Form In Forms
            If f.Name = CStr(Args(0)) OrElse f.Text = CStr(Args(0)) Then
                f.Show()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Logs that the signed-in user used the module Args(0): a row of lyg_module_usage_record.</summary>
    Public Function 记录模块使用记录(ByVal ParamArray Args() As Object) As Object
        参数命令(DtSourceOne, "Insert Into lyg_module_usage_record (staffId, staffName, moduleName, useTime) Values (@p0, @p1, @p2, @p3)", _UserID, _UserName, CStr(Args(0)), Now).ExecuteNonQuery()
        Return Nothing
    End Function

    ''' <summary>Puts the resume Args(0) (its _Identify) on the signed-in user's own workbench, lyg_workTable of hrnew.
    ''' True when added, False when it was there already.</summary>
    Public Function 添加到我的工作台(ByVal ParamArray Args() As Object) As Object
        Dim resumeId As Long = CLng(Args(0))
        If CLng(参数命令("hrnew", "Select Count(*) From lyg_workTable Where resumeId = @p0 And staffId = @p1", resumeId, _UserID).ExecuteScalar()) > 0 Then Return False
        参数命令("hrnew", "Insert Into lyg_workTable (resumeId, staffId, createTime) Values (@p0, @p1, @p2)", resumeId, _UserID, Now).ExecuteNonQuery()
        Return True
    End Function

    ''' <summary>A typed person name made plain: blanks (also full-width ones) trimmed; a Chinese name loses its inner
    ''' blanks and writes its dot as ·, another keeps one blank between words.</summary>
    Public Function 姓名预处理(ByVal ParamArray Args() As Object) As Object
        Dim name As String = Regex.Replace(CStr(Args(0) & ""), "[\s\u3000]+", " ").Trim()
        If Regex.IsMatch(name, "\p{IsCJKUnifiedIdeographs}") Then name = Regex.Replace(name.Replace(" ", ""), "[.．•・‧]", "·")
        Return name
    End Function

    ''' <summary>Whether Args(0) is a valid name: Chinese, parts joined by ·, or English words each beginning with a capital.</summary>
    Public Function 姓名合规性校验(ByVal ParamArray Args() As Object) As Object
        Dim name As String = CStr(Args(0) & "")
        Return Regex.IsMatch(name, "^\p{IsCJKUnifiedIdeographs}+(·\p{IsCJKUnifiedIdeographs}+)*$") OrElse Regex.IsMatch(name, "^[A-Z][a-z]*( [A-Z][a-z]*)*$")
    End Function
End Module
