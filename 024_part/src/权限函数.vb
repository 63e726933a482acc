Option Compare Text
Imports Foxtable

''' <summary>The application's permission functions, called through Functions.Execute.</summary>
Public Module 权限函数

    ''' <summary>Whether the signed-in user holds the permission Args(0) (with or without its 【】): the keys
    ''' stand as 【key】 in the permission set loaded at sign-in.</summary>
    Public Function ZMQX(ByVal ParamArray Args() As Object) As Object
        Dim key As String = CStr(Args(0)).Trim("【"c, "】"c)
        Return key > "" AndAlso ("" & _初始加载权限).Contains("【" & key & "】")
    End Function
End Module
