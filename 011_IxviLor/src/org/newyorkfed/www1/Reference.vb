Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace org.newyorkfed.www1
    
    ''' <summary>
    ''' A SOAP client for the rate service. Every operation can be called four ways: synchronously
    ''' through Invoke, as a Begin/End pair through BeginInvoke and EndInvoke, or through the Async
    ''' overloads. The Async overloads send completion through a cached SendOrPostCallback to a
    ''' typed Completed event. The constructor reads the endpoint from settings, and the credential
    ''' flag lets the Url setter undo default credentials that were switched on automatically for a
    ''' local endpoint. Calls use RPC-style SOAP in the binding namespace, and each returns one
    ''' string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FXWS.cfcSoapBinding", [Namespace]:="http://v1_0.WebService.fxrates.markets")>  _
    Public Class FXWSService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for getAllLatestNoonRatesAsync. It stays Nothing until the first
        ''' Async call, then that one delegate is reused for every later call of this operation.
        ''' </summary>
        Private getAllLatestNoonRatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getNoonRatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getAllNoonRatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getLatestNoonRateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor itself switched on default credentials for a local
        ''' endpoint. Any assignment through UseDefaultCredentials, or a non-local endpoint at
        ''' construction, makes it True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor has to run before Url is assigned, because the shadowing Url
            ' setter reads MyBase.Url and the credential flag.
            MyBase.New
            ' This goes through the shadowing Url property, so the setter's local-to-remote check
            ' runs on this first assignment as well.
            Me.Url = Global.My.MySettings.Default.IxviLor_Source_org_newyorkfed_www1_FXWSService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the line above, because the UseDefaultCredentials setter has just
                ' set the flag to True. Resetting it to False marks the credentials as automatic,
                ' so a later Url change can remove them.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Non-local endpoints count as explicit, so later Url changes never alter the
                ' credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly so the flag stays False. A later move back to a local
                    ' URL does not switch credentials on again.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new value is stored only after the check, because the check needs the old
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, even of the current value, marks the choice as
        ''' explicit so the Url setter leaves it alone.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written before the flag is set. The constructor relies on this
                ' order when it resets the flag just after.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event getAllLatestNoonRatesCompleted As getAllLatestNoonRatesCompletedEventHandler
        
        '''<remarks/>
        Public Event getNoonRatesCompleted As getNoonRatesCompletedEventHandler
        
        '''<remarks/>
        Public Event getAllNoonRatesCompleted As getAllNoonRatesCompletedEventHandler
        
        '''<remarks/>
        Public Event getLatestNoonRateCompleted As getLatestNoonRateCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://v1_0.WebService.fxrates.markets", ResponseNamespace:="http://v1_0.WebService.fxrates.markets")>  _
        Public Function getAllLatestNoonRates() As <System.Xml.Serialization.SoapElementAttribute("getAllLatestNoonRatesReturn")> String
            ' New Object(-1) {} has upper bound -1, so it is an empty argument array for this
            ' parameterless operation. Invoke blocks until the reply arrives, and element 0 of its
            ' result array holds the return value. A SOAP fault surfaces as an exception from
            ' Invoke.
            Dim results() As Object = Me.Invoke("getAllLatestNoonRates", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BegingetAllLatestNoonRates(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the request and returns at once. The IAsyncResult must later go to
            ' EndgetAllLatestNoonRates to get the string or see the failure.
            Return Me.BeginInvoke("getAllLatestNoonRates", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndgetAllLatestNoonRates(ByVal asyncResult As System.IAsyncResult) As String
            ' Blocks if the request has not finished yet, and rethrows any error raised while the
            ' call ran.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getAllLatestNoonRatesAsync()
            ' Passes Nothing as userState, so the completed event carries no caller state.
            Me.getAllLatestNoonRatesAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getAllLatestNoonRatesAsync(ByVal userState As Object)
            ' Lazy creation means the delegate is allocated once per client instance, not once per
            ' call.
            If (Me.getAllLatestNoonRatesOperationCompleted Is Nothing) Then
                Me.getAllLatestNoonRatesOperationCompleted = AddressOf Me.OngetAllLatestNoonRatesOperationCompleted
            End If
            ' Returns immediately. The callback is posted on the synchronization context captured
            ' at this call, so the event fires there, on the UI thread in a forms app.
            Me.InvokeAsync("getAllLatestNoonRates", New Object(-1) {}, Me.getAllLatestNoonRatesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the async call ends, after success, fault or cancellation alike.
        ''' </summary>
        Private Sub OngetAllLatestNoonRatesOperationCompleted(ByVal arg As Object)
            ' getAllLatestNoonRatesCompletedEvent is the backing field Visual Basic creates for
            ' the event. With no handler attached, the result and any error are dropped without
            ' notice.
            If (Not (Me.getAllLatestNoonRatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw result array is passed on as it is, and the event args read element 0
                ' only when Result is accessed.
                RaiseEvent getAllLatestNoonRatesCompleted(Me, New getAllLatestNoonRatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://v1_0.WebService.fxrates.markets", ResponseNamespace:="http://v1_0.WebService.fxrates.markets")>  _
        Public Function getNoonRates(ByVal currency_code As String, ByVal date1 As Date, ByVal date2 As Date) As <System.Xml.Serialization.SoapElementAttribute("getNoonRatesReturn")> String
            ' The array order must match the method's parameters, currency code then both dates,
            ' because Invoke maps the values by position onto this method's signature to build the
            ' request.
            Dim results() As Object = Me.Invoke("getNoonRates", New Object() {currency_code, date1, date2})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BegingetNoonRates(ByVal currency_code As String, ByVal date1 As Date, ByVal date2 As Date, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same argument array as the synchronous form. Finish with EndgetNoonRates.
            Return Me.BeginInvoke("getNoonRates", New Object() {currency_code, date1, date2}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndgetNoonRates(ByVal asyncResult As System.IAsyncResult) As String
            ' Blocks until the request finishes and rethrows any failure.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getNoonRatesAsync(ByVal currency_code As String, ByVal date1 As Date, ByVal date2 As Date)
            ' Completion carries Nothing as its userState.
            Me.getNoonRatesAsync(currency_code, date1, date2, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getNoonRatesAsync(ByVal currency_code As String, ByVal date1 As Date, ByVal date2 As Date, ByVal userState As Object)
            ' The callback is built once and shared by every pending getNoonRates call on this
            ' instance.
            If (Me.getNoonRatesOperationCompleted Is Nothing) Then
                Me.getNoonRatesOperationCompleted = AddressOf Me.OngetNoonRatesOperationCompleted
            End If
            ' Each call builds a new argument array, so pending calls do not share their
            ' arguments.
            Me.InvokeAsync("getNoonRates", New Object() {currency_code, date1, date2}, Me.getNoonRatesOperationCompleted, userState)
        End Sub
        
        Private Sub OngetNoonRatesOperationCompleted(ByVal arg As Object)
            ' Without subscribers the outcome is discarded, errors included.
            If (Not (Me.getNoonRatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getNoonRatesCompleted(Me, New getNoonRatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://v1_0.WebService.fxrates.markets", ResponseNamespace:="http://v1_0.WebService.fxrates.markets")>  _
        Public Function getAllNoonRates(ByVal date1 As Date) As <System.Xml.Serialization.SoapElementAttribute("getAllNoonRatesReturn")> String
            ' A single date argument. The service returns every rate for that date as one string.
            Dim results() As Object = Me.Invoke("getAllNoonRates", New Object() {date1})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BegingetAllNoonRates(ByVal date1 As Date, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Pair with EndgetAllNoonRates on the returned IAsyncResult.
            Return Me.BeginInvoke("getAllNoonRates", New Object() {date1}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndgetAllNoonRates(ByVal asyncResult As System.IAsyncResult) As String
            ' Rethrows the failure of the async request, if there was one.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getAllNoonRatesAsync(ByVal date1 As Date)
            ' Passes Nothing as userState.
            Me.getAllNoonRatesAsync(date1, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getAllNoonRatesAsync(ByVal date1 As Date, ByVal userState As Object)
            If (Me.getAllNoonRatesOperationCompleted Is Nothing) Then
                ' Created on the first Async call and reused after that.
                Me.getAllNoonRatesOperationCompleted = AddressOf Me.OngetAllNoonRatesOperationCompleted
            End If
            ' The event fires later on the calling context, so the results cannot be read here.
            Me.InvokeAsync("getAllNoonRates", New Object() {date1}, Me.getAllNoonRatesOperationCompleted, userState)
        End Sub
        
        Private Sub OngetAllNoonRatesOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler is attached.
            If (Not (Me.getAllNoonRatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getAllNoonRatesCompleted(Me, New getAllNoonRatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://v1_0.WebService.fxrates.markets", ResponseNamespace:="http://v1_0.WebService.fxrates.markets")>  _
        Public Function getLatestNoonRate(ByVal currency_code As String) As <System.Xml.Serialization.SoapElementAttribute("getLatestNoonRateReturn")> String
            ' The currency code goes to the service exactly as given. This method applies no check
            ' on case or length.
            Dim results() As Object = Me.Invoke("getLatestNoonRate", New Object() {currency_code})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BegingetLatestNoonRate(ByVal currency_code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Finish with EndgetLatestNoonRate.
            Return Me.BeginInvoke("getLatestNoonRate", New Object() {currency_code}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndgetLatestNoonRate(ByVal asyncResult As System.IAsyncResult) As String
            ' Blocks until done and rethrows any error from the request.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getLatestNoonRateAsync(ByVal currency_code As String)
            ' Passes Nothing as userState.
            Me.getLatestNoonRateAsync(currency_code, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getLatestNoonRateAsync(ByVal currency_code As String, ByVal userState As Object)
            If (Me.getLatestNoonRateOperationCompleted Is Nothing) Then
                ' Built once per instance, like the other completion callbacks.
                Me.getLatestNoonRateOperationCompleted = AddressOf Me.OngetLatestNoonRateOperationCompleted
            End If
            ' Returns at once, and the result arrives through getLatestNoonRateCompleted.
            Me.InvokeAsync("getLatestNoonRate", New Object() {currency_code}, Me.getLatestNoonRateOperationCompleted, userState)
        End Sub
        
        Private Sub OngetLatestNoonRateOperationCompleted(ByVal arg As Object)
            ' With no subscriber the outcome is lost.
            If (Not (Me.getLatestNoonRateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getLatestNoonRateCompleted(Me, New getLatestNoonRateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending Async call that was started with this same userState. Its event
            ' then reports Cancelled, and reading Result throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Shared by the constructor and the Url setter to decide whether default credentials
        ''' apply.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Null or empty returns False before the Uri constructor runs. A string that is not an
            ' absolute URI makes New Uri throw, and the exception reaches the caller of Url.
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
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getAllLatestNoonRatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The result array exactly as the async call produced it. Its element 0 is the service's
        ''' returned string.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only this assembly creates these args, from InvokeCompletedEventArgs in the
        ''' completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws before indexing when the call failed or was cancelled. An error arrives
                ' wrapped in a TargetInvocationException, and a cancellation raises
                ' InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' Reached only after a successful call. It returns the string from
                ' getAllLatestNoonRates.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getNoonRatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the returned array from getNoonRates. It is read only through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Created only by OngetNoonRatesOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' A failed or cancelled call throws here instead of returning a value.
                Me.RaiseExceptionIfNecessary
                ' The rates for the requested currency and date range.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getAllNoonRatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the returned array from getAllNoonRates.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Created only by OngetAllNoonRatesOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Surfaces the stored error or cancellation before any access to the array.
                Me.RaiseExceptionIfNecessary
                ' The string of every rate for the requested date.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getLatestNoonRateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the returned array from getLatestNoonRate.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Created only by OngetLatestNoonRateOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws for a failed or cancelled call, so the index below runs only after
                ' success.
                Me.RaiseExceptionIfNecessary
                ' The latest rate string for the requested currency.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub getAllLatestNoonRatesCompletedEventHandler(ByVal sender As Object, ByVal e As getAllLatestNoonRatesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub getAllNoonRatesCompletedEventHandler(ByVal sender As Object, ByVal e As getAllNoonRatesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub getLatestNoonRateCompletedEventHandler(ByVal sender As Object, ByVal e As getLatestNoonRateCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub getNoonRatesCompletedEventHandler(ByVal sender As Object, ByVal e As getNoonRatesCompletedEventArgs)
End Namespace

Namespace localhost
    
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub UpdateCompanyInfoCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateCompanyInfoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub CheckForAlertsCompletedEventHandler(ByVal sender As Object, ByVal e As CheckForAlertsCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub GetLicensesCompletedEventHandler(ByVal sender As Object, ByVal e As GetLicensesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub ActivateSBMCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateSBMCompletedEventArgs)
End Namespace
