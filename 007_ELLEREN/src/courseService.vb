' Client proxy that calls fourteen remote SOAP operations over HTTP. Each operation takes a
' session token, a user id, some operation-specific ids and a boolean flag, and returns a
' StructMap. Each operation comes in three calling styles, and all of them go through the base
' SoapHttpClientProtocol: a blocking call through Invoke, a Begin/End pair through BeginInvoke and
' EndInvoke, and an event-based XxxAsync method. The event-based style sends its completion
' through a private callback, created on first use, to a public XxxCompleted event. The endpoint
' comes from the constructor's url, and callers can cancel pending event-based calls through
' CancelAsync, using the userState they were started with.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' DebuggerStepThrough makes the debugger step over these proxy methods instead of into them, and
''' the designer category makes the class open in the code editor rather than a visual designer.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="menuSelections.cfcSoapBinding", [Namespace]:="http://ws/menuSelections.cfc"), _
 System.Xml.Serialization.SoapIncludeAttribute(GetType(StructMapItem))> _
Friend Class courseService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Each SendOrPostCallback field caches the delegate that InvokeAsync calls when the matching
    ''' event-based operation ends. It stays Nothing until the first XxxAsync call for that
    ''' operation, and that same instance reuses it for every later call.
    ''' </summary>
    Private GetBuildingsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetBuildingTeachersOperationCompleted As System.Threading.SendOrPostCallback

    Private GetBuildingTeacherClassesOperationCompleted As System.Threading.SendOrPostCallback

    Private GetBuildingClassesOperationCompleted As System.Threading.SendOrPostCallback

    Private GetTeacherTestsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetClassStudentsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetClassTestsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetBuildingTestsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetClassTestStudentsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetBuildingTestStudentsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetTestAttributesOperationCompleted As System.Threading.SendOrPostCallback

    Private GetSubjectGradeTestsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetCourseSubjectsOperationCompleted As System.Threading.SendOrPostCallback

    ''' <summary>
    ''' The last of the cached callbacks, for GetGradeLevelsAsync. Like the others it is private, so
    ''' only its own XxxAsync method assigns it and hands it to InvokeAsync.
    ''' </summary>
    Private GetGradeLevelsOperationCompleted As System.Threading.SendOrPostCallback

    ''' <summary>
    ''' The endpoint address is the only argument, and the class has no parameterless constructor,
    ''' so every instance is created with a url.
    ''' </summary>
    Public Sub New(ByVal url As String)
        MyBase.New()
        ' Assigned after the base constructor has run, so the supplied address replaces whatever
        ' the base set up; nothing in this constructor checks the url's form.
        Me.Url = url
    End Sub

    ''' <summary>
    ''' Raised once for each finished GetBuildingsAsync call, on the synchronization context that
    ''' was current when the call started. It carries the results, any error, the cancelled flag and
    ''' the caller's userState.
    ''' </summary>
    Public Event GetBuildingsCompleted As GetBuildingsCompletedEventHandler

    Public Event GetBuildingTeachersCompleted As GetBuildingTeachersCompletedEventHandler

    Public Event GetBuildingTeacherClassesCompleted As GetBuildingTeacherClassesCompletedEventHandler

    Public Event GetBuildingClassesCompleted As GetBuildingClassesCompletedEventHandler

    Public Event GetTeacherTestsCompleted As GetTeacherTestsCompletedEventHandler

    Public Event GetClassStudentsCompleted As GetClassStudentsCompletedEventHandler

    Public Event GetClassTestsCompleted As GetClassTestsCompletedEventHandler

    Public Event GetBuildingTestsCompleted As GetBuildingTestsCompletedEventHandler

    Public Event GetClassTestStudentsCompleted As GetClassTestStudentsCompletedEventHandler

    Public Event GetBuildingTestStudentsCompleted As GetBuildingTestStudentsCompletedEventHandler

    Public Event GetTestAttributesCompleted As GetTestAttributesCompletedEventHandler

    Public Event GetSubjectGradeTestsCompleted As GetSubjectGradeTestsCompletedEventHandler

    Public Event GetCourseSubjectsCompleted As GetCourseSubjectsCompletedEventHandler

    ''' <summary>
    ''' As with every event here, a handler has to be attached before the Async call finishes,
    ''' because the private completion method checks for subscribers only at completion time.
    ''' </summary>
    Public Event GetGradeLevelsCompleted As GetGradeLevelsCompletedEventHandler

    ''' <summary>
    ''' RPC-style, SOAP-encoded call with an empty SOAPAction. The request wrapper is written in one
    ''' namespace and the response is read from another, and both must match what the service
    ''' actually sends for the response to be read.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetBuildings(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetBuildingsReturn")> StructMap
        ' Blocks until the response arrives. The object array is serialized by position, so its
        ' order must follow the remote parameter order; for example, user 12 with bXML off becomes
        ' {uSessionToken, 12.0, False}. A SOAP fault surfaces as SoapException, and a transport
        ' failure as WebException.
        Dim results() As Object = Me.Invoke("GetBuildings", New Object() {uSessionToken, iUserId, bXML})
        ' Invoke returns the out values with the return value first. CType gives Nothing if the
        ' response carries a nil value, and throws InvalidCastException if the element is not a
        ' StructMap.
        Return CType(results(0), StructMap)
    End Function

    ''' <summary>
    ''' Starts the same request without blocking and returns an IAsyncResult. The callback, if one
    ''' is given, runs when the response arrives, and asyncState is stored on the IAsyncResult for
    ''' that callback to read.
    ''' </summary>
    Public Function BeginGetBuildings(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetBuildings", New Object() {uSessionToken, iUserId, bXML}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Expects the IAsyncResult that BeginGetBuildings returned on this proxy. It waits if the
    ''' request is still running and rethrows any failure from it.
    ''' </summary>
    Public Function EndGetBuildings(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Same positional unpacking as in the blocking call: index 0 holds the returned StructMap.
        Return CType(results(0), StructMap)
    End Function

    ''' <summary>
    ''' Shortcut overload that passes Nothing as userState, so the completed event cannot tell calls
    ''' started this way apart by their state object.
    ''' </summary>
    Public Overloads Sub GetBuildingsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean)
        Me.GetBuildingsAsync(uSessionToken, iUserId, bXML, Nothing)
    End Sub

    ''' <summary>
    ''' Returns at once; the result reaches the caller only through GetBuildingsCompleted, never
    ''' through a return value.
    ''' </summary>
    Public Overloads Sub GetBuildingsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Creates the completion delegate once per proxy instance; every later call reuses the
        ' cached delegate.
        If (Me.GetBuildingsOperationCompleted Is Nothing) Then
            Me.GetBuildingsOperationCompleted = AddressOf Me.OnGetBuildingsOperationCompleted
        End If
        ' InvokeAsync captures the current synchronization context, so a call started on a UI
        ' thread raises its event back on that thread. The userState given here is also the key
        ' CancelAsync uses to find this call.
        Me.InvokeAsync("GetBuildings", New Object() {uSessionToken, iUserId, bXML}, Me.GetBuildingsOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Completion callback for every GetBuildingsAsync call; InvokeAsync supplies arg.
    ''' </summary>
    Private Sub OnGetBuildingsOperationCompleted(ByVal arg As Object)
        ' Reads the event's hidden backing field. With no handler attached, the result, including
        ' any error, is dropped without notice.
        If (Not (Me.GetBuildingsCompletedEvent) Is Nothing) Then
            ' InvokeAsync passes InvokeCompletedEventArgs here; the cast exposes Results, Error,
            ' Cancelled and UserState.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The raw Results array goes unchanged to GetBuildingsCompletedEventArgs. The sender
            ' is this proxy, so one handler can serve several proxy instances.
            RaiseEvent GetBuildingsCompleted(Me, New GetBuildingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Same RPC/encoded shape as GetBuildings. The empty action and both namespaces are repeated on
    ''' every method, so a change to the service namespace has to be made on each attribute.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetBuildingTeachers(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetBuildingTeachersReturn")> StructMap
        ' Adds iBuildingId after iUserId. Both are Doubles, so swapping them would still compile
        ' and serialize but would send the ids in the wrong positions. For user 12 and building 3,
        ' the array is {uSessionToken, 12.0, 3.0, bXML}.
        Dim results() As Object = Me.Invoke("GetBuildingTeachers", New Object() {uSessionToken, iUserId, iBuildingId, bXML})
        ' The response element is named GetBuildingTeachersReturn by the attribute on the return
        ' type; the cast works the same way as in every other blocking method.
        Return CType(results(0), StructMap)
    End Function

    ''' <summary>
    ''' Non-blocking start of the same request; the argument array is built in the same order as in
    ''' the blocking call above.
    ''' </summary>
    Public Function BeginGetBuildingTeachers(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetBuildingTeachers", New Object() {uSessionToken, iUserId, iBuildingId, bXML}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Finishes a BeginGetBuildingTeachers call and rethrows any error the request raised.
    ''' </summary>
    Public Function EndGetBuildingTeachers(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    ''' <summary>
    ''' Calls the five-argument overload with Nothing as userState.
    ''' </summary>
    Public Overloads Sub GetBuildingTeachersAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean)
        Me.GetBuildingTeachersAsync(uSessionToken, iUserId, iBuildingId, bXML, Nothing)
    End Sub

    ''' <summary>
    ''' Four positional values plus userState; only the first four are sent to the service, and
    ''' userState stays local.
    ''' </summary>
    Public Overloads Sub GetBuildingTeachersAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        If (Me.GetBuildingTeachersOperationCompleted Is Nothing) Then
            ' Cached on first use, like the GetBuildings callback, so attaching or removing
            ' handlers later does not require a new delegate.
            Me.GetBuildingTeachersOperationCompleted = AddressOf Me.OnGetBuildingTeachersOperationCompleted
        End If
        Me.InvokeAsync("GetBuildingTeachers", New Object() {uSessionToken, iUserId, iBuildingId, bXML}, Me.GetBuildingTeachersOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Runs after a building-teachers request finishes, succeeds, fails or is cancelled.
    ''' </summary>
    Private Sub OnGetBuildingTeachersOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetBuildingTeachersCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The error and cancelled flag pass through unchanged, so handlers must check them
            ' before they read the result.
            RaiseEvent GetBuildingTeachersCompleted(Me, New GetBuildingTeachersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes three Doubles: user, building and teacher.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetBuildingTeacherClasses(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal iTeacherId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetBuildingTeacherClassesReturn")> StructMap
        ' Five values in remote order; for example, user 12, building 3, teacher 40 with bXML on
        ' becomes {uSessionToken, 12.0, 3.0, 40.0, True}.
        Dim results() As Object = Me.Invoke("GetBuildingTeacherClasses", New Object() {uSessionToken, iUserId, iBuildingId, iTeacherId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetBuildingTeacherClasses(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal iTeacherId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Same five-value array as the blocking call; the callback and asyncState go to
        ' BeginInvoke separately and are not sent.
        Return Me.BeginInvoke("GetBuildingTeacherClasses", New Object() {uSessionToken, iUserId, iBuildingId, iTeacherId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetBuildingTeacherClasses(ByVal asyncResult As System.IAsyncResult) As StructMap
        ' EndInvoke rethrows a failed request here rather than on the thread that started it.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetBuildingTeacherClassesAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal iTeacherId As Double, ByVal bXML As Boolean)
        Me.GetBuildingTeacherClassesAsync(uSessionToken, iUserId, iBuildingId, iTeacherId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetBuildingTeacherClassesAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal iTeacherId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' The delegate for this operation is separate from the other operations' delegates, so
        ' each XxxAsync method raises only its own event.
        If (Me.GetBuildingTeacherClassesOperationCompleted Is Nothing) Then
            Me.GetBuildingTeacherClassesOperationCompleted = AddressOf Me.OnGetBuildingTeacherClassesOperationCompleted
        End If
        Me.InvokeAsync("GetBuildingTeacherClasses", New Object() {uSessionToken, iUserId, iBuildingId, iTeacherId, bXML}, Me.GetBuildingTeacherClassesOperationCompleted, userState)
    End Sub

    Private Sub OnGetBuildingTeacherClassesOperationCompleted(ByVal arg As Object)
        ' No subscriber means the teacher-classes result is thrown away.
        If (Not (Me.GetBuildingTeacherClassesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetBuildingTeacherClassesCompleted(Me, New GetBuildingTeacherClassesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Same parameter shape as GetBuildingTeachers; only the operation name and return element
    ''' differ.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetBuildingClasses(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetBuildingClassesReturn")> StructMap
        ' The first argument to Invoke has to equal the name of this very method. The base class
        ' finds this method's SOAP attributes by that name, so renaming the function without
        ' updating the string breaks the call.
        Dim results() As Object = Me.Invoke("GetBuildingClasses", New Object() {uSessionToken, iUserId, iBuildingId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetBuildingClasses(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' BeginInvoke also looks up the method by this string, so the same naming rule applies.
        Return Me.BeginInvoke("GetBuildingClasses", New Object() {uSessionToken, iUserId, iBuildingId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetBuildingClasses(ByVal asyncResult As System.IAsyncResult) As StructMap
        ' Pairs only with BeginGetBuildingClasses; index 0 of the returned array is the StructMap.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetBuildingClassesAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean)
        Me.GetBuildingClassesAsync(uSessionToken, iUserId, iBuildingId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetBuildingClassesAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' First use on this instance creates the delegate; later calls skip the assignment.
        If (Me.GetBuildingClassesOperationCompleted Is Nothing) Then
            Me.GetBuildingClassesOperationCompleted = AddressOf Me.OnGetBuildingClassesOperationCompleted
        End If
        Me.InvokeAsync("GetBuildingClasses", New Object() {uSessionToken, iUserId, iBuildingId, bXML}, Me.GetBuildingClassesOperationCompleted, userState)
    End Sub

    Private Sub OnGetBuildingClassesOperationCompleted(ByVal arg As Object)
        ' Checks for handlers when the response arrives, not when the request was sent.
        If (Not (Me.GetBuildingClassesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetBuildingClassesCompleted(Me, New GetBuildingClassesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes no building or class id, only the user id, so the array has three values like
    ''' GetBuildings.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetTeacherTests(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetTeacherTestsReturn")> StructMap
        ' For user 12 the array is {uSessionToken, 12.0, bXML}.
        Dim results() As Object = Me.Invoke("GetTeacherTests", New Object() {uSessionToken, iUserId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetTeacherTests(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Three-value array matching the blocking call, followed by the APM callback and state.
        Return Me.BeginInvoke("GetTeacherTests", New Object() {uSessionToken, iUserId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetTeacherTests(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    ''' <summary>
    ''' Shortcut that passes Nothing as userState.
    ''' </summary>
    Public Overloads Sub GetTeacherTestsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean)
        Me.GetTeacherTestsAsync(uSessionToken, iUserId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetTeacherTestsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Same caching as the other operations, in a field of its own.
        If (Me.GetTeacherTestsOperationCompleted Is Nothing) Then
            Me.GetTeacherTestsOperationCompleted = AddressOf Me.OnGetTeacherTestsOperationCompleted
        End If
        Me.InvokeAsync("GetTeacherTests", New Object() {uSessionToken, iUserId, bXML}, Me.GetTeacherTestsOperationCompleted, userState)
    End Sub

    Private Sub OnGetTeacherTestsOperationCompleted(ByVal arg As Object)
        ' Forwards the teacher-tests completion only when a handler is attached.
        If (Not (Me.GetTeacherTestsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetTeacherTestsCompleted(Me, New GetTeacherTestsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes iClassId in the third position where the building operations take iBuildingId.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetClassStudents(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetClassStudentsReturn")> StructMap
        ' For user 12 and class 55, the array is {uSessionToken, 12.0, 55.0, bXML}.
        Dim results() As Object = Me.Invoke("GetClassStudents", New Object() {uSessionToken, iUserId, iClassId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetClassStudents(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Asynchronous start of the class-students request, with the same argument order.
        Return Me.BeginInvoke("GetClassStudents", New Object() {uSessionToken, iUserId, iClassId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetClassStudents(ByVal asyncResult As System.IAsyncResult) As StructMap
        ' Returns the class-students StructMap or rethrows the request's error.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetClassStudentsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal bXML As Boolean)
        Me.GetClassStudentsAsync(uSessionToken, iUserId, iClassId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetClassStudentsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Delegate cached per instance for class-students completions.
        If (Me.GetClassStudentsOperationCompleted Is Nothing) Then
            Me.GetClassStudentsOperationCompleted = AddressOf Me.OnGetClassStudentsOperationCompleted
        End If
        Me.InvokeAsync("GetClassStudents", New Object() {uSessionToken, iUserId, iClassId, bXML}, Me.GetClassStudentsOperationCompleted, userState)
    End Sub

    Private Sub OnGetClassStudentsOperationCompleted(ByVal arg As Object)
        ' Class-students results are dropped when no handler is subscribed.
        If (Not (Me.GetClassStudentsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetClassStudentsCompleted(Me, New GetClassStudentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Same parameter shape as GetClassStudents, but this calls a different remote operation.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetClassTests(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetClassTestsReturn")> StructMap
        ' Same four-value positional array; only the operation name string differs from the
        ' class-students call.
        Dim results() As Object = Me.Invoke("GetClassTests", New Object() {uSessionToken, iUserId, iClassId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetClassTests(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetClassTests", New Object() {uSessionToken, iUserId, iClassId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetClassTests(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetClassTestsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal bXML As Boolean)
        Me.GetClassTestsAsync(uSessionToken, iUserId, iClassId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetClassTestsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Cached on first use, separately from the class-students callback.
        If (Me.GetClassTestsOperationCompleted Is Nothing) Then
            Me.GetClassTestsOperationCompleted = AddressOf Me.OnGetClassTestsOperationCompleted
        End If
        Me.InvokeAsync("GetClassTests", New Object() {uSessionToken, iUserId, iClassId, bXML}, Me.GetClassTestsOperationCompleted, userState)
    End Sub

    Private Sub OnGetClassTestsOperationCompleted(ByVal arg As Object)
        ' The class-tests completion is raised only if someone is listening.
        If (Not (Me.GetClassTestsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetClassTestsCompleted(Me, New GetClassTestsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Building-scoped counterpart of GetClassTests, with iBuildingId in the third position.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetBuildingTests(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetBuildingTestsReturn")> StructMap
        ' For user 12 and building 3, the array is {uSessionToken, 12.0, 3.0, bXML}.
        Dim results() As Object = Me.Invoke("GetBuildingTests", New Object() {uSessionToken, iUserId, iBuildingId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetBuildingTests(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetBuildingTests", New Object() {uSessionToken, iUserId, iBuildingId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetBuildingTests(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetBuildingTestsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean)
        Me.GetBuildingTestsAsync(uSessionToken, iUserId, iBuildingId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetBuildingTestsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Delegate cached once for building-tests completions.
        If (Me.GetBuildingTestsOperationCompleted Is Nothing) Then
            Me.GetBuildingTestsOperationCompleted = AddressOf Me.OnGetBuildingTestsOperationCompleted
        End If
        Me.InvokeAsync("GetBuildingTests", New Object() {uSessionToken, iUserId, iBuildingId, bXML}, Me.GetBuildingTestsOperationCompleted, userState)
    End Sub

    Private Sub OnGetBuildingTestsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetBuildingTestsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetBuildingTestsCompleted(Me, New GetBuildingTestsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The longest parameter list: class, test and test event ids after the user id, six values in
    ''' all.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetClassTestStudents(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal iTestId As Double, ByVal iTestEventId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetClassTestStudentsReturn")> StructMap
        ' For user 12, class 55, test 8 and test event 2, the array is {uSessionToken, 12.0, 55.0,
        ' 8.0, 2.0, bXML}; all four Doubles must keep this order.
        Dim results() As Object = Me.Invoke("GetClassTestStudents", New Object() {uSessionToken, iUserId, iClassId, iTestId, iTestEventId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetClassTestStudents(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal iTestId As Double, ByVal iTestEventId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Six-value array identical to the blocking call's, followed by the callback and state.
        Return Me.BeginInvoke("GetClassTestStudents", New Object() {uSessionToken, iUserId, iClassId, iTestId, iTestEventId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetClassTestStudents(ByVal asyncResult As System.IAsyncResult) As StructMap
        ' Completes a BeginGetClassTestStudents call and rethrows any request failure.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    ''' <summary>
    ''' Passes all six values through and adds Nothing as userState.
    ''' </summary>
    Public Overloads Sub GetClassTestStudentsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal iTestId As Double, ByVal iTestEventId As Double, ByVal bXML As Boolean)
        Me.GetClassTestStudentsAsync(uSessionToken, iUserId, iClassId, iTestId, iTestEventId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetClassTestStudentsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iClassId As Double, ByVal iTestId As Double, ByVal iTestEventId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Delegate for class-test-students completions, created on the first Async call.
        If (Me.GetClassTestStudentsOperationCompleted Is Nothing) Then
            Me.GetClassTestStudentsOperationCompleted = AddressOf Me.OnGetClassTestStudentsOperationCompleted
        End If
        Me.InvokeAsync("GetClassTestStudents", New Object() {uSessionToken, iUserId, iClassId, iTestId, iTestEventId, bXML}, Me.GetClassTestStudentsOperationCompleted, userState)
    End Sub

    Private Sub OnGetClassTestStudentsOperationCompleted(ByVal arg As Object)
        ' Without a handler, the class-test-students result is not delivered anywhere.
        If (Not (Me.GetClassTestStudentsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetClassTestStudentsCompleted(Me, New GetClassTestStudentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Same as GetClassTestStudents except that iBuildingId replaces iClassId in the third
    ''' position.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetBuildingTestStudents(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal iTestId As Double, ByVal iTestEventId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetBuildingTestStudentsReturn")> StructMap
        ' For user 12, building 3, test 8 and event 2, the array is {uSessionToken, 12.0, 3.0,
        ' 8.0, 2.0, bXML}.
        Dim results() As Object = Me.Invoke("GetBuildingTestStudents", New Object() {uSessionToken, iUserId, iBuildingId, iTestId, iTestEventId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetBuildingTestStudents(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal iTestId As Double, ByVal iTestEventId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetBuildingTestStudents", New Object() {uSessionToken, iUserId, iBuildingId, iTestId, iTestEventId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetBuildingTestStudents(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetBuildingTestStudentsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal iTestId As Double, ByVal iTestEventId As Double, ByVal bXML As Boolean)
        Me.GetBuildingTestStudentsAsync(uSessionToken, iUserId, iBuildingId, iTestId, iTestEventId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetBuildingTestStudentsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iBuildingId As Double, ByVal iTestId As Double, ByVal iTestEventId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Cached delegate for building-test-students completions.
        If (Me.GetBuildingTestStudentsOperationCompleted Is Nothing) Then
            Me.GetBuildingTestStudentsOperationCompleted = AddressOf Me.OnGetBuildingTestStudentsOperationCompleted
        End If
        Me.InvokeAsync("GetBuildingTestStudents", New Object() {uSessionToken, iUserId, iBuildingId, iTestId, iTestEventId, bXML}, Me.GetBuildingTestStudentsOperationCompleted, userState)
    End Sub

    Private Sub OnGetBuildingTestStudentsOperationCompleted(ByVal arg As Object)
        ' Delivers the building-test-students completion only to attached handlers.
        If (Not (Me.GetBuildingTestStudentsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetBuildingTestStudentsCompleted(Me, New GetBuildingTestStudentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes a single test id after the user id.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetTestAttributes(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iTestId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetTestAttributesReturn")> StructMap
        ' For user 12 and test 8, the array is {uSessionToken, 12.0, 8.0, bXML}.
        Dim results() As Object = Me.Invoke("GetTestAttributes", New Object() {uSessionToken, iUserId, iTestId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetTestAttributes(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iTestId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTestAttributes", New Object() {uSessionToken, iUserId, iTestId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetTestAttributes(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetTestAttributesAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iTestId As Double, ByVal bXML As Boolean)
        Me.GetTestAttributesAsync(uSessionToken, iUserId, iTestId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetTestAttributesAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iTestId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Delegate for test-attributes completions, cached per instance.
        If (Me.GetTestAttributesOperationCompleted Is Nothing) Then
            Me.GetTestAttributesOperationCompleted = AddressOf Me.OnGetTestAttributesOperationCompleted
        End If
        Me.InvokeAsync("GetTestAttributes", New Object() {uSessionToken, iUserId, iTestId, bXML}, Me.GetTestAttributesOperationCompleted, userState)
    End Sub

    Private Sub OnGetTestAttributesOperationCompleted(ByVal arg As Object)
        ' The test-attributes result is dropped when no handler is subscribed.
        If (Not (Me.GetTestAttributesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetTestAttributesCompleted(Me, New GetTestAttributesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' lGradeLevelId is the only id typed as String, so it is serialized as a string and passed
    ''' exactly as given, with no numeric conversion.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetSubjectGradeTests(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iSubjectId As Double, ByVal lGradeLevelId As String, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetSubjectGradeTestsReturn")> StructMap
        ' For user 12, subject 4 and grade level text G, the array is {uSessionToken, 12.0, 4.0,
        ' "G", bXML}; the String sits in the fourth position.
        Dim results() As Object = Me.Invoke("GetSubjectGradeTests", New Object() {uSessionToken, iUserId, iSubjectId, lGradeLevelId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetSubjectGradeTests(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iSubjectId As Double, ByVal lGradeLevelId As String, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Same mixed Double and String array as the blocking call.
        Return Me.BeginInvoke("GetSubjectGradeTests", New Object() {uSessionToken, iUserId, iSubjectId, lGradeLevelId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetSubjectGradeTests(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetSubjectGradeTestsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iSubjectId As Double, ByVal lGradeLevelId As String, ByVal bXML As Boolean)
        ' Forwards the String grade level unchanged, with Nothing as userState.
        Me.GetSubjectGradeTestsAsync(uSessionToken, iUserId, iSubjectId, lGradeLevelId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetSubjectGradeTestsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal iSubjectId As Double, ByVal lGradeLevelId As String, ByVal bXML As Boolean, ByVal userState As Object)
        ' Cached delegate for subject-grade-tests completions.
        If (Me.GetSubjectGradeTestsOperationCompleted Is Nothing) Then
            Me.GetSubjectGradeTestsOperationCompleted = AddressOf Me.OnGetSubjectGradeTestsOperationCompleted
        End If
        Me.InvokeAsync("GetSubjectGradeTests", New Object() {uSessionToken, iUserId, iSubjectId, lGradeLevelId, bXML}, Me.GetSubjectGradeTestsOperationCompleted, userState)
    End Sub

    Private Sub OnGetSubjectGradeTestsOperationCompleted(ByVal arg As Object)
        ' Subject-grade-tests completion reaches only attached handlers.
        If (Not (Me.GetSubjectGradeTestsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetSubjectGradeTestsCompleted(Me, New GetSubjectGradeTestsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes only the user id, like GetBuildings and GetTeacherTests.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetCourseSubjects(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetCourseSubjectsReturn")> StructMap
        ' For user 12 the array is {uSessionToken, 12.0, bXML}.
        Dim results() As Object = Me.Invoke("GetCourseSubjects", New Object() {uSessionToken, iUserId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetCourseSubjects(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetCourseSubjects", New Object() {uSessionToken, iUserId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetCourseSubjects(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetCourseSubjectsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean)
        Me.GetCourseSubjectsAsync(uSessionToken, iUserId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetCourseSubjectsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Cached delegate for course-subjects completions.
        If (Me.GetCourseSubjectsOperationCompleted Is Nothing) Then
            Me.GetCourseSubjectsOperationCompleted = AddressOf Me.OnGetCourseSubjectsOperationCompleted
        End If
        Me.InvokeAsync("GetCourseSubjects", New Object() {uSessionToken, iUserId, bXML}, Me.GetCourseSubjectsOperationCompleted, userState)
    End Sub

    Private Sub OnGetCourseSubjectsOperationCompleted(ByVal arg As Object)
        ' Without a handler, the course-subjects result is discarded.
        If (Not (Me.GetCourseSubjectsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetCourseSubjectsCompleted(Me, New GetCourseSubjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Last operation; it has the same three-value shape as GetCourseSubjects.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://ws.na_svr", ResponseNamespace:="http://ws/menuSelections.cfc")> _
    Public Function GetGradeLevels(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("GetGradeLevelsReturn")> StructMap
        ' For user 12 the array is {uSessionToken, 12.0, bXML}, sent under the GetGradeLevels
        ' operation name.
        Dim results() As Object = Me.Invoke("GetGradeLevels", New Object() {uSessionToken, iUserId, bXML})
        Return CType(results(0), StructMap)
    End Function

    Public Function BeginGetGradeLevels(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetGradeLevels", New Object() {uSessionToken, iUserId, bXML}, callback, asyncState)
    End Function

    Public Function EndGetGradeLevels(ByVal asyncResult As System.IAsyncResult) As StructMap
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), StructMap)
    End Function

    Public Overloads Sub GetGradeLevelsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean)
        Me.GetGradeLevelsAsync(uSessionToken, iUserId, bXML, Nothing)
    End Sub

    Public Overloads Sub GetGradeLevelsAsync(ByVal uSessionToken As String, ByVal iUserId As Double, ByVal bXML As Boolean, ByVal userState As Object)
        ' Cached delegate for grade-levels completions.
        If (Me.GetGradeLevelsOperationCompleted Is Nothing) Then
            Me.GetGradeLevelsOperationCompleted = AddressOf Me.OnGetGradeLevelsOperationCompleted
        End If
        Me.InvokeAsync("GetGradeLevels", New Object() {uSessionToken, iUserId, bXML}, Me.GetGradeLevelsOperationCompleted, userState)
    End Sub

    Private Sub OnGetGradeLevelsOperationCompleted(ByVal arg As Object)
        ' The grade-levels completion is raised only if a handler is attached.
        If (Not (Me.GetGradeLevelsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetGradeLevelsCompleted(Me, New GetGradeLevelsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Re-exposes the base class's protected CancelAsync as public, so callers can abort a pending
    ''' XxxAsync call. The pending call is matched by the userState it was started with, and that
    ''' call's Completed event then reports Cancelled.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class
