' Wraps a SOAP web service in a client class so the program can call eight remote operations: a
' service check, course, institute, participant and grade-book lists, grade export, and two forms
' of authentication, each returning one string. Every operation can be called three ways: a
' blocking call, a Begin/End pair for the IAsyncResult pattern, and an event-based Async method.
' The Async method's result returns through a private completion callback that raises the matching
' Completed event. All paths lead into the inherited Invoke, BeginInvoke or InvokeAsync, which
' look up the SOAP settings on the synchronous method of the same name. Per instance, the class
' keeps only the endpoint URL and one lazily created callback delegate per operation.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LMS.Services.Angel


    ''' <summary>
    ''' The debugger step-through attribute makes the debugger step over these members. The designer
    ''' category keeps the class opening in code view. The binding attribute names the SOAP binding
    ''' that each method attribute below belongs to. Timeout, credentials and proxy come from the
    ''' inherited protocol class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PhoenixSoap", [Namespace]:="http://tempuri.org/")>  _
    Class Phoenix
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these fields caches one completion delegate for one operation. The field stays
        ''' Nothing until that operation's first Async call, and the same delegate is then reused on
        ''' later calls, so repeated calls build no new delegates.
        ''' </summary>
        Private CheckServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCourseListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetInstituteListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetParticipantListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGradeBooksOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExportGradesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UserAuthenticationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SSOAuthenticationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' There is no parameterless constructor, so each instance must be given the endpoint
        ''' address. The base constructor runs first and sets the protocol defaults.
        ''' </summary>
        Public Sub New(ByVal url As String)
            MyBase.New
            ' Me is needed because Visual Basic names ignore case. A bare Url here would mean the
            ' parameter, and the line would assign the parameter to itself.
            Me.Url = url
        End Sub
        
        ''' <summary>
        ''' Each Completed event fires only after the matching Async method finishes. Its handlers
        ''' receive the results, error, cancellation flag and user state passed on by the private
        ''' On...OperationCompleted callback. If nobody subscribes, the result of an Async call is
        ''' lost.
        ''' </summary>
        Public Event CheckServiceCompleted As CheckServiceCompletedEventHandler
        
        Public Event GetCourseListCompleted As GetCourseListCompletedEventHandler
        
        Public Event GetInstituteListCompleted As GetInstituteListCompletedEventHandler
        
        Public Event GetParticipantListCompleted As GetParticipantListCompletedEventHandler
        
        Public Event GetGradeBooksCompleted As GetGradeBooksCompletedEventHandler
        
        Public Event ExportGradesCompleted As ExportGradesCompletedEventHandler
        
        Public Event UserAuthenticationCompleted As UserAuthenticationCompletedEventHandler
        
        Public Event SSOAuthenticationCompleted As SSOAuthenticationCompletedEventHandler
        
        ''' <summary>
        ''' Invoke reads the SOAP action and the request and response namespaces from this
        ''' attribute. Literal use with wrapped parameters means the request is one element named
        ''' after the operation, with one child element per argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckService(ByVal AnyString As String) As String
            ' Invoke finds this method's settings by the string name, so the name must match
            ' exactly. It serializes the array by position against the parameter list and blocks
            ' until the reply arrives. A server fault is raised as a SoapException.
            Dim results() As Object = Me.Invoke("CheckService", New Object() {AnyString})
            ' results(0) holds the unwrapped return value. If the reply carries no value, CType
            ' turns it into Nothing rather than failing.
            Return CType(results(0),String)
        End Function
        
        Public Function BeginCheckService(ByVal AnyString As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same request without blocking. callback runs when the request finishes,
            ' and asyncState travels inside the returned IAsyncResult for the caller's own use.
            Return Me.BeginInvoke("CheckService", New Object() {AnyString}, callback, asyncState)
        End Function
        
        Public Function EndCheckService(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits if the call is still running and rethrows any error from it. The
            ' IAsyncResult must therefore come from BeginCheckService and not from another
            ' operation's Begin method.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CheckServiceAsync(ByVal AnyString As String)
            ' Passes Nothing as the user state. Completions from such calls cannot be told apart,
            ' and CancelAsync cannot single one of them out.
            Me.CheckServiceAsync(AnyString, Nothing)
        End Sub
        
        Public Overloads Sub CheckServiceAsync(ByVal AnyString As String, ByVal userState As Object)
            ' The callback delegate is created on the first call only, then kept in the field for
            ' every later call.
            If (Me.CheckServiceOperationCompleted Is Nothing) Then
                Me.CheckServiceOperationCompleted = AddressOf Me.OnCheckServiceOperationCompleted
            End If
            ' InvokeAsync captures the caller's synchronization context, so the callback, and with
            ' it the event, runs back on that context, for example a UI thread. A pending call
            ' that already uses the same non-null userState makes the base class reject this one.
            Me.InvokeAsync("CheckService", New Object() {AnyString}, Me.CheckServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckServiceOperationCompleted(ByVal arg As Object)
            ' Visual Basic declares a hidden field for each event, named after the event plus
            ' Event. Testing that field skips building the argument object when no handler is
            ' attached.
            If (Not (Me.CheckServiceCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync gives its callback an
                ' InvokeCompletedEventArgs. That object carries the result array together with the
                ' error, the cancellation flag and the user state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four values are passed unchanged into the operation's own argument type. A
                ' failure reaches handlers through Error and is not thrown on this thread.
                RaiseEvent CheckServiceCompleted(Me, New CheckServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Host, user name and password are sent with every request of this operation. The reply is
        ''' one string, and reading its contents is left to the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCourseList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCourseList(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String) As String
            ' The array must list the arguments as Host, UserName, UserPassword, the order the
            ' method declares. Swapping two entries sends each value under the other element's
            ' name.
            Dim results() As Object = Me.Invoke("GetCourseList", New Object() {Host, UserName, UserPassword})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginGetCourseList(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Packs the same three arguments in the same order as the blocking call, so both forms
            ' send identical requests.
            Return Me.BeginInvoke("GetCourseList", New Object() {Host, UserName, UserPassword}, callback, asyncState)
        End Function
        
        Public Function EndGetCourseList(ByVal asyncResult As System.IAsyncResult) As String
            ' Pair this only with an IAsyncResult from BeginGetCourseList. Any error from the
            ' remote call surfaces here as an exception.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCourseListAsync(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String)
            ' Forwards to the overload below with a Nothing user state.
            Me.GetCourseListAsync(Host, UserName, UserPassword, Nothing)
        End Sub
        
        Public Overloads Sub GetCourseListAsync(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal userState As Object)
            If (Me.GetCourseListOperationCompleted Is Nothing) Then
                Me.GetCourseListOperationCompleted = AddressOf Me.OnGetCourseListOperationCompleted
            End If
            ' Each call starts its own request. Overlapping calls are told apart only by the
            ' userState each was given.
            Me.InvokeAsync("GetCourseList", New Object() {Host, UserName, UserPassword}, Me.GetCourseListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCourseListOperationCompleted(ByVal arg As Object)
            ' If no handler is attached to GetCourseListCompleted, the finished result is dropped
            ' here.
            If (Not (Me.GetCourseListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCourseListCompleted(Me, New GetCourseListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetInstituteList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetInstituteList() As String
            ' New Object(-1) {} has upper bound -1, so it holds -1 + 1 = 0 elements. An empty
            ' array matches an operation that takes no parameters, and the request element has no
            ' children.
            Dim results() As Object = Me.Invoke("GetInstituteList", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginGetInstituteList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends the same empty argument array as the blocking call. Only the callback and the
            ' state object are supplied.
            Return Me.BeginInvoke("GetInstituteList", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetInstituteList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The string comes back exactly as the server sent it, or Nothing if the reply held no
            ' value.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetInstituteListAsync()
            ' Forwards with a Nothing user state, like the other one-argument overloads.
            Me.GetInstituteListAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetInstituteListAsync(ByVal userState As Object)
            If (Me.GetInstituteListOperationCompleted Is Nothing) Then
                Me.GetInstituteListOperationCompleted = AddressOf Me.OnGetInstituteListOperationCompleted
            End If
            ' The completion delegate is the cached field set just above, so the first call and
            ' later calls share it.
            Me.InvokeAsync("GetInstituteList", New Object(-1) {}, Me.GetInstituteListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetInstituteListOperationCompleted(ByVal arg As Object)
            ' Skips building the argument object when GetInstituteListCompleted has no
            ' subscribers.
            If (Not (Me.GetInstituteListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetInstituteListCompleted(Me, New GetInstituteListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetParticipantList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetParticipantList(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal CourseId As String) As String
            ' CourseId goes over the wire as a string, so the caller supplies any numeric id
            ' already formatted. The order follows the declaration: Host, UserName, UserPassword,
            ' CourseId.
            Dim results() As Object = Me.Invoke("GetParticipantList", New Object() {Host, UserName, UserPassword, CourseId})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginGetParticipantList(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal CourseId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same four-element array as the blocking call, followed by the callback and the
            ' caller's state object.
            Return Me.BeginInvoke("GetParticipantList", New Object() {Host, UserName, UserPassword, CourseId}, callback, asyncState)
        End Function
        
        Public Function EndGetParticipantList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the first result as a string. Errors from the request are rethrown here and
            ' not earlier.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetParticipantListAsync(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal CourseId As String)
            ' Forwards with no user state, so this call cannot be cancelled on its own.
            Me.GetParticipantListAsync(Host, UserName, UserPassword, CourseId, Nothing)
        End Sub
        
        Public Overloads Sub GetParticipantListAsync(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal CourseId As String, ByVal userState As Object)
            If (Me.GetParticipantListOperationCompleted Is Nothing) Then
                Me.GetParticipantListOperationCompleted = AddressOf Me.OnGetParticipantListOperationCompleted
            End If
            ' The four arguments are captured here when the call starts. Changing the caller's
            ' variables afterwards does not alter the request.
            Me.InvokeAsync("GetParticipantList", New Object() {Host, UserName, UserPassword, CourseId}, Me.GetParticipantListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetParticipantListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetParticipantListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetParticipantListCompleted(Me, New GetParticipantListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetGradeBooks", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGradeBooks(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal LessonId As String) As String
            ' The same credential triplet as the list calls comes first, with LessonId as the
            ' fourth element. Every position must match the declared parameter list.
            Dim results() As Object = Me.Invoke("GetGradeBooks", New Object() {Host, UserName, UserPassword, LessonId})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginGetGradeBooks(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal LessonId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Begin form builds the array in the same order, so blocking and non-blocking
            ' calls send the same request.
            Return Me.BeginInvoke("GetGradeBooks", New Object() {Host, UserName, UserPassword, LessonId}, callback, asyncState)
        End Function
        
        Public Function EndGetGradeBooks(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Call this once per BeginGetGradeBooks result. It blocks until that request is done.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetGradeBooksAsync(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal LessonId As String)
            Me.GetGradeBooksAsync(Host, UserName, UserPassword, LessonId, Nothing)
        End Sub
        
        Public Overloads Sub GetGradeBooksAsync(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal LessonId As String, ByVal userState As Object)
            If (Me.GetGradeBooksOperationCompleted Is Nothing) Then
                Me.GetGradeBooksOperationCompleted = AddressOf Me.OnGetGradeBooksOperationCompleted
            End If
            ' Starts the request and returns at once. The result arrives later through
            ' GetGradeBooksCompleted.
            Me.InvokeAsync("GetGradeBooks", New Object() {Host, UserName, UserPassword, LessonId}, Me.GetGradeBooksOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGradeBooksOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGradeBooksCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on as received. Handlers must
                ' check Error and Cancelled before trusting Results.
                RaiseEvent GetGradeBooksCompleted(Me, New GetGradeBooksCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExportGrades", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExportGrades(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal ExportString As String) As String
            ' ExportString is sent as one element exactly as given. Its format is whatever the
            ' caller builds, and the reply string is returned for the caller to read.
            Dim results() As Object = Me.Invoke("ExportGrades", New Object() {Host, UserName, UserPassword, ExportString})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginExportGrades(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal ExportString As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Begin form uses the same four-element order as the blocking call.
            Return Me.BeginInvoke("ExportGrades", New Object() {Host, UserName, UserPassword, ExportString}, callback, asyncState)
        End Function
        
        Public Function EndExportGrades(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' A failed export shows up here as an exception, not as a special return value.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ExportGradesAsync(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal ExportString As String)
            Me.ExportGradesAsync(Host, UserName, UserPassword, ExportString, Nothing)
        End Sub
        
        Public Overloads Sub ExportGradesAsync(ByVal Host As String, ByVal UserName As String, ByVal UserPassword As String, ByVal ExportString As String, ByVal userState As Object)
            If (Me.ExportGradesOperationCompleted Is Nothing) Then
                Me.ExportGradesOperationCompleted = AddressOf Me.OnExportGradesOperationCompleted
            End If
            ' The completion delegate is cached on first use, and the user state marks this call
            ' for CancelAsync.
            Me.InvokeAsync("ExportGrades", New Object() {Host, UserName, UserPassword, ExportString}, Me.ExportGradesOperationCompleted, userState)
        End Sub
        
        Private Sub OnExportGradesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExportGradesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' ExportGradesCompleted is raised only when a handler is attached, so an
                ' unobserved export leaves no trace.
                RaiseEvent ExportGradesCompleted(Me, New ExportGradesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other calls, this operation declares Host last. The argument array follows
        ''' that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UserAuthentication", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserAuthentication(ByVal UserName As String, ByVal UserPassword As String, ByVal Host As String) As String
            ' For example, UserAuthentication("u", "p", "h") sends UserName=u, UserPassword=p,
            ' Host=h. Putting Host first out of habit would send the user name in the Host
            ' element.
            Dim results() As Object = Me.Invoke("UserAuthentication", New Object() {UserName, UserPassword, Host})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginUserAuthentication(ByVal UserName As String, ByVal UserPassword As String, ByVal Host As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Begin form also puts Host last, so it matches the blocking call.
            Return Me.BeginInvoke("UserAuthentication", New Object() {UserName, UserPassword, Host}, callback, asyncState)
        End Function
        
        Public Function EndUserAuthentication(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The reply string is returned unchanged. Reading it as a success or failure is left
            ' to the caller.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub UserAuthenticationAsync(ByVal UserName As String, ByVal UserPassword As String, ByVal Host As String)
            ' Forwards with a Nothing user state and keeps the UserName, UserPassword, Host order.
            Me.UserAuthenticationAsync(UserName, UserPassword, Host, Nothing)
        End Sub
        
        Public Overloads Sub UserAuthenticationAsync(ByVal UserName As String, ByVal UserPassword As String, ByVal Host As String, ByVal userState As Object)
            If (Me.UserAuthenticationOperationCompleted Is Nothing) Then
                Me.UserAuthenticationOperationCompleted = AddressOf Me.OnUserAuthenticationOperationCompleted
            End If
            ' Starts the request with the same argument order as the blocking call.
            Me.InvokeAsync("UserAuthentication", New Object() {UserName, UserPassword, Host}, Me.UserAuthenticationOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserAuthenticationOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserAuthenticationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises UserAuthenticationCompleted with the results, error, cancellation flag
                ' and user state of this request.
                RaiseEvent UserAuthenticationCompleted(Me, New UserAuthenticationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is the only operation with six parameters. The API account's credentials come
        ''' first, then the end user's credentials and the course, each in its own element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SSOAuthentication", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SSOAuthentication(ByVal Host As String, ByVal APIUserName As String, ByVal APIUserPassword As String, ByVal UserName As String, ByVal UserPassword As String, ByVal CourseId As String) As String
            ' The two name and password pairs are separate elements. Swapping APIUserName with
            ' UserName would send each value under the other's name.
            Dim results() As Object = Me.Invoke("SSOAuthentication", New Object() {Host, APIUserName, APIUserPassword, UserName, UserPassword, CourseId})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginSSOAuthentication(ByVal Host As String, ByVal APIUserName As String, ByVal APIUserPassword As String, ByVal UserName As String, ByVal UserPassword As String, ByVal CourseId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Begin form uses the same six-element order as the blocking call.
            Return Me.BeginInvoke("SSOAuthentication", New Object() {Host, APIUserName, APIUserPassword, UserName, UserPassword, CourseId}, callback, asyncState)
        End Function
        
        Public Function EndSSOAuthentication(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Blocks until the request is done, then returns its string or rethrows its error.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SSOAuthenticationAsync(ByVal Host As String, ByVal APIUserName As String, ByVal APIUserPassword As String, ByVal UserName As String, ByVal UserPassword As String, ByVal CourseId As String)
            ' Forwards with a Nothing user state, like the other short overloads.
            Me.SSOAuthenticationAsync(Host, APIUserName, APIUserPassword, UserName, UserPassword, CourseId, Nothing)
        End Sub
        
        Public Overloads Sub SSOAuthenticationAsync(ByVal Host As String, ByVal APIUserName As String, ByVal APIUserPassword As String, ByVal UserName As String, ByVal UserPassword As String, ByVal CourseId As String, ByVal userState As Object)
            If (Me.SSOAuthenticationOperationCompleted Is Nothing) Then
                Me.SSOAuthenticationOperationCompleted = AddressOf Me.OnSSOAuthenticationOperationCompleted
            End If
            ' The cached delegate receives the result on the caller's captured context once the
            ' request finishes.
            Me.InvokeAsync("SSOAuthentication", New Object() {Host, APIUserName, APIUserPassword, UserName, UserPassword, CourseId}, Me.SSOAuthenticationOperationCompleted, userState)
        End Sub
        
        Private Sub OnSSOAuthenticationOperationCompleted(ByVal arg As Object)
            If (Not (Me.SSOAuthenticationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when SSOAuthenticationCompleted has a subscriber. A failure arrives
                ' in Error and is not thrown.
                RaiseEvent SSOAuthenticationCompleted(Me, New SSOAuthenticationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows re-declares the base class's protected CancelAsync as Public, so callers can
        ''' cancel a pending Async call by the userState they passed. A Nothing userState selects
        ''' the calls started without one.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class
    
End Namespace
