' Calls a remote SOAP service that pings, fetches a sync schedule, records the last sync time,
' checks a customer and processes a binary data packet, each offered as a blocking call, a
' Begin/End pair, and an Async call with a Completed event. Every call gives the
' SoapHttpClientProtocol base the operation name and an ordered argument array, and takes element
' 0 of the returned object array as the result. Async completions pass from the base through a
' cached callback to a private handler that wraps them in the event-args classes below. The
' settings-driven Url and UseDefaultCredentials overrides share one flag governing automatic
' localhost credentials.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace PieceCounterWebService
    
    ''' <summary>
    ''' Binds requests to the PieceCounterSoap binding; each method's SOAP action and element
    ''' namespaces sit under this same namespace and must match what the service expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PieceCounterSoap", [Namespace]:="http://tempuri.org/PcCntrWebSrv/PieceCounter")>  _
    Public Class PieceCounter
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each OperationCompleted field holds the callback for one operation, created when that
        ''' operation's Async method first runs and reused on every later call.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSyncScheduleOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateLastSyncDateTimeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateCustomerOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ProcessRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set to False only when the constructor itself enabled default credentials for a local
        ''' endpoint; any explicit assignment of UseDefaultCredentials sets it to True for good.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigned through the shadowed setter, which compares against the base URL held
            ' before this line.
            Me.Url = My.MySettings.Default.PcCntrConduitConfiguration_PieceCounterWebService_PieceCounter
            ' Example: host localhost on port 1024 or above makes the client send default
            ' credentials; a remote host or localhost on port 80 leaves them at the base default.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Undoes the True written by the property setter one line above, marking this
                ' choice as automatic so the Url setter may later reverse it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' With a non-local endpoint the credential setting is frozen against automatic
                ' changes from the Url setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Every assignment passes through this shadow, which can switch off credentials that were
        ''' only enabled because the old endpoint was local.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Fires only when leaving a local endpoint for a non-local one while the
                ' credential choice is still automatic. Example: localhost:8080 to a remote server
                ' clears default credentials; localhost:8080 to localhost:8081 leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Bypasses the shadowed property so the flag is not marked explicit by this
                    ' automatic change.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Written last, since the check above reads the outgoing value from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any caller assignment here marks the choice explicit, and the Url setter will no longer
        ''' change it.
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
        Public Event GetSyncScheduleCompleted As GetSyncScheduleCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateLastSyncDateTimeCompleted As UpdateLastSyncDateTimeCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateCustomerCompleted As ValidateCustomerCompletedEventHandler
        
        '''<remarks/>
        Public Event ProcessRequestCompleted As ProcessRequestCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PcCntrWebSrv/PieceCounter/HelloWorld", RequestNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", ResponseNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Sends the HelloWorld request with no arguments and blocks; element 0 of the response
            ' is the returned string.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Non-blocking form of HelloWorld; the IAsyncResult must be given to EndHelloWorld to
            ' obtain the string.
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            ' Waits for completion if needed and rethrows any fault raised during the call.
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
                ' Lazily creates the callback so repeated async calls share one delegate.
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' The base reports completion through the cached callback; userState identifies the
            ' call to the handler and to CancelAsync.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' Builds and raises the event only when a handler is attached; otherwise the completed
            ' call's outcome is discarded.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PcCntrWebSrv/PieceCounter/GetSyncSchedule", RequestNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", ResponseNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSyncSchedule(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String) As System.Data.DataSet
            ' ConduitUserName, ConduitPassword and CustomerCode go in this order as wrapped
            ' elements; element 0 of the response is deserialized into the schedule DataSet.
            Dim results() As Object = Me.Invoke("GetSyncSchedule", New Object() {ConduitUserName, ConduitPassword, CustomerCode})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetSyncSchedule(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Non-blocking form of GetSyncSchedule; pair it with EndGetSyncSchedule on the
            ' returned IAsyncResult.
            Return Me.BeginInvoke("GetSyncSchedule", New Object() {ConduitUserName, ConduitPassword, CustomerCode}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetSyncSchedule(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSyncScheduleAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String)
            Me.GetSyncScheduleAsync(ConduitUserName, ConduitPassword, CustomerCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSyncScheduleAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal userState As Object)
            If (Me.GetSyncScheduleOperationCompleted Is Nothing) Then
                Me.GetSyncScheduleOperationCompleted = AddressOf Me.OnGetSyncScheduleOperationCompleted
            End If
            ' Completion is routed to OnGetSyncScheduleOperationCompleted, which raises
            ' GetSyncScheduleCompleted with the DataSet in its Result.
            Me.InvokeAsync("GetSyncSchedule", New Object() {ConduitUserName, ConduitPassword, CustomerCode}, Me.GetSyncScheduleOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSyncScheduleOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSyncScheduleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSyncScheduleCompleted(Me, New GetSyncScheduleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PcCntrWebSrv/PieceCounter/UpdateLastSyncDateTime", RequestNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", ResponseNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateLastSyncDateTime(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal LastSyncDateTime As Date)
            ' No return value is read from Invoke, but a SOAP fault or transport failure still
            ' surfaces as an exception; LastSyncDateTime is serialized as an XML dateTime element.
            Me.Invoke("UpdateLastSyncDateTime", New Object() {ConduitUserName, ConduitPassword, CustomerCode, LastSyncDateTime})
        End Sub
        
        '''<remarks/>
        Public Function BeginUpdateLastSyncDateTime(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal LastSyncDateTime As Date, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UpdateLastSyncDateTime", New Object() {ConduitUserName, ConduitPassword, CustomerCode, LastSyncDateTime}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndUpdateLastSyncDateTime(ByVal asyncResult As System.IAsyncResult)
            ' EndInvoke is still required to complete the call and to rethrow any error, even
            ' though nothing is returned.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateLastSyncDateTimeAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal LastSyncDateTime As Date)
            Me.UpdateLastSyncDateTimeAsync(ConduitUserName, ConduitPassword, CustomerCode, LastSyncDateTime, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateLastSyncDateTimeAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal LastSyncDateTime As Date, ByVal userState As Object)
            If (Me.UpdateLastSyncDateTimeOperationCompleted Is Nothing) Then
                Me.UpdateLastSyncDateTimeOperationCompleted = AddressOf Me.OnUpdateLastSyncDateTimeOperationCompleted
            End If
            ' The Date travels in the argument array like the strings; completion is reported
            ' through UpdateLastSyncDateTimeCompleted.
            Me.InvokeAsync("UpdateLastSyncDateTime", New Object() {ConduitUserName, ConduitPassword, CustomerCode, LastSyncDateTime}, Me.UpdateLastSyncDateTimeOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateLastSyncDateTimeOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateLastSyncDateTimeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no result to unpack, plain AsyncCompletedEventArgs carries only Error,
                ' Cancelled and UserState, and the Results array is not passed on.
                RaiseEvent UpdateLastSyncDateTimeCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PcCntrWebSrv/PieceCounter/ValidateCustomer", RequestNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", ResponseNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateCustomer(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String) As Boolean
            ' Sends the three identifying strings and blocks; element 0 is the service's Boolean
            ' answer.
            Dim results() As Object = Me.Invoke("ValidateCustomer", New Object() {ConduitUserName, ConduitPassword, CustomerCode})
            ' Under Option Strict Off a Nothing value here converts to False instead of raising an
            ' error.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginValidateCustomer(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ValidateCustomer", New Object() {ConduitUserName, ConduitPassword, CustomerCode}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndValidateCustomer(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateCustomerAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String)
            Me.ValidateCustomerAsync(ConduitUserName, ConduitPassword, CustomerCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateCustomerAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal userState As Object)
            If (Me.ValidateCustomerOperationCompleted Is Nothing) Then
                Me.ValidateCustomerOperationCompleted = AddressOf Me.OnValidateCustomerOperationCompleted
            End If
            ' Completion raises ValidateCustomerCompleted, whose Result unboxes the Boolean.
            Me.InvokeAsync("ValidateCustomer", New Object() {ConduitUserName, ConduitPassword, CustomerCode}, Me.ValidateCustomerOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateCustomerOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateCustomerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateCustomerCompleted(Me, New ValidateCustomerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PcCntrWebSrv/PieceCounter/ProcessRequest", RequestNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", ResponseNamespace:="http://tempuri.org/PcCntrWebSrv/PieceCounter", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProcessRequest(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal DataPacket() As Byte) As System.Data.DataSet
            ' The XmlElement attribute on DataPacket makes the byte array travel as a base64Binary
            ' element; element 0 of the response becomes the returned DataSet.
            Dim results() As Object = Me.Invoke("ProcessRequest", New Object() {ConduitUserName, ConduitPassword, CustomerCode, DataPacket})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginProcessRequest(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal DataPacket() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Non-blocking form of ProcessRequest with the same four arguments in the same order;
            ' pair it with EndProcessRequest.
            Return Me.BeginInvoke("ProcessRequest", New Object() {ConduitUserName, ConduitPassword, CustomerCode, DataPacket}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndProcessRequest(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ProcessRequestAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal DataPacket() As Byte)
            Me.ProcessRequestAsync(ConduitUserName, ConduitPassword, CustomerCode, DataPacket, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProcessRequestAsync(ByVal ConduitUserName As String, ByVal ConduitPassword As String, ByVal CustomerCode As String, ByVal DataPacket() As Byte, ByVal userState As Object)
            If (Me.ProcessRequestOperationCompleted Is Nothing) Then
                Me.ProcessRequestOperationCompleted = AddressOf Me.OnProcessRequestOperationCompleted
            End If
            ' Completion raises ProcessRequestCompleted, whose Result gives the returned DataSet.
            Me.InvokeAsync("ProcessRequest", New Object() {ConduitUserName, ConduitPassword, CustomerCode, DataPacket}, Me.ProcessRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnProcessRequestOperationCompleted(ByVal arg As Object)
            ' Same subscriber check as the other completion handlers: no handler, no event-args
            ' object.
            If (Not (Me.ProcessRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProcessRequestCompleted(Me, New ProcessRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call that was started with this same userState object; its
            ' Completed event then reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Local means host localhost, compared ignoring case, on port 1024 or higher; this drives
        ''' the automatic default-credentials switch.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the String.Empty instance itself, counts as not local and skips Uri
            ' parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes New Uri throw UriFormatException, which escapes to
            ' the constructor or Url setter.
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
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response parts handed over by the completion handler; only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the private completion handlers, creates
        ''' these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws InvalidOperationException if the call was cancelled, or
                ' TargetInvocationException wrapping Error if it failed, so a value is returned
                ' only for a call that succeeded.
                Me.RaiseExceptionIfNecessary
                ' Element 0 holds the string the service returned.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSyncScheduleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Same guard as the other Result properties: a failed or cancelled call throws
                ' instead of returning a DataSet.
                Me.RaiseExceptionIfNecessary
                ' The DataSet is handed over as deserialized, with no copy made here.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ValidateCustomerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A failed or cancelled ValidateCustomer call throws here rather than returning
                ' False.
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, a Nothing element would convert to False instead of
                ' throwing.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProcessRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Guards Result so a failed or cancelled ProcessRequest surfaces as an exception.
                Me.RaiseExceptionIfNecessary
                ' Element 0 holds the DataSet the service returned for the submitted packet.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub GetSyncScheduleCompletedEventHandler(ByVal sender As Object, ByVal e As GetSyncScheduleCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub ProcessRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ProcessRequestCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub UpdateLastSyncDateTimeCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub ValidateCustomerCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateCustomerCompletedEventArgs)
End Namespace
