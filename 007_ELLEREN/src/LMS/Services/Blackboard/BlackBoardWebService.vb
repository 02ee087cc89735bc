' Wraps a remote SOAP endpoint (binding bbtpSoapBinding, namespace urn:bbtp) in a client class
' built on SoapHttpClientProtocol, exposing eleven remote operations that all take and return
' strings or string arrays. Each operation is offered three ways: a blocking call through Invoke,
' a Begin/End pair through BeginInvoke and EndInvoke, and a pair of event-based Async overloads
' through InvokeAsync. The event-based path lazily stores a per-operation SendOrPostCallback in a
' field. On completion, that callback turns the base class's InvokeCompletedEventArgs into an
' operation-specific event-args object and raises the matching Completed event. The only state
' held here is the endpoint Url set by the constructor and those cached callback fields.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LMS.Services.Blackboard
    
    ''' <summary>
    ''' The binding attribute ties every SoapRpcMethod below to bbtpSoapBinding in urn:bbtp, so
    ''' requests are built as RPC-style SOAP messages for that binding. DebuggerStepThrough makes
    ''' the debugger step over these members rather than into them. Friend keeps the class usable
    ''' only inside this assembly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="bbtpSoapBinding", [Namespace]:="urn:bbtp")>  _
    Friend Class BlackBoardWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for event-based getInstitutionsList calls. It stays Nothing until
        ''' the first getInstitutionsListAsync call creates it, and the same delegate is then reused
        ''' for every later call on this instance; the ten fields below follow the same rule for
        ''' their own operations.
        ''' </summary>
        Private getInstitutionsListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private validateUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getCourseListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private importParticipantListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private exportGradesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getGradeBookDescriptorsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getGradeBookListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private makeGradeBookEntryOperationCompleted As System.Threading.SendOrPostCallback
        
        Private migrateDeviceIdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private importParticipantListExtOperationCompleted As System.Threading.SendOrPostCallback
        
        Private exportGradesExtOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Every call made through this object goes to url, because no other address is assigned in
        ''' this class. Assigning Url afterwards affects only calls started after the change.
        ''' </summary>
        Public Sub New(ByVal url As String)
            MyBase.New
            Me.Url = url
        End Sub
        
        ''' <summary>
        ''' Raised only from OngetInstitutionsListOperationCompleted, so it fires for calls started
        ''' through getInstitutionsListAsync and never for the blocking or Begin/End forms. A
        ''' handler attached after the call has completed does not receive that result.
        ''' </summary>
        Public Event getInstitutionsListCompleted As getInstitutionsListCompletedEventHandler
        
        Public Event validateUserCompleted As validateUserCompletedEventHandler
        
        Public Event getCourseListCompleted As getCourseListCompletedEventHandler
        
        Public Event importParticipantListCompleted As importParticipantListCompletedEventHandler
        
        Public Event exportGradesCompleted As exportGradesCompletedEventHandler
        
        Public Event getGradeBookDescriptorsCompleted As getGradeBookDescriptorsCompletedEventHandler
        
        Public Event getGradeBookListCompleted As getGradeBookListCompletedEventHandler
        
        Public Event makeGradeBookEntryCompleted As makeGradeBookEntryCompletedEventHandler
        
        Public Event migrateDeviceIdCompleted As migrateDeviceIdCompletedEventHandler
        
        Public Event importParticipantListExtCompleted As importParticipantListExtCompletedEventHandler
        
        Public Event exportGradesExtCompleted As exportGradesExtCompletedEventHandler
        
        ''' <summary>
        ''' The empty action string sends an empty SOAPAction value. RPC style wraps the arguments
        ''' in an element named after the method in urn:bbtp, and the return attribute expects the
        ''' reply value in an element called getInstitutionsListReturn, so renaming it breaks
        ''' reading the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function getInstitutionsList(ByVal in0 As String) As <System.Xml.Serialization.SoapElementAttribute("getInstitutionsListReturn")> String
            ' Invoke looks up this method's SOAP metadata by the name passed, so the string must
            ' match the method's own name, and the argument array must follow parameter order. It
            ' blocks until the reply arrives and throws on a SOAP fault or transport failure, so
            ' errors reach the caller as exceptions here.
            Dim results() As Object = Me.Invoke("getInstitutionsList", New Object() {in0})
            ' The reply's return value sits at index 0. The cast happens at run time, so a reply
            ' of another type throws InvalidCastException here rather than failing at compile
            ' time.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking. The callback runs when the reply or an error
        ''' arrives, and asyncState is handed back through the IAsyncResult; the value is only
        ''' obtained by passing that IAsyncResult to EndgetInstitutionsList.
        ''' </summary>
        Public Function BegingetInstitutionsList(ByVal in0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getInstitutionsList", New Object() {in0}, callback, asyncState)
        End Function
        
        Public Function EndgetInstitutionsList(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits if the call is still running and rethrows any fault or transport
            ' error from the Begin call, so exceptions surface here and not in
            ' BegingetInstitutionsList.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. The base class keys pending event-based calls by userState
        ''' and treats Nothing as one shared key, so a second stateless Async call on this instance,
        ''' for any operation, is refused while the first is still pending; overlapping calls need
        ''' distinct state objects from the other overload.
        ''' </summary>
        Public Overloads Sub getInstitutionsListAsync(ByVal in0 As String)
            Me.getInstitutionsListAsync(in0, Nothing)
        End Sub
        
        Public Overloads Sub getInstitutionsListAsync(ByVal in0 As String, ByVal userState As Object)
            ' The delegate is built once and cached in the field, so repeated Async calls do not
            ' allocate a new one each time.
            If (Me.getInstitutionsListOperationCompleted Is Nothing) Then
                Me.getInstitutionsListOperationCompleted = AddressOf Me.OngetInstitutionsListOperationCompleted
            End If
            ' InvokeAsync captures the caller's SynchronizationContext, so the completion callback
            ' is posted back to that context (for example a UI thread) rather than run on a worker
            ' thread. userState is both returned to the handler and used as the key for
            ' CancelAsync.
            Me.InvokeAsync("getInstitutionsList", New Object() {in0}, Me.getInstitutionsListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Typed as Object because SendOrPostCallback takes an Object. The cast below relies on
        ''' InvokeAsync passing an InvokeCompletedEventArgs.
        ''' </summary>
        Private Sub OngetInstitutionsListOperationCompleted(ByVal arg As Object)
            ' getInstitutionsListCompletedEvent is the hidden delegate field VB creates for the
            ' event. When no handler is attached, the result is dropped without building event
            ' args.
            If (Not (Me.getInstitutionsListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapper gets the raw Results array together with the error, the cancellation
                ' flag and the caller's userState. A failed or cancelled call still raises the
                ' event, so handlers have to look at Error and Cancelled before using a result.
                RaiseEvent getInstitutionsListCompleted(Me, New getInstitutionsListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same RPC mapping for validateUser. Its four string arguments are sent as parts in0 to
        ''' in3 in that order, and the reply is read from validateUserReturn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function validateUser(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String) As <System.Xml.Serialization.SoapElementAttribute("validateUserReturn")> String
            ' The four arguments are matched by position only. Swapping two of them here would
            ' send each under the other's part name with no compile-time error, since all four are
            ' String.
            Dim results() As Object = Me.Invoke("validateUser", New Object() {in0, in1, in2, in3})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginvalidateUser(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("validateUser", New Object() {in0, in1, in2, in3}, callback, asyncState)
        End Function
        
        Public Function EndvalidateUser(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub validateUserAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String)
            Me.validateUserAsync(in0, in1, in2, in3, Nothing)
        End Sub
        
        ''' <summary>
        ''' This shares the base class's userState table with every other operation on this
        ''' instance, so a state object must be unique across all pending Async calls, not only
        ''' among validateUser calls.
        ''' </summary>
        Public Overloads Sub validateUserAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String, ByVal userState As Object)
            If (Me.validateUserOperationCompleted Is Nothing) Then
                Me.validateUserOperationCompleted = AddressOf Me.OnvalidateUserOperationCompleted
            End If
            Me.InvokeAsync("validateUser", New Object() {in0, in1, in2, in3}, Me.validateUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnvalidateUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.validateUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Built only when a handler is attached; the userState passed to validateUserAsync
                ' comes back unchanged in these args so handlers can match replies to requests.
                RaiseEvent validateUserCompleted(Me, New validateUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' getCourseList sends three string parts and reads its single string reply from
        ''' getCourseListReturn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function getCourseList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String) As <System.Xml.Serialization.SoapElementAttribute("getCourseListReturn")> String
            Dim results() As Object = Me.Invoke("getCourseList", New Object() {in0, in1, in2})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetCourseList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getCourseList", New Object() {in0, in1, in2}, callback, asyncState)
        End Function
        
        Public Function EndgetCourseList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub getCourseListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String)
            Me.getCourseListAsync(in0, in1, in2, Nothing)
        End Sub
        
        Public Overloads Sub getCourseListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal userState As Object)
            If (Me.getCourseListOperationCompleted Is Nothing) Then
                Me.getCourseListOperationCompleted = AddressOf Me.OngetCourseListOperationCompleted
            End If
            ' The argument array must keep the same three-element order as the synchronous form,
            ' or the async request would differ from the blocking one.
            Me.InvokeAsync("getCourseList", New Object() {in0, in1, in2}, Me.getCourseListOperationCompleted, userState)
        End Sub
        
        Private Sub OngetCourseListOperationCompleted(ByVal arg As Object)
            If (Not (Me.getCourseListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getCourseListCompleted(Me, New getCourseListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' importParticipantList takes three strings plus a string array in3. The array is
        ''' serialized as one SOAP-encoded array part.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function importParticipantList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String) As <System.Xml.Serialization.SoapElementAttribute("importParticipantListReturn")> String
            ' in3 occupies one slot of the argument array and is not spread into separate
            ' arguments, so the request still has exactly four parts.
            Dim results() As Object = Me.Invoke("importParticipantList", New Object() {in0, in1, in2, in3})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginimportParticipantList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("importParticipantList", New Object() {in0, in1, in2, in3}, callback, asyncState)
        End Function
        
        Public Function EndimportParticipantList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub importParticipantListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String)
            Me.importParticipantListAsync(in0, in1, in2, in3, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy callback setup as the other operations; the array in3 is carried in the
        ''' argument array until the request is serialized.
        ''' </summary>
        Public Overloads Sub importParticipantListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String, ByVal userState As Object)
            If (Me.importParticipantListOperationCompleted Is Nothing) Then
                Me.importParticipantListOperationCompleted = AddressOf Me.OnimportParticipantListOperationCompleted
            End If
            Me.InvokeAsync("importParticipantList", New Object() {in0, in1, in2, in3}, Me.importParticipantListOperationCompleted, userState)
        End Sub
        
        Private Sub OnimportParticipantListOperationCompleted(ByVal arg As Object)
            If (Not (Me.importParticipantListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent importParticipantListCompleted(Me, New importParticipantListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' exportGrades takes a single string and returns one string from exportGradesReturn;
        ''' exportGradesExt below is a separate remote method with three arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function exportGrades(ByVal in0 As String) As <System.Xml.Serialization.SoapElementAttribute("exportGradesReturn")> String
            Dim results() As Object = Me.Invoke("exportGrades", New Object() {in0})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginexportGrades(ByVal in0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("exportGrades", New Object() {in0}, callback, asyncState)
        End Function
        
        Public Function EndexportGrades(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Any fault from the request started by BeginexportGrades is rethrown by the EndInvoke
            ' call above, before this cast runs.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub exportGradesAsync(ByVal in0 As String)
            Me.exportGradesAsync(in0, Nothing)
        End Sub
        
        Public Overloads Sub exportGradesAsync(ByVal in0 As String, ByVal userState As Object)
            If (Me.exportGradesOperationCompleted Is Nothing) Then
                Me.exportGradesOperationCompleted = AddressOf Me.OnexportGradesOperationCompleted
            End If
            ' As with every Async form here, this returns at once; the result arrives only through
            ' exportGradesCompleted.
            Me.InvokeAsync("exportGrades", New Object() {in0}, Me.exportGradesOperationCompleted, userState)
        End Sub
        
        Private Sub OnexportGradesOperationCompleted(ByVal arg As Object)
            If (Not (Me.exportGradesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent exportGradesCompleted(Me, New exportGradesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' getGradeBookDescriptors sends three string parts and returns one string read from
        ''' getGradeBookDescriptorsReturn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function getGradeBookDescriptors(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String) As <System.Xml.Serialization.SoapElementAttribute("getGradeBookDescriptorsReturn")> String
            Dim results() As Object = Me.Invoke("getGradeBookDescriptors", New Object() {in0, in1, in2})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetGradeBookDescriptors(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getGradeBookDescriptors", New Object() {in0, in1, in2}, callback, asyncState)
        End Function
        
        Public Function EndgetGradeBookDescriptors(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub getGradeBookDescriptorsAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String)
            Me.getGradeBookDescriptorsAsync(in0, in1, in2, Nothing)
        End Sub
        
        Public Overloads Sub getGradeBookDescriptorsAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal userState As Object)
            If (Me.getGradeBookDescriptorsOperationCompleted Is Nothing) Then
                Me.getGradeBookDescriptorsOperationCompleted = AddressOf Me.OngetGradeBookDescriptorsOperationCompleted
            End If
            Me.InvokeAsync("getGradeBookDescriptors", New Object() {in0, in1, in2}, Me.getGradeBookDescriptorsOperationCompleted, userState)
        End Sub
        
        Private Sub OngetGradeBookDescriptorsOperationCompleted(ByVal arg As Object)
            ' When nobody has subscribed to getGradeBookDescriptorsCompleted, the completed call's
            ' results are discarded here.
            If (Not (Me.getGradeBookDescriptorsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getGradeBookDescriptorsCompleted(Me, New getGradeBookDescriptorsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' getGradeBookList has the same three-string signature as getGradeBookDescriptors but a
        ''' different remote method name and return element, so the two cannot be swapped.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function getGradeBookList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String) As <System.Xml.Serialization.SoapElementAttribute("getGradeBookListReturn")> String
            Dim results() As Object = Me.Invoke("getGradeBookList", New Object() {in0, in1, in2})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetGradeBookList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getGradeBookList", New Object() {in0, in1, in2}, callback, asyncState)
        End Function
        
        Public Function EndgetGradeBookList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub getGradeBookListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String)
            Me.getGradeBookListAsync(in0, in1, in2, Nothing)
        End Sub
        
        Public Overloads Sub getGradeBookListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal userState As Object)
            If (Me.getGradeBookListOperationCompleted Is Nothing) Then
                Me.getGradeBookListOperationCompleted = AddressOf Me.OngetGradeBookListOperationCompleted
            End If
            Me.InvokeAsync("getGradeBookList", New Object() {in0, in1, in2}, Me.getGradeBookListOperationCompleted, userState)
        End Sub
        
        Private Sub OngetGradeBookListOperationCompleted(ByVal arg As Object)
            If (Not (Me.getGradeBookListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getGradeBookListCompleted(Me, New getGradeBookListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' makeGradeBookEntry sends three string parts and returns the single string found in
        ''' makeGradeBookEntryReturn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function makeGradeBookEntry(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String) As <System.Xml.Serialization.SoapElementAttribute("makeGradeBookEntryReturn")> String
            Dim results() As Object = Me.Invoke("makeGradeBookEntry", New Object() {in0, in1, in2})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginmakeGradeBookEntry(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("makeGradeBookEntry", New Object() {in0, in1, in2}, callback, asyncState)
        End Function
        
        Public Function EndmakeGradeBookEntry(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub makeGradeBookEntryAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String)
            Me.makeGradeBookEntryAsync(in0, in1, in2, Nothing)
        End Sub
        
        Public Overloads Sub makeGradeBookEntryAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal userState As Object)
            If (Me.makeGradeBookEntryOperationCompleted Is Nothing) Then
                Me.makeGradeBookEntryOperationCompleted = AddressOf Me.OnmakeGradeBookEntryOperationCompleted
            End If
            ' The remote method name string must stay identical to the one used by the blocking
            ' and Begin forms, since all three look up the same SOAP metadata.
            Me.InvokeAsync("makeGradeBookEntry", New Object() {in0, in1, in2}, Me.makeGradeBookEntryOperationCompleted, userState)
        End Sub
        
        Private Sub OnmakeGradeBookEntryOperationCompleted(ByVal arg As Object)
            If (Not (Me.makeGradeBookEntryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent makeGradeBookEntryCompleted(Me, New makeGradeBookEntryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' migrateDeviceId is the only operation here that returns a string array; both its
        ''' argument and its reply are SOAP-encoded arrays, with the reply in migrateDeviceIdReturn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function migrateDeviceId(ByVal in0() As String) As <System.Xml.Serialization.SoapElementAttribute("migrateDeviceIdReturn")> String()
            Dim results() As Object = Me.Invoke("migrateDeviceId", New Object() {in0})
            ' The cast to String() needs the reply to have been read as a String array. Any other
            ' result type throws InvalidCastException at run time.
            Return CType(results(0),String())
        End Function
        
        Public Function BeginmigrateDeviceId(ByVal in0() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("migrateDeviceId", New Object() {in0}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The End form returns the same String() shape, so callers of BeginmigrateDeviceId must
        ''' expect an array as well.
        ''' </summary>
        Public Function EndmigrateDeviceId(ByVal asyncResult As System.IAsyncResult) As String()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub migrateDeviceIdAsync(ByVal in0() As String)
            Me.migrateDeviceIdAsync(in0, Nothing)
        End Sub
        
        Public Overloads Sub migrateDeviceIdAsync(ByVal in0() As String, ByVal userState As Object)
            If (Me.migrateDeviceIdOperationCompleted Is Nothing) Then
                Me.migrateDeviceIdOperationCompleted = AddressOf Me.OnmigrateDeviceIdOperationCompleted
            End If
            ' in0 is passed whole as the single argument slot, not spread across several.
            Me.InvokeAsync("migrateDeviceId", New Object() {in0}, Me.migrateDeviceIdOperationCompleted, userState)
        End Sub
        
        Private Sub OnmigrateDeviceIdOperationCompleted(ByVal arg As Object)
            If (Not (Me.migrateDeviceIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent migrateDeviceIdCompleted(Me, New migrateDeviceIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' importParticipantListExt has the same four-part signature as importParticipantList but a
        ''' separate remote method name, so the two calls are not interchangeable on the wire even
        ''' though their code matches.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function importParticipantListExt(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String) As <System.Xml.Serialization.SoapElementAttribute("importParticipantListExtReturn")> String
            Dim results() As Object = Me.Invoke("importParticipantListExt", New Object() {in0, in1, in2, in3})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginimportParticipantListExt(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("importParticipantListExt", New Object() {in0, in1, in2, in3}, callback, asyncState)
        End Function
        
        Public Function EndimportParticipantListExt(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub importParticipantListExtAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String)
            Me.importParticipantListExtAsync(in0, in1, in2, in3, Nothing)
        End Sub
        
        Public Overloads Sub importParticipantListExtAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String, ByVal userState As Object)
            If (Me.importParticipantListExtOperationCompleted Is Nothing) Then
                Me.importParticipantListExtOperationCompleted = AddressOf Me.OnimportParticipantListExtOperationCompleted
            End If
            ' The four-element argument array mirrors the synchronous call; changing its order
            ' here alone would make the async request differ from the blocking one.
            Me.InvokeAsync("importParticipantListExt", New Object() {in0, in1, in2, in3}, Me.importParticipantListExtOperationCompleted, userState)
        End Sub
        
        Private Sub OnimportParticipantListExtOperationCompleted(ByVal arg As Object)
            If (Not (Me.importParticipantListExtCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent importParticipantListExtCompleted(Me, New importParticipantListExtCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' exportGradesExt sends three string parts, where exportGrades sends one, and reads its
        ''' reply from exportGradesExtReturn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
        Public Function exportGradesExt(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String) As <System.Xml.Serialization.SoapElementAttribute("exportGradesExtReturn")> String
            Dim results() As Object = Me.Invoke("exportGradesExt", New Object() {in0, in1, in2})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginexportGradesExt(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("exportGradesExt", New Object() {in0, in1, in2}, callback, asyncState)
        End Function
        
        Public Function EndexportGradesExt(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub exportGradesExtAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String)
            Me.exportGradesExtAsync(in0, in1, in2, Nothing)
        End Sub
        
        Public Overloads Sub exportGradesExtAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal userState As Object)
            If (Me.exportGradesExtOperationCompleted Is Nothing) Then
                Me.exportGradesExtOperationCompleted = AddressOf Me.OnexportGradesExtOperationCompleted
            End If
            ' A pending call started here can be cancelled through CancelAsync with the same
            ' userState.
            Me.InvokeAsync("exportGradesExt", New Object() {in0, in1, in2}, Me.exportGradesExtOperationCompleted, userState)
        End Sub
        
        Private Sub OnexportGradesExtOperationCompleted(ByVal arg As Object)
            If (Not (Me.exportGradesExtCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent exportGradesExtCompleted(Me, New exportGradesExtCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows exposes the base class's protected CancelAsync as a public method that only
        ''' forwards to it. It cancels the pending event-based call whose userState matches the one
        ''' given, and that call's Completed event still fires with Cancelled set. Blocking calls
        ''' and calls started through Begin methods are not tracked by this key.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class
    
End Namespace
