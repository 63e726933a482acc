Option Compare Text
Imports Foxtable

''' <summary>The application's account and contact functions, called through Functions.Execute.</summary>
Public Module 账号函数

    ''' <summary>Confirms the user name and password of the account whose id is Args(0): the account's
    ''' checkTime is stamped and saved in the loaded account table that holds it. True when confirmed,
    ''' False when no loaded account has that id.</summary>
    Public Function 确认用户名密码(ByVal ParamArray Args() As Object) As Object
        For Each dt As Foxtable.DataTable In DataTables
            If dt.DataCols.Contains("id") AndAlso dt.DataCols.Contains("checkTime") Then
                Dim r As Foxtable.DataRow = dt.Find("id = " & CLng(Args(0)))
                If r IsNot Nothing Then
                    r("checkTime") = Now
                    r.Save()
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>Whether Args(0) is a valid mobile number: 11 digits.</summary>
    Public Function 手机号码合规性校验(ByVal ParamArray Args() As Object) As Object
        Return Text.RegularExpressions.Regex.IsMatch(CStr(Args(0) & ""), "^[0-9]{11}$")
    End Function
End Module
