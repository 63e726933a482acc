' Provides GetToken, a SOAP client for six remote string operations, along with the event-argument
' classes and handler delegates its asynchronous calls need. For each operation, a blocking method
' passes its arguments to Invoke and casts the first returned element to String. A pair of Async
' overloads starts InvokeAsync with a completion delegate that is created once and then cached.
' That delegate wraps the library's InvokeCompletedEventArgs in an operation-specific args object
' and raises the matching Completed event. Url and UseDefaultCredentials share a private flag that
' decides whether leaving a localhost endpoint also turns default credentials off.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace xiangmu
    
    ''' <summary>
    ''' Client proxy whose binding attribute names the SOAP binding. All calls go to the Url set in
    ''' the constructor unless a caller changes it later.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GetTokenSoap", [Namespace]:="http://10.0.1.15/WebService/")>  _
    Public Class GetToken
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation. Each stays Nothing until its Async overload
        ''' first runs, and is then reused for every later asynchronous call of that operation.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetPpeTokenForWowuOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DESDecryptionByKeysOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DESEncryptionByKeysOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DESDecryptionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DESEncryptionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once anything other than the constructor's localhost branch has decided the
        ''' credential setting. While it is False, the Url setter may still turn default credentials
        ''' back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowing Url setter below, not straight to the
            ' base property.
            Me.Url = Global.talveVio.My.MySettings.Default.talveVio_WebReference_GetToken
            ' Localhost on a port of 1024 or higher gets the current user's credentials by
            ' default, for example a local development server on port 8080.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must come after the line above, because the UseDefaultCredentials setter has
                ' just set the flag to True. Resetting it marks the credentials as automatic, so a
                ' later move to a remote Url can withdraw them.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint, the credential setting counts as decided, so later Url
                ' changes never touch it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url. Code that holds this object through a SoapHttpClientProtocol
        ''' reference reaches the base property directly and skips this credential check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. For example, if the constructor set a
                ' localhost:8080 address and a caller then assigns a remote host, automatic
                ' credentials are turned off. A value the caller set explicitly is kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property, bypassing the shadowing setter, so the flag stays
                    ' False.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment through this class also records that
        ''' the caller chose the value.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event GetPpeTokenForWowuCompleted As GetPpeTokenForWowuCompletedEventHandler
        
        Public Event DESDecryptionByKeysCompleted As DESDecryptionByKeysCompletedEventHandler
        
        Public Event DESEncryptionByKeysCompleted As DESEncryptionByKeysCompletedEventHandler
        
        Public Event DESDecryptionCompleted As DESDecryptionCompletedEventHandler
        
        Public Event DESEncryptionCompleted As DESEncryptionCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.0.1.15/WebService/HelloWorld", RequestNamespace:="http://10.0.1.15/WebService/", ResponseNamespace:="http://10.0.1.15/WebService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} has an upper bound of -1, which makes an empty argument array,
            ' since the operation takes no parameters. Invoke returns the response parts as an
            ' object array, and element 0 holds the return value.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' With Option Strict Off this cast is checked at run time. A non-string result would
            ' throw InvalidCastException here.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloWorldAsync()
            ' Passing Nothing as userState means this call cannot later be targeted individually
            ' by CancelAsync.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the completion delegate only on first use. Every HelloWorld asynchronous
            ' call shares the same delegate instance.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns without waiting for the response. The result arrives later through
            ' OnHelloWorldOperationCompleted, and userState is carried back unchanged in the event
            ' arguments.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden backing field Visual Basic creates for the
            ' event. When no handler is attached, the completed call's result is simply dropped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the results, the error, the cancellation flag and the user state into the
                ' typed args. Results is not read here, so a failed call surfaces only when a
                ' handler reads Result.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.0.1.15/WebService/GetPpeTokenForWowu", RequestNamespace:="http://10.0.1.15/WebService/", ResponseNamespace:="http://10.0.1.15/WebService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPpeTokenForWowu(ByVal userId As String, ByVal JToken As String) As String
            ' Arguments go in the order the remote operation declares them, userId first and then
            ' JToken. Swapping their order in this array would send each value as the other
            ' parameter.
            Dim results() As Object = Me.Invoke("GetPpeTokenForWowu", New Object() {userId, JToken})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetPpeTokenForWowuAsync(ByVal userId As String, ByVal JToken As String)
            ' Delegates to the three-argument overload with no user state.
            Me.GetPpeTokenForWowuAsync(userId, JToken, Nothing)
        End Sub
        
        Public Overloads Sub GetPpeTokenForWowuAsync(ByVal userId As String, ByVal JToken As String, ByVal userState As Object)
            ' Lazily caches the callback for this operation, as the other Async overloads do.
            If (Me.GetPpeTokenForWowuOperationCompleted Is Nothing) Then
                Me.GetPpeTokenForWowuOperationCompleted = AddressOf Me.OnGetPpeTokenForWowuOperationCompleted
            End If
            Me.InvokeAsync("GetPpeTokenForWowu", New Object() {userId, JToken}, Me.GetPpeTokenForWowuOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPpeTokenForWowuOperationCompleted(ByVal arg As Object)
            ' Raises the event only when at least one handler is attached, checking the event's
            ' hidden backing field.
            If (Not (Me.GetPpeTokenForWowuCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPpeTokenForWowuCompleted(Me, New GetPpeTokenForWowuCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.0.1.15/WebService/DESDecryptionByKeys", RequestNamespace:="http://10.0.1.15/WebService/", ResponseNamespace:="http://10.0.1.15/WebService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DESDecryptionByKeys(ByVal todecryption As String, ByVal keys As String) As String
            ' Sends todecryption and keys in that order. The response's first element is the
            ' returned string.
            Dim results() As Object = Me.Invoke("DESDecryptionByKeys", New Object() {todecryption, keys})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DESDecryptionByKeysAsync(ByVal todecryption As String, ByVal keys As String)
            Me.DESDecryptionByKeysAsync(todecryption, keys, Nothing)
        End Sub
        
        Public Overloads Sub DESDecryptionByKeysAsync(ByVal todecryption As String, ByVal keys As String, ByVal userState As Object)
            ' Builds the completion delegate on the first asynchronous call and reuses it
            ' afterward.
            If (Me.DESDecryptionByKeysOperationCompleted Is Nothing) Then
                Me.DESDecryptionByKeysOperationCompleted = AddressOf Me.OnDESDecryptionByKeysOperationCompleted
            End If
            Me.InvokeAsync("DESDecryptionByKeys", New Object() {todecryption, keys}, Me.DESDecryptionByKeysOperationCompleted, userState)
        End Sub
        
        Private Sub OnDESDecryptionByKeysOperationCompleted(ByVal arg As Object)
            If (Not (Me.DESDecryptionByKeysCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DESDecryptionByKeysCompletedEventArgs built here rethrows any transport or
                ' server error when its Result is read.
                RaiseEvent DESDecryptionByKeysCompleted(Me, New DESDecryptionByKeysCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.0.1.15/WebService/DESEncryptionByKeys", RequestNamespace:="http://10.0.1.15/WebService/", ResponseNamespace:="http://10.0.1.15/WebService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DESEncryptionByKeys(ByVal toencryption As String, ByVal keys As String) As String
            ' Same pattern as the decryption call, with toencryption and keys sent positionally.
            Dim results() As Object = Me.Invoke("DESEncryptionByKeys", New Object() {toencryption, keys})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DESEncryptionByKeysAsync(ByVal toencryption As String, ByVal keys As String)
            Me.DESEncryptionByKeysAsync(toencryption, keys, Nothing)
        End Sub
        
        Public Overloads Sub DESEncryptionByKeysAsync(ByVal toencryption As String, ByVal keys As String, ByVal userState As Object)
            If (Me.DESEncryptionByKeysOperationCompleted Is Nothing) Then
                Me.DESEncryptionByKeysOperationCompleted = AddressOf Me.OnDESEncryptionByKeysOperationCompleted
            End If
            ' Starts the request and returns at once. Completion is routed through
            ' OnDESEncryptionByKeysOperationCompleted.
            Me.InvokeAsync("DESEncryptionByKeys", New Object() {toencryption, keys}, Me.DESEncryptionByKeysOperationCompleted, userState)
        End Sub
        
        Private Sub OnDESEncryptionByKeysOperationCompleted(ByVal arg As Object)
            If (Not (Me.DESEncryptionByKeysCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DESEncryptionByKeysCompleted(Me, New DESEncryptionByKeysCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.0.1.15/WebService/DESDecryption", RequestNamespace:="http://10.0.1.15/WebService/", ResponseNamespace:="http://10.0.1.15/WebService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DESDecryption(ByVal todecryption As String) As String
            ' The single-argument operation, which sends only todecryption. Unlike
            ' DESDecryptionByKeys, no key travels with the request.
            Dim results() As Object = Me.Invoke("DESDecryption", New Object() {todecryption})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DESDecryptionAsync(ByVal todecryption As String)
            Me.DESDecryptionAsync(todecryption, Nothing)
        End Sub
        
        Public Overloads Sub DESDecryptionAsync(ByVal todecryption As String, ByVal userState As Object)
            If (Me.DESDecryptionOperationCompleted Is Nothing) Then
                Me.DESDecryptionOperationCompleted = AddressOf Me.OnDESDecryptionOperationCompleted
            End If
            ' The userState given here is the token that CancelAsync must receive to cancel this
            ' particular call.
            Me.InvokeAsync("DESDecryption", New Object() {todecryption}, Me.DESDecryptionOperationCompleted, userState)
        End Sub
        
        Private Sub OnDESDecryptionOperationCompleted(ByVal arg As Object)
            If (Not (Me.DESDecryptionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DESDecryptionCompleted(Me, New DESDecryptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.0.1.15/WebService/DESEncryption", RequestNamespace:="http://10.0.1.15/WebService/", ResponseNamespace:="http://10.0.1.15/WebService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DESEncryption(ByVal toencryption As String) As String
            ' Sends toencryption alone and casts the first returned element to String.
            Dim results() As Object = Me.Invoke("DESEncryption", New Object() {toencryption})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DESEncryptionAsync(ByVal toencryption As String)
            Me.DESEncryptionAsync(toencryption, Nothing)
        End Sub
        
        Public Overloads Sub DESEncryptionAsync(ByVal toencryption As String, ByVal userState As Object)
            If (Me.DESEncryptionOperationCompleted Is Nothing) Then
                Me.DESEncryptionOperationCompleted = AddressOf Me.OnDESEncryptionOperationCompleted
            End If
            Me.InvokeAsync("DESEncryption", New Object() {toencryption}, Me.DESEncryptionOperationCompleted, userState)
        End Sub
        
        Private Sub OnDESEncryptionOperationCompleted(ByVal arg As Object)
            ' A call that completes with no handler attached is discarded silently.
            If (Not (Me.DESEncryptionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DESEncryptionCompleted(Me, New DESEncryptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending call started with the same
        ''' userState object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a Url points to a localhost service on a port of 1024 or higher. Both
        ''' the constructor and the Url setter depend on this test.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing and the empty String instance are treated as not local, so neither
                ' reaches the Uri constructor.
                Return false
            End If
            ' A relative or malformed string makes the Uri constructor throw UriFormatException,
            ' which escapes to the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Typed completion data for HelloWorldAsync. It is built only by the proxy's completion
    ''' callback, since its constructor is Friend.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw response parts. When the call succeeds, element 0 is the operation's return
        ''' value.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so reading Result never returns a
                ' value from an unsuccessful call.
                Me.RaiseExceptionIfNecessary
                ' Runs only after the check above has passed.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for GetPpeTokenForWowuAsync, following the same pattern as the HelloWorld
    ''' arguments.
    ''' </summary>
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
                ' The error check must come before the array access. On a failed call, the results
                ' array may not hold a usable element 0.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for DESDecryptionByKeysAsync.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DESDecryptionByKeysCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows the stored error or reports cancellation before handing out the value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for DESEncryptionByKeysAsync.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DESEncryptionByKeysCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows failures instead of returning a cast from an incomplete result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for DESDecryptionAsync, the single-argument decryption call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DESDecryptionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Ensures a cancelled or failed call throws here rather than yielding a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for DESEncryptionAsync.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DESEncryptionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Checks error and cancellation state first. Element 0 is read only when the call
                ' succeeded.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace

Namespace xiangmu
    
    ''' <summary>
    ''' Handler signatures for the proxy's Completed events, one per operation. The sender is the
    ''' GetToken instance that made the call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    ''' <summary>
    ''' Signature handlers must match to subscribe to GetPpeTokenForWowuCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0")>  _
    Public Delegate Sub GetPpeTokenForWowuCompletedEventHandler(ByVal sender As Object, ByVal e As GetPpeTokenForWowuCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0")>  _
    Public Delegate Sub DESDecryptionByKeysCompletedEventHandler(ByVal sender As Object, ByVal e As DESDecryptionByKeysCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0")>  _
    Public Delegate Sub DESEncryptionByKeysCompletedEventHandler(ByVal sender As Object, ByVal e As DESEncryptionByKeysCompletedEventArgs)
    
    ''' <summary>
    ''' Signature used by DESDecryptionCompleted subscribers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0")>  _
    Public Delegate Sub DESDecryptionCompletedEventHandler(ByVal sender As Object, ByVal e As DESDecryptionCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0")>  _
    Public Delegate Sub DESEncryptionCompletedEventHandler(ByVal sender As Object, ByVal e As DESEncryptionCompletedEventArgs)
End Namespace

Namespace dangan
    
    ''' <summary>
    ''' A separate type from xiangmu.GetPpeTokenForWowuCompletedEventHandler despite sharing its
    ''' name. Its event-argument type is resolved from the dangan namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.81.0")>  _
    Public Delegate Sub GetPpeTokenForWowuCompletedEventHandler(ByVal sender As Object, ByVal e As GetPpeTokenForWowuCompletedEventArgs)
    
End Namespace
