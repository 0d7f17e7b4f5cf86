' Calls a remote SOAP keyword service over HTTP: a parameterless HelloWorld, a keyword lookup that
' returns a DataSet, and a keyword-configuration check that returns a Boolean, each usable as a
' blocking call, a Begin/End pair, or an Async call followed by a Completed event. Every call
' gives the SoapHttpClientProtocol base the operation name and an ordered argument array, and
' takes element 0 of the returned object array as its result. The constructor reads the endpoint
' from application settings, and the shadowed Url and UseDefaultCredentials properties share one
' flag that decides when default credentials change automatically.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace KeywordWebService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="KeywordSoap", [Namespace]:="http://tempuri.org/PcCntrWebSrv/Keyword")>  _
    Partial Public Class Keyword
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each OperationCompleted field caches the callback for one operation; it stays Nothing
        ''' until that operation's Async method first runs and is then reused for every later call.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LookupArticleCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateKeywordConfigurationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on automatically for a localhost
        ''' endpoint; once the caller sets UseDefaultCredentials, or the constructor finds a
        ''' non-local endpoint, it is True and later Url changes leave the credential setting alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter, so its credential check runs against whatever
            ' URL the base class held before this assignment.
            Me.Url = My.MySettings.Default.PcCntrConduitConfiguration_KeywordWebService_Keyword
            ' Example: host localhost on port 8080 counts as local (8080 >= 1024), so default
            ' credentials are switched on; host localhost with no port uses 80 for http and does
            ' not.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The property setter just set the flag to True; resetting it records that the
                ' choice was automatic, so a later move to a non-local Url can undo it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint leaves UseDefaultCredentials at the base default and blocks
                ' the Url setter from changing it later.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so every assignment first checks whether an automatic
        ''' default-credentials setting must be withdrawn.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three must hold: the current URL is local, the credential choice was
                ' automatic, and the new URL is not local. Example: moving from localhost:8080 to
                ' a remote host turns default credentials off; moving from localhost:8080 to
                ' localhost:9090 keeps them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly so the explicit flag stays False; going through the
                    ' shadowed property would mark this as the caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored only after the check, because the check needs the old value still in
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that the caller has chosen, which stops the Url
        ''' setter from overriding that choice afterwards.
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
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event LookupArticleCodeCompleted As LookupArticleCodeCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateKeywordConfigurationCompleted As ValidateKeywordConfigurationCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PcCntrWebSrv/Keyword/HelloWorld", RequestNamespace:="http://tempuri.org/PcCntrWebSrv/Keyword", ResponseNamespace:="http://tempuri.org/PcCntrWebSrv/Keyword", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As <System.Xml.Serialization.XmlElementAttribute("HelloWorldResult")> String
            ' Invoke sends the request named by the method's SOAP attribute with a zero-length
            ' argument array and blocks until the response arrives; element 0 is the
            ' HelloWorldResult string.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same request without blocking; the returned IAsyncResult must later be
            ' handed to EndHelloWorld.
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            ' Blocks if the call is still running and rethrows any SOAP or transport error raised
            ' during it.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the callback delegate on the first async call only; later calls reuse the
            ' cached one.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' The base runs the request in the background and calls the cached callback with an
            ' InvokeCompletedEventArgs when it ends; userState travels with it so handlers and
            ' CancelAsync can tell this call apart.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' Reads the event's backing field so the event-args object is built only when at least
            ' one handler is attached; with none, the outcome is dropped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are handed on as the base reported them, with the
                ' raw Results array passed along for the typed args to unpack.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PcCntrWebSrv/Keyword/LookupArticleCode", RequestNamespace:="http://tempuri.org/PcCntrWebSrv/Keyword", ResponseNamespace:="http://tempuri.org/PcCntrWebSrv/Keyword", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LookupArticleCode(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal Keyword As String) As System.Data.DataSet
            ' The four values must stay in this order, matching the service's wrapped parameters;
            ' element 0 of the response is deserialized into a DataSet.
            Dim results() As Object = Me.Invoke("LookupArticleCode", New Object() {ConduitUserName, ConduitPassword, CustomerCode, Keyword})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginLookupArticleCode(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal Keyword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same request and argument order as LookupArticleCode, started without blocking; pair
            ' it with EndLookupArticleCode.
            Return Me.BeginInvoke("LookupArticleCode", New Object() {ConduitUserName, ConduitPassword, CustomerCode, Keyword}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLookupArticleCode(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LookupArticleCodeAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal Keyword As String)
            Me.LookupArticleCodeAsync(ConduitUserName, ConduitPassword, CustomerCode, Keyword, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LookupArticleCodeAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal Keyword As String, ByVal userState As Object)
            If (Me.LookupArticleCodeOperationCompleted Is Nothing) Then
                Me.LookupArticleCodeOperationCompleted = AddressOf Me.OnLookupArticleCodeOperationCompleted
            End If
            ' Completion flows back through OnLookupArticleCodeOperationCompleted, which raises
            ' LookupArticleCodeCompleted.
            Me.InvokeAsync("LookupArticleCode", New Object() {ConduitUserName, ConduitPassword, CustomerCode, Keyword}, Me.LookupArticleCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnLookupArticleCodeOperationCompleted(ByVal arg As Object)
            ' As in the HelloWorld handler, the event is raised only when it has subscribers.
            If (Not (Me.LookupArticleCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LookupArticleCodeCompleted(Me, New LookupArticleCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PcCntrWebSrv/Keyword/ValidateKeywordConfiguration", RequestNamespace:="http://tempuri.org/PcCntrWebSrv/Keyword", ResponseNamespace:="http://tempuri.org/PcCntrWebSrv/Keyword", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateKeywordConfiguration(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal PrimaryKeyword As String, ByVal ArticleCode As String, ByVal SecondaryKeyword As String) As Boolean
            ' The six strings travel as separate wrapped elements in the order given; the
            ' service's Boolean answer is element 0.
            Dim results() As Object = Me.Invoke("ValidateKeywordConfiguration", New Object() {ConduitUserName, ConduitPassword, CustomerCode, PrimaryKeyword, ArticleCode, SecondaryKeyword})
            ' Under Option Strict Off this CType converts the boxed value; a Nothing value would
            ' become False rather than raise an error.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginValidateKeywordConfiguration(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal PrimaryKeyword As String, ByVal ArticleCode As String, ByVal SecondaryKeyword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ValidateKeywordConfiguration", New Object() {ConduitUserName, ConduitPassword, CustomerCode, PrimaryKeyword, ArticleCode, SecondaryKeyword}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndValidateKeywordConfiguration(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateKeywordConfigurationAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal PrimaryKeyword As String, ByVal ArticleCode As String, ByVal SecondaryKeyword As String)
            Me.ValidateKeywordConfigurationAsync(ConduitUserName, ConduitPassword, CustomerCode, PrimaryKeyword, ArticleCode, SecondaryKeyword, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateKeywordConfigurationAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal PrimaryKeyword As String, ByVal ArticleCode As String, ByVal SecondaryKeyword As String, ByVal userState As Object)
            If (Me.ValidateKeywordConfigurationOperationCompleted Is Nothing) Then
                Me.ValidateKeywordConfigurationOperationCompleted = AddressOf Me.OnValidateKeywordConfigurationOperationCompleted
            End If
            ' Completion is reported through ValidateKeywordConfigurationCompleted via the cached
            ' callback.
            Me.InvokeAsync("ValidateKeywordConfiguration", New Object() {ConduitUserName, ConduitPassword, CustomerCode, PrimaryKeyword, ArticleCode, SecondaryKeyword}, Me.ValidateKeywordConfigurationOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateKeywordConfigurationOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateKeywordConfigurationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateKeywordConfigurationCompleted(Me, New ValidateKeywordConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Passes userState to the base, which cancels the pending call started with that same
            ' state object; its Completed event then reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local when its host is localhost in any letter case and its port is 1024
        ''' or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing URL, or the String.Empty instance itself, is treated as not local without
            ' parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed string, so a bad
            ' setting fails here, in the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub LookupArticleCodeCompletedEventHandler(ByVal sender As Object, ByVal e As LookupArticleCodeCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub ValidateKeywordConfigurationCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateKeywordConfigurationCompletedEventArgs)
End Namespace
