''' <summary>
''' Forwards a user ID and token to the synchronous call of one GetTokenService proxy per instance.
''' </summary>
Public Class danganClass

    Private da As New dangan.GetTokenService


    Public Function DanganGetPpeTokenForWowu(ByVal userId As String, ByVal JToken As String) As String
        Return da.GetPpeTokenForWowu(userId, JToken)
    End Function

End Class
