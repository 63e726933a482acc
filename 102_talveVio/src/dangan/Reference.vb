' Defines a SOAP client proxy for a single remote operation that takes two nullable strings and
' returns one string. It can be called synchronously, or asynchronously with completion reported
' through an event. The constructor reads the endpoint URL from application settings. The shadowed
' Url and UseDefaultCredentials properties share a flag, so default credentials switched on
' automatically for a localhost endpoint are switched off again when the URL moves elsewhere,
' unless a caller chose them. The async path passes one cached callback to InvokeAsync and wraps
' the raw results in typed event args whose Result rethrows any error.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace dangan
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GetTokenServiceHttpBinding", [Namespace]:="http://10.0.1.11:8095/ams/xfire/GetTokenService")>  _
    Public Class GetTokenService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first async call and reused afterwards, so every async request shares one
        ''' delegate.
        ''' </summary>
        Private GetPpeTokenForWowuOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The Url setter clears default credentials only while this is False; only the constructor
        ''' ever sets it to False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.talveVio_WebReference1_GetTokenService
            ' A localhost endpoint on port 1024 or above gets default credentials automatically,
            ' recorded as not explicit, so a later Url change may undo them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Any other endpoint marks credentials as explicit, so the Url setter never
                ' touches them for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' For example, moving from a localhost URL on port 8080 to a remote host clears
                ' the automatic credentials, while moving between two localhost URLs leaves them
                ' on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of False, counts as explicit and stops Url changes from
                ' resetting it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event GetPpeTokenForWowuCompleted As GetPpeTokenForWowuCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://10.0.1.11:8095/ams/xfire/GetTokenService", ResponseNamespace:="http://10.0.1.11:8095/ams/xfire/GetTokenService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPpeTokenForWowu(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal in0 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal in1 As String) As <System.Xml.Serialization.XmlElementAttribute("out", IsNullable:=true)> String
            ' Sends in0 and in1 in that order; index 0 of the response holds the single output,
            ' which may be Nothing.
            Dim results() As Object = Me.Invoke("GetPpeTokenForWowu", New Object() {in0, in1})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetPpeTokenForWowuAsync(ByVal in0 As String, ByVal in1 As String)
            Me.GetPpeTokenForWowuAsync(in0, in1, Nothing)
        End Sub
        
        Public Overloads Sub GetPpeTokenForWowuAsync(ByVal in0 As String, ByVal in1 As String, ByVal userState As Object)
            If (Me.GetPpeTokenForWowuOperationCompleted Is Nothing) Then
                Me.GetPpeTokenForWowuOperationCompleted = AddressOf Me.OnGetPpeTokenForWowuOperationCompleted
            End If
            Me.InvokeAsync("GetPpeTokenForWowu", New Object() {in0, in1}, Me.GetPpeTokenForWowuOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPpeTokenForWowuOperationCompleted(ByVal arg As Object)
            ' With no subscribers, the completion and any error it carries are dropped.
            If (Not (Me.GetPpeTokenForWowuCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPpeTokenForWowuCompleted(Me, New GetPpeTokenForWowuCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Missing or empty URLs count as non-local; any other value must parse as an absolute
            ' URI, or the Uri constructor throws.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The host match ignores case, but a host written as an IP address never matches.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPpeTokenForWowuCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws the call's error, or reports cancellation, before reading results, which
                ' may not be usable after a failure.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
