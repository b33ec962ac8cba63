Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace localhost
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SBMRegistrationSoap", [Namespace]:="http://tempuri.org/SBMRegService/SBMRegistration")>  _
    Partial Public Class SBMRegistration
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The completion delegates are created on the first event-based call to each operation and
        ''' reused after that. InvokeAsync calls them when the request finishes, and each one turns
        ''' the outcome into its operation's Completed event.
        ''' </summary>
        Private ActivateSBMOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLicensesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateCompanyInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckForAlertsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This flag is true once the caller has set UseDefaultCredentials, or once the constructor
        ''' decides the default endpoint is not local. When it is true, the Url setter leaves the
        ''' credential setting alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The default endpoint is localhost without a port, so its port is 80.
        ''' IsLocalFileSystemWebService needs a port of 1024 or higher, so it returns false here.
        ''' The Else branch then runs, and default credentials stay off.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = "http://localhost/sbmregservice/sbmregservice.asmx"
            ' Only a localhost endpoint on a high port gets default credentials automatically.
            ' That choice is marked as not explicit, so a later Url change may undo it.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Url shadows the base property so the setter can adjust credentials before storing the
        ''' new address.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are cleared only when all three hold: the current URL is a
                ' local high-port one, the caller never chose credentials, and the new URL is not
                ' local. For example, moving from localhost on port 8080 to a remote host turns
                ' them off. Because of AndAlso, value is parsed only when the first two checks
                ' pass, so a malformed value can throw only in that case.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This shadows the base property so that any assignment, even of the current value, is
        ''' recorded as explicit. After that, Url changes never override it.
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
        
        Public Event ActivateSBMCompleted As ActivateSBMCompletedEventHandler
        
        Public Event GetLicensesCompleted As GetLicensesCompletedEventHandler
        
        Public Event UpdateCompanyInfoCompleted As UpdateCompanyInfoCompletedEventHandler
        
        Public Event CheckForAlertsCompleted As CheckForAlertsCompletedEventHandler
        
        ''' <summary>
        ''' The call is sent synchronously with the action and namespaces in the attribute.
        ''' regValues is wrapped as a single literal element. Invoke returns the deserialized return
        ''' value in slot 0, and a SOAP fault or transport error surfaces here as an exception.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SBMRegService/SBMRegistration/ActivateSBM", RequestNamespace:="http://tempuri.org/SBMRegService/SBMRegistration", ResponseNamespace:="http://tempuri.org/SBMRegService/SBMRegistration", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateSBM(ByVal regValues() As String) As String()
            Dim results() As Object = Me.Invoke("ActivateSBM", New Object() {regValues})
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' This starts the request without blocking. The result or any error comes back only
        ''' through EndActivateSBM, called with the IAsyncResult returned here.
        ''' </summary>
        Public Function BeginActivateSBM(ByVal regValues() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivateSBM", New Object() {regValues}, callback, asyncState)
        End Function
        
        Public Function EndActivateSBM(ByVal asyncResult As System.IAsyncResult) As String()
            ' EndInvoke blocks until the request is done and rethrows any failure. Slot 0 is cast
            ' to the same String array as the synchronous call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' This passes Nothing as userState. Calls started this way cannot be told apart in the
        ''' Completed event or picked out by CancelAsync.
        ''' </summary>
        Public Overloads Sub ActivateSBMAsync(ByVal regValues() As String)
            Me.ActivateSBMAsync(regValues, Nothing)
        End Sub
        
        ''' <summary>
        ''' This is the event-based variant. It returns at once, and the outcome arrives through
        ''' ActivateSBMCompleted, with userState handed back unchanged in the event arguments.
        ''' </summary>
        Public Overloads Sub ActivateSBMAsync(ByVal regValues() As String, ByVal userState As Object)
            If (Me.ActivateSBMOperationCompleted Is Nothing) Then
                Me.ActivateSBMOperationCompleted = AddressOf Me.OnActivateSBMOperationCompleted
            End If
            Me.InvokeAsync("ActivateSBM", New Object() {regValues}, Me.ActivateSBMOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateSBMOperationCompleted(ByVal arg As Object)
            ' ActivateSBMCompletedEvent is the hidden field behind the event. When no handler is
            ' attached, the result is dropped without building event arguments.
            If (Not (Me.ActivateSBMCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors and cancellation are carried in the arguments and not thrown. A handler
                ' sees them only through Error and Cancelled, or when it reads Result.
                RaiseEvent ActivateSBMCompleted(Me, New ActivateSBMCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' recordId, mode and sbmVersion are sent in this order as three wrapped elements. The
        ''' response is deserialized into a DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SBMRegService/SBMRegistration/GetLicenses", RequestNamespace:="http://tempuri.org/SBMRegService/SBMRegistration", ResponseNamespace:="http://tempuri.org/SBMRegService/SBMRegistration", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenses(ByVal recordId As String, ByVal mode As Integer, ByVal sbmVersion As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetLicenses", New Object() {recordId, mode, sbmVersion})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' BeginGetLicenses works like the ActivateSBM Begin/End pair. EndGetLicenses must receive
        ''' this IAsyncResult and returns the DataSet or rethrows the failure.
        ''' </summary>
        Public Function BeginGetLicenses(ByVal recordId As String, ByVal mode As Integer, ByVal sbmVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetLicenses", New Object() {recordId, mode, sbmVersion}, callback, asyncState)
        End Function
        
        Public Function EndGetLicenses(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub GetLicensesAsync(ByVal recordId As String, ByVal mode As Integer, ByVal sbmVersion As String)
            Me.GetLicensesAsync(recordId, mode, sbmVersion, Nothing)
        End Sub
        
        ''' <summary>
        ''' The completion delegate is created once and shared by every pending GetLicenses call.
        ''' Concurrent calls are told apart only by userState.
        ''' </summary>
        Public Overloads Sub GetLicensesAsync(ByVal recordId As String, ByVal mode As Integer, ByVal sbmVersion As String, ByVal userState As Object)
            If (Me.GetLicensesOperationCompleted Is Nothing) Then
                Me.GetLicensesOperationCompleted = AddressOf Me.OnGetLicensesOperationCompleted
            End If
            Me.InvokeAsync("GetLicenses", New Object() {recordId, mode, sbmVersion}, Me.GetLicensesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicensesOperationCompleted(ByVal arg As Object)
            ' When nothing is subscribed to GetLicensesCompleted, the completed call's data is
            ' discarded.
            If (Not (Me.GetLicensesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicensesCompleted(Me, New GetLicensesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The single wrapped string array is sent, and slot 0 of the response is converted to an
        ''' Integer. Any failure is thrown from Invoke before the conversion.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SBMRegService/SBMRegistration/UpdateCompanyInfo", RequestNamespace:="http://tempuri.org/SBMRegService/SBMRegistration", ResponseNamespace:="http://tempuri.org/SBMRegService/SBMRegistration", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateCompanyInfo(ByVal regValues() As String) As Integer
            Dim results() As Object = Me.Invoke("UpdateCompanyInfo", New Object() {regValues})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' BeginUpdateCompanyInfo must be paired with EndUpdateCompanyInfo using the returned
        ''' IAsyncResult. The Integer result and any exception appear only there.
        ''' </summary>
        Public Function BeginUpdateCompanyInfo(ByVal regValues() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UpdateCompanyInfo", New Object() {regValues}, callback, asyncState)
        End Function
        
        Public Function EndUpdateCompanyInfo(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub UpdateCompanyInfoAsync(ByVal regValues() As String)
            Me.UpdateCompanyInfoAsync(regValues, Nothing)
        End Sub
        
        ''' <summary>
        ''' This returns at once. UpdateCompanyInfoCompleted reports the Integer result along with
        ''' the same userState.
        ''' </summary>
        Public Overloads Sub UpdateCompanyInfoAsync(ByVal regValues() As String, ByVal userState As Object)
            If (Me.UpdateCompanyInfoOperationCompleted Is Nothing) Then
                Me.UpdateCompanyInfoOperationCompleted = AddressOf Me.OnUpdateCompanyInfoOperationCompleted
            End If
            Me.InvokeAsync("UpdateCompanyInfo", New Object() {regValues}, Me.UpdateCompanyInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateCompanyInfoOperationCompleted(ByVal arg As Object)
            ' The completion arguments are built only if a handler is subscribed.
            If (Not (Me.UpdateCompanyInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateCompanyInfoCompleted(Me, New UpdateCompanyInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only recordId is sent. Slot 0 of the response is cast to a DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SBMRegService/SBMRegistration/CheckForAlerts", RequestNamespace:="http://tempuri.org/SBMRegService/SBMRegistration", ResponseNamespace:="http://tempuri.org/SBMRegService/SBMRegistration", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckForAlerts(ByVal recordId As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("CheckForAlerts", New Object() {recordId})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' This follows the same Begin/End pattern as the other operations. EndCheckForAlerts
        ''' blocks until the response arrives.
        ''' </summary>
        Public Function BeginCheckForAlerts(ByVal recordId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckForAlerts", New Object() {recordId}, callback, asyncState)
        End Function
        
        Public Function EndCheckForAlerts(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CheckForAlertsAsync(ByVal recordId As String)
            Me.CheckForAlertsAsync(recordId, Nothing)
        End Sub
        
        ''' <summary>
        ''' This uses the same lazy delegate and userState scheme as the other event-based calls.
        ''' </summary>
        Public Overloads Sub CheckForAlertsAsync(ByVal recordId As String, ByVal userState As Object)
            If (Me.CheckForAlertsOperationCompleted Is Nothing) Then
                Me.CheckForAlertsOperationCompleted = AddressOf Me.OnCheckForAlertsOperationCompleted
            End If
            Me.InvokeAsync("CheckForAlerts", New Object() {recordId}, Me.CheckForAlertsOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckForAlertsOperationCompleted(ByVal arg As Object)
            ' With no subscriber to CheckForAlertsCompleted, the completed call's result is
            ' ignored.
            If (Not (Me.CheckForAlertsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckForAlertsCompleted(Me, New CheckForAlertsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This cancels a pending event-based call that was started with the same userState. Its
        ''' Completed event then reports Cancelled instead of a result. It has no effect on calls
        ''' made through Invoke or BeginInvoke.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' This returns true only when the host is "localhost", compared case-insensitively, and
        ''' the port is 1024 or above. For example, localhost on port 80 gives false, and localhost
        ''' on port 8080 gives true. A URL that Uri cannot parse, such as a relative one, makes the
        ''' constructor throw instead of returning false.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ActivateSBMCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the response array from InvokeCompletedEventArgs. Slot 0 is the operation's
        ''' return value.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading Result after a failure or cancellation throws instead of returning data.
        ''' RaiseExceptionIfNecessary throws InvalidOperationException when Cancelled is set, or a
        ''' TargetInvocationException wrapping Error. Handlers should check Error and Cancelled
        ''' first.
        ''' </summary>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetLicensesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This keeps the GetLicenses response array as received, and its first element is returned
        ''' as the DataSet.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' This throws when Error is set or the call was cancelled. Otherwise it casts slot 0 to
        ''' DataSet.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UpdateCompanyInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the UpdateCompanyInfo response array, whose first element is the Integer
        ''' result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A failed or cancelled call throws here before the conversion to Integer is tried.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CheckForAlertsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the CheckForAlerts response array, and element 0 is the alerts DataSet.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' As with the other Result properties, this checks Error and Cancelled before reading slot
        ''' 0, so it never returns data from a failed call.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
End Namespace
