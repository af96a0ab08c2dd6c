' Client proxy for a SOAP exchange-rate web service, offering four operations each as a blocking
' call and as an event-based asynchronous call. A blocking call passes its string arguments in a
' positional array to Invoke and casts the first returned element to an XmlNode. An asynchronous
' call lazily binds a per-operation callback, hands it to InvokeAsync with an optional userState,
' and the callback wraps the completion data in an operation-specific event-args object before
' raising the matching Completed event. The shadowed Url and UseDefaultCredentials properties
' share the useDefaultCredentialsSetExplicitly flag, so default credentials switched on
' automatically for a localhost endpoint are switched off again when the endpoint moves away,
' unless the caller chose them.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="FxRatesSoap", [Namespace]:="http://www.lb.lt/WebServices/FxRates")>  _
Public Class FxRates
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion callbacks are created on the first asynchronous call of each operation and then
    ''' reused for every later call of that operation.
    ''' </summary>
    Private getCurrencyListOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getCurrentFxRatesOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getFxRatesOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getFxRatesForCurrencyOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' False only when the constructor turned default credentials on by itself for a local
    ''' endpoint; any explicit assignment, or a non-local starting endpoint, sets it true and
    ''' freezes the credential choice.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' This goes through the shadowed Url setter, but the base Url is still unset here, so the
        ' local-endpoint check on the old value returns false and the setter only stores the
        ' address.
        Me.Url = Global.ValiutuKursai.lbEuroWS.My.MySettings.Default.ValiutuKursai_lbEuroWS_FxRates
        ' For example, a localhost endpoint on port 8080 passes the check, so default credentials
        ' are enabled and marked as automatic, leaving the Url setter free to undo them later.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' A remote starting endpoint counts as an explicit choice, so later Url changes never
            ' alter the credential setting.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' All three conditions must hold to revert credentials: moving from localhost:8080 to
            ' a remote host turns them off, while moving from one local port to another leaves
            ' them on.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                ' The base property is written directly so the explicit flag stays false and the
                ' shadowed setter's bookkeeping is bypassed.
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
            ' Even assigning false marks the choice as explicit, which stops the Url setter from
            ' changing credentials afterwards.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    '''<remarks/>
    Public Event getCurrencyListCompleted As getCurrencyListCompletedEventHandler
    
    '''<remarks/>
    Public Event getCurrentFxRatesCompleted As getCurrentFxRatesCompletedEventHandler
    
    '''<remarks/>
    Public Event getFxRatesCompleted As getFxRatesCompletedEventHandler
    
    '''<remarks/>
    Public Event getFxRatesForCurrencyCompleted As getFxRatesForCurrencyCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lb.lt/WebServices/FxRates/getCurrencyList", RequestNamespace:="http://www.lb.lt/WebServices/FxRates", ResponseNamespace:="http://www.lb.lt/WebServices/FxRates", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getCurrencyList() As System.Xml.XmlNode
        ' The operation takes no arguments, so an empty array is sent; element 0 of the result
        ' holds the response body, and a SOAP fault or transport error surfaces as an exception
        ' from Invoke.
        Dim results() As Object = Me.Invoke("getCurrencyList", New Object(-1) {})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Overloads Sub getCurrencyListAsync()
        Me.getCurrencyListAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub getCurrencyListAsync(ByVal userState As Object)
        ' Binding the callback once avoids allocating a new delegate on every asynchronous call.
        If (Me.getCurrencyListOperationCompleted Is Nothing) Then
            Me.getCurrencyListOperationCompleted = AddressOf Me.OngetCurrencyListOperationCompleted
        End If
        ' userState travels back in the event args and is the key CancelAsync uses, so concurrent
        ' calls need distinct states to be told apart or cancelled separately.
        Me.InvokeAsync("getCurrencyList", New Object(-1) {}, Me.getCurrencyListOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Invoked by the base class when InvokeAsync finishes; arg is always the protocol's
    ''' InvokeCompletedEventArgs for this operation.
    ''' </summary>
    Private Sub OngetCurrencyListOperationCompleted(ByVal arg As Object)
        ' With no subscribers the response, error or cancellation is dropped without notice.
        If (Not (Me.getCurrencyListCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState are forwarded unchanged; the typed Result is
            ' only read later, when a handler asks for it.
            RaiseEvent getCurrencyListCompleted(Me, New getCurrencyListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lb.lt/WebServices/FxRates/getCurrentFxRates", RequestNamespace:="http://www.lb.lt/WebServices/FxRates", ResponseNamespace:="http://www.lb.lt/WebServices/FxRates", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getCurrentFxRates(ByVal tp As String) As System.Xml.XmlNode
        ' tp is sent as the single argument; the array position must match the operation's
        ' parameter order because values are bound by position.
        Dim results() As Object = Me.Invoke("getCurrentFxRates", New Object() {tp})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Overloads Sub getCurrentFxRatesAsync(ByVal tp As String)
        Me.getCurrentFxRatesAsync(tp, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub getCurrentFxRatesAsync(ByVal tp As String, ByVal userState As Object)
        If (Me.getCurrentFxRatesOperationCompleted Is Nothing) Then
            Me.getCurrentFxRatesOperationCompleted = AddressOf Me.OngetCurrentFxRatesOperationCompleted
        End If
        ' The argument array is built here, so tp is captured at call time.
        Me.InvokeAsync("getCurrentFxRates", New Object() {tp}, Me.getCurrentFxRatesOperationCompleted, userState)
    End Sub
    
    Private Sub OngetCurrentFxRatesOperationCompleted(ByVal arg As Object)
        If (Not (Me.getCurrentFxRatesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' A handler should check Error and Cancelled before reading Result, since Result
            ' rethrows in both cases.
            RaiseEvent getCurrentFxRatesCompleted(Me, New getCurrentFxRatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lb.lt/WebServices/FxRates/getFxRates", RequestNamespace:="http://www.lb.lt/WebServices/FxRates", ResponseNamespace:="http://www.lb.lt/WebServices/FxRates", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getFxRates(ByVal tp As String, ByVal dt As String) As System.Xml.XmlNode
        ' Arguments go as tp then dt; both are plain strings and no format check happens before
        ' sending, so the service alone decides what a valid date looks like.
        Dim results() As Object = Me.Invoke("getFxRates", New Object() {tp, dt})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Overloads Sub getFxRatesAsync(ByVal tp As String, ByVal dt As String)
        Me.getFxRatesAsync(tp, dt, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub getFxRatesAsync(ByVal tp As String, ByVal dt As String, ByVal userState As Object)
        If (Me.getFxRatesOperationCompleted Is Nothing) Then
            Me.getFxRatesOperationCompleted = AddressOf Me.OngetFxRatesOperationCompleted
        End If
        ' Same positional order as the blocking call, tp first and dt second.
        Me.InvokeAsync("getFxRates", New Object() {tp, dt}, Me.getFxRatesOperationCompleted, userState)
    End Sub
    
    Private Sub OngetFxRatesOperationCompleted(ByVal arg As Object)
        If (Not (Me.getFxRatesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getFxRatesCompleted(Me, New getFxRatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lb.lt/WebServices/FxRates/getFxRatesForCurrency", RequestNamespace:="http://www.lb.lt/WebServices/FxRates", ResponseNamespace:="http://www.lb.lt/WebServices/FxRates", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getFxRatesForCurrency(ByVal tp As String, ByVal ccy As String, ByVal dtFrom As String, ByVal dtTo As String) As System.Xml.XmlNode
        ' Four strings in fixed order tp, ccy, dtFrom, dtTo; swapping the two dates still sends a
        ' request and leaves any range check to the service.
        Dim results() As Object = Me.Invoke("getFxRatesForCurrency", New Object() {tp, ccy, dtFrom, dtTo})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Overloads Sub getFxRatesForCurrencyAsync(ByVal tp As String, ByVal ccy As String, ByVal dtFrom As String, ByVal dtTo As String)
        Me.getFxRatesForCurrencyAsync(tp, ccy, dtFrom, dtTo, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub getFxRatesForCurrencyAsync(ByVal tp As String, ByVal ccy As String, ByVal dtFrom As String, ByVal dtTo As String, ByVal userState As Object)
        If (Me.getFxRatesForCurrencyOperationCompleted Is Nothing) Then
            Me.getFxRatesForCurrencyOperationCompleted = AddressOf Me.OngetFxRatesForCurrencyOperationCompleted
        End If
        ' The completion path matches the other operations, differing only in the event and
        ' event-args type used.
        Me.InvokeAsync("getFxRatesForCurrency", New Object() {tp, ccy, dtFrom, dtTo}, Me.getFxRatesForCurrencyOperationCompleted, userState)
    End Sub
    
    Private Sub OngetFxRatesForCurrencyOperationCompleted(ByVal arg As Object)
        If (Not (Me.getFxRatesForCurrencyCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getFxRatesForCurrencyCompleted(Me, New getFxRatesForCurrencyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels the pending call started with the same userState; its Completed event then
        ' reports Cancelled as true.
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Treats an address as local only when its host name is localhost, compared without regard to
    ''' case, and its port is 1024 or higher.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' Constructing a Uri from a relative or malformed string throws UriFormatException, which
        ' propagates out of the Url setter and the constructor.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class getCurrencyListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw response array from the completed call; only element 0 is ever read.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' The base class keeps the exception, cancelled flag and userState that Result checks.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws if the call failed or was cancelled, so a faulted call never yields a silent
            ' Nothing.
            Me.RaiseExceptionIfNecessary
            ' Reached only after a successful call, when element 0 holds the response node.
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class getCurrentFxRatesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the raw results of a getCurrentFxRates call.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Same guard as the other event args: failure or cancellation throws instead of
            ' returning.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class getFxRatesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the raw results of a getFxRates call.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Result is safe to read only when Error is Nothing and Cancelled is false.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class getFxRatesForCurrencyCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the raw results of a getFxRatesForCurrency call.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Rethrows the stored failure or reports cancellation before the node is returned.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
Public Delegate Sub getCurrencyListCompletedEventHandler(ByVal sender As Object, ByVal e As getCurrencyListCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
Public Delegate Sub getCurrentFxRatesCompletedEventHandler(ByVal sender As Object, ByVal e As getCurrentFxRatesCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
Public Delegate Sub getFxRatesCompletedEventHandler(ByVal sender As Object, ByVal e As getFxRatesCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
Public Delegate Sub getFxRatesForCurrencyCompletedEventHandler(ByVal sender As Object, ByVal e As getFxRatesForCurrencyCompletedEventArgs)
