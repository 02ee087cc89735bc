Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' SOAP 1.1 client for two operations. Each is exposed as a blocking call, a Begin/End pair and an
''' Async method with a completed event, and all pass the operation name and a one-element argument
''' array to the base class Invoke, BeginInvoke/EndInvoke or InvokeAsync.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="wrtSoap11Binding", [Namespace]:="http://webreg")>  _
Friend Class WebRegistrationToolwebService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion delegate created on the first getDeviceListAsync call and reused by later calls.
    ''' </summary>
    Private getDeviceListOperationCompleted As System.Threading.SendOrPostCallback
    
    Private sayHelloOperationCompleted As System.Threading.SendOrPostCallback
    
    Public Sub New()
        MyBase.New
        ' The parameterless constructor uses a fixed endpoint and keeps the base class timeout,
        ' unlike the url constructor.
        Me.Url = "http://203.0.113.54:8080/webreg/services/wrt.wrtHttpSoap11Endpoint/"
    End Sub
    
    Public Sub New(ByVal url As String)
        MyBase.New
        Me.Url = url
        ' Timeout is in milliseconds, so a call that gets no response within 10 seconds fails.
        Me.Timeout = 10000
    End Sub
    
    ''' <summary>
    ''' Each request goes out with keep-alive off as HTTP/1.0, so every call opens and closes its
    ''' own connection. Because of the direct cast, Url must use http or https; any other request
    ''' type throws InvalidCastException here.
    ''' </summary>
    Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
        Dim u As System.Net.HttpWebRequest = CType(MyBase.GetWebRequest(uri), System.Net.HttpWebRequest)
        u.KeepAlive = false
        u.ProtocolVersion = System.Net.HttpVersion.Version10
        Return u
    End Function
    
    Public Event getDeviceListCompleted As getDeviceListCompletedEventHandler
    
    Public Event sayHelloCompleted As sayHelloCompletedEventHandler
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getDeviceList", RequestNamespace:="http://webreg", ResponseNamespace:="http://webreg", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getDeviceList(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal xml As String) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
        ' Invoke sends xml as the single wrapped request element, or as a nil element when it is
        ' Nothing. The reply's "return" element is the first and only result.
        Dim results() As Object = Me.Invoke("getDeviceList", New Object() {xml})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetDeviceList(ByVal xml As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Must be paired with EndgetDeviceList on the same IAsyncResult to get the result or the
        ' error.
        Return Me.BeginInvoke("getDeviceList", New Object() {xml}, callback, asyncState)
    End Function
    
    Public Function EndgetDeviceList(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke rethrows any error from the call, so failures surface here rather than in
        ' BegingetDeviceList.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getDeviceListAsync(ByVal xml As String)
        Me.getDeviceListAsync(xml, Nothing)
    End Sub
    
    Public Overloads Sub getDeviceListAsync(ByVal xml As String, ByVal userState As Object)
        If (Me.getDeviceListOperationCompleted Is Nothing) Then
            Me.getDeviceListOperationCompleted = AddressOf Me.OngetDeviceListOperationCompleted
        End If
        ' InvokeAsync reports completion through OngetDeviceListOperationCompleted on the
        ' synchronization context captured when the call started.
        Me.InvokeAsync("getDeviceList", New Object() {xml}, Me.getDeviceListOperationCompleted, userState)
    End Sub
    
    Private Sub OngetDeviceListOperationCompleted(ByVal arg As Object)
        ' With no handler attached, the result and any error are dropped.
        If (Not (Me.getDeviceListCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The results array is passed on unread; element 0 is read only when Result is
            ' accessed.
            RaiseEvent getDeviceListCompleted(Me, New getDeviceListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:sayHello", RequestNamespace:="http://webreg", ResponseNamespace:="http://webreg", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function sayHello(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal yourName As String) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
        ' Same wrapped call shape as getDeviceList, with yourName as the only element.
        Dim results() As Object = Me.Invoke("sayHello", New Object() {yourName})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginsayHello(ByVal yourName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("sayHello", New Object() {yourName}, callback, asyncState)
    End Function
    
    Public Function EndsayHello(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke rethrows any error from the call started by BeginsayHello.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub sayHelloAsync(ByVal yourName As String)
        Me.sayHelloAsync(yourName, Nothing)
    End Sub
    
    Public Overloads Sub sayHelloAsync(ByVal yourName As String, ByVal userState As Object)
        ' Same delegate pattern as getDeviceListAsync: created once and then reused.
        If (Me.sayHelloOperationCompleted Is Nothing) Then
            Me.sayHelloOperationCompleted = AddressOf Me.OnsayHelloOperationCompleted
        End If
        Me.InvokeAsync("sayHello", New Object() {yourName}, Me.sayHelloOperationCompleted, userState)
    End Sub
    
    Private Sub OnsayHelloOperationCompleted(ByVal arg As Object)
        ' With no handler attached, the result and any error are dropped.
        If (Not (Me.sayHelloCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent sayHelloCompleted(Me, New sayHelloCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Cancels the pending async call whose userState matches; the cancelled call still raises its
    ''' completed event with Cancelled set.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class getDeviceListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            ' RaiseExceptionIfNecessary throws InvalidOperationException for a cancelled call and
            ' TargetInvocationException wrapping Error for a failed one, so results(0) is read
            ' only after success.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class sayHelloCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            ' Same guard as in getDeviceListCompletedEventArgs.Result: cancelled or failed calls
            ' throw before results(0) is read.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class
