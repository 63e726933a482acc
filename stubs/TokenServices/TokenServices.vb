' Replacement of the two SOAP 1.1 web services that 102_talveVio calls and that can't be had: the archive
' system's token service (dangan, GetTokenService) and the project system's GetToken.asmx (xiangmu).
' An HttpListener on this machine, on the addresses the clients' WebServiceUrl settings name, parses each
' SOAP 1.1 envelope and answers GetPpeTokenForWowu (both services), HelloWorld and the four DES operations
' from the request: tokens are made and checked with an HMAC-SHA256 secret of this instance, DES uses the
' service's own key or the key the request carries.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Linq

Public Class TokenServices
    Implements IDisposable

    Public Const DanganNs As String = "http://10.0.1.11:8095/ams/xfire/GetTokenService"
    Public Const XiangmuNs As String = "http://10.0.1.15/WebService/"
    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"

    Private ReadOnly listener As New HttpListener
    Private ReadOnly secret(31) As Byte
    Private ReadOnly desKey As String

    ''' <summary>Starts answering at the given endpoint URLs; DESEncryption/DESDecryption use desKey (8 bytes).</summary>
    Public Sub New(ByVal desKey As String, ByVal ParamArray urls() As String)
        Using rng As New RNGCryptoServiceProvider
            rng.GetBytes(secret)
        End Using
        Me.desKey = desKey
        For Each u As String In urls
            listener.Prefixes.Add(u.TrimEnd("/"c) & "/")
        Next
        listener.Start()
        listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    ''' <summary>A token for the user: the user and the time it was made, signed with this instance's secret.
    ''' Stands in for the sign-in that gives a caller its JToken.</summary>
    Public Function Issue(ByVal userId As String) As String
        Dim body As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(userId & "|" & DateTime.UtcNow.Ticks))
        Return body & "." & Sign(body)
    End Function

    Private Function Sign(ByVal body As String) As String
        Using h As New HMACSHA256(secret)
            Return Convert.ToBase64String(h.ComputeHash(Encoding.UTF8.GetBytes(body)))
        End Using
    End Function

    ''' <summary>A new token for the user, given a token of this instance made for the same user.</summary>
    Private Function PpeToken(ByVal userId As String, ByVal jToken As String) As String
        Dim parts() As String = If(jToken, "").Split("."c)
        If parts.Length = 2 AndAlso parts(1) = Sign(parts(0)) Then
            Dim body As String = Encoding.UTF8.GetString(Convert.FromBase64String(parts(0)))
            If body.Substring(0, body.LastIndexOf("|"c)) = If(userId, "") Then Return Issue(userId)
        End If
        Throw New UnauthorizedAccessException("JToken is not valid for user " & userId)
    End Function

    Private Shared Function Des(ByVal key As String) As DESCryptoServiceProvider
        Dim k() As Byte = Encoding.UTF8.GetBytes(key)
        Return New DESCryptoServiceProvider With {.Key = k, .IV = k}
    End Function

    Private Shared Function Encrypt(ByVal text As String, ByVal key As String) As String
        Dim b() As Byte = Encoding.UTF8.GetBytes(text)
        Using d As DESCryptoServiceProvider = Des(key), t As ICryptoTransform = d.CreateEncryptor()
            Return Convert.ToBase64String(t.TransformFinalBlock(b, 0, b.Length))
        End Using
    End Function

    Private Shared Function Decrypt(ByVal text As String, ByVal key As String) As String
        Dim b() As Byte = Convert.FromBase64String(text)
        Using d As DESCryptoServiceProvider = Des(key), t As ICryptoTransform = d.CreateDecryptor()
            Return Encoding.UTF8.GetString(t.TransformFinalBlock(b, 0, b.Length))
        End Using
    End Function

    ''' <summary>The text of a request's parameter element; Nothing when it is missing or xsi:nil.</summary>
    Private Shared Function Value(ByVal op As XElement, ByVal name As String) As String
        Dim e As XElement = op.Element(op.Name.Namespace + name)
        If e Is Nothing OrElse CStr(e.Attribute(Xsi + "nil")) = "true" Then Return Nothing
        Return e.Value
    End Function

    ''' <summary>Does the operation the body element names and returns its result.</summary>
    Private Function Perform(ByVal op As XElement) As String
        Dim name As String = op.Name.LocalName
        If op.Name.NamespaceName = DanganNs AndAlso name = "GetPpeTokenForWowu" Then Return PpeToken(Value(op, "in0"), Value(op, "in1"))
        If op.Name.NamespaceName = XiangmuNs Then
            Select Case name
                Case "HelloWorld" : Return "Hello World"
                Case "GetPpeTokenForWowu" : Return PpeToken(Value(op, "userId"), Value(op, "JToken"))
                Case "DESEncryption" : Return Encrypt(Value(op, "toencryption"), desKey)
                Case "DESDecryption" : Return Decrypt(Value(op, "todecryption"), desKey)
                Case "DESEncryptionByKeys" : Return Encrypt(Value(op, "toencryption"), Value(op, "keys"))
                Case "DESDecryptionByKeys" : Return Decrypt(Value(op, "todecryption"), Value(op, "keys"))
            End Select
        End If
        Throw New InvalidOperationException("No operation " & op.Name.ToString())
    End Function

    ''' <summary>Answers one request with the operation's response element, or a SOAP fault (HTTP 500).</summary>
    Private Sub Answer(ByVal ar As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = listener.EndGetContext(ar)
        Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException
            Return
        End Try
        listener.BeginGetContext(AddressOf Answer, Nothing)
        Dim reply As XElement
        Try
            Dim op As XElement = XDocument.Load(ctx.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
            Dim resultName As String = If(op.Name.NamespaceName = DanganNs, "out", op.Name.LocalName & "Result")
            reply = New XElement(op.Name.Namespace + (op.Name.LocalName & "Response"), New XElement(op.Name.Namespace + resultName, Perform(op)))
        Catch ex As Exception
            ctx.Response.StatusCode = 500
            reply = New XElement(Soap + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", ex.Message), New XElement("detail"))
        End Try
        Dim envelope As New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap), New XElement(Soap + "Body", reply))
        Dim bytes() As Byte = New UTF8Encoding(False).GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & envelope.ToString(SaveOptions.DisableFormatting))
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
