' Calls a remote SOAP fax service over HTTP to send, cancel, query and resend faxes, using the
' platform's SoapHttpClientProtocol for serialization and transport. Each of the four operations
' comes in three forms: a blocking call, a Begin/End pair built on IAsyncResult, and an
' event-based Async method whose completion raises a matching Completed event. Every form reads
' the response as an object array where index 0 is the declared return value and later indices
' fill the ByRef outputs in response order. The four event-args classes wrap that same array, and
' their properties throw the stored error before reading from it.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), System.Web.Services.WebServiceBindingAttribute(Name:="SendFaxManagerSoapBinding", [Namespace]:="http://services.webtools.easylink.com/SendFaxManagement/Description")> _
Public Class SendFaxManagerSoapBinding
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Completion callbacks for the event-based calls, created the first time each Async method
    ''' runs and reused afterwards so one delegate per operation serves every call on this instance.
    ''' </summary>
    Private SendFaxOperationCompleted As System.Threading.SendOrPostCallback

    Private KillFaxOperationCompleted As System.Threading.SendOrPostCallback

    Private QueryFaxOperationCompleted As System.Threading.SendOrPostCallback

    Private ResendFaxOperationCompleted As System.Threading.SendOrPostCallback

    ''' <summary>
    ''' No endpoint is set here, so callers must assign Url (and any credentials or timeout) on the
    ''' instance before invoking an operation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Raised only by the event-based Async methods; the blocking and Begin/End forms never fire
    ''' these events.
    ''' </summary>
    Public Event SendFaxCompleted As SendFaxCompletedEventHandler

    Public Event KillFaxCompleted As KillFaxCompletedEventHandler

    Public Event QueryFaxCompleted As QueryFaxCompletedEventHandler

    Public Event ResendFaxCompleted As ResendFaxCompletedEventHandler

    ''' <summary>
    ''' The SOAP action and namespaces here, together with Wrapped/Literal style, decide the request
    ''' envelope; the Begin and Async variants pass the name "SendFax" so they reuse this metadata,
    ''' which means renaming this method breaks all three forms.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.webtools.easylink.com/SendFaxManagement/Description/SendFax", RequestElementName:="SendFax", RequestNamespace:="http://services.webtools.easylink.com/SendFaxManagement/Description", ResponseNamespace:="http://services.webtools.easylink.com/SendFaxManagement/Types", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function SendFax(ByVal emailAddress As String, ByVal password As String, ByVal destination As String, ByVal accountCode As String, ByVal userCode As String, <System.Xml.Serialization.XmlArrayItemAttribute("data", IsNullable:=False)> ByVal faxDataFiles() As Data, ByVal TSI As String, ByVal alternateDeliveryNotice As String, ByVal deliveryNoticeType As String, ByVal faxResolution As String, ByVal [to] As String, ByVal [from] As String) As <System.Xml.Serialization.XmlElementAttribute("TransactionId")> String
        ' The array order must match this method's parameter order, because the base class
        ' serializes the values positionally against the declared parameters.
        Dim results() As Object = Me.Invoke("SendFax", New Object() {emailAddress, password, destination, accountCode, userCode, faxDataFiles, TSI, alternateDeliveryNotice, deliveryNoticeType, faxResolution, [to], [from]})
        ' The response has a single element, read under the name TransactionId, so index 0 is the
        ' only result.
        Return CType(results(0), String)
    End Function

    ''' <summary>
    ''' Starts the same request without blocking; the caller must later pass the returned
    ''' IAsyncResult to EndSendFax to get the transaction id or the thrown fault.
    ''' </summary>
    Public Function BeginSendFax(ByVal emailAddress As String, ByVal password As String, ByVal Destination As String, ByVal AccountCode As String, ByVal userCode As String, ByVal FaxDataFiles() As Data, ByVal TSI As String, ByVal AlternateDeliveryNotice As String, ByVal DeliveryNoticeType As String, ByVal FaxResolution As String, ByVal [To] As String, ByVal From As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SendFax", New Object() {emailAddress, password, Destination, AccountCode, userCode, FaxDataFiles, TSI, AlternateDeliveryNotice, DeliveryNoticeType, FaxResolution, [To], From}, callback, asyncState)
    End Function

    ''' <summary>
    ''' EndInvoke blocks until the call finishes and rethrows any transport or SOAP fault here
    ''' rather than in BeginSendFax.
    ''' </summary>
    Public Function EndSendFax(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), String)
    End Function

    ''' <summary>
    ''' Passing Nothing as userState means this call cannot be targeted by CancelAsync.
    ''' </summary>
    Public Overloads Sub SendFaxAsync(ByVal emailAddress As String, ByVal password As String, ByVal Destination As String, ByVal AccountCode As String, ByVal userCode As String, ByVal FaxDataFiles() As Data, ByVal TSI As String, ByVal AlternateDeliveryNotice As String, ByVal DeliveryNoticeType As String, ByVal FaxResolution As String, ByVal [To] As String, ByVal From As String)
        Me.SendFaxAsync(emailAddress, password, Destination, AccountCode, userCode, FaxDataFiles, TSI, AlternateDeliveryNotice, DeliveryNoticeType, FaxResolution, [To], From, Nothing)
    End Sub

    Public Overloads Sub SendFaxAsync(ByVal emailAddress As String, ByVal password As String, ByVal Destination As String, ByVal AccountCode As String, ByVal userCode As String, ByVal FaxDataFiles() As Data, ByVal TSI As String, ByVal AlternateDeliveryNotice As String, ByVal DeliveryNoticeType As String, ByVal FaxResolution As String, ByVal [To] As String, ByVal From As String, ByVal userState As Object)
        ' Lazy creation of the cached callback: the first call sets it, and later calls reuse the
        ' same delegate.
        If (Me.SendFaxOperationCompleted Is Nothing) Then
            Me.SendFaxOperationCompleted = AddressOf Me.OnSendFaxOperationCompleted
        End If
        ' InvokeAsync returns at once and later runs the cached callback with an
        ' InvokeCompletedEventArgs, using the synchronization context captured when the call
        ' began; userState identifies this call for CancelAsync.
        Me.InvokeAsync("SendFax", New Object() {emailAddress, password, Destination, AccountCode, userCode, FaxDataFiles, TSI, AlternateDeliveryNotice, DeliveryNoticeType, FaxResolution, [To], From}, Me.SendFaxOperationCompleted, userState)
    End Sub

    Private Sub OnSendFaxOperationCompleted(ByVal arg As Object)
        ' SendFaxCompletedEvent is the hidden field behind the event, so when no handler is
        ' attached the result is dropped without building event args.
        If (Not (Me.SendFaxCompletedEvent) Is Nothing) Then
            ' The base class always passes InvokeCompletedEventArgs here; its Results may be empty
            ' when Error is set, which is why the event-args properties check for errors first.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SendFaxCompleted(Me, New SendFaxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Same binding as SendFax; the response is a Status element plus a failure reason.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.webtools.easylink.com/SendFaxManagement/Description/KillFax", RequestElementName:="KillFax", RequestNamespace:="http://services.webtools.easylink.com/SendFaxManagement/Description", ResponseNamespace:="http://services.webtools.easylink.com/SendFaxManagement/Types", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function KillFax(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String, ByRef failureReason As String) As <System.Xml.Serialization.XmlElementAttribute("Status")> String
        ' Only the three request values are sent; failureReason is an output and is not part of
        ' the request array.
        Dim results() As Object = Me.Invoke("KillFax", New Object() {emailAddress, password, userCode})
        ' Example: a response array {status, reason} gives reason to failureReason from index 1
        ' and status as the return value from index 0.
        failureReason = CType(results(1), String)
        Return CType(results(0), String)
    End Function

    ''' <summary>
    ''' The Begin form takes no failureReason; it is returned through EndKillFax instead.
    ''' </summary>
    Public Function BeginKillFax(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("KillFax", New Object() {emailAddress, password, userCode}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Must receive the IAsyncResult from BeginKillFax; it fills FailureReason from index 1 the
    ''' same way the blocking form does.
    ''' </summary>
    Public Function EndKillFax(ByVal asyncResult As System.IAsyncResult, ByRef FailureReason As String) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        FailureReason = CType(results(1), String)
        Return CType(results(0), String)
    End Function

    ''' <summary>
    ''' Overload with no user state, so cancellation cannot find this call.
    ''' </summary>
    Public Overloads Sub KillFaxAsync(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String)
        Me.KillFaxAsync(emailAddress, password, userCode, Nothing)
    End Sub

    Public Overloads Sub KillFaxAsync(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String, ByVal userState As Object)
        ' Same lazy caching of the completion delegate as for SendFax.
        If (Me.KillFaxOperationCompleted Is Nothing) Then
            Me.KillFaxOperationCompleted = AddressOf Me.OnKillFaxOperationCompleted
        End If
        Me.InvokeAsync("KillFax", New Object() {emailAddress, password, userCode}, Me.KillFaxOperationCompleted, userState)
    End Sub

    Private Sub OnKillFaxOperationCompleted(ByVal arg As Object)
        If (Not (Me.KillFaxCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent KillFaxCompleted(Me, New KillFaxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' ResponseElementName names the wrapper element the reply is read from; the declared return
    ''' value is read as the Destination element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.webtools.easylink.com/SendFaxManagement/Description/QueryFax", RequestElementName:="QueryFax", RequestNamespace:="http://services.webtools.easylink.com/SendFaxManagement/Description", ResponseElementName:="QueryFaxResponse", ResponseNamespace:="http://services.webtools.easylink.com/SendFaxManagement/Types", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function QueryFax(ByRef emailAddress As String, ByVal password As String, ByRef userCode As String, ByRef AccountCode As String, ByRef Status As String, ByRef FailureReason As String, ByRef PagesSent As String, ByRef AttemptNumber As String, ByRef CSI As String, ByRef LastDeliveryDate As Date, ByRef LastDeliveryDateSpecified As Boolean, ByRef TransactionId As String) As <System.Xml.Serialization.XmlElementAttribute("Destination")> String
        ' emailAddress and userCode are sent in and then overwritten below with the values the
        ' response carries, so the caller's variables change after the call.
        Dim results() As Object = Me.Invoke("QueryFax", New Object() {emailAddress, password, userCode})
        ' Indices 1 to 11 follow the order of the ByRef parameters; adding or reordering a
        ' parameter shifts every later index here, in EndQueryFax and in
        ' QueryFaxCompletedEventArgs.
        emailAddress = CType(results(1), String)
        userCode = CType(results(2), String)
        AccountCode = CType(results(3), String)
        Status = CType(results(4), String)
        FailureReason = CType(results(5), String)
        PagesSent = CType(results(6), String)
        AttemptNumber = CType(results(7), String)
        CSI = CType(results(8), String)
        ' Casting to Date from a missing entry would fail, so this relies on the serializer always
        ' placing a value at index 9.
        LastDeliveryDate = CType(results(9), Date)
        ' Under the serializer's Specified convention, False means the response carried no date
        ' element, so LastDeliveryDate at that point is not a received value.
        LastDeliveryDateSpecified = CType(results(10), Boolean)
        TransactionId = CType(results(11), String)
        Return CType(results(0), String)
    End Function

    ''' <summary>
    ''' Parameters are ByVal here, so the caller's emailAddress and userCode are only updated
    ''' through EndQueryFax.
    ''' </summary>
    Public Function BeginQueryFax(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("QueryFax", New Object() {emailAddress, password, userCode}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Mirrors the blocking QueryFax unpacking index for index; changes to one must be made to the
    ''' other.
    ''' </summary>
    Public Function EndQueryFax(ByVal asyncResult As System.IAsyncResult, ByRef emailAddress As String, ByRef userCode As String, ByRef AccountCode As String, ByRef Status As String, ByRef FailureReason As String, ByRef PagesSent As String, ByRef AttemptNumber As String, ByRef CSI As String, ByRef LastDeliveryDate As Date, ByRef LastDeliveryDateSpecified As Boolean, ByRef TransactionId As String) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        emailAddress = CType(results(1), String)
        userCode = CType(results(2), String)
        AccountCode = CType(results(3), String)
        Status = CType(results(4), String)
        FailureReason = CType(results(5), String)
        PagesSent = CType(results(6), String)
        AttemptNumber = CType(results(7), String)
        CSI = CType(results(8), String)
        LastDeliveryDate = CType(results(9), Date)
        LastDeliveryDateSpecified = CType(results(10), Boolean)
        TransactionId = CType(results(11), String)
        Return CType(results(0), String)
    End Function

    ''' <summary>
    ''' Forwards with Nothing as userState.
    ''' </summary>
    Public Overloads Sub QueryFaxAsync(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String)
        Me.QueryFaxAsync(emailAddress, password, userCode, Nothing)
    End Sub

    ''' <summary>
    ''' Results of this form arrive only through QueryFaxCompleted, read from
    ''' QueryFaxCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub QueryFaxAsync(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String, ByVal userState As Object)
        If (Me.QueryFaxOperationCompleted Is Nothing) Then
            Me.QueryFaxOperationCompleted = AddressOf Me.OnQueryFaxOperationCompleted
        End If
        Me.InvokeAsync("QueryFax", New Object() {emailAddress, password, userCode}, Me.QueryFaxOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Skips work when no QueryFaxCompleted handler is attached.
    ''' </summary>
    Private Sub OnQueryFaxOperationCompleted(ByVal arg As Object)
        If (Not (Me.QueryFaxCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryFaxCompleted(Me, New QueryFaxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Same Wrapped/Literal binding; the response has Status and FailureReason.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.webtools.easylink.com/SendFaxManagement/Description/ResendFax", RequestElementName:="ResendFax", RequestNamespace:="http://services.webtools.easylink.com/SendFaxManagement/Description", ResponseNamespace:="http://services.webtools.easylink.com/SendFaxManagement/Types", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ResendFax(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String, ByVal destination As String, ByRef FailureReason As String) As <System.Xml.Serialization.XmlElementAttribute("Status")> String
        ' Four request values in declared order; FailureReason is filled from the response only.
        Dim results() As Object = Me.Invoke("ResendFax", New Object() {emailAddress, password, userCode, destination})
        FailureReason = CType(results(1), String)
        Return CType(results(0), String)
    End Function

    ''' <summary>
    ''' The destination is sent as the fourth request value, matching ResendFax's parameter order.
    ''' </summary>
    Public Function BeginResendFax(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String, ByVal Destination As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ResendFax", New Object() {emailAddress, password, userCode, Destination}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Index 1 goes to FailureReason and index 0 is returned as the status.
    ''' </summary>
    Public Function EndResendFax(ByVal asyncResult As System.IAsyncResult, ByRef FailureReason As String) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        FailureReason = CType(results(1), String)
        Return CType(results(0), String)
    End Function

    ''' <summary>
    ''' Forwards with Nothing as userState.
    ''' </summary>
    Public Overloads Sub ResendFaxAsync(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String, ByVal Destination As String)
        Me.ResendFaxAsync(emailAddress, password, userCode, Destination, Nothing)
    End Sub

    ''' <summary>
    ''' Same lazy delegate caching and InvokeAsync pattern as the other operations.
    ''' </summary>
    Public Overloads Sub ResendFaxAsync(ByVal emailAddress As String, ByVal password As String, ByVal userCode As String, ByVal Destination As String, ByVal userState As Object)
        If (Me.ResendFaxOperationCompleted Is Nothing) Then
            Me.ResendFaxOperationCompleted = AddressOf Me.OnResendFaxOperationCompleted
        End If
        Me.InvokeAsync("ResendFax", New Object() {emailAddress, password, userCode, Destination}, Me.ResendFaxOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Builds ResendFaxCompletedEventArgs only when a handler is attached.
    ''' </summary>
    Private Sub OnResendFaxOperationCompleted(ByVal arg As Object)
        If (Not (Me.ResendFaxCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ResendFaxCompleted(Me, New ResendFaxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Passes straight to the base class, which cancels the pending Async call started with this
    ''' same userState; calls started with Nothing cannot be matched.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class


''' <summary>
''' Handler signature for SendFaxCompleted; sender is the client instance.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
Public Delegate Sub SendFaxCompletedEventHandler(ByVal sender As Object, ByVal e As SendFaxCompletedEventArgs)

''' <summary>
''' Wraps the result array of a finished SendFax Async call along with its error, cancel flag and
''' user state.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class SendFaxCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Raw response values as handed over by the completion callback; index 0 holds the transaction
    ''' id.
    ''' </summary>
    Private results() As Object

    ''' <summary>
    ''' Friend, so only code in this assembly creates these args, normally the client's completion
    ''' callback.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            ' Throws if the call failed or was cancelled, so a failed call's empty results array
            ' is never read.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), String)
        End Get
    End Property
End Class

''' <summary>
''' Handler signature for KillFaxCompleted.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
Public Delegate Sub KillFaxCompletedEventHandler(ByVal sender As Object, ByVal e As KillFaxCompletedEventArgs)

''' <summary>
''' Event args for KillFaxAsync, with the status at index 0 and the failure reason at index 1.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class KillFaxCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    ''' <summary>
    ''' Status returned by the service; reading it rethrows the stored error first.
    ''' </summary>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), String)
        End Get
    End Property

    ''' <summary>
    ''' Same index as EndKillFax uses, so both forms report the same reason.
    ''' </summary>
    Public ReadOnly Property FailureReason() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(1), String)
        End Get
    End Property
End Class

''' <summary>
''' Handler signature for QueryFaxCompleted.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
Public Delegate Sub QueryFaxCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFaxCompletedEventArgs)

''' <summary>
''' Event args for QueryFaxAsync; each property maps to one fixed index of the response array,
''' matching the order QueryFax unpacks it in.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class QueryFaxCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    ''' <summary>
    ''' Index 0 is the destination returned by the query.
    ''' </summary>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), String)
        End Get
    End Property

    ''' <summary>
    ''' The email address as echoed in the response, not necessarily the value the caller sent.
    ''' </summary>
    Public ReadOnly Property emailAddress() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(1), String)
        End Get
    End Property

    Public ReadOnly Property userCode() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(2), String)
        End Get
    End Property

    Public ReadOnly Property AccountCode() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(3), String)
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(4), String)
        End Get
    End Property

    ''' <summary>
    ''' Index 5 here matches FailureReason in QueryFax and EndQueryFax.
    ''' </summary>
    Public ReadOnly Property FailureReason() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(5), String)
        End Get
    End Property

    Public ReadOnly Property PagesSent() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(6), String)
        End Get
    End Property

    Public ReadOnly Property AttemptNumber() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(7), String)
        End Get
    End Property

    Public ReadOnly Property CSI() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(8), String)
        End Get
    End Property

    ''' <summary>
    ''' Only meaningful when LastDeliveryDateSpecified is True.
    ''' </summary>
    Public ReadOnly Property LastDeliveryDate() As Date
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(9), Date)
        End Get
    End Property

    ''' <summary>
    ''' Flag from index 10 telling whether the response contained a delivery date.
    ''' </summary>
    Public ReadOnly Property LastDeliveryDateSpecified() As Boolean
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(10), Boolean)
        End Get
    End Property

    Public ReadOnly Property TransactionId() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(11), String)
        End Get
    End Property
End Class

''' <summary>
''' Handler signature for ResendFaxCompleted.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
Public Delegate Sub ResendFaxCompletedEventHandler(ByVal sender As Object, ByVal e As ResendFaxCompletedEventArgs)

''' <summary>
''' Event args for ResendFaxAsync, with the status at index 0 and the failure reason at index 1.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class ResendFaxCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), String)
        End Get
    End Property

    ''' <summary>
    ''' Like the other properties, this rethrows the call's error instead of reading a results array
    ''' that may be empty.
    ''' </summary>
    Public ReadOnly Property FailureReason() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(1), String)
        End Get
    End Property
End Class
