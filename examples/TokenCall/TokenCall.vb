Imports talveVio

''' <summary>Starts stubs/TokenServices on the addresses that App.config gives 102_talveVio's clients, then makes
''' the library's calls as a caller does: a PPE token from each system and a DES round trip.</summary>
Module TokenCall
    Sub Main(ByVal args() As String)
        Dim user As String = If(args.Length > 0, args(0), "张三")
        Using services As New TokenServices("k3Y!8byt", New xiangmu.GetToken().Url, New dangan.GetTokenService().Url)
            Dim dangan As String = New danganClass().DanganGetPpeTokenForWowu(user, services.Issue(user))
            Console.WriteLine("dangan PPE token for " & user & ": " & dangan)
            Dim xiangmu As New xiangmuClass
            Console.WriteLine("xiangmu PPE token: " & xiangmu.xiangmuGetPpeTokenForWowu(user, dangan))
            Dim secret As String = xiangmu.DESEncryption(user)
            Console.WriteLine("DESEncryption: " & secret & ", DESDecryption: " & xiangmu.DESDecryption(secret))
        End Using
    End Sub
End Module
