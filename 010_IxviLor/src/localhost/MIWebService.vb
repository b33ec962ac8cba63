Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace localhost
    
    ''' <summary>
    ''' Proxy for the data service's SOAP binding. Every operation packs its arguments into an
    ''' object array, in the order the parameters are declared, and passes that array with the
    ''' operation's name to the base Invoke, BeginInvoke or InvokeAsync. The base class finds this
    ''' class's attributed method by that name and builds the message from it. The binding name and
    ''' namespace must match what the service publishes. The two XmlInclude entries let the
    ''' serializer write object arrays and the shared SQL parameter type when they travel inside
    ''' untyped arguments such as keyVals or commandParams.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MIWebServiceSoap", [Namespace]:="http://tempuri.org/miwebservice64/MIWebService"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Object())),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(IxviLor.SharedGlobals.MISqlParameter))>  _
    Public Class MIWebService
        Inherits Microsoft.Web.Services3.WebServicesClientProtocol
        
        ''' <summary>
        ''' Cached completion delegate for HelloWorldAsync. It stays Nothing until the first
        ''' asynchronous call, and after that the one delegate serves every HelloWorld call made
        ''' through this instance.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetUserListAsync, built on first use and pointing at
        ''' OnGetUserListOperationCompleted, so an instance that never calls asynchronously
        ''' allocates none.
        ''' </summary>
        Private GetUserListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetUserCountAsync. Overlapping calls share it and are told apart
        ''' only by the user state each one carries.
        ''' </summary>
        Private GetUserCountOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for LockDBAsync, assigned by the three-argument overload the first
        ''' time it runs.
        ''' </summary>
        Private LockDBOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Carries finished UnlockAllAsync calls to OnUnlockAllOperationCompleted. It stays Nothing
        ''' if only the blocking or Begin/End forms are used.
        ''' </summary>
        Private UnlockAllOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily built completion target for UnlockUserAsync, kept apart from LockDB's so the two
        ''' completed events never cross.
        ''' </summary>
        Private UnlockUserOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetPercentsDoneAsync. Repeated calls for the same ProcName reuse
        ''' it rather than allocating a delegate per call.
        ''' </summary>
        Private GetPercentsDoneOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetProcessInfoAsync, created on that method's first call.
        ''' </summary>
        Private GetProcessInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetInfoAndPercentsAsync. Its handler wraps the string-array
        ''' result.
        ''' </summary>
        Private GetInfoAndPercentsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for DeleteProcessAsync. Its handler raises an event with no result
        ''' because the operation returns nothing.
        ''' </summary>
        Private DeleteProcessOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for CancelProcessAsync, which sends a request to the service. This
        ''' is unrelated to the client-side CancelAsync at the end of the class.
        ''' </summary>
        Private CancelProcessOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetKeyNamesAsync, bound on first use.
        ''' </summary>
        Private GetKeyNamesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for LogOutAsync, bound on first use.
        ''' </summary>
        Private LogOutOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for ClearUserDatabaseConnectionsAsync.
        ''' </summary>
        Private ClearUserDatabaseConnectionsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for ClearDatabaseConnectionAsync.
        ''' </summary>
        Private ClearDatabaseConnectionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetPermissionsAsync.
        ''' </summary>
        Private GetPermissionsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetFirstAsync. Each paging operation keeps its own field, so
        ''' their completed events stay separate.
        ''' </summary>
        Private GetFirstOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetFirstWithFilterAsync, separate from plain GetFirst's.
        ''' </summary>
        Private GetFirstWithFilterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetLastAsync.
        ''' </summary>
        Private GetLastOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetLastWithFilterAsync.
        ''' </summary>
        Private GetLastWithFilterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetPreviousAsync.
        ''' </summary>
        Private GetPreviousOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetPreviousWithFilterAsync.
        ''' </summary>
        Private GetPreviousWithFilterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetNextAsync.
        ''' </summary>
        Private GetNextOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetNextWithFilterAsync.
        ''' </summary>
        Private GetNextWithFilterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for RefreshTableAsync.
        ''' </summary>
        Private RefreshTableOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for ReadOneAsync.
        ''' </summary>
        Private ReadOneOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for CheckRecordExistsAsync.
        ''' </summary>
        Private CheckRecordExistsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetCustomRecordSetAsync.
        ''' </summary>
        Private GetCustomRecordSetOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetCountSearchAsync.
        ''' </summary>
        Private GetCountSearchOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetRecSearchAsync.
        ''' </summary>
        Private GetRecSearchOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetRecSearchFullQueryAsync.
        ''' </summary>
        Private GetRecSearchFullQueryOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for ReadDataAsync. Both ReadDataAsync overloads end up using it.
        ''' </summary>
        Private ReadDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for FlushDTAsync.
        ''' </summary>
        Private FlushDTOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for FlushDTFieldAsync.
        ''' </summary>
        Private FlushDTFieldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for FlushDRAsync.
        ''' </summary>
        Private FlushDROperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for UpdateDataAsync.
        ''' </summary>
        Private UpdateDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for UpdateDataImportAsync, kept apart from UpdateData's so the two
        ''' events do not mix.
        ''' </summary>
        Private UpdateDataImportOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetRowsCountAsync.
        ''' </summary>
        Private GetRowsCountOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetIndexesAsync.
        ''' </summary>
        Private GetIndexesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetExplicitListAsync.
        ''' </summary>
        Private GetExplicitListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetHeaderListAsync.
        ''' </summary>
        Private GetHeaderListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetFKListAsync.
        ''' </summary>
        Private GetFKListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for AdminServiceAsync.
        ''' </summary>
        Private AdminServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetLicenseInfoAsync.
        ''' </summary>
        Private GetLicenseInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for DeleteServerAdminNameAsync.
        ''' </summary>
        Private DeleteServerAdminNameOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for clearLogAsync. Its handler passes no result because clearLog
        ''' returns nothing.
        ''' </summary>
        Private clearLogOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for printLogAsync. Like clearLog, printLog has no return value.
        ''' </summary>
        Private printLogOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetPwdAsync, the last operation this proxy exposes.
        ''' </summary>
        Private GetPwdOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Tells the Url setter whether UseDefaultCredentials was chosen by a caller (True) or
        ''' automatically by the constructor for a local server (False). Only in the False case will
        ''' an address change switch default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base protocol constructor runs first, so its address and credential properties
            ' exist before the shadowed versions below read or write them.
            MyBase.New
            ' Assigning through the shadowed Url property, not MyBase.Url, runs the setter's
            ' credential check. Unless the address the base constructor left names localhost on
            ' port 1024 or higher, the setter only stores the new address.
            Me.Url = "http://localhost/miwebservice64/miwebservice.asmx"
            ' Worked case: the default address names localhost with no explicit port, so
            ' System.Uri reports port 80. Since 80 is below 1024, the check returns False and the
            ' Else branch runs. Only a localhost address with an explicit port such as 8080 takes
            ' this branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' For a local development server the current Windows credentials are sent.
                ' Assigning through the shadowed property also sets the explicit flag to True,
                ' which is why the next line resets it.
                Me.UseDefaultCredentials = true
                ' False marks the credential choice as automatic, so the Url setter may undo it
                ' when the address later moves off the local server.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' True means no automatic choice was made, so later Url changes never touch
                ' UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Hides the base Url so that changing the address can also undo the automatic credential
        ''' choice made in the constructor.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads straight from the base, which is the only place the address is stored.
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current address is localhost on port 1024 or
                ' higher, the credentials were chosen automatically, and the new address is not
                ' such a local server. Example: with the flag False, moving from localhost:8080 to
                ' a remote host turns default credentials off, while moving to localhost:9000
                ' keeps them. Both checks build a System.Uri, so a value that is not an absolute
                ' URI throws here before anything is stored.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so useDefaultCredentialsSetExplicitly
                    ' stays False. Going through Me.UseDefaultCredentials would mark the choice as
                    ' explicit and stop later address changes from adjusting it.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The address is stored only after the check, because the check compares the old
                ' address in MyBase.Url with the incoming value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Hides the base property so that every assignment by a caller is recorded as an explicit
        ''' choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The value passes through unchanged; the base property holds the real setting
                ' that the HTTP request uses.
                MyBase.UseDefaultCredentials = value
                ' Once set, even to the value it already had, the Url setter stops overriding the
                ' caller's choice for the rest of this instance's life.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event GetUserListCompleted As GetUserListCompletedEventHandler
        
        '''<remarks/>
        Public Event GetUserCountCompleted As GetUserCountCompletedEventHandler
        
        '''<remarks/>
        Public Event LockDBCompleted As LockDBCompletedEventHandler
        
        '''<remarks/>
        Public Event UnlockAllCompleted As UnlockAllCompletedEventHandler
        
        '''<remarks/>
        Public Event UnlockUserCompleted As UnlockUserCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPercentsDoneCompleted As GetPercentsDoneCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProcessInfoCompleted As GetProcessInfoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetInfoAndPercentsCompleted As GetInfoAndPercentsCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteProcessCompleted As DeleteProcessCompletedEventHandler
        
        '''<remarks/>
        Public Event CancelProcessCompleted As CancelProcessCompletedEventHandler
        
        '''<remarks/>
        Public Event GetKeyNamesCompleted As GetKeyNamesCompletedEventHandler
        
        '''<remarks/>
        Public Event LogOutCompleted As LogOutCompletedEventHandler
        
        '''<remarks/>
        Public Event ClearUserDatabaseConnectionsCompleted As ClearUserDatabaseConnectionsCompletedEventHandler
        
        '''<remarks/>
        Public Event ClearDatabaseConnectionCompleted As ClearDatabaseConnectionCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPermissionsCompleted As GetPermissionsCompletedEventHandler
        
        '''<remarks/>
        Public Event GetFirstCompleted As GetFirstCompletedEventHandler
        
        '''<remarks/>
        Public Event GetFirstWithFilterCompleted As GetFirstWithFilterCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLastCompleted As GetLastCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLastWithFilterCompleted As GetLastWithFilterCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPreviousCompleted As GetPreviousCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPreviousWithFilterCompleted As GetPreviousWithFilterCompletedEventHandler
        
        '''<remarks/>
        Public Event GetNextCompleted As GetNextCompletedEventHandler
        
        '''<remarks/>
        Public Event GetNextWithFilterCompleted As GetNextWithFilterCompletedEventHandler
        
        '''<remarks/>
        Public Event RefreshTableCompleted As RefreshTableCompletedEventHandler
        
        '''<remarks/>
        Public Event ReadOneCompleted As ReadOneCompletedEventHandler
        
        '''<remarks/>
        Public Event CheckRecordExistsCompleted As CheckRecordExistsCompletedEventHandler
        
        '''<remarks/>
        Public Event GetCustomRecordSetCompleted As GetCustomRecordSetCompletedEventHandler
        
        '''<remarks/>
        Public Event GetCountSearchCompleted As GetCountSearchCompletedEventHandler
        
        '''<remarks/>
        Public Event GetRecSearchCompleted As GetRecSearchCompletedEventHandler
        
        '''<remarks/>
        Public Event GetRecSearchFullQueryCompleted As GetRecSearchFullQueryCompletedEventHandler
        
        '''<remarks/>
        Public Event ReadDataCompleted As ReadDataCompletedEventHandler
        
        '''<remarks/>
        Public Event FlushDTCompleted As FlushDTCompletedEventHandler
        
        '''<remarks/>
        Public Event FlushDTFieldCompleted As FlushDTFieldCompletedEventHandler
        
        '''<remarks/>
        Public Event FlushDRCompleted As FlushDRCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateDataCompleted As UpdateDataCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateDataImportCompleted As UpdateDataImportCompletedEventHandler
        
        '''<remarks/>
        Public Event GetRowsCountCompleted As GetRowsCountCompletedEventHandler
        
        '''<remarks/>
        Public Event GetIndexesCompleted As GetIndexesCompletedEventHandler
        
        '''<remarks/>
        Public Event GetExplicitListCompleted As GetExplicitListCompletedEventHandler
        
        '''<remarks/>
        Public Event GetHeaderListCompleted As GetHeaderListCompletedEventHandler
        
        '''<remarks/>
        Public Event GetFKListCompleted As GetFKListCompletedEventHandler
        
        '''<remarks/>
        Public Event AdminServiceCompleted As AdminServiceCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLicenseInfoCompleted As GetLicenseInfoCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteServerAdminNameCompleted As DeleteServerAdminNameCompletedEventHandler
        
        '''<remarks/>
        Public Event clearLogCompleted As clearLogCompletedEventHandler
        
        '''<remarks/>
        Public Event printLogCompleted As printLogCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPwdCompleted As GetPwdCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/HelloWorld", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Sends HelloWorld with no arguments (New Object(-1) {} is a zero-length array) and
            ' blocks until the reply arrives or a fault is thrown. The base Invoke finds this
            ' method's SOAP attribute by the name string, so the string must stay equal to the
            ' method name. Element 0 of the returned array is the result.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' A String cast leaves Nothing as Nothing, so a null result reaches the caller as
            ' Nothing rather than raising an exception.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same request without blocking. The callback runs when the reply or a
            ' failure arrives, and asyncState is available on the returned IAsyncResult.
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            ' Must receive the IAsyncResult that BeginHelloWorld returned. It waits if the call is
            ' still running, then rethrows any fault the call produced.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' Convenience overload. The completed event's UserState will be Nothing, so handlers
            ' cannot tell overlapping HelloWorld calls apart.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Builds the completion delegate only on the first asynchronous call; every later call
            ' reuses it.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Queues the request and returns at once. When it finishes, the base class posts
            ' OnHelloWorldOperationCompleted through the synchronization context captured here, so
            ' in a UI application the event is raised on the thread that made this call.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' Tests the event's hidden backing field, HelloWorldCompletedEvent, so the arguments
            ' object is built only when at least one handler is attached.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The base class hands the callback an InvokeCompletedEventArgs holding the
                ' results array, any error, the cancelled flag and the caller's user state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards all four pieces unchanged. Handlers should look at Error and Cancelled
                ' before reading the result, because a failed or cancelled call carries no usable
                ' return value.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetUserList", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserList() As String()
            ' Requests the user list with no arguments and blocks. results(0) carries the
            ' deserialized string array.
            Dim results() As Object = Me.Invoke("GetUserList", New Object(-1) {})
            ' Because the cast is to String(), a null result reaches the caller as Nothing, so
            ' check before looping over it.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Function BeginGetUserList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Non-blocking form. Unlike the Async overloads, this callback is not routed through
            ' the synchronization context, so UI code must marshal back to its own thread.
            Return Me.BeginInvoke("GetUserList", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetUserList(ByVal asyncResult As System.IAsyncResult) As String()
            ' Rethrows any SOAP or transport fault from the call, so error handling belongs around
            ' EndGetUserList.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUserListAsync()
            ' Overload that sends Nothing as the user state.
            Me.GetUserListAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUserListAsync(ByVal userState As Object)
            ' Only the first GetUserListAsync call binds OnGetUserListOperationCompleted; later
            ' calls skip this step.
            If (Me.GetUserListOperationCompleted Is Nothing) Then
                Me.GetUserListOperationCompleted = AddressOf Me.OnGetUserListOperationCompleted
            End If
            ' Starts the call and returns immediately. The outcome arrives only through
            ' GetUserListCompleted.
            Me.InvokeAsync("GetUserList", New Object(-1) {}, Me.GetUserListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUserListOperationCompleted(ByVal arg As Object)
            ' With no handler attached the reply is dropped without building event arguments.
            If (Not (Me.GetUserListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the results array, error, cancelled flag and user state in
                ' GetUserListCompletedEventArgs before raising the event.
                RaiseEvent GetUserListCompleted(Me, New GetUserListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetUserCount", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserCount() As Integer
            ' Zero-argument call returning a count. results(0) holds a boxed Integer.
            Dim results() As Object = Me.Invoke("GetUserCount", New Object(-1) {})
            ' Worked case: a reply of 12 arrives as a boxed 12, and CType unboxes it to 12. A
            ' Nothing element would convert to 0, which cannot be told apart from a real zero.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginGetUserCount(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with no request arguments, only the callback and state.
            Return Me.BeginInvoke("GetUserCount", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetUserCount(ByVal asyncResult As System.IAsyncResult) As Integer
            ' Unboxes the count the same way the blocking form does; faults from the call surface
            ' here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUserCountAsync()
            ' Overload with no user state.
            Me.GetUserCountAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUserCountAsync(ByVal userState As Object)
            ' Binds the completion handler once per instance.
            If (Me.GetUserCountOperationCompleted Is Nothing) Then
                Me.GetUserCountOperationCompleted = AddressOf Me.OnGetUserCountOperationCompleted
            End If
            ' Sends an empty argument array, matching the operation's lack of parameters.
            Me.InvokeAsync("GetUserCount", New Object(-1) {}, Me.GetUserCountOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUserCountOperationCompleted(ByVal arg As Object)
            ' Raises nothing when no handler is attached.
            If (Not (Me.GetUserCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The count stays inside the results array handed to
                ' GetUserCountCompletedEventArgs; no unboxing happens here.
                RaiseEvent GetUserCountCompleted(Me, New GetUserCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/LockDB", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LockDB(ByVal strOrgId As String, ByVal strUserId As String) As Boolean
            ' Sends strOrgId then strUserId as the two request parts, in that order. Both are
            ' String, so swapping them still compiles but sends each value under the other's
            ' element name.
            Dim results() As Object = Me.Invoke("LockDB", New Object() {strOrgId, strUserId})
            ' The Boolean comes back exactly as the service sent it. A Nothing element would
            ' convert to False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginLockDB(ByVal strOrgId As String, ByVal strUserId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Argument order must match the blocking form, because BeginInvoke serializes against
            ' that method's parameter list.
            Return Me.BeginInvoke("LockDB", New Object() {strOrgId, strUserId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLockDB(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Waits for and returns the Boolean, or rethrows the call's fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LockDBAsync(ByVal strOrgId As String, ByVal strUserId As String)
            ' Overload with a Nothing user state; it delegates to the three-argument form.
            Me.LockDBAsync(strOrgId, strUserId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LockDBAsync(ByVal strOrgId As String, ByVal strUserId As String, ByVal userState As Object)
            ' The delegate is created once; both LockDBAsync overloads share it through this
            ' field.
            If (Me.LockDBOperationCompleted Is Nothing) Then
                Me.LockDBOperationCompleted = AddressOf Me.OnLockDBOperationCompleted
            End If
            ' The two strings travel in the same order as in the blocking call.
            Me.InvokeAsync("LockDB", New Object() {strOrgId, strUserId}, Me.LockDBOperationCompleted, userState)
        End Sub
        
        Private Sub OnLockDBOperationCompleted(ByVal arg As Object)
            ' Skips building the event arguments when LockDBCompleted has no subscribers.
            If (Not (Me.LockDBCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean result stays boxed inside the results array handed to
                ' LockDBCompletedEventArgs.
                RaiseEvent LockDBCompleted(Me, New LockDBCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/UnlockAll", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UnlockAll() As Boolean
            ' Parameterless request; the reply carries one Boolean in results(0).
            Dim results() As Object = Me.Invoke("UnlockAll", New Object(-1) {})
            ' Nothing would convert to False here, the same as an explicit False reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginUnlockAll(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; only the callback and state are supplied.
            Return Me.BeginInvoke("UnlockAll", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUnlockAll(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Unboxes the Boolean; any fault from the request is thrown here instead.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UnlockAllAsync()
            ' Overload with no user state.
            Me.UnlockAllAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UnlockAllAsync(ByVal userState As Object)
            ' Lazily binds OnUnlockAllOperationCompleted.
            If (Me.UnlockAllOperationCompleted Is Nothing) Then
                Me.UnlockAllOperationCompleted = AddressOf Me.OnUnlockAllOperationCompleted
            End If
            ' Empty argument array, because UnlockAll takes no parameters.
            Me.InvokeAsync("UnlockAll", New Object(-1) {}, Me.UnlockAllOperationCompleted, userState)
        End Sub
        
        Private Sub OnUnlockAllOperationCompleted(ByVal arg As Object)
            ' The reply is discarded if nobody handles UnlockAllCompleted.
            If (Not (Me.UnlockAllCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the raw results together with error, cancellation and state.
                RaiseEvent UnlockAllCompleted(Me, New UnlockAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/UnlockUser", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UnlockUser(ByVal strOrgId As String, ByVal strUserId As String) As Boolean
            ' Same shape as LockDB, with strOrgId first and strUserId second. Keeping the order
            ' identical across the two calls matters because the compiler cannot catch a swap
            ' between two String arguments.
            Dim results() As Object = Me.Invoke("UnlockUser", New Object() {strOrgId, strUserId})
            ' Returns the service's Boolean. A Nothing element becomes False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginUnlockUser(ByVal strOrgId As String, ByVal strUserId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Serializes the two strings against the blocking UnlockUser signature.
            Return Me.BeginInvoke("UnlockUser", New Object() {strOrgId, strUserId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUnlockUser(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Completes the call started by BeginUnlockUser and rethrows its fault, if any.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UnlockUserAsync(ByVal strOrgId As String, ByVal strUserId As String)
            ' Overload passing Nothing as the user state.
            Me.UnlockUserAsync(strOrgId, strUserId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UnlockUserAsync(ByVal strOrgId As String, ByVal strUserId As String, ByVal userState As Object)
            ' The first UnlockUserAsync call creates the delegate; later calls reuse it.
            If (Me.UnlockUserOperationCompleted Is Nothing) Then
                Me.UnlockUserOperationCompleted = AddressOf Me.OnUnlockUserOperationCompleted
            End If
            ' Returns immediately; UnlockUserCompleted reports the result later.
            Me.InvokeAsync("UnlockUser", New Object() {strOrgId, strUserId}, Me.UnlockUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnUnlockUserOperationCompleted(ByVal arg As Object)
            ' Guard that avoids allocating event arguments when no handler is attached.
            If (Not (Me.UnlockUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the results array, error, cancelled flag and state to
                ' UnlockUserCompletedEventArgs.
                RaiseEvent UnlockUserCompleted(Me, New UnlockUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetProcessResults", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProcessResults(ByVal procName As String) As System.Data.DataSet
            ' Blocking-only operation: no Begin, End or Async counterpart exists for
            ' GetProcessResults. It sends procName and casts results(0) to a DataSet, which is
            ' Nothing when the service returns a null result.
            Dim results() As Object = Me.Invoke("GetProcessResults", New Object() {procName})
            ' The DataSet is rebuilt on the client from the serialized schema and rows, so changes
            ' to it stay local until sent back by another operation.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetPercentsDone", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPercentsDone(ByVal ProcName As String) As Integer
            ' Sends ProcName and blocks for an Integer. Callers that want a progress display
            ' without freezing should use the Async form instead.
            Dim results() As Object = Me.Invoke("GetPercentsDone", New Object() {ProcName})
            ' Worked case: a reply of 40 arrives boxed and unboxes to 40. A Nothing element would
            ' become 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginGetPercentsDone(ByVal ProcName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Non-blocking form; the single ProcName argument travels as element 0 of the array.
            Return Me.BeginInvoke("GetPercentsDone", New Object() {ProcName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetPercentsDone(ByVal asyncResult As System.IAsyncResult) As Integer
            ' Unboxes the Integer. Faults such as an unknown process name, if the service faults
            ' on one, surface here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPercentsDoneAsync(ByVal ProcName As String)
            ' Overload with Nothing as the user state, so overlapping calls for different
            ' processes cannot be told apart in the event.
            Me.GetPercentsDoneAsync(ProcName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPercentsDoneAsync(ByVal ProcName As String, ByVal userState As Object)
            ' Binds the handler once; repeated progress queries share it.
            If (Me.GetPercentsDoneOperationCompleted Is Nothing) Then
                Me.GetPercentsDoneOperationCompleted = AddressOf Me.OnGetPercentsDoneOperationCompleted
            End If
            ' Passing a distinct userState per ProcName is the only way for handlers to match each
            ' reply to its process.
            Me.InvokeAsync("GetPercentsDone", New Object() {ProcName}, Me.GetPercentsDoneOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPercentsDoneOperationCompleted(ByVal arg As Object)
            ' No event arguments are built when GetPercentsDoneCompleted has no subscribers.
            If (Not (Me.GetPercentsDoneCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Integer stays boxed inside the results array passed to the event arguments.
                RaiseEvent GetPercentsDoneCompleted(Me, New GetPercentsDoneCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetProcessInfo", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProcessInfo(ByVal ProcName As String) As String
            ' Sends ProcName and returns the service's description string, or Nothing for a null
            ' result.
            Dim results() As Object = Me.Invoke("GetProcessInfo", New Object() {ProcName})
            ' String cast of element 0; no conversion other than the type check takes place.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetProcessInfo(ByVal ProcName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for GetProcessInfo; pair it with EndGetProcessInfo.
            Return Me.BeginInvoke("GetProcessInfo", New Object() {ProcName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetProcessInfo(ByVal asyncResult As System.IAsyncResult) As String
            ' Returns the string, or rethrows the call's fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProcessInfoAsync(ByVal ProcName As String)
            ' Overload that supplies Nothing as the user state.
            Me.GetProcessInfoAsync(ProcName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProcessInfoAsync(ByVal ProcName As String, ByVal userState As Object)
            ' Creates OnGetProcessInfoOperationCompleted's delegate on first use.
            If (Me.GetProcessInfoOperationCompleted Is Nothing) Then
                Me.GetProcessInfoOperationCompleted = AddressOf Me.OnGetProcessInfoOperationCompleted
            End If
            ' Queues the request; completion is reported through GetProcessInfoCompleted.
            Me.InvokeAsync("GetProcessInfo", New Object() {ProcName}, Me.GetProcessInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProcessInfoOperationCompleted(ByVal arg As Object)
            ' Returns quietly when the event has no handlers.
            If (Not (Me.GetProcessInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the reply for GetProcessInfoCompletedEventArgs.
                RaiseEvent GetProcessInfoCompleted(Me, New GetProcessInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetInfoAndPercents", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetInfoAndPercents(ByVal ProcName As String) As String()
            ' One round trip that returns a string array for ProcName. What each element holds is
            ' set by the service, not by this proxy.
            Dim results() As Object = Me.Invoke("GetInfoAndPercents", New Object() {ProcName})
            ' String() cast; a null result comes back as Nothing, so check before indexing.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Function BeginGetInfoAndPercents(ByVal ProcName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; the single argument sits at index 0.
            Return Me.BeginInvoke("GetInfoAndPercents", New Object() {ProcName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetInfoAndPercents(ByVal asyncResult As System.IAsyncResult) As String()
            ' Completes the call and casts element 0 to String().
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetInfoAndPercentsAsync(ByVal ProcName As String)
            ' Overload with no user state.
            Me.GetInfoAndPercentsAsync(ProcName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetInfoAndPercentsAsync(ByVal ProcName As String, ByVal userState As Object)
            ' The delegate is created once and then reused.
            If (Me.GetInfoAndPercentsOperationCompleted Is Nothing) Then
                Me.GetInfoAndPercentsOperationCompleted = AddressOf Me.OnGetInfoAndPercentsOperationCompleted
            End If
            ' Starts the request and returns immediately.
            Me.InvokeAsync("GetInfoAndPercents", New Object() {ProcName}, Me.GetInfoAndPercentsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetInfoAndPercentsOperationCompleted(ByVal arg As Object)
            ' Skips the work when no one listens.
            If (Not (Me.GetInfoAndPercentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Packs the results array into GetInfoAndPercentsCompletedEventArgs.
                RaiseEvent GetInfoAndPercentsCompleted(Me, New GetInfoAndPercentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/DeleteProcess", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteProcess(ByVal ProcName As String)
            ' One-way in effect: the call still waits for the reply, but there is no result to
            ' read. The returned array is ignored, and a fault still throws here.
            Me.Invoke("DeleteProcess", New Object() {ProcName})
        End Sub
        
        '''<remarks/>
        Public Function BeginDeleteProcess(ByVal ProcName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form. Even without a result, EndDeleteProcess must still be called to observe
            ' faults.
            Return Me.BeginInvoke("DeleteProcess", New Object() {ProcName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndDeleteProcess(ByVal asyncResult As System.IAsyncResult)
            ' Finishes the call; its only effect is to rethrow a fault the request produced.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteProcessAsync(ByVal ProcName As String)
            ' Overload with Nothing as the user state.
            Me.DeleteProcessAsync(ProcName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteProcessAsync(ByVal ProcName As String, ByVal userState As Object)
            ' Binds OnDeleteProcessOperationCompleted on first use.
            If (Me.DeleteProcessOperationCompleted Is Nothing) Then
                Me.DeleteProcessOperationCompleted = AddressOf Me.OnDeleteProcessOperationCompleted
            End If
            ' Starts the delete; DeleteProcessCompleted reports success or failure.
            Me.InvokeAsync("DeleteProcess", New Object() {ProcName}, Me.DeleteProcessOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteProcessOperationCompleted(ByVal arg As Object)
            ' Raises nothing when no handler is attached.
            If (Not (Me.DeleteProcessCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Uses the plain AsyncCompletedEventArgs, because there is no result to carry.
                ' Only the error, cancelled flag and user state reach the handler.
                RaiseEvent DeleteProcessCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/CancelProcess", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelProcess(ByVal ProcName As String) As Boolean
            ' Sends ProcName and returns the service's Boolean answer. This is a server request,
            ' separate from CancelAsync, which abandons a pending client call.
            Dim results() As Object = Me.Invoke("CancelProcess", New Object() {ProcName})
            ' A Nothing element would read as False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginCancelProcess(ByVal ProcName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for CancelProcess.
            Return Me.BeginInvoke("CancelProcess", New Object() {ProcName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCancelProcess(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Unboxes the Boolean or rethrows the call's fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelProcessAsync(ByVal ProcName As String)
            ' Overload with no user state.
            Me.CancelProcessAsync(ProcName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelProcessAsync(ByVal ProcName As String, ByVal userState As Object)
            ' The first call creates the delegate.
            If (Me.CancelProcessOperationCompleted Is Nothing) Then
                Me.CancelProcessOperationCompleted = AddressOf Me.OnCancelProcessOperationCompleted
            End If
            ' Queues the cancellation request itself asynchronously; the reply comes through
            ' CancelProcessCompleted.
            Me.InvokeAsync("CancelProcess", New Object() {ProcName}, Me.CancelProcessOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelProcessOperationCompleted(ByVal arg As Object)
            ' Guard against building arguments for an event with no subscribers.
            If (Not (Me.CancelProcessCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the boxed Boolean along inside the results array.
                RaiseEvent CancelProcessCompleted(Me, New CancelProcessCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetKeyNames", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetKeyNames(ByVal KeyId As String) As String()
            ' Sends KeyId and returns a string array. A null result reaches the caller as Nothing.
            Dim results() As Object = Me.Invoke("GetKeyNames", New Object() {KeyId})
            ' Element 0 holds the whole array; the service sends a single result element, so the
            ' array always sits at index 0.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Function BeginGetKeyNames(ByVal KeyId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; KeyId is the only request argument.
            Return Me.BeginInvoke("GetKeyNames", New Object() {KeyId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetKeyNames(ByVal asyncResult As System.IAsyncResult) As String()
            ' Casts the returned element to String() after the call completes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetKeyNamesAsync(ByVal KeyId As String)
            ' Overload passing Nothing as the user state.
            Me.GetKeyNamesAsync(KeyId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetKeyNamesAsync(ByVal KeyId As String, ByVal userState As Object)
            ' Lazily binds the GetKeyNames completion handler.
            If (Me.GetKeyNamesOperationCompleted Is Nothing) Then
                Me.GetKeyNamesOperationCompleted = AddressOf Me.OnGetKeyNamesOperationCompleted
            End If
            ' Starts the request; GetKeyNamesCompleted reports the outcome.
            Me.InvokeAsync("GetKeyNames", New Object() {KeyId}, Me.GetKeyNamesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetKeyNamesOperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler is registered.
            If (Not (Me.GetKeyNamesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the raw results to GetKeyNamesCompletedEventArgs.
                RaiseEvent GetKeyNamesCompleted(Me, New GetKeyNamesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/LogOut", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LogOut(ByVal UserName As String) As Boolean
            ' Sends UserName and blocks for the Boolean reply.
            Dim results() As Object = Me.Invoke("LogOut", New Object() {UserName})
            ' Nothing would convert to False, the same as an explicit False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginLogOut(ByVal UserName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Non-blocking LogOut; the callback is not marshaled to the UI thread.
            Return Me.BeginInvoke("LogOut", New Object() {UserName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLogOut(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Returns the Boolean once the reply is in, or rethrows the fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LogOutAsync(ByVal UserName As String)
            ' Overload with Nothing as the user state.
            Me.LogOutAsync(UserName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LogOutAsync(ByVal UserName As String, ByVal userState As Object)
            ' Creates the LogOut completion delegate on first use.
            If (Me.LogOutOperationCompleted Is Nothing) Then
                Me.LogOutOperationCompleted = AddressOf Me.OnLogOutOperationCompleted
            End If
            ' Queues the call with UserName as the only argument.
            Me.InvokeAsync("LogOut", New Object() {UserName}, Me.LogOutOperationCompleted, userState)
        End Sub
        
        Private Sub OnLogOutOperationCompleted(ByVal arg As Object)
            ' Skips raising the event when it has no handlers.
            If (Not (Me.LogOutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the results, error, cancelled flag and state.
                RaiseEvent LogOutCompleted(Me, New LogOutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/ClearUserDatabaseConnections", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ClearUserDatabaseConnections() As String()
            ' Parameterless call returning a string array; the array's contents are decided by the
            ' service.
            Dim results() As Object = Me.Invoke("ClearUserDatabaseConnections", New Object(-1) {})
            ' A null result is returned as Nothing, not as an empty array.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Function BeginClearUserDatabaseConnections(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with no request arguments.
            Return Me.BeginInvoke("ClearUserDatabaseConnections", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndClearUserDatabaseConnections(ByVal asyncResult As System.IAsyncResult) As String()
            ' Casts element 0 to String() after EndInvoke returns.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub ClearUserDatabaseConnectionsAsync()
            ' Overload without user state.
            Me.ClearUserDatabaseConnectionsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ClearUserDatabaseConnectionsAsync(ByVal userState As Object)
            ' Delegate is created on the first asynchronous call only.
            If (Me.ClearUserDatabaseConnectionsOperationCompleted Is Nothing) Then
                Me.ClearUserDatabaseConnectionsOperationCompleted = AddressOf Me.OnClearUserDatabaseConnectionsOperationCompleted
            End If
            ' Sends an empty argument array.
            Me.InvokeAsync("ClearUserDatabaseConnections", New Object(-1) {}, Me.ClearUserDatabaseConnectionsOperationCompleted, userState)
        End Sub
        
        Private Sub OnClearUserDatabaseConnectionsOperationCompleted(ByVal arg As Object)
            ' Returns without work if no handler is attached.
            If (Not (Me.ClearUserDatabaseConnectionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the reply in ClearUserDatabaseConnectionsCompletedEventArgs.
                RaiseEvent ClearUserDatabaseConnectionsCompleted(Me, New ClearUserDatabaseConnectionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/ClearDatabaseConnection", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ClearDatabaseConnection(ByVal dbName As String)
            ' Sends dbName and waits. There is no return value, so the returned array is ignored,
            ' and a fault is thrown here.
            Me.Invoke("ClearDatabaseConnection", New Object() {dbName})
        End Sub
        
        '''<remarks/>
        Public Function BeginClearDatabaseConnection(ByVal dbName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; EndClearDatabaseConnection is still needed to observe a fault.
            Return Me.BeginInvoke("ClearDatabaseConnection", New Object() {dbName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndClearDatabaseConnection(ByVal asyncResult As System.IAsyncResult)
            ' Completes the call; its only visible effect is rethrowing a fault.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ClearDatabaseConnectionAsync(ByVal dbName As String)
            ' Overload with Nothing as the user state.
            Me.ClearDatabaseConnectionAsync(dbName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ClearDatabaseConnectionAsync(ByVal dbName As String, ByVal userState As Object)
            ' Lazily binds OnClearDatabaseConnectionOperationCompleted.
            If (Me.ClearDatabaseConnectionOperationCompleted Is Nothing) Then
                Me.ClearDatabaseConnectionOperationCompleted = AddressOf Me.OnClearDatabaseConnectionOperationCompleted
            End If
            ' Queues the request with dbName as the single argument.
            Me.InvokeAsync("ClearDatabaseConnection", New Object() {dbName}, Me.ClearDatabaseConnectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnClearDatabaseConnectionOperationCompleted(ByVal arg As Object)
            ' Guard that avoids building event arguments for no listeners.
            If (Not (Me.ClearDatabaseConnectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes invokeArgs.Results to ClearDatabaseConnectionCompletedEventArgs alongside
                ' the error, cancelled flag and state.
                RaiseEvent ClearDatabaseConnectionCompleted(Me, New ClearDatabaseConnectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetPermissions", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPermissions(ByVal UserName As String, ByVal Pwd As String, ByVal isWebApp As Boolean) As Boolean()
            ' Sends UserName, Pwd and isWebApp in that order. isWebApp travels as an XML boolean,
            ' so its position matters as much as the two strings'. The reply is a Boolean array
            ' whose element meanings are defined by the service.
            Dim results() As Object = Me.Invoke("GetPermissions", New Object() {UserName, Pwd, isWebApp})
            ' Boolean() cast; a null result comes back as Nothing, so check before indexing.
            Return CType(results(0),Boolean())
        End Function
        
        '''<remarks/>
        Public Function BeginGetPermissions(ByVal UserName As String, ByVal Pwd As String, ByVal isWebApp As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; the argument order must match the blocking method's parameter list.
            Return Me.BeginInvoke("GetPermissions", New Object() {UserName, Pwd, isWebApp}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetPermissions(ByVal asyncResult As System.IAsyncResult) As Boolean()
            ' Casts the reply to Boolean() once the call completes, or rethrows its fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPermissionsAsync(ByVal UserName As String, ByVal Pwd As String, ByVal isWebApp As Boolean)
            ' Overload that forwards with Nothing as the user state.
            Me.GetPermissionsAsync(UserName, Pwd, isWebApp, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPermissionsAsync(ByVal UserName As String, ByVal Pwd As String, ByVal isWebApp As Boolean, ByVal userState As Object)
            ' Creates the GetPermissions completion delegate once.
            If (Me.GetPermissionsOperationCompleted Is Nothing) Then
                Me.GetPermissionsOperationCompleted = AddressOf Me.OnGetPermissionsOperationCompleted
            End If
            ' Starts the request with the same three arguments in the same order.
            Me.InvokeAsync("GetPermissions", New Object() {UserName, Pwd, isWebApp}, Me.GetPermissionsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPermissionsOperationCompleted(ByVal arg As Object)
            ' Returns early when GetPermissionsCompleted has no handlers.
            If (Not (Me.GetPermissionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the Boolean array, still inside the results array, to the event arguments.
                RaiseEvent GetPermissionsCompleted(Me, New GetPermissionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetFirst", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFirst(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String) As System.Data.DataSet
            ' InfoList is sent as base64 text because of the XmlElement attribute; its bytes are
            ' not read or changed here. TName follows as the second part. The reply is cast to a
            ' DataSet, or Nothing for a null result.
            Dim results() As Object = Me.Invoke("GetFirst", New Object() {InfoList, TName})
            ' The DataSet is deserialized fresh on each call, so it shares no rows or tables with
            ' earlier pages.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetFirst(ByVal InfoList() As Byte, ByVal TName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; the byte array is base64-encoded during serialization, just as in the
            ' blocking call.
            Return Me.BeginInvoke("GetFirst", New Object() {InfoList, TName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetFirst(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts the returned element to DataSet after EndInvoke finishes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFirstAsync(ByVal InfoList() As Byte, ByVal TName As String)
            ' Overload with no user state.
            Me.GetFirstAsync(InfoList, TName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFirstAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal userState As Object)
            ' Delegate is bound on the first GetFirstAsync call.
            If (Me.GetFirstOperationCompleted Is Nothing) Then
                Me.GetFirstOperationCompleted = AddressOf Me.OnGetFirstOperationCompleted
            End If
            ' Starts the request; GetFirstCompleted reports the DataSet.
            Me.InvokeAsync("GetFirst", New Object() {InfoList, TName}, Me.GetFirstOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFirstOperationCompleted(ByVal arg As Object)
            ' Skips work when the event has no subscribers.
            If (Not (Me.GetFirstCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the results array for GetFirstCompletedEventArgs.
                RaiseEvent GetFirstCompleted(Me, New GetFirstCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetFirstWithFilter", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFirstWithFilter(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal PageSize As Integer, ByVal strFilter As String) As System.Data.DataSet
            ' Like GetFirst but with PageSize and strFilter added after TName. The array order
            ' InfoList, TName, PageSize, strFilter must match the parameter list, because
            ' serialization pairs elements with parameters by position.
            Dim results() As Object = Me.Invoke("GetFirstWithFilter", New Object() {InfoList, TName, PageSize, strFilter})
            ' Returns the DataSet, or Nothing when the service returns a null result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetFirstWithFilter(ByVal InfoList() As Byte, ByVal TName As String, ByVal PageSize As Integer, ByVal strFilter As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with the same four arguments in the same order.
            Return Me.BeginInvoke("GetFirstWithFilter", New Object() {InfoList, TName, PageSize, strFilter}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetFirstWithFilter(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Completes the call and casts element 0 to DataSet.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFirstWithFilterAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal PageSize As Integer, ByVal strFilter As String)
            ' Overload passing Nothing as the user state.
            Me.GetFirstWithFilterAsync(InfoList, TName, PageSize, strFilter, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFirstWithFilterAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal PageSize As Integer, ByVal strFilter As String, ByVal userState As Object)
            ' Creates the filtered-first-page delegate on first use.
            If (Me.GetFirstWithFilterOperationCompleted Is Nothing) Then
                Me.GetFirstWithFilterOperationCompleted = AddressOf Me.OnGetFirstWithFilterOperationCompleted
            End If
            ' Queues the request; the result arrives via GetFirstWithFilterCompleted.
            Me.InvokeAsync("GetFirstWithFilter", New Object() {InfoList, TName, PageSize, strFilter}, Me.GetFirstWithFilterOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFirstWithFilterOperationCompleted(ByVal arg As Object)
            ' Does nothing if no handler is attached.
            If (Not (Me.GetFirstWithFilterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards results, error, cancelled flag and state.
                RaiseEvent GetFirstWithFilterCompleted(Me, New GetFirstWithFilterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetLast", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLast(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String) As System.Data.DataSet
            ' Mirror of GetFirst that calls the service's GetLast operation with the same two
            ' arguments.
            Dim results() As Object = Me.Invoke("GetLast", New Object() {InfoList, TName})
            ' DataSet cast; a null result reaches the caller as Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetLast(ByVal InfoList() As Byte, ByVal TName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for GetLast.
            Return Me.BeginInvoke("GetLast", New Object() {InfoList, TName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetLast(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Returns the DataSet or rethrows the fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLastAsync(ByVal InfoList() As Byte, ByVal TName As String)
            ' Overload with no user state.
            Me.GetLastAsync(InfoList, TName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLastAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal userState As Object)
            ' Binds OnGetLastOperationCompleted on the first call.
            If (Me.GetLastOperationCompleted Is Nothing) Then
                Me.GetLastOperationCompleted = AddressOf Me.OnGetLastOperationCompleted
            End If
            ' Sends InfoList and TName asynchronously.
            Me.InvokeAsync("GetLast", New Object() {InfoList, TName}, Me.GetLastOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLastOperationCompleted(ByVal arg As Object)
            ' Guard: no handler, no event arguments.
            If (Not (Me.GetLastCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the reply to GetLastCompletedEventArgs.
                RaiseEvent GetLastCompleted(Me, New GetLastCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetLastWithFilter", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastWithFilter(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal PageSize As Integer, ByVal strFilter As String) As System.Data.DataSet
            ' Filtered counterpart of GetLast, with PageSize and strFilter in the same positions
            ' as in GetFirstWithFilter.
            Dim results() As Object = Me.Invoke("GetLastWithFilter", New Object() {InfoList, TName, PageSize, strFilter})
            ' DataSet or Nothing, as with the other paging calls.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetLastWithFilter(ByVal InfoList() As Byte, ByVal TName As String, ByVal PageSize As Integer, ByVal strFilter As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; argument order identical to the blocking form.
            Return Me.BeginInvoke("GetLastWithFilter", New Object() {InfoList, TName, PageSize, strFilter}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetLastWithFilter(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts the reply after the call completes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLastWithFilterAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal PageSize As Integer, ByVal strFilter As String)
            ' Overload with Nothing as the user state.
            Me.GetLastWithFilterAsync(InfoList, TName, PageSize, strFilter, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLastWithFilterAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal PageSize As Integer, ByVal strFilter As String, ByVal userState As Object)
            ' Creates the delegate once per instance.
            If (Me.GetLastWithFilterOperationCompleted Is Nothing) Then
                Me.GetLastWithFilterOperationCompleted = AddressOf Me.OnGetLastWithFilterOperationCompleted
            End If
            ' Starts the filtered last-page request.
            Me.InvokeAsync("GetLastWithFilter", New Object() {InfoList, TName, PageSize, strFilter}, Me.GetLastWithFilterOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLastWithFilterOperationCompleted(ByVal arg As Object)
            ' Returns quietly when there are no subscribers.
            If (Not (Me.GetLastWithFilterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the results array for the event.
                RaiseEvent GetLastWithFilterCompleted(Me, New GetLastWithFilterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetPrevious", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPrevious(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal repLastLine As Boolean) As System.Data.DataSet
            ' keyVals is an Object array, and each element is serialized by its runtime type. The
            ' class-level XmlInclude for Object() lets the array travel inside untyped parts, but
            ' an element whose type the serializer does not know fails serialization before
            ' anything is sent. repLastLine is sent last as a Boolean.
            Dim results() As Object = Me.Invoke("GetPrevious", New Object() {InfoList, TName, keyVals, repLastLine})
            ' Returns the DataSet the service built for this step, or Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetPrevious(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal repLastLine As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; keyVals faces the same serialization limits as in the blocking call.
            Return Me.BeginInvoke("GetPrevious", New Object() {InfoList, TName, keyVals, repLastLine}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetPrevious(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts element 0 to DataSet once the reply is in.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPreviousAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal repLastLine As Boolean)
            ' Overload with no user state.
            Me.GetPreviousAsync(InfoList, TName, keyVals, repLastLine, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPreviousAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal repLastLine As Boolean, ByVal userState As Object)
            ' Lazily binds the GetPrevious completion handler.
            If (Me.GetPreviousOperationCompleted Is Nothing) Then
                Me.GetPreviousOperationCompleted = AddressOf Me.OnGetPreviousOperationCompleted
            End If
            ' Queues the request with the four arguments in declaration order.
            Me.InvokeAsync("GetPrevious", New Object() {InfoList, TName, keyVals, repLastLine}, Me.GetPreviousOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPreviousOperationCompleted(ByVal arg As Object)
            ' Skips raising when nobody listens.
            If (Not (Me.GetPreviousCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the results array to GetPreviousCompletedEventArgs.
                RaiseEvent GetPreviousCompleted(Me, New GetPreviousCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetPreviousWithFilter", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPreviousWithFilter(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal repLastLine As Boolean) As System.Data.DataSet
            ' Six arguments in fixed order: InfoList, TName, keyVals, PageSize, strFilter,
            ' repLastLine. PageSize and strFilter sit between keyVals and repLastLine here, unlike
            ' GetPrevious, so copying an argument list from GetPrevious without adjusting it
            ' misplaces values.
            Dim results() As Object = Me.Invoke("GetPreviousWithFilter", New Object() {InfoList, TName, keyVals, PageSize, strFilter, repLastLine})
            ' DataSet cast; a null result gives Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetPreviousWithFilter(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal repLastLine As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with the same six-argument order.
            Return Me.BeginInvoke("GetPreviousWithFilter", New Object() {InfoList, TName, keyVals, PageSize, strFilter, repLastLine}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetPreviousWithFilter(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Completes the call and returns the DataSet.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPreviousWithFilterAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal repLastLine As Boolean)
            ' Overload that adds Nothing as the user state.
            Me.GetPreviousWithFilterAsync(InfoList, TName, keyVals, PageSize, strFilter, repLastLine, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPreviousWithFilterAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal repLastLine As Boolean, ByVal userState As Object)
            ' Creates the delegate on the first call.
            If (Me.GetPreviousWithFilterOperationCompleted Is Nothing) Then
                Me.GetPreviousWithFilterOperationCompleted = AddressOf Me.OnGetPreviousWithFilterOperationCompleted
            End If
            ' Starts the filtered previous-page request.
            Me.InvokeAsync("GetPreviousWithFilter", New Object() {InfoList, TName, keyVals, PageSize, strFilter, repLastLine}, Me.GetPreviousWithFilterOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPreviousWithFilterOperationCompleted(ByVal arg As Object)
            ' Guard against building arguments with no handler.
            If (Not (Me.GetPreviousWithFilterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the raw results to the event arguments.
                RaiseEvent GetPreviousWithFilterCompleted(Me, New GetPreviousWithFilterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetNext", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetNext(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal repLastLine As Boolean) As System.Data.DataSet
            ' Forward-paging twin of GetPrevious: the same four arguments in the same order, sent
            ' to the service's GetNext operation.
            Dim results() As Object = Me.Invoke("GetNext", New Object() {InfoList, TName, keyVals, repLastLine})
            ' Returns the DataSet, or Nothing for a null result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetNext(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal repLastLine As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for GetNext.
            Return Me.BeginInvoke("GetNext", New Object() {InfoList, TName, keyVals, repLastLine}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetNext(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts the reply to DataSet after EndInvoke.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetNextAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal repLastLine As Boolean)
            ' Overload with Nothing as the user state.
            Me.GetNextAsync(InfoList, TName, keyVals, repLastLine, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetNextAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal repLastLine As Boolean, ByVal userState As Object)
            ' The delegate is created once and kept in GetNextOperationCompleted.
            If (Me.GetNextOperationCompleted Is Nothing) Then
                Me.GetNextOperationCompleted = AddressOf Me.OnGetNextOperationCompleted
            End If
            ' Queues the request; GetNextCompleted delivers the outcome.
            Me.InvokeAsync("GetNext", New Object() {InfoList, TName, keyVals, repLastLine}, Me.GetNextOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetNextOperationCompleted(ByVal arg As Object)
            ' Returns early without handlers.
            If (Not (Me.GetNextCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps results, error, cancelled flag and state.
                RaiseEvent GetNextCompleted(Me, New GetNextCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetNextWithFilter", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetNextWithFilter(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal repLastLine As Boolean) As System.Data.DataSet
            ' Filtered forward paging with the same six-argument layout as GetPreviousWithFilter,
            ' so helpers that build one call's arguments can feed the other.
            Dim results() As Object = Me.Invoke("GetNextWithFilter", New Object() {InfoList, TName, keyVals, PageSize, strFilter, repLastLine})
            ' DataSet or Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetNextWithFilter(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal repLastLine As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; the argument order is unchanged.
            Return Me.BeginInvoke("GetNextWithFilter", New Object() {InfoList, TName, keyVals, PageSize, strFilter, repLastLine}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetNextWithFilter(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Returns the DataSet or rethrows the call's fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetNextWithFilterAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal repLastLine As Boolean)
            ' Overload with no user state.
            Me.GetNextWithFilterAsync(InfoList, TName, keyVals, PageSize, strFilter, repLastLine, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetNextWithFilterAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal repLastLine As Boolean, ByVal userState As Object)
            ' Binds the handler on the first call.
            If (Me.GetNextWithFilterOperationCompleted Is Nothing) Then
                Me.GetNextWithFilterOperationCompleted = AddressOf Me.OnGetNextWithFilterOperationCompleted
            End If
            ' Starts the filtered next-page request.
            Me.InvokeAsync("GetNextWithFilter", New Object() {InfoList, TName, keyVals, PageSize, strFilter, repLastLine}, Me.GetNextWithFilterOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetNextWithFilterOperationCompleted(ByVal arg As Object)
            ' Skips the event when it has no subscribers.
            If (Not (Me.GetNextWithFilterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the reply to GetNextWithFilterCompletedEventArgs.
                RaiseEvent GetNextWithFilterCompleted(Me, New GetNextWithFilterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/RefreshTable", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RefreshTable(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String) As System.Data.DataSet
            ' Five arguments: the paging set minus repLastLine. keyVals, PageSize and strFilter
            ' keep the same relative order as in the filtered paging calls.
            Dim results() As Object = Me.Invoke("RefreshTable", New Object() {InfoList, TName, keyVals, PageSize, strFilter})
            ' Returns the DataSet, or Nothing when the service returns a null result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginRefreshTable(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with the same five arguments.
            Return Me.BeginInvoke("RefreshTable", New Object() {InfoList, TName, keyVals, PageSize, strFilter}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndRefreshTable(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Completes the call and casts element 0.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RefreshTableAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String)
            ' Overload passing Nothing as the user state.
            Me.RefreshTableAsync(InfoList, TName, keyVals, PageSize, strFilter, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RefreshTableAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal keyVals() As Object, ByVal PageSize As Integer, ByVal strFilter As String, ByVal userState As Object)
            ' Lazily binds OnRefreshTableOperationCompleted.
            If (Me.RefreshTableOperationCompleted Is Nothing) Then
                Me.RefreshTableOperationCompleted = AddressOf Me.OnRefreshTableOperationCompleted
            End If
            ' Queues the refresh request.
            Me.InvokeAsync("RefreshTable", New Object() {InfoList, TName, keyVals, PageSize, strFilter}, Me.RefreshTableOperationCompleted, userState)
        End Sub
        
        Private Sub OnRefreshTableOperationCompleted(ByVal arg As Object)
            ' Does nothing without handlers.
            If (Not (Me.RefreshTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the results array to RefreshTableCompletedEventArgs.
                RaiseEvent RefreshTableCompleted(Me, New RefreshTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/ReadOne", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReadOne(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal fldVals() As Object, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double) As System.Data.DataSet
            ' fldVals is an Object array, serialized element by element under the same XmlInclude
            ' rules as keyVals. useCache and cacheSlidingExpirationSeconds are only passed on to
            ' the service; this proxy keeps no cache of its own, so every call is a full round
            ' trip.
            Dim results() As Object = Me.Invoke("ReadOne", New Object() {InfoList, TName, fldVals, useCache, cacheSlidingExpirationSeconds})
            ' Returns the DataSet, or Nothing for a null result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginReadOne(ByVal InfoList() As Byte, ByVal TName As String, ByVal fldVals() As Object, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; the Double travels as an XML double, so fractional seconds such as 1.5
            ' arrive intact.
            Return Me.BeginInvoke("ReadOne", New Object() {InfoList, TName, fldVals, useCache, cacheSlidingExpirationSeconds}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndReadOne(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts the reply once EndInvoke returns.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReadOneAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal fldVals() As Object, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double)
            ' Overload with Nothing as the user state.
            Me.ReadOneAsync(InfoList, TName, fldVals, useCache, cacheSlidingExpirationSeconds, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReadOneAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal fldVals() As Object, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal userState As Object)
            ' Creates the delegate on the first ReadOneAsync call.
            If (Me.ReadOneOperationCompleted Is Nothing) Then
                Me.ReadOneOperationCompleted = AddressOf Me.OnReadOneOperationCompleted
            End If
            ' Starts the request with the five arguments in declaration order.
            Me.InvokeAsync("ReadOne", New Object() {InfoList, TName, fldVals, useCache, cacheSlidingExpirationSeconds}, Me.ReadOneOperationCompleted, userState)
        End Sub
        
        Private Sub OnReadOneOperationCompleted(ByVal arg As Object)
            ' Guard: nothing is raised without subscribers.
            If (Not (Me.ReadOneCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the reply for ReadOneCompletedEventArgs.
                RaiseEvent ReadOneCompleted(Me, New ReadOneCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/CheckRecordExists", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckRecordExists(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal fldVals() As Object) As System.Data.DataSet
            ' Sends InfoList, TName and fldVals and returns a DataSet rather than a Boolean.
            ' Whatever the reply contains is left for the caller to inspect.
            Dim results() As Object = Me.Invoke("CheckRecordExists", New Object() {InfoList, TName, fldVals})
            ' DataSet cast; a null result gives Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginCheckRecordExists(ByVal InfoList() As Byte, ByVal TName As String, ByVal fldVals() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for CheckRecordExists.
            Return Me.BeginInvoke("CheckRecordExists", New Object() {InfoList, TName, fldVals}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCheckRecordExists(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Returns the DataSet or rethrows the fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckRecordExistsAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal fldVals() As Object)
            ' Overload with no user state.
            Me.CheckRecordExistsAsync(InfoList, TName, fldVals, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckRecordExistsAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal fldVals() As Object, ByVal userState As Object)
            ' Binds the completion handler once.
            If (Me.CheckRecordExistsOperationCompleted Is Nothing) Then
                Me.CheckRecordExistsOperationCompleted = AddressOf Me.OnCheckRecordExistsOperationCompleted
            End If
            ' Queues the existence check.
            Me.InvokeAsync("CheckRecordExists", New Object() {InfoList, TName, fldVals}, Me.CheckRecordExistsOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckRecordExistsOperationCompleted(ByVal arg As Object)
            ' Skips the event when no handler is attached.
            If (Not (Me.CheckRecordExistsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the results array to the event arguments.
                RaiseEvent CheckRecordExistsCompleted(Me, New CheckRecordExistsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetCustomRecordSet", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCustomRecordSet(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal fullSQLQuery As String, ByVal mainTableName As String, ByVal commandType As System.Data.CommandType, ByVal commandParams As System.Collections.ArrayList, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double) As System.Data.DataSet
            ' Carries a caller-supplied query in fullSQLQuery plus commandType and commandParams.
            ' commandType goes over the wire as the enum member's name. Each commandParams element
            ' is serialized by its runtime type; the class-level XmlInclude for the shared SQL
            ' parameter type is what allows those elements, and elements of other unknown types
            ' fail serialization.
            Dim results() As Object = Me.Invoke("GetCustomRecordSet", New Object() {InfoList, fullSQLQuery, mainTableName, commandType, commandParams, useCache, cacheSlidingExpirationSeconds})
            ' Returns the DataSet, or Nothing when the service returns a null result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetCustomRecordSet(ByVal InfoList() As Byte, ByVal fullSQLQuery As String, ByVal mainTableName As String, ByVal commandType As System.Data.CommandType, ByVal commandParams As System.Collections.ArrayList, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with the same seven arguments in the same order.
            Return Me.BeginInvoke("GetCustomRecordSet", New Object() {InfoList, fullSQLQuery, mainTableName, commandType, commandParams, useCache, cacheSlidingExpirationSeconds}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetCustomRecordSet(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts element 0 to DataSet after the call completes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetCustomRecordSetAsync(ByVal InfoList() As Byte, ByVal fullSQLQuery As String, ByVal mainTableName As String, ByVal commandType As System.Data.CommandType, ByVal commandParams As System.Collections.ArrayList, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double)
            ' Overload with Nothing as the user state.
            Me.GetCustomRecordSetAsync(InfoList, fullSQLQuery, mainTableName, commandType, commandParams, useCache, cacheSlidingExpirationSeconds, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCustomRecordSetAsync(ByVal InfoList() As Byte, ByVal fullSQLQuery As String, ByVal mainTableName As String, ByVal commandType As System.Data.CommandType, ByVal commandParams As System.Collections.ArrayList, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal userState As Object)
            ' Lazily binds OnGetCustomRecordSetOperationCompleted.
            If (Me.GetCustomRecordSetOperationCompleted Is Nothing) Then
                Me.GetCustomRecordSetOperationCompleted = AddressOf Me.OnGetCustomRecordSetOperationCompleted
            End If
            ' Starts the custom query asynchronously.
            Me.InvokeAsync("GetCustomRecordSet", New Object() {InfoList, fullSQLQuery, mainTableName, commandType, commandParams, useCache, cacheSlidingExpirationSeconds}, Me.GetCustomRecordSetOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCustomRecordSetOperationCompleted(ByVal arg As Object)
            ' Returns quietly when there are no listeners.
            If (Not (Me.GetCustomRecordSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the reply to GetCustomRecordSetCompletedEventArgs.
                RaiseEvent GetCustomRecordSetCompleted(Me, New GetCustomRecordSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetCountSearch", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCountSearch(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double) As System.Data.DataSet
            ' Sends the search string and the DetailFilter string array along with the caching
            ' pair. A Nothing DetailFilter and an empty array serialize differently, so the
            ' service may treat them differently.
            Dim results() As Object = Me.Invoke("GetCountSearch", New Object() {InfoList, TName, Search, DetailFilter, useCache, cacheSlidingExpirationSeconds})
            ' The reply is cast to a DataSet, not to an Integer count; the count has to be read
            ' from the returned tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetCountSearch(ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; the six arguments keep their order.
            Return Me.BeginInvoke("GetCountSearch", New Object() {InfoList, TName, Search, DetailFilter, useCache, cacheSlidingExpirationSeconds}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetCountSearch(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Completes the call and casts element 0.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetCountSearchAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double)
            ' Overload passing Nothing as the user state.
            Me.GetCountSearchAsync(InfoList, TName, Search, DetailFilter, useCache, cacheSlidingExpirationSeconds, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCountSearchAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal userState As Object)
            ' Creates the delegate once.
            If (Me.GetCountSearchOperationCompleted Is Nothing) Then
                Me.GetCountSearchOperationCompleted = AddressOf Me.OnGetCountSearchOperationCompleted
            End If
            ' Starts the count request.
            Me.InvokeAsync("GetCountSearch", New Object() {InfoList, TName, Search, DetailFilter, useCache, cacheSlidingExpirationSeconds}, Me.GetCountSearchOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCountSearchOperationCompleted(ByVal arg As Object)
            ' Guard for no subscribers.
            If (Not (Me.GetCountSearchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the results array for GetCountSearchCompletedEventArgs.
                RaiseEvent GetCountSearchCompleted(Me, New GetCountSearchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetRecSearch", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRecSearch(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal groupByFields As String, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal addWhereToFilter As Boolean, ByVal removeDuplicateRecords As Boolean) As System.Data.DataSet
            ' The widest call in the proxy, with nine arguments: InfoList, TName, Search,
            ' DetailFilter, groupByFields, useCache, cacheSlidingExpirationSeconds,
            ' addWhereToFilter, removeDuplicateRecords. The last two are both Boolean, so swapping
            ' them compiles silently; positions must match the parameter list exactly.
            Dim results() As Object = Me.Invoke("GetRecSearch", New Object() {InfoList, TName, Search, DetailFilter, groupByFields, useCache, cacheSlidingExpirationSeconds, addWhereToFilter, removeDuplicateRecords})
            ' Returns the DataSet, or Nothing for a null result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetRecSearch(ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal groupByFields As String, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal addWhereToFilter As Boolean, ByVal removeDuplicateRecords As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with the same nine arguments in the same order.
            Return Me.BeginInvoke("GetRecSearch", New Object() {InfoList, TName, Search, DetailFilter, groupByFields, useCache, cacheSlidingExpirationSeconds, addWhereToFilter, removeDuplicateRecords}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetRecSearch(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts the reply once EndInvoke returns.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetRecSearchAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal groupByFields As String, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal addWhereToFilter As Boolean, ByVal removeDuplicateRecords As Boolean)
            ' Overload with no user state.
            Me.GetRecSearchAsync(InfoList, TName, Search, DetailFilter, groupByFields, useCache, cacheSlidingExpirationSeconds, addWhereToFilter, removeDuplicateRecords, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetRecSearchAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal groupByFields As String, ByVal useCache As Boolean, ByVal cacheSlidingExpirationSeconds As Double, ByVal addWhereToFilter As Boolean, ByVal removeDuplicateRecords As Boolean, ByVal userState As Object)
            ' Binds the handler on the first call.
            If (Me.GetRecSearchOperationCompleted Is Nothing) Then
                Me.GetRecSearchOperationCompleted = AddressOf Me.OnGetRecSearchOperationCompleted
            End If
            ' Starts the search request asynchronously.
            Me.InvokeAsync("GetRecSearch", New Object() {InfoList, TName, Search, DetailFilter, groupByFields, useCache, cacheSlidingExpirationSeconds, addWhereToFilter, removeDuplicateRecords}, Me.GetRecSearchOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRecSearchOperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler listens.
            If (Not (Me.GetRecSearchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the reply to GetRecSearchCompletedEventArgs.
                RaiseEvent GetRecSearchCompleted(Me, New GetRecSearchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetRecSearchFullQuery", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRecSearchFullQuery(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String) As System.Data.DataSet
            ' Shorter variant of GetRecSearch with only InfoList, TName, Search and DetailFilter.
            ' It passes no caching or grouping options, so whatever the service uses for those
            ' applies.
            Dim results() As Object = Me.Invoke("GetRecSearchFullQuery", New Object() {InfoList, TName, Search, DetailFilter})
            ' DataSet cast; a null result gives Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetRecSearchFullQuery(ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for GetRecSearchFullQuery.
            Return Me.BeginInvoke("GetRecSearchFullQuery", New Object() {InfoList, TName, Search, DetailFilter}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetRecSearchFullQuery(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Returns the DataSet or rethrows the call's fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetRecSearchFullQueryAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String)
            ' Overload with Nothing as the user state.
            Me.GetRecSearchFullQueryAsync(InfoList, TName, Search, DetailFilter, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetRecSearchFullQueryAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal Search As String, ByVal DetailFilter() As String, ByVal userState As Object)
            ' Creates the delegate once per instance.
            If (Me.GetRecSearchFullQueryOperationCompleted Is Nothing) Then
                Me.GetRecSearchFullQueryOperationCompleted = AddressOf Me.OnGetRecSearchFullQueryOperationCompleted
            End If
            ' Queues the request.
            Me.InvokeAsync("GetRecSearchFullQuery", New Object() {InfoList, TName, Search, DetailFilter}, Me.GetRecSearchFullQueryOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRecSearchFullQueryOperationCompleted(ByVal arg As Object)
            ' Skips the event without subscribers.
            If (Not (Me.GetRecSearchFullQueryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the results array to the event arguments.
                RaiseEvent GetRecSearchFullQueryCompleted(Me, New GetRecSearchFullQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/ReadData", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReadData(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, Optional ByVal initializing As Boolean = false) As System.Data.DataSet
            ' initializing is Optional and defaults to False, so ReadData(list) sends False
            ' explicitly; the service always receives both parts.
            Dim results() As Object = Me.Invoke("ReadData", New Object() {InfoList, initializing})
            ' Returns the DataSet, or Nothing for a null result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginReadData(ByVal InfoList() As Byte, ByVal initializing As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Unlike the blocking form, initializing is required here, because the Begin signature
            ' has no optional parameter.
            Return Me.BeginInvoke("ReadData", New Object() {InfoList, initializing}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndReadData(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts element 0 to DataSet after the call completes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReadDataAsync(ByVal InfoList() As Byte, Optional ByVal initializing As Boolean = false)
            ' With two arguments this overload is chosen over the three-argument one, so
            ' ReadDataAsync(list, True) sends True with a Nothing user state.
            Me.ReadDataAsync(InfoList, initializing, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReadDataAsync(ByVal InfoList() As Byte, ByVal initializing As Boolean, ByVal userState As Object)
            ' Both ReadDataAsync overloads arrive here, so the delegate is bound only once.
            If (Me.ReadDataOperationCompleted Is Nothing) Then
                Me.ReadDataOperationCompleted = AddressOf Me.OnReadDataOperationCompleted
            End If
            ' Starts the request; ReadDataCompleted delivers the DataSet.
            Me.InvokeAsync("ReadData", New Object() {InfoList, initializing}, Me.ReadDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnReadDataOperationCompleted(ByVal arg As Object)
            ' Returns early when no handler is attached.
            If (Not (Me.ReadDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps results, error, cancelled flag and state.
                RaiseEvent ReadDataCompleted(Me, New ReadDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/ProcessTable", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProcessTable(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal DSProc As System.Data.DataSet, ByVal TableName As String, ByVal op As Integer) As System.Data.DataSet
            ' Blocking-only operation: no Begin or Async form exists. It sends InfoList, the
            ' DSProc DataSet, TableName and the integer op, and returns the DataSet the service
            ' sends back. The whole DSProc DataSet, schema included, is serialized into the
            ' request.
            Dim results() As Object = Me.Invoke("ProcessTable", New Object() {InfoList, DSProc, TableName, op})
            ' The returned DataSet is a new object; DSProc on the client is not updated by the
            ' reply.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/ProcessTableWithKey", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProcessTableWithKey(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal DSProc As System.Data.DataSet, ByVal TableName As String, ByVal op As Integer, ByVal rowKey() As Object) As System.Data.DataSet
            ' Same as ProcessTable with rowKey appended as a fifth argument, an Object array
            ' serialized element by element. Also blocking-only.
            Dim results() As Object = Me.Invoke("ProcessTableWithKey", New Object() {InfoList, DSProc, TableName, op, rowKey})
            ' Returns the reply DataSet, or Nothing for a null result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/FlushDT", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FlushDT(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String) As System.Data.DataSet
            ' Sends the full DSproc DataSet with TableName. Request size grows with every row in
            ' DSproc, not only with the named table.
            Dim results() As Object = Me.Invoke("FlushDT", New Object() {InfoList, DSproc, TableName})
            ' The reply DataSet is separate from DSproc; callers that want the service's changes
            ' must read them from this return value.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginFlushDT(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; DSproc is serialized when the request is sent, so changes made to it
            ' afterwards are not included.
            Return Me.BeginInvoke("FlushDT", New Object() {InfoList, DSproc, TableName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndFlushDT(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts element 0 to DataSet after EndInvoke.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FlushDTAsync(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String)
            ' Overload passing Nothing as the user state.
            Me.FlushDTAsync(InfoList, DSproc, TableName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FlushDTAsync(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal userState As Object)
            ' Lazily binds the FlushDT handler.
            If (Me.FlushDTOperationCompleted Is Nothing) Then
                Me.FlushDTOperationCompleted = AddressOf Me.OnFlushDTOperationCompleted
            End If
            ' Queues the request; DSproc is serialized before the request goes out.
            Me.InvokeAsync("FlushDT", New Object() {InfoList, DSproc, TableName}, Me.FlushDTOperationCompleted, userState)
        End Sub
        
        Private Sub OnFlushDTOperationCompleted(ByVal arg As Object)
            ' Skips the event without subscribers.
            If (Not (Me.FlushDTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the reply to FlushDTCompletedEventArgs.
                RaiseEvent FlushDTCompleted(Me, New FlushDTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/FlushDTField", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FlushDTField(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal Fieldname As String) As System.Data.DataSet
            ' FlushDT plus a Fieldname string as the fourth argument. The whole DSproc is still
            ' sent.
            Dim results() As Object = Me.Invoke("FlushDTField", New Object() {InfoList, DSproc, TableName, Fieldname})
            ' Returns the DataSet from the service, or Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginFlushDTField(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal Fieldname As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with four arguments in order.
            Return Me.BeginInvoke("FlushDTField", New Object() {InfoList, DSproc, TableName, Fieldname}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndFlushDTField(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Completes the call and casts the result.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FlushDTFieldAsync(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal Fieldname As String)
            ' Overload with no user state.
            Me.FlushDTFieldAsync(InfoList, DSproc, TableName, Fieldname, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FlushDTFieldAsync(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal Fieldname As String, ByVal userState As Object)
            ' Creates the delegate on the first call.
            If (Me.FlushDTFieldOperationCompleted Is Nothing) Then
                Me.FlushDTFieldOperationCompleted = AddressOf Me.OnFlushDTFieldOperationCompleted
            End If
            ' Starts the request asynchronously.
            Me.InvokeAsync("FlushDTField", New Object() {InfoList, DSproc, TableName, Fieldname}, Me.FlushDTFieldOperationCompleted, userState)
        End Sub
        
        Private Sub OnFlushDTFieldOperationCompleted(ByVal arg As Object)
            ' Guard against raising with no handlers.
            If (Not (Me.FlushDTFieldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the results array to the event arguments.
                RaiseEvent FlushDTFieldCompleted(Me, New FlushDTFieldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/FlushDR", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FlushDR(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal Fieldname As String, ByVal RowKeys() As Object) As System.Data.DataSet
            ' Five arguments: FlushDTField's four plus RowKeys, an Object array serialized element
            ' by element under the class's XmlInclude rules.
            Dim results() As Object = Me.Invoke("FlushDR", New Object() {InfoList, DSproc, TableName, Fieldname, RowKeys})
            ' DataSet cast; a null result gives Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginFlushDR(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal Fieldname As String, ByVal RowKeys() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; RowKeys is serialized when the request is sent.
            Return Me.BeginInvoke("FlushDR", New Object() {InfoList, DSproc, TableName, Fieldname, RowKeys}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndFlushDR(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Returns the DataSet or rethrows the call's fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FlushDRAsync(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal Fieldname As String, ByVal RowKeys() As Object)
            ' Overload passing Nothing as the user state.
            Me.FlushDRAsync(InfoList, DSproc, TableName, Fieldname, RowKeys, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FlushDRAsync(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal TableName As String, ByVal Fieldname As String, ByVal RowKeys() As Object, ByVal userState As Object)
            ' Binds OnFlushDROperationCompleted on first use.
            If (Me.FlushDROperationCompleted Is Nothing) Then
                Me.FlushDROperationCompleted = AddressOf Me.OnFlushDROperationCompleted
            End If
            ' Queues the request.
            Me.InvokeAsync("FlushDR", New Object() {InfoList, DSproc, TableName, Fieldname, RowKeys}, Me.FlushDROperationCompleted, userState)
        End Sub
        
        Private Sub OnFlushDROperationCompleted(ByVal arg As Object)
            ' Returns early without subscribers.
            If (Not (Me.FlushDRCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the reply for FlushDRCompletedEventArgs.
                RaiseEvent FlushDRCompleted(Me, New FlushDRCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/UpdateData", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateData(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet) As System.Data.DataSet
            ' Sends InfoList and the whole DSproc DataSet with no table name, so the service
            ' receives every table in it. The reply is a new DataSet.
            Dim results() As Object = Me.Invoke("UpdateData", New Object() {InfoList, DSproc})
            ' Returns the service's DataSet, or Nothing for a null result; DSproc itself is
            ' untouched.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginUpdateData(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for UpdateData.
            Return Me.BeginInvoke("UpdateData", New Object() {InfoList, DSproc}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUpdateData(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts element 0 after the call completes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateDataAsync(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet)
            ' Overload with no user state.
            Me.UpdateDataAsync(InfoList, DSproc, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateDataAsync(ByVal InfoList() As Byte, ByVal DSproc As System.Data.DataSet, ByVal userState As Object)
            ' The delegate is created once.
            If (Me.UpdateDataOperationCompleted Is Nothing) Then
                Me.UpdateDataOperationCompleted = AddressOf Me.OnUpdateDataOperationCompleted
            End If
            ' Starts the update asynchronously; DSproc is serialized before the request goes out.
            Me.InvokeAsync("UpdateData", New Object() {InfoList, DSproc}, Me.UpdateDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateDataOperationCompleted(ByVal arg As Object)
            ' Skips the event with no handlers.
            If (Not (Me.UpdateDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the results array to UpdateDataCompletedEventArgs.
                RaiseEvent UpdateDataCompleted(Me, New UpdateDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/UpdateDataImport", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateDataImport(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal DSP As System.Data.DataSet) As System.Data.DataSet
            ' Same argument shape as UpdateData, but the DataSet parameter is named DSP and the
            ' service operation is UpdateDataImport. The element name in the request follows the
            ' parameter name, so renaming DSP would change the XML the service receives.
            Dim results() As Object = Me.Invoke("UpdateDataImport", New Object() {InfoList, DSP})
            ' Returns the reply DataSet, or Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginUpdateDataImport(ByVal InfoList() As Byte, ByVal DSP As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for UpdateDataImport.
            Return Me.BeginInvoke("UpdateDataImport", New Object() {InfoList, DSP}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUpdateDataImport(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Casts the reply after EndInvoke.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateDataImportAsync(ByVal InfoList() As Byte, ByVal DSP As System.Data.DataSet)
            ' Overload passing Nothing as the user state.
            Me.UpdateDataImportAsync(InfoList, DSP, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateDataImportAsync(ByVal InfoList() As Byte, ByVal DSP As System.Data.DataSet, ByVal userState As Object)
            ' Lazily binds the import completion handler.
            If (Me.UpdateDataImportOperationCompleted Is Nothing) Then
                Me.UpdateDataImportOperationCompleted = AddressOf Me.OnUpdateDataImportOperationCompleted
            End If
            ' Queues the import request.
            Me.InvokeAsync("UpdateDataImport", New Object() {InfoList, DSP}, Me.UpdateDataImportOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateDataImportOperationCompleted(ByVal arg As Object)
            ' Guard for no subscribers.
            If (Not (Me.UpdateDataImportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the results for UpdateDataImportCompletedEventArgs.
                RaiseEvent UpdateDataImportCompleted(Me, New UpdateDataImportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetRowsCount", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRowsCount(<System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal InfoList() As Byte, ByVal TName As String, ByVal Filter As String) As Integer
            ' Sends InfoList, TName and Filter and returns an Integer row count.
            Dim results() As Object = Me.Invoke("GetRowsCount", New Object() {InfoList, TName, Filter})
            ' Worked case: a reply of 250 unboxes to 250. A Nothing element would become 0, the
            ' same value as an empty table.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginGetRowsCount(ByVal InfoList() As Byte, ByVal TName As String, ByVal Filter As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; the three arguments keep their order.
            Return Me.BeginInvoke("GetRowsCount", New Object() {InfoList, TName, Filter}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetRowsCount(ByVal asyncResult As System.IAsyncResult) As Integer
            ' Unboxes the Integer, or rethrows the call's fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetRowsCountAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal Filter As String)
            ' Overload with Nothing as the user state.
            Me.GetRowsCountAsync(InfoList, TName, Filter, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetRowsCountAsync(ByVal InfoList() As Byte, ByVal TName As String, ByVal Filter As String, ByVal userState As Object)
            ' Binds the handler on the first call.
            If (Me.GetRowsCountOperationCompleted Is Nothing) Then
                Me.GetRowsCountOperationCompleted = AddressOf Me.OnGetRowsCountOperationCompleted
            End If
            ' Starts the count request.
            Me.InvokeAsync("GetRowsCount", New Object() {InfoList, TName, Filter}, Me.GetRowsCountOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRowsCountOperationCompleted(ByVal arg As Object)
            ' Does nothing without handlers.
            If (Not (Me.GetRowsCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The count stays boxed in the results array passed to the event arguments.
                RaiseEvent GetRowsCountCompleted(Me, New GetRowsCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetIndexes", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetIndexes(ByVal TName As String) As String()
            ' Table-metadata call with TName as its only argument; it returns a string array, or
            ' Nothing for a null result.
            Dim results() As Object = Me.Invoke("GetIndexes", New Object() {TName})
            ' String() cast of element 0.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Function BeginGetIndexes(ByVal TName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for GetIndexes.
            Return Me.BeginInvoke("GetIndexes", New Object() {TName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetIndexes(ByVal asyncResult As System.IAsyncResult) As String()
            ' Casts the reply after the call completes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetIndexesAsync(ByVal TName As String)
            ' Overload with no user state.
            Me.GetIndexesAsync(TName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetIndexesAsync(ByVal TName As String, ByVal userState As Object)
            ' Creates the delegate once per instance.
            If (Me.GetIndexesOperationCompleted Is Nothing) Then
                Me.GetIndexesOperationCompleted = AddressOf Me.OnGetIndexesOperationCompleted
            End If
            ' Queues the request.
            Me.InvokeAsync("GetIndexes", New Object() {TName}, Me.GetIndexesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetIndexesOperationCompleted(ByVal arg As Object)
            ' Returns early without subscribers.
            If (Not (Me.GetIndexesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the reply to GetIndexesCompletedEventArgs.
                RaiseEvent GetIndexesCompleted(Me, New GetIndexesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetExplicitList", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetExplicitList(ByVal TName As String) As String()
            ' Same shape as GetIndexes: TName in, string array out, sent to GetExplicitList.
            Dim results() As Object = Me.Invoke("GetExplicitList", New Object() {TName})
            ' A null result reaches the caller as Nothing.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Function BeginGetExplicitList(ByVal TName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for GetExplicitList.
            Return Me.BeginInvoke("GetExplicitList", New Object() {TName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetExplicitList(ByVal asyncResult As System.IAsyncResult) As String()
            ' Casts element 0 to String() after EndInvoke.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetExplicitListAsync(ByVal TName As String)
            ' Overload passing Nothing as the user state.
            Me.GetExplicitListAsync(TName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetExplicitListAsync(ByVal TName As String, ByVal userState As Object)
            ' Binds the completion handler once.
            If (Me.GetExplicitListOperationCompleted Is Nothing) Then
                Me.GetExplicitListOperationCompleted = AddressOf Me.OnGetExplicitListOperationCompleted
            End If
            ' Starts the request asynchronously.
            Me.InvokeAsync("GetExplicitList", New Object() {TName}, Me.GetExplicitListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetExplicitListOperationCompleted(ByVal arg As Object)
            ' Skips raising with no handlers.
            If (Not (Me.GetExplicitListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the results to the event arguments.
                RaiseEvent GetExplicitListCompleted(Me, New GetExplicitListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetHeaderList", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHeaderList(ByVal TName As String) As String()
            ' TName in, string array out, for GetHeaderList.
            Dim results() As Object = Me.Invoke("GetHeaderList", New Object() {TName})
            ' String() cast; check for Nothing before use.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Function BeginGetHeaderList(ByVal TName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for GetHeaderList.
            Return Me.BeginInvoke("GetHeaderList", New Object() {TName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetHeaderList(ByVal asyncResult As System.IAsyncResult) As String()
            ' Returns the array or rethrows the fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetHeaderListAsync(ByVal TName As String)
            ' Overload with no user state.
            Me.GetHeaderListAsync(TName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetHeaderListAsync(ByVal TName As String, ByVal userState As Object)
            ' Lazily binds the handler.
            If (Me.GetHeaderListOperationCompleted Is Nothing) Then
                Me.GetHeaderListOperationCompleted = AddressOf Me.OnGetHeaderListOperationCompleted
            End If
            ' Queues the request.
            Me.InvokeAsync("GetHeaderList", New Object() {TName}, Me.GetHeaderListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetHeaderListOperationCompleted(ByVal arg As Object)
            ' Guard for no subscribers.
            If (Not (Me.GetHeaderListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the reply for GetHeaderListCompletedEventArgs.
                RaiseEvent GetHeaderListCompleted(Me, New GetHeaderListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetFKList", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFKList(ByVal TName As String) As String()
            ' TName in, string array out, for GetFKList, the last of the four metadata lookups
            ' sharing this shape.
            Dim results() As Object = Me.Invoke("GetFKList", New Object() {TName})
            ' A null result comes back as Nothing.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Function BeginGetFKList(ByVal TName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for GetFKList.
            Return Me.BeginInvoke("GetFKList", New Object() {TName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetFKList(ByVal asyncResult As System.IAsyncResult) As String()
            ' Casts the reply once the call ends.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFKListAsync(ByVal TName As String)
            ' Overload passing Nothing as the user state.
            Me.GetFKListAsync(TName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFKListAsync(ByVal TName As String, ByVal userState As Object)
            ' Creates the delegate on the first call.
            If (Me.GetFKListOperationCompleted Is Nothing) Then
                Me.GetFKListOperationCompleted = AddressOf Me.OnGetFKListOperationCompleted
            End If
            ' Starts the request.
            Me.InvokeAsync("GetFKList", New Object() {TName}, Me.GetFKListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFKListOperationCompleted(ByVal arg As Object)
            ' Returns early when no handler is attached.
            If (Not (Me.GetFKListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards results, error, cancelled flag and state.
                RaiseEvent GetFKListCompleted(Me, New GetFKListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/AdminService", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AdminService(ByVal DBName As String, ByVal opType As Integer) As System.Data.DataSet
            ' Sends DBName and the integer opType and returns a DataSet. The proxy passes opType
            ' through unchecked, so any Integer reaches the service.
            Dim results() As Object = Me.Invoke("AdminService", New Object() {DBName, opType})
            ' DataSet cast; a null result gives Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginAdminService(ByVal DBName As String, ByVal opType As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for AdminService.
            Return Me.BeginInvoke("AdminService", New Object() {DBName, opType}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAdminService(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Returns the DataSet or rethrows the call's fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AdminServiceAsync(ByVal DBName As String, ByVal opType As Integer)
            ' Overload with no user state.
            Me.AdminServiceAsync(DBName, opType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AdminServiceAsync(ByVal DBName As String, ByVal opType As Integer, ByVal userState As Object)
            ' Binds the handler once.
            If (Me.AdminServiceOperationCompleted Is Nothing) Then
                Me.AdminServiceOperationCompleted = AddressOf Me.OnAdminServiceOperationCompleted
            End If
            ' Queues the admin request.
            Me.InvokeAsync("AdminService", New Object() {DBName, opType}, Me.AdminServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnAdminServiceOperationCompleted(ByVal arg As Object)
            ' Skips the event with no subscribers.
            If (Not (Me.AdminServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the reply to AdminServiceCompletedEventArgs.
                RaiseEvent AdminServiceCompleted(Me, New AdminServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetLicenseInfo", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenseInfo() As <System.Xml.Serialization.XmlElement(DataType:="base64Binary")> Byte()
            ' Parameterless call whose result is declared as base64Binary, so the serializer
            ' decodes the text back into bytes. The bytes are returned as received and not
            ' interpreted here.
            Dim results() As Object = Me.Invoke("GetLicenseInfo", New Object(-1) {})
            ' Byte() cast; a null result gives Nothing rather than an empty array.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Function BeginGetLicenseInfo(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with no request arguments.
            Return Me.BeginInvoke("GetLicenseInfo", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetLicenseInfo(ByVal asyncResult As System.IAsyncResult) As Byte()
            ' Casts element 0 to Byte() after EndInvoke; the base64 attribute on the blocking
            ' method governs decoding here too.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLicenseInfoAsync()
            ' Overload with no user state.
            Me.GetLicenseInfoAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLicenseInfoAsync(ByVal userState As Object)
            ' Creates the delegate on first use.
            If (Me.GetLicenseInfoOperationCompleted Is Nothing) Then
                Me.GetLicenseInfoOperationCompleted = AddressOf Me.OnGetLicenseInfoOperationCompleted
            End If
            ' Sends an empty argument array.
            Me.InvokeAsync("GetLicenseInfo", New Object(-1) {}, Me.GetLicenseInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenseInfoOperationCompleted(ByVal arg As Object)
            ' Returns early when no one listens.
            If (Not (Me.GetLicenseInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the byte array, still inside the results array, to the event arguments.
                RaiseEvent GetLicenseInfoCompleted(Me, New GetLicenseInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/DeleteServerAdminName", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteServerAdminName(ByVal strName As String) As Boolean
            ' Sends strName and returns the service's Boolean.
            Dim results() As Object = Me.Invoke("DeleteServerAdminName", New Object() {strName})
            ' A Nothing element would convert to False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginDeleteServerAdminName(ByVal strName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for DeleteServerAdminName.
            Return Me.BeginInvoke("DeleteServerAdminName", New Object() {strName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndDeleteServerAdminName(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Unboxes the Boolean or rethrows the fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteServerAdminNameAsync(ByVal strName As String)
            ' Overload passing Nothing as the user state.
            Me.DeleteServerAdminNameAsync(strName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteServerAdminNameAsync(ByVal strName As String, ByVal userState As Object)
            ' Binds the handler on the first call.
            If (Me.DeleteServerAdminNameOperationCompleted Is Nothing) Then
                Me.DeleteServerAdminNameOperationCompleted = AddressOf Me.OnDeleteServerAdminNameOperationCompleted
            End If
            ' Queues the request.
            Me.InvokeAsync("DeleteServerAdminName", New Object() {strName}, Me.DeleteServerAdminNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteServerAdminNameOperationCompleted(ByVal arg As Object)
            ' Guard against raising with no handlers.
            If (Not (Me.DeleteServerAdminNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the reply for DeleteServerAdminNameCompletedEventArgs.
                RaiseEvent DeleteServerAdminNameCompleted(Me, New DeleteServerAdminNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/clearLog", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub clearLog()
            ' Parameterless call with no return value. The reply array is ignored, and faults are
            ' thrown here.
            Me.Invoke("clearLog", New Object(-1) {})
        End Sub
        
        '''<remarks/>
        Public Function BeginclearLog(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with no request arguments; the method name starts with a lower-case c,
            ' matching the service operation.
            Return Me.BeginInvoke("clearLog", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndclearLog(ByVal asyncResult As System.IAsyncResult)
            ' Completes the call; it only rethrows a fault if one occurred.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub clearLogAsync()
            ' Overload with no user state.
            Me.clearLogAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub clearLogAsync(ByVal userState As Object)
            ' Lazily binds OnclearLogOperationCompleted.
            If (Me.clearLogOperationCompleted Is Nothing) Then
                Me.clearLogOperationCompleted = AddressOf Me.OnclearLogOperationCompleted
            End If
            ' Starts the request with an empty argument array.
            Me.InvokeAsync("clearLog", New Object(-1) {}, Me.clearLogOperationCompleted, userState)
        End Sub
        
        Private Sub OnclearLogOperationCompleted(ByVal arg As Object)
            ' Skips the event without subscribers.
            If (Not (Me.clearLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Plain AsyncCompletedEventArgs, because clearLog has no result; handlers see only
                ' the error, cancelled flag and state.
                RaiseEvent clearLogCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/printLog", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub printLog(ByVal filename As String)
            ' Sends filename and waits. There is no result, so faults are the only outcome a
            ' caller can observe.
            Me.Invoke("printLog", New Object() {filename})
        End Sub
        
        '''<remarks/>
        Public Function BeginprintLog(ByVal filename As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form for printLog.
            Return Me.BeginInvoke("printLog", New Object() {filename}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndprintLog(ByVal asyncResult As System.IAsyncResult)
            ' Finishes the call and rethrows any fault.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub printLogAsync(ByVal filename As String)
            ' Overload passing Nothing as the user state.
            Me.printLogAsync(filename, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub printLogAsync(ByVal filename As String, ByVal userState As Object)
            ' Creates the delegate once.
            If (Me.printLogOperationCompleted Is Nothing) Then
                Me.printLogOperationCompleted = AddressOf Me.OnprintLogOperationCompleted
            End If
            ' Queues the request with filename as its single argument.
            Me.InvokeAsync("printLog", New Object() {filename}, Me.printLogOperationCompleted, userState)
        End Sub
        
        Private Sub OnprintLogOperationCompleted(ByVal arg As Object)
            ' Does nothing without handlers.
            If (Not (Me.printLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Uses plain AsyncCompletedEventArgs, as for the other operations without a
                ' result.
                RaiseEvent printLogCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/miwebservice64/MIWebService/GetPwd", RequestNamespace:="http://tempuri.org/miwebservice64/MIWebService", ResponseNamespace:="http://tempuri.org/miwebservice64/MIWebService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPwd(ByVal userId As String, ByVal encryptedData As String, ByVal company As String) As String
            ' Sends userId, encryptedData and company in that order, all as String, so a swap
            ' compiles without warning. Returns the service's string, or Nothing for a null
            ' result.
            Dim results() As Object = Me.Invoke("GetPwd", New Object() {userId, encryptedData, company})
            ' String cast of element 0, with no other processing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetPwd(ByVal userId As String, ByVal encryptedData As String, ByVal company As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form; the three strings keep the blocking call's order.
            Return Me.BeginInvoke("GetPwd", New Object() {userId, encryptedData, company}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetPwd(ByVal asyncResult As System.IAsyncResult) As String
            ' Returns the string once the reply is in, or rethrows the fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPwdAsync(ByVal userId As String, ByVal encryptedData As String, ByVal company As String)
            ' Overload with Nothing as the user state.
            Me.GetPwdAsync(userId, encryptedData, company, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPwdAsync(ByVal userId As String, ByVal encryptedData As String, ByVal company As String, ByVal userState As Object)
            ' Binds the handler on the first call.
            If (Me.GetPwdOperationCompleted Is Nothing) Then
                Me.GetPwdOperationCompleted = AddressOf Me.OnGetPwdOperationCompleted
            End If
            ' Starts the request asynchronously.
            Me.InvokeAsync("GetPwd", New Object() {userId, encryptedData, company}, Me.GetPwdOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPwdOperationCompleted(ByVal arg As Object)
            ' Returns early when no handler is attached.
            If (Not (Me.GetPwdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the reply to GetPwdCompletedEventArgs.
                RaiseEvent GetPwdCompleted(Me, New GetPwdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Exposes the base class's cancellation publicly. It cancels only the client-side wait
            ' for the pending Async call whose user state matches, and that call's completed event
            ' then reports Cancelled. Begin/End calls and blocking calls are not affected.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address points at a development web server on this machine. The rule
        ''' is host "localhost" compared ordinally and ignoring case, with a port of 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False before System.Uri is built. The second test compares
            ' references with Is, not string contents.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Parsing requires an absolute URI; a relative or malformed value throws
            ' UriFormatException, and the exception propagates to the Url setter or the
            ' constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' True means a local development server, which makes the constructor enable
                ' default credentials automatically.
                Return true
            End If
            ' Every other address is treated as not local, leaving credentials as they are.
            Return false
        End Function
    End Class
    
End Namespace
