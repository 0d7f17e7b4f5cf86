' Wraps three operations of a remote article-code SOAP service as a client proxy built on
' SoapHttpClientProtocol: a greeting check, an article-code lookup that returns a DataSet, and a
' keyword-configuration validation. Each operation can be called in three ways: a blocking call
' through Invoke, a Begin/End pair over IAsyncResult, or an Async overload whose completion
' callback raises a typed Completed event. The event-args classes keep the raw response array and
' rethrow any error or cancellation when Result is read. The Url and UseDefaultCredentials
' properties share a flag, so credentials switched on automatically for a local endpoint are
' switched off again when the address moves elsewhere, unless the caller set them.
Option Strict On
Option Explicit On


Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace KeywordWebService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ArticleCodeSoap", [Namespace]:="http://tempuri.org/FabricareManager/ArticleCode")>  _
    Partial Public Class ArticleCode
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate for HelloWorldAsync, created on the first call and reused by later
        ''' calls rather than rebuilt each time.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The same lazily created and reused callback, for the lookup operation.
        ''' </summary>
        Private LookupArticleCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateKeywordConfigurationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has assigned UseDefaultCredentials, or when the constructor's
        ''' address is not local. The Url setter clears default credentials only while this is
        ''' False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' This default address has no port, so it uses port 80. IsLocalFileSystemWebService
            ' returns False for it because 80 is below 1024, and the Else branch runs.
            Me.Url = "http://localhost/FabricareManager/ArticleCode.asmx"
            ' For a local address with port 1024 or higher, default credentials are turned on but
            ' marked as not explicit, so a later move to a remote Url can undo them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base Url so the credential rule runs when the proxy is used through
        ''' this type. An assignment through a SoapHttpClientProtocol reference goes straight to the
        ''' base property and skips the rule.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Clears default credentials only when all three hold: the current address is
                ' local, nobody set credentials explicitly, and the new address is not local. For
                ' example, moving from localhost:8080 to a remote host clears them, but moving to
                ' localhost:9000 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned after the check because the check must read the old address from
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Marks the choice as explicit so later Url changes leave it as the caller set it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event LookupArticleCodeCompleted As LookupArticleCodeCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateKeywordConfigurationCompleted As ValidateKeywordConfigurationCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FabricareManager/ArticleCode/HelloWorld", RequestNamespace:="http://tempuri.org/FabricareManager/ArticleCode", ResponseNamespace:="http://tempuri.org/FabricareManager/ArticleCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' The empty argument array matches an operation with no parameters. Invoke returns the
            ' response values, and element 0 holds the return value.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns at once. The caller passes the returned IAsyncResult to EndHelloWorld to get
            ' the result or the failure.
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits for the call to finish and rethrows any failure from it.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' userState is handed back in the Completed event and is also the key CancelAsync
            ' takes, so concurrent calls need distinct states to be told apart.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the backing field the language creates for the event.
            ' When nobody has subscribed, the args are never built.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' arg is the InvokeCompletedEventArgs that the base class passes to the completion
                ' callback. It carries the results, the error, the cancel flag and the user state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FabricareManager/ArticleCode/LookupArticleCode", RequestNamespace:="http://tempuri.org/FabricareManager/ArticleCode", ResponseNamespace:="http://tempuri.org/FabricareManager/ArticleCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LookupArticleCode(ByVal WebServicePassword As String, ByVal ArticleCode As String) As System.Data.DataSet
            ' The arguments go in the service's parameter order, password then article code, and
            ' the order must match the SOAP message.
            Dim results() As Object = Me.Invoke("LookupArticleCode", New Object() {WebServicePassword, ArticleCode})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginLookupArticleCode(ByVal WebServicePassword As String, ByVal ArticleCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same argument order as the blocking call. Finish it with EndLookupArticleCode.
            Return Me.BeginInvoke("LookupArticleCode", New Object() {WebServicePassword, ArticleCode}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLookupArticleCode(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The DataSet is rebuilt from the response, and element 0 holds it.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LookupArticleCodeAsync(ByVal WebServicePassword As String, ByVal ArticleCode As String)
            Me.LookupArticleCodeAsync(WebServicePassword, ArticleCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LookupArticleCodeAsync(ByVal WebServicePassword As String, ByVal ArticleCode As String, ByVal userState As Object)
            If (Me.LookupArticleCodeOperationCompleted Is Nothing) Then
                Me.LookupArticleCodeOperationCompleted = AddressOf Me.OnLookupArticleCodeOperationCompleted
            End If
            ' Starts the call and returns. The result arrives through LookupArticleCodeCompleted
            ' on the callback set up just above.
            Me.InvokeAsync("LookupArticleCode", New Object() {WebServicePassword, ArticleCode}, Me.LookupArticleCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnLookupArticleCodeOperationCompleted(ByVal arg As Object)
            ' Nothing is raised, and no args are built, when no handler is attached.
            If (Not (Me.LookupArticleCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LookupArticleCodeCompleted(Me, New LookupArticleCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FabricareManager/ArticleCode/ValidateKeywordConfiguration", RequestNamespace:="http://tempuri.org/FabricareManager/ArticleCode", ResponseNamespace:="http://tempuri.org/FabricareManager/ArticleCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateKeywordConfiguration(ByVal WebServicePassword As String) As String
            ' The password is the only argument, and the service's string reply comes back in
            ' element 0.
            Dim results() As Object = Me.Invoke("ValidateKeywordConfiguration", New Object() {WebServicePassword})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginValidateKeywordConfiguration(ByVal WebServicePassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Pair this with EndValidateKeywordConfiguration, which waits and rethrows failures.
            Return Me.BeginInvoke("ValidateKeywordConfiguration", New Object() {WebServicePassword}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndValidateKeywordConfiguration(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateKeywordConfigurationAsync(ByVal WebServicePassword As String)
            Me.ValidateKeywordConfigurationAsync(WebServicePassword, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateKeywordConfigurationAsync(ByVal WebServicePassword As String, ByVal userState As Object)
            ' The same lazy one-time creation of the completion delegate as the other Async
            ' overloads.
            If (Me.ValidateKeywordConfigurationOperationCompleted Is Nothing) Then
                Me.ValidateKeywordConfigurationOperationCompleted = AddressOf Me.OnValidateKeywordConfigurationOperationCompleted
            End If
            Me.InvokeAsync("ValidateKeywordConfiguration", New Object() {WebServicePassword}, Me.ValidateKeywordConfigurationOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateKeywordConfigurationOperationCompleted(ByVal arg As Object)
            ' Raises ValidateKeywordConfigurationCompleted only when a handler is attached.
            If (Not (Me.ValidateKeywordConfigurationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateKeywordConfigurationCompleted(Me, New ValidateKeywordConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending Async call that was started with this same userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Returns False early for Nothing or the empty string. Any other text goes to New Uri,
            ' which throws UriFormatException for relative or malformed strings, and that
            ' exception leaves the constructor or Url setter.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response values from the finished call. Element 0 holds the return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the proxy's completion callback, can
        ''' create these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws before results is read: the stored error wrapped in
                ' TargetInvocationException, or InvalidOperationException if the call was
                ' cancelled. Handlers should check Error and Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LookupArticleCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response values for the lookup. Element 0 holds the DataSet.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Rethrows a failed or cancelled lookup here rather than returning Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ValidateKeywordConfigurationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response values for the validation call. Element 0 holds the string reply.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Like the other Result properties, this throws for an errored or cancelled call
                ' before casting element 0.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
