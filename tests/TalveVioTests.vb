Imports System.Configuration
Imports System.Web.Services.Protocols
Imports talveVio
Imports Xunit

''' <summary>stubs/TokenServices started on the addresses that the test's App.config gives the clients.</summary>
Public Class TokenServicesOnThisMachine
    Implements IDisposable

    ''' <summary>
    ''' Built once by xUnit for the whole Part102Tests class and shared by every test in it, so all
    ''' tests talk to the same running stubs.
    ''' </summary>
    Public ReadOnly Services As TokenServices

    Public Sub New()
        ' .NET reads the clients' settings from the test's App.config; Mono's settings provider reads only the
        ' entry program's .config, which a test domain lacks, so the App.config's values are handed on here.
        Dim section As ClientSettingsSection = CType(ConfigurationManager.GetSection("applicationSettings/talveVio.My.MySettings"), ClientSettingsSection)
        ' MySettings.Default is looked up by name through reflection on danganClass's assembly;
        ' Default is shared, hence GetValue(Nothing).
        Dim settings As ApplicationSettingsBase = CType(GetType(danganClass).Assembly.GetType("talveVio.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        For Each s As SettingElement In section.Settings
            ' Each setting is written as its XML text, and this has to happen before the proxies
            ' on the next line are created, because their Url comes from these settings.
            settings(s.Name) = s.Value.ValueXml.InnerText
        Next
        ' The stubs listen on the proxies' own configured Url values, so clients and stubs agree
        ' on the addresses.
        Services = New TokenServices("k3Y!8byt", New xiangmu.GetToken().Url, New dangan.GetTokenService().Url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after the last test of the class and stops the stubs.
        Services.Dispose()
    End Sub
End Class

Public Class Part102Tests
    Implements IClassFixture(Of TokenServicesOnThisMachine)

    Private ReadOnly services As TokenServices

    Public Sub New(ByVal machine As TokenServicesOnThisMachine)
        services = machine.Services
    End Sub

    <Fact>
    Public Sub DanganGivesAPpeTokenOnlyForTheUsersOwnJToken()
        Dim dangan As New danganClass
        ' Issue produces a token for the user, which is then exchanged for a PPE token.
        Dim token As String = dangan.DanganGetPpeTokenForWowu("张三", services.Issue("张三"))
        Assert.False(String.IsNullOrEmpty(token))
        ' Passing the PPE token back in yields a different token, and the same token is refused
        ' for another user.
        Assert.NotEqual(token, dangan.DanganGetPpeTokenForWowu("张三", token))
        Assert.Throws(Of SoapException)(Function() dangan.DanganGetPpeTokenForWowu("李四", token))
    End Sub

    <Fact>
    Public Sub XiangmuGivesAPpeTokenEvenWithAQuoteInTheUser()
        ' The quote, ampersand and angle brackets check that the user name survives escaping on
        ' its way to the service.
        Dim user As String = "O'Hara & <Co>"
        Dim token As String = New xiangmuClass().xiangmuGetPpeTokenForWowu(user, services.Issue(user))
        Assert.False(String.IsNullOrEmpty(token))
        Assert.False(String.IsNullOrEmpty(New danganClass().DanganGetPpeTokenForWowu(user, token)))
        ' A token with one extra leading character must be rejected.
        Assert.Throws(Of SoapException)(Function() New xiangmuClass().xiangmuGetPpeTokenForWowu(user, "x" & token))
    End Sub

    <Fact>
    Public Sub DesEncryptionRoundTripsWithTheServicesKey()
        Dim xiangmu As New xiangmuClass
        ' The empty string is included, so even empty input must encrypt to something different
        ' from itself.
        For Each text As String In {"工号 E'001 & <x>", ""}
            Dim secret As String = xiangmu.DESEncryption(text)
            Assert.NotEqual(text, secret)
            Assert.Equal(text, xiangmu.DESDecryption(secret))
        Next
    End Sub

    <Fact>
    Public Sub ProxyOnlyOperationsAnswerAndTheByKeysPairNeedsTheSameKeys()
        Dim proxy As New xiangmu.GetToken
        Assert.Equal("Hello World", proxy.HelloWorld())
        Dim secret As String = proxy.DESEncryptionByKeys("密码 p@ss", "12345678")
        Assert.Equal("密码 p@ss", proxy.DESDecryptionByKeys(secret, "12345678"))
        ' Decrypting with a different eight-character key must fail rather than return text.
        Assert.ThrowsAny(Of Exception)(Function() proxy.DESDecryptionByKeys(secret, "87654321"))
    End Sub

    ''' <summary>Both proxies: the configured localhost address (port 48015/48095) turns default credentials on;
    ''' leaving it for 127.0.0.1 or port 80 turns them off, and coming back does not turn them on again.</summary>
    <Fact>
    Public Sub DefaultCredentialsFollowTheUrlFromLocalhostToNonLocal()
        For Each proxy As Object In {New xiangmu.GetToken, New dangan.GetTokenService}
            Assert.True(proxy.UseDefaultCredentials)
            ' A different port on a host named localhost, in any letter case, keeps credentials
            ' on.
            proxy.Url = "http://LocalHost:5000/x"
            Assert.True(proxy.UseDefaultCredentials)
            proxy.Url = "http://127.0.0.1:5000/x"
            Assert.False(proxy.UseDefaultCredentials)
            proxy.Url = "http://localhost:5000/x"
            ' Once they are off, returning to localhost leaves them off.
            Assert.False(proxy.UseDefaultCredentials)
        Next
        ' Fresh proxies are used here, so the plain localhost address on port 80 is the first
        ' change from the configured one.
        For Each proxy As Object In {New xiangmu.GetToken, New dangan.GetTokenService}
            proxy.Url = "http://localhost/x"
            Assert.False(proxy.UseDefaultCredentials)
        Next
    End Sub

    <Fact>
    Public Sub DefaultCredentialsSetByTheCallerStayWhenTheUrlChanges()
        For Each proxy As Object In {New xiangmu.GetToken, New dangan.GetTokenService}
            ' A value the caller sets explicitly must survive a move to a non-local host.
            proxy.UseDefaultCredentials = True
            proxy.Url = "http://example.org:8080/x"
            Assert.True(proxy.UseDefaultCredentials)
        Next
    End Sub
End Class
