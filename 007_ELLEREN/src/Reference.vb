' Wraps a remote SOAP service for tests in a client proxy, gradeService, along with the data and
' event-argument types its calls exchange. Each of the proxy's three remote operations comes in
' three forms: a blocking call, a Begin/End pair joined by one IAsyncResult, and an event-based
' XxxAsync method whose outcome arrives through an XxxCompleted event. Every proxy operation
' answers with a StructMap, a flat array of key/val pairs typed Object, so callers scan and cast
' entries themselves. Each completed-event argument class keeps the raw reply array and releases
' the StructMap only after the base class has rethrown any error or cancellation.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Holds a map reply as a plain array of StructMapItem pairs in the order the SOAP payload listed
''' them; nothing here indexes keys or rejects duplicates, so finding a key means scanning item.
''' Example: a reply with keys A and B yields item of length 2, with item(0).key = A and item(1).key
''' = B.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://wstypes.newatlanta.com")>  _
Public Class StructMap
    
    ''' <summary>
    ''' Stays Nothing until the serializer or a caller assigns it, so code that reads item should
    ''' test for Nothing before using Length or looping.
    ''' </summary>
    Private itemField() As StructMapItem
    
    ''' <summary>
    ''' IsNullable makes the serializer write a Nothing array as an explicit nil element instead of
    ''' dropping the element.
    ''' </summary>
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

''' <summary>
''' One pair of a StructMap; both halves are Object, so the concrete type comes from the SOAP type
''' information on each element and callers must cast what they read.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://wstypes.newatlanta.com")>  _
Public Class StructMapItem
    
    Private keyField As Object
    
    Private valField As Object
    
    ''' <summary>
    ''' Nullable so a pair whose key is Nothing still travels as an explicit nil element rather than
    ''' vanishing from the payload.
    ''' </summary>
    <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
    Public Property key() As Object
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same rule for the value half; a Nothing val is sent as nil and read back as Nothing.
    ''' </summary>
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

''' <summary>
''' Reports the outcome of an asynchronous call; the base class stores the error, the cancelled flag
''' and the caller's state, while this class holds the raw reply array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetBuildingsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw objects from the SOAP reply; only element 0, the operation's single return value, is
    ''' ever read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only code in this assembly can build one, passing through the values of a
    ''' finished invocation.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            ' RaiseExceptionIfNecessary throws TargetInvocationException wrapping Error when the
            ' call failed, or InvalidOperationException when it was cancelled, so results is
            ' indexed only after a successful call.
            Me.RaiseExceptionIfNecessary
            ' CType lets Nothing pass through but throws InvalidCastException if element 0 holds
            ' anything other than a StructMap.
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Same shape as the other completed-event classes; Result is valid only when Error is Nothing and
''' Cancelled is False.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetBuildingTeachersCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            ' Reading Result on a failed call throws here instead of returning Nothing, so
            ' handlers should check Error first.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Completion payload of the same form; the reply map is exposed untouched, and interpreting its
''' pairs is left to the caller.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetBuildingTeacherClassesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Another completion wrapper with the identical results-array layout, where element 0 holds the
''' returned map.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetBuildingClassesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Follows the same contract: the exception and cancel state come from the base class, and the map
''' comes from results(0).
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetTeacherTestsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Same wrapper; a Nothing results array after a failure is never indexed, because the guard in
''' Result throws first.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetClassStudentsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Identical layout, where the constructor hands the error, cancel flag and userState straight to
''' AsyncCompletedEventArgs.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetClassTestsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Same completion shape, whose Result still yields an untyped key/val map to be walked by the
''' caller.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetBuildingTestsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Same wrapper; userState on the base class is whatever object was passed when the asynchronous
''' call began.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetClassTestStudentsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Identical wrapper, whose reply map is returned as the same instance stored, with no copy made
''' here.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetBuildingTestStudentsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Used by gradeService.OnGetTestAttributesOperationCompleted to hand the GetTestAttributes reply
''' to event handlers.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetTestAttributesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Same completion shape, again with the map read from element 0 once the error and cancel checks
''' pass.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetSubjectGradeTestsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Identical wrapper; after a successful call Result casts element 0, which may still be Nothing if
''' the server returned nil.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetCourseSubjectsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Last of this group of wrappers, following the same store-then-guarded-read pattern.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetGradeLevelsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Client proxy for the tests endpoint, with all HTTP and XML work done by SoapHttpClientProtocol.
''' SoapInclude registers StructMapItem4, so the serializer can handle that type when it appears in
''' an Object-typed argument or value.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="tests.cfcSoapBinding", [Namespace]:="http://ws/tests.cfc"),  _
 System.Xml.Serialization.SoapIncludeAttribute(GetType(StructMapItem4))>  _
Friend Class gradeService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion delegates, one per operation, are bound on the first XxxAsync call and reused by
    ''' every later call.
    ''' </summary>
    Private GetTestAttributesOperationCompleted As System.Threading.SendOrPostCallback
    
    Private AddStudentTestResultsOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetTestExistanceOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' The endpoint address is stored as given; a bad address only shows up as an error when a call
    ''' is made.
    ''' </summary>
    Public Sub New(ByVal url As String)
        MyBase.New
        Me.Url = url
    End Sub
    
    ''' <summary>
    ''' Raised once per XxxAsync call when a handler is attached, on success, failure or cancel
    ''' alike; handlers must check Error or Cancelled before reading Result.
    ''' </summary>
    Public Event GetTestAttributesCompleted As GetTestAttributesCompletedEventHandler
    
    Public Event AddStudentTestResultsCompleted As AddStudentTestResultsCompletedEventHandler
    
    Public Event GetTestExistanceCompleted As GetTestExistanceCompletedEventHandler
    
    ''' <summary>
    ''' RPC style, with an empty SOAPAction, sends arguments by position, so the order in each New
    ''' Object() array must match the method's parameter list exactly.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/tests.cfc")>  _
    Public Function GetTestAttributes(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iTestId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetTestAttributesReturn")> StructMap
        ' Invoke blocks until the reply arrives and throws SoapException on a SOAP fault; the
        ' return value sits at index 0.
        Dim results() As Object = Me.Invoke("GetTestAttributes", New Object() {uSessionToken, iUserId, iTestId, bXML})
        Return CType(results(0),StructMap)
    End Function
    
    ''' <summary>
    ''' Starts the same request without blocking; the returned IAsyncResult must later go to
    ''' EndGetTestAttributes on this instance to collect the map or the failure.
    ''' </summary>
    Public Function BeginGetTestAttributes(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iTestId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTestAttributes", New Object() {uSessionToken, iUserId, iTestId, bXML}, callback, asyncState)
    End Function
    
    Public Function EndGetTestAttributes(ByVal asyncResult As System.IAsyncResult) As StructMap
        ' EndInvoke waits if the request is still running and rethrows any failure at this point.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),StructMap)
    End Function
    
    ''' <summary>
    ''' Passes Nothing as userState, leaving CancelAsync no distinct object to target this call by.
    ''' </summary>
    Public Overloads Sub GetTestAttributesAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iTestId As Double, ByVal bXML As Boolean)
        Me.GetTestAttributesAsync(uSessionToken, iUserId, iTestId, bXML, Nothing)
    End Sub
    
    Public Overloads Sub GetTestAttributesAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iTestId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Binds the completion delegate lazily; every later call reuses the cached one.
        If (Me.GetTestAttributesOperationCompleted Is Nothing) Then
            Me.GetTestAttributesOperationCompleted = AddressOf Me.OnGetTestAttributesOperationCompleted
        End If
        ' Returns at once; when the reply or error arrives, the delegate is called through the
        ' async operation captured here, which posts to the caller's SynchronizationContext when
        ' one exists, such as a Windows Forms UI thread.
        Me.InvokeAsync("GetTestAttributes", New Object() {uSessionToken, iUserId, iTestId, bXML}, Me.GetTestAttributesOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Converts the framework's InvokeCompletedEventArgs into the typed args; when no handler is
    ''' attached, the reply is simply dropped.
    ''' </summary>
    Private Sub OnGetTestAttributesOperationCompleted(ByVal arg As Object)
        ' GetTestAttributesCompletedEvent is the hidden backing delegate VB creates for the event,
        ' and testing it skips building args nobody would receive.
        If (Not (Me.GetTestAttributesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetTestAttributesCompleted(Me, New GetTestAttributesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' oStudentTestResults is typed Object, so its runtime type must be one the serializer can
    ''' describe in SOAP encoding, or the request fails before anything is sent.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/tests.cfc")>  _
    Public Function AddStudentTestResults(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal oStudentTestResults As Object, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("AddStudentTestResultsReturn")> StructMap
        ' Blocking form; the server's answer to the submission comes back as a map at index 0.
        Dim results() As Object = Me.Invoke("AddStudentTestResults", New Object() {uSessionToken, iUserId, oStudentTestResults, bXML})
        Return CType(results(0),StructMap)
    End Function
    
    ''' <summary>
    ''' Non-blocking start; pair it with EndAddStudentTestResults using the same IAsyncResult.
    ''' </summary>
    Public Function BeginAddStudentTestResults(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal oStudentTestResults As Object, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("AddStudentTestResults", New Object() {uSessionToken, iUserId, oStudentTestResults, bXML}, callback, asyncState)
    End Function
    
    Public Function EndAddStudentTestResults(ByVal asyncResult As System.IAsyncResult) As StructMap
        ' Waits for completion if needed and surfaces any fault from the submission here.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),StructMap)
    End Function
    
    ''' <summary>
    ''' Convenience overload that sends Nothing as userState.
    ''' </summary>
    Public Overloads Sub AddStudentTestResultsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal oStudentTestResults As Object, ByVal bXML As Boolean)
        Me.AddStudentTestResultsAsync(uSessionToken, iUserId, oStudentTestResults, bXML, Nothing)
    End Sub
    
    Public Overloads Sub AddStudentTestResultsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal oStudentTestResults As Object, ByVal bXML As Boolean, ByVal userState As Object)
        ' Lazily caches the completion delegate on first use.
        If (Me.AddStudentTestResultsOperationCompleted Is Nothing) Then
            Me.AddStudentTestResultsOperationCompleted = AddressOf Me.OnAddStudentTestResultsOperationCompleted
        End If
        ' Argument order matches the parameter list that RPC encoding relies on; the completion
        ' callback later receives userState back.
        Me.InvokeAsync("AddStudentTestResults", New Object() {uSessionToken, iUserId, oStudentTestResults, bXML}, Me.AddStudentTestResultsOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises AddStudentTestResultsCompleted only when a handler is subscribed.
    ''' </summary>
    Private Sub OnAddStudentTestResultsOperationCompleted(ByVal arg As Object)
        If (Not (Me.AddStudentTestResultsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent AddStudentTestResultsCompleted(Me, New AddStudentTestResultsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same pattern as the other operations, but the test is identified by the name string
    ''' sTestName rather than a numeric id.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/tests.cfc")>  _
    Public Function GetTestExistance(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal sTestName As String, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetTestExistanceReturn")> StructMap
        ' Blocking call whose map answer, read from index 0, is returned after the cast.
        Dim results() As Object = Me.Invoke("GetTestExistance", New Object() {uSessionToken, iUserId, sTestName, bXML})
        Return CType(results(0),StructMap)
    End Function
    
    ''' <summary>
    ''' Begin half; the caller owns the IAsyncResult until it is passed to EndGetTestExistance.
    ''' </summary>
    Public Function BeginGetTestExistance(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal sTestName As String, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTestExistance", New Object() {uSessionToken, iUserId, sTestName, bXML}, callback, asyncState)
    End Function
    
    Public Function EndGetTestExistance(ByVal asyncResult As System.IAsyncResult) As StructMap
        ' Rethrows here any fault raised during the request.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),StructMap)
    End Function
    
    ''' <summary>
    ''' Nothing is forwarded as userState to the full overload.
    ''' </summary>
    Public Overloads Sub GetTestExistanceAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal sTestName As String, ByVal bXML As Boolean)
        Me.GetTestExistanceAsync(uSessionToken, iUserId, sTestName, bXML, Nothing)
    End Sub
    
    Public Overloads Sub GetTestExistanceAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal sTestName As String, ByVal bXML As Boolean, ByVal userState As Object)
        ' Binds the completion delegate once per proxy instance.
        If (Me.GetTestExistanceOperationCompleted Is Nothing) Then
            Me.GetTestExistanceOperationCompleted = AddressOf Me.OnGetTestExistanceOperationCompleted
        End If
        ' Queues the request and returns immediately, with the outcome delivered through
        ' OnGetTestExistanceOperationCompleted.
        Me.InvokeAsync("GetTestExistance", New Object() {uSessionToken, iUserId, sTestName, bXML}, Me.GetTestExistanceOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Skips building event args when no handler is attached, so the reply is then discarded.
    ''' </summary>
    Private Sub OnGetTestExistanceOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTestExistanceCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetTestExistanceCompleted(Me, New GetTestExistanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Pass-through to the base CancelAsync; the pending call started with this userState is
    ''' aborted, its Completed event reports Cancelled, and reading Result then throws.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class

''' <summary>
''' Same key/val shape as StructMapItem but a separate type, and the one named in gradeService's
''' SoapInclude, so it is the pair type the proxy's serializer recognises inside Object slots.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://wstypes.newatlanta.com")>  _
Public Class StructMapItem4
    
    Private keyField As Object
    
    Private valField As Object
    
    ''' <summary>
    ''' Nullable, so a Nothing key is written as explicit nil.
    ''' </summary>
    <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
    Public Property key() As Object
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' A Nothing value is likewise written as nil and read back as Nothing.
    ''' </summary>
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

''' <summary>
''' Typed result for AddStudentTestResultsAsync, built in OnAddStudentTestResultsOperationCompleted.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AddStudentTestResultsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            ' Throws for a failed or cancelled submission before element 0 is touched.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class

''' <summary>
''' Typed result for GetTestExistanceAsync, built in OnGetTestExistanceOperationCompleted.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetTestExistanceCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As StructMap
        Get
            ' The same guard applies: error or cancel is rethrown, and only then is the map cast
            ' from results(0).
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),StructMap)
        End Get
    End Property
End Class
