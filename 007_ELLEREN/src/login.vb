' Client proxy for a SOAP RPC login service with three operations: EchoString, GetAuthentication
' and SetRemoveSession. Each operation can be called in three ways: a blocking call through
' Invoke, a Begin/End pair built on IAsyncResult, or an Async method that raises a Completed
' event. In the event path, the Async method creates and caches a callback delegate. InvokeAsync
' runs the call, and the callback wraps the framework's InvokeCompletedEventArgs in a typed args
' class whose Result property rethrows any failure. The remaining classes model the service's
' key/value structure.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The binding name and namespace must match the service's binding. SoapInclude registers the item
''' type so the SOAP serializer can recognise it when a value arrives typed only as Object.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="login.cfcSoapBinding", [Namespace]:="http://ws/login.cfc"),  _
 System.Xml.Serialization.SoapIncludeAttribute(GetType(StructMapItem))>  _
Friend Class loginService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Stays Nothing until the first EchoStringAsync call, which creates it. Later calls reuse the
    ''' same delegate instead of allocating a new one.
    ''' </summary>
    Private EchoStringOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetAuthenticationOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SetRemoveSessionOperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New(ByVal url As String)
        MyBase.New
        ' The proxy has no default endpoint, so every instance must be built with the service
        ' address.
        Me.Url = url
    End Sub
    
    '''<remarks/>
    Public Event EchoStringCompleted As EchoStringCompletedEventHandler
    
    '''<remarks/>
    Public Event GetAuthenticationCompleted As GetAuthenticationCompletedEventHandler
    
    '''<remarks/>
    Public Event SetRemoveSessionCompleted As SetRemoveSessionCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/login.cfc")>  _
    Public Function EchoString(ByVal sInput As String) As <System.Xml.Serialization.SoapElementAttribute("EchoStringReturn")> String
        ' Arguments are serialized by position, so their order and count must match the remote
        ' operation. Element 0 of the returned array holds the EchoStringReturn element.
        Dim results() As Object = Me.Invoke("EchoString", New Object() {sInput})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginEchoString(ByVal sInput As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Must be paired with EndEchoString on the same proxy. Network and SOAP faults are thrown
        ' from the End call, not from this one.
        Return Me.BeginInvoke("EchoString", New Object() {sInput}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndEchoString(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub EchoStringAsync(ByVal sInput As String)
        ' Passes Nothing as userState, so this overload cannot be cancelled selectively. Only one
        ' such call should be outstanding at a time.
        Me.EchoStringAsync(sInput, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub EchoStringAsync(ByVal sInput As String, ByVal userState As Object)
        If (Me.EchoStringOperationCompleted Is Nothing) Then
            Me.EchoStringOperationCompleted = AddressOf Me.OnEchoStringOperationCompleted
        End If
        ' The completion callback is posted through the synchronization context captured here, so
        ' in a UI application the event fires on the calling thread. Concurrent pending calls need
        ' distinct userState values.
        Me.InvokeAsync("EchoString", New Object() {sInput}, Me.EchoStringOperationCompleted, userState)
    End Sub
    
    Private Sub OnEchoStringOperationCompleted(ByVal arg As Object)
        ' Reads the event's backing field. If nothing has subscribed, the result, including any
        ' error, is silently discarded.
        If (Not (Me.EchoStringCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Errors are not thrown here. They travel in the Error property and are rethrown only
            ' when the handler reads Result.
            RaiseEvent EchoStringCompleted(Me, New EchoStringCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/login.cfc")>  _
    Public Function GetAuthentication(ByVal sUsername As String, ByVal sPassword As String, ByVal sSourceCode As String, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetAuthenticationReturn")> StructMap
        ' Sends four arguments in this fixed order. The service alone decides how bXML affects the
        ' reply. The cast yields Nothing if the service returns a null element.
        Dim results() As Object = Me.Invoke("GetAuthentication", New Object() {sUsername, sPassword, sSourceCode, bXML})
        Return CType(results(0),StructMap)
    End Function
    
    '''<remarks/>
    Public Function BeginGetAuthentication(ByVal sUsername As String, ByVal sPassword As String, ByVal sSourceCode As String, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Exceptions from this call surface in EndGetAuthentication. The asyncState value is
        ' returned unchanged on the IAsyncResult.
        Return Me.BeginInvoke("GetAuthentication", New Object() {sUsername, sPassword, sSourceCode, bXML}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetAuthentication(ByVal asyncResult As System.IAsyncResult) As StructMap
        ' EndInvoke blocks until the call finishes if it has not already completed.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),StructMap)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetAuthenticationAsync(ByVal sUsername As String, ByVal sPassword As String, ByVal sSourceCode As String, ByVal bXML As Boolean)
        ' Passes Nothing as userState, so this overload cannot be cancelled selectively.
        Me.GetAuthenticationAsync(sUsername, sPassword, sSourceCode, bXML, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetAuthenticationAsync(ByVal sUsername As String, ByVal sPassword As String, ByVal sSourceCode As String, ByVal bXML As Boolean, ByVal userState As Object)
        ' Creates the completion delegate on first use and keeps it for later calls.
        If (Me.GetAuthenticationOperationCompleted Is Nothing) Then
            Me.GetAuthenticationOperationCompleted = AddressOf Me.OnGetAuthenticationOperationCompleted
        End If
        Me.InvokeAsync("GetAuthentication", New Object() {sUsername, sPassword, sSourceCode, bXML}, Me.GetAuthenticationOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetAuthenticationOperationCompleted(ByVal arg As Object)
        ' With no subscriber, the authentication reply is dropped.
        If (Not (Me.GetAuthenticationCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The typed args keep the whole results array, so Result can cast element 0 later.
            RaiseEvent GetAuthenticationCompleted(Me, New GetAuthenticationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/login.cfc")>  _
    Public Function SetRemoveSession(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("SetRemoveSessionReturn")> StructMap
        ' iUserId is a Double, so it is serialized as a floating-point value. An id of 42 is sent
        ' as 42 in double form.
        Dim results() As Object = Me.Invoke("SetRemoveSession", New Object() {uSessionToken, iUserId, bXML})
        Return CType(results(0),StructMap)
    End Function
    
    '''<remarks/>
    Public Function BeginSetRemoveSession(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The argument order must stay aligned with SetRemoveSession and SetRemoveSessionAsync.
        Return Me.BeginInvoke("SetRemoveSession", New Object() {uSessionToken, iUserId, bXML}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndSetRemoveSession(ByVal asyncResult As System.IAsyncResult) As StructMap
        ' Any fault from the remote call is thrown here.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),StructMap)
    End Function
    
    '''<remarks/>
    Public Overloads Sub SetRemoveSessionAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean)
        ' Passes Nothing as userState.
        Me.SetRemoveSessionAsync(uSessionToken, iUserId, bXML, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SetRemoveSessionAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Creates the completion delegate lazily, the same way the other two operations do.
        If (Me.SetRemoveSessionOperationCompleted Is Nothing) Then
            Me.SetRemoveSessionOperationCompleted = AddressOf Me.OnSetRemoveSessionOperationCompleted
        End If
        Me.InvokeAsync("SetRemoveSession", New Object() {uSessionToken, iUserId, bXML}, Me.SetRemoveSessionOperationCompleted, userState)
    End Sub
    
    Private Sub OnSetRemoveSessionOperationCompleted(ByVal arg As Object)
        ' With no subscriber, the reply is dropped.
        If (Not (Me.SetRemoveSessionCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Errors and cancellation are carried in the args rather than thrown.
            RaiseEvent SetRemoveSessionCompleted(Me, New SetRemoveSessionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Declared Shadows, so it hides the base member rather than overriding it. It only
        ' forwards, so the effect is the same either way. Pass the userState given to an Async
        ' call, and that call completes with Cancelled set to True.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://wstypes.newatlanta.com"),  _
 System.SerializableAttribute()>  _
Public Class StructMap2
    
    ''' <summary>
    ''' May be Nothing when the service sends a null array, so callers must check before iterating.
    ''' </summary>
    Private itemField() As StructMapItem
    
    '''<remarks/>
    <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
    Public Property item() As StructMapItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://wstypes.newatlanta.com"),  _
 System.SerializableAttribute()>  _
Public Class StructMapItem2
    
    ''' <summary>
    ''' Declared as Object, so each key is written with its runtime SOAP type.
    ''' </summary>
    Private keyField As Object
    
    ''' <summary>
    ''' Like the key, the value is Object and can be Nothing, because IsNullable emits an explicit
    ''' nil element.
    ''' </summary>
    Private valField As Object
    
    '''<remarks/>
    <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
    Public Property key() As Object
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
    Public Property val() As Object
        Get
            Return Me.valField
        End Get
        Set
            Me.valField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class EchoStringCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The raw results array from InvokeCompletedEventArgs. Element 0 is the operation's return
    ''' value.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Throws if the call failed or was cancelled, so a handler must check Error or
            ' Cancelled before reading Result.
            Me.RaiseExceptionIfNecessary
            ' Reached only on success. The cast returns Nothing if the service sent a null string.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetAuthenticationCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The raw results array. Element 0 holds GetAuthenticationReturn.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As StructMap
        Get
            ' Throws if the call faulted or was cancelled, so a failed login response never
            ' reaches the cast.
            Me.RaiseExceptionIfNecessary
            ' Reached only after a successful call.
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SetRemoveSessionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The raw results array. Element 0 holds SetRemoveSessionReturn.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As StructMap
        Get
            ' Throws if the call faulted or was cancelled.
            Me.RaiseExceptionIfNecessary
            ' Reached only after a successful call.
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class
