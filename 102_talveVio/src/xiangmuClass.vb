''' <summary>
''' Holds one xiangmu.GetToken instance per object and passes each argument unchanged to the
''' same-named method: the two-string token request and two single-string conversions.
''' </summary>
Public Class xiangmuClass

    Private web As New xiangmu.GetToken

    Public Function xiangmuGetPpeTokenForWowu(ByVal userId As String, ByVal JToken As String) As String
        Return web.GetPpeTokenForWowu(userId, JToken)
    End Function

    Public Function DESDecryption(ByVal userId As String) As String
        Return web.DESDecryption(userId)
    End Function

    Public Function DESEncryption(ByVal userId As String) As String
        Return web.DESEncryption(userId)
    End Function
End Class
