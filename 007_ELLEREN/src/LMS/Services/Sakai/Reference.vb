' A SOAP client proxy for five remote operations: authenticating a user and fetching institution,
' course and participant lists, plus exporting grades. Every operation sends a user id and
' password, some add a course id or an XML string, and each returns a single string. Each
' operation can be called in three ways: a blocking call, a Begin/End pair built on IAsyncResult,
' or an Async overload. The Async overload raises a Completed event through a SendOrPostCallback
' that is created once and cached in a private field. The event-args classes carry the raw results
' array, and their Result property throws instead of returning when the call failed or was
' cancelled.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LMS.Services.Sakai
    
    ''' <summary>
    ''' The binding attribute supplies the binding name and XML namespace that the per-method
    ''' SoapDocumentMethod attributes rely on. Inheriting SoapHttpClientProtocol provides Url,
    ''' Timeout, Invoke, BeginInvoke, EndInvoke and InvokeAsync. Being Friend, the proxy can only be
    ''' created inside this assembly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PhoenixWSPortBinding", [Namespace]:="http://ws.pridaria.garbeno.com/phoenix")>  _
    Friend Class SakaiWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The completion callback for authenticateUserAsync. It is created on the first Async call
        ''' and then reused by later calls on the same proxy instance.
        ''' </summary>
        Private authenticateUserOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The same lazily created callback, for the participant-list Async calls.
        ''' </summary>
        Private getParticipantListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The same lazily created callback, for the institution-list Async calls.
        ''' </summary>
        Private getInstitutionListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The same lazily created callback, for the course-list Async calls.
        ''' </summary>
        Private getCourseListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The same lazily created callback, for the grade-export Async calls.
        ''' </summary>
        Private exportGradeOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Public Sub New(ByVal url As String)
            ' The base constructor leaves the endpoint unset, so the next line is the only place
            ' an address is supplied.
            MyBase.New
            ' Every request goes to this address, so the caller must pass the full service
            ' endpoint.
            Me.Url = url
        End Sub
        
        '''<remarks/>
        Public Event authenticateUserCompleted As authenticateUserCompletedEventHandler
        
        '''<remarks/>
        Public Event getParticipantListCompleted As getParticipantListCompletedEventHandler
        
        '''<remarks/>
        Public Event getInstitutionListCompleted As getInstitutionListCompletedEventHandler
        
        '''<remarks/>
        Public Event getCourseListCompleted As getCourseListCompletedEventHandler
        
        '''<remarks/>
        Public Event exportGradeCompleted As exportGradeCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/phoenix", ResponseNamespace:="http://ws.pridaria.garbeno.com/phoenix", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function authenticateUser(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal userId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Invoke finds this method by the name given, reads its SoapDocumentMethod attribute,
            ' and serializes the array items in order as unqualified child elements of a wrapped
            ' request element. The array order must match the parameter order. A SOAP fault comes
            ' back as a thrown exception, not as a return value.
            Dim results() As Object = Me.Invoke("authenticateUser", New Object() {userId, password})
            ' The response has one part, the "return" element, so the only value needed is element
            ' 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginauthenticateUser(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns at once without waiting for the reply. The callback runs when the response
            ' arrives, and asyncState passes through unchanged to the IAsyncResult.
            Return Me.BeginInvoke("authenticateUser", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndauthenticateUser(ByVal asyncResult As System.IAsyncResult) As String
            ' Blocks until the call begun by BeginauthenticateUser has finished, and rethrows any
            ' failure from it. The IAsyncResult must come from that Begin call on this same proxy.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub authenticateUserAsync(ByVal userId As String, ByVal password As String)
            ' Passes Nothing as the state, so this call cannot later be singled out by
            ' CancelAsync.
            Me.authenticateUserAsync(userId, password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub authenticateUserAsync(ByVal userId As String, ByVal password As String, ByVal userState As Object)
            ' The delegate is built only once. Later calls reuse the same instance, so the handler
            ' method is bound one time per proxy.
            If (Me.authenticateUserOperationCompleted Is Nothing) Then
                Me.authenticateUserOperationCompleted = AddressOf Me.OnauthenticateUserOperationCompleted
            End If
            ' The base class runs the request in the background and posts the cached callback back
            ' through the synchronization context captured here. For example, an Async call made
            ' on a UI thread completes on that UI thread.
            Me.InvokeAsync("authenticateUser", New Object() {userId, password}, Me.authenticateUserOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class's InvokeCompletedEventArgs typed as Object. It turns them into
        ''' the operation-specific event args.
        ''' </summary>
        Private Sub OnauthenticateUserOperationCompleted(ByVal arg As Object)
            ' authenticateUserCompletedEvent is the hidden delegate field Visual Basic creates for
            ' the event. When no handler is attached, the results are dropped and nothing is
            ' raised.
            If (Not (Me.authenticateUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, cancellation and state are all forwarded unchanged. A failure reaches the
                ' handler only through these args and is thrown only when the handler reads
                ' Result.
                RaiseEvent authenticateUserCompleted(Me, New authenticateUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/phoenix", ResponseNamespace:="http://ws.pridaria.garbeno.com/phoenix", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getParticipantList(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal userId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal courseId As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Here courseId is the third element, so the request carries three child elements in
            ' the order user id, password, course id.
            Dim results() As Object = Me.Invoke("getParticipantList", New Object() {userId, password, courseId})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BegingetParticipantList(ByVal userId As String, ByVal password As String, ByVal courseId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same argument order as the blocking call. Completion is reported to callback with
            ' asyncState attached.
            Return Me.BeginInvoke("getParticipantList", New Object() {userId, password, courseId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndgetParticipantList(ByVal asyncResult As System.IAsyncResult) As String
            ' Must receive the IAsyncResult from BegingetParticipantList. Any failure from the
            ' call is rethrown here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getParticipantListAsync(ByVal userId As String, ByVal password As String, ByVal courseId As String)
            ' Same as the four-argument overload with a Nothing state.
            Me.getParticipantListAsync(userId, password, courseId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getParticipantListAsync(ByVal userId As String, ByVal password As String, ByVal courseId As String, ByVal userState As Object)
            ' The callback is created lazily and then shared by every participant-list Async call
            ' on this proxy.
            If (Me.getParticipantListOperationCompleted Is Nothing) Then
                Me.getParticipantListOperationCompleted = AddressOf Me.OngetParticipantListOperationCompleted
            End If
            ' The operation name string must stay identical to the blocking method's name, because
            ' the base class looks up the SOAP metadata by that name.
            Me.InvokeAsync("getParticipantList", New Object() {userId, password, courseId}, Me.getParticipantListOperationCompleted, userState)
        End Sub
        
        Private Sub OngetParticipantListOperationCompleted(ByVal arg As Object)
            ' Skips building the event args when no handler is attached to
            ' getParticipantListCompleted.
            If (Not (Me.getParticipantListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array is handed over as is. The event args class unpacks element
                ' 0 on demand.
                RaiseEvent getParticipantListCompleted(Me, New getParticipantListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/phoenix", ResponseNamespace:="http://ws.pridaria.garbeno.com/phoenix", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getInstitutionList(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal userId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Sends only the credentials, in the order user id then password, and gets back one
            ' string.
            Dim results() As Object = Me.Invoke("getInstitutionList", New Object() {userId, password})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BegingetInstitutionList(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begins the institution-list request without blocking. Pair it with
            ' EndgetInstitutionList.
            Return Me.BeginInvoke("getInstitutionList", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndgetInstitutionList(ByVal asyncResult As System.IAsyncResult) As String
            ' Blocks until the request finishes and rethrows any failure, then unpacks the single
            ' return value.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getInstitutionListAsync(ByVal userId As String, ByVal password As String)
            ' A Nothing state leaves this call uncancellable by state.
            Me.getInstitutionListAsync(userId, password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getInstitutionListAsync(ByVal userId As String, ByVal password As String, ByVal userState As Object)
            ' The callback is created once and reused across institution-list Async calls.
            If (Me.getInstitutionListOperationCompleted Is Nothing) Then
                Me.getInstitutionListOperationCompleted = AddressOf Me.OngetInstitutionListOperationCompleted
            End If
            ' Completion is posted to the context that was current when this method was called.
            Me.InvokeAsync("getInstitutionList", New Object() {userId, password}, Me.getInstitutionListOperationCompleted, userState)
        End Sub
        
        Private Sub OngetInstitutionListOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached to getInstitutionListCompleted.
            If (Not (Me.getInstitutionListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the error and cancelled flag along instead of throwing here. The handler
                ' must check them or read Result.
                RaiseEvent getInstitutionListCompleted(Me, New getInstitutionListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/phoenix", ResponseNamespace:="http://ws.pridaria.garbeno.com/phoenix", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getCourseList(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal userId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Has the same two-argument shape as getInstitutionList, but the operation name
            ' selects a different remote method.
            Dim results() As Object = Me.Invoke("getCourseList", New Object() {userId, password})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BegingetCourseList(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begins the course-list request. The IAsyncResult must later go to EndgetCourseList.
            Return Me.BeginInvoke("getCourseList", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndgetCourseList(ByVal asyncResult As System.IAsyncResult) As String
            ' Waits for completion and rethrows any failure before casting element 0.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getCourseListAsync(ByVal userId As String, ByVal password As String)
            ' Same as the three-argument overload with a Nothing state.
            Me.getCourseListAsync(userId, password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getCourseListAsync(ByVal userId As String, ByVal password As String, ByVal userState As Object)
            ' The callback is created once and cached for course-list Async calls.
            If (Me.getCourseListOperationCompleted Is Nothing) Then
                Me.getCourseListOperationCompleted = AddressOf Me.OngetCourseListOperationCompleted
            End If
            ' Starts the background request and reports back through the cached callback.
            Me.InvokeAsync("getCourseList", New Object() {userId, password}, Me.getCourseListOperationCompleted, userState)
        End Sub
        
        Private Sub OngetCourseListOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached to getCourseListCompleted.
            If (Not (Me.getCourseListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the outcome in getCourseListCompletedEventArgs for the handler.
                RaiseEvent getCourseListCompleted(Me, New getCourseListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/phoenix", ResponseNamespace:="http://ws.pridaria.garbeno.com/phoenix", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function exportGrade(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal userId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal xml As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' The xml argument is serialized as a string element. Its markup travels as escaped
            ' character content, not as child nodes, so the receiver gets the text exactly as
            ' passed.
            Dim results() As Object = Me.Invoke("exportGrade", New Object() {userId, password, xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginexportGrade(ByVal userId As String, ByVal password As String, ByVal xml As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same three arguments as exportGrade. The reply is collected by EndexportGrade.
            Return Me.BeginInvoke("exportGrade", New Object() {userId, password, xml}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndexportGrade(ByVal asyncResult As System.IAsyncResult) As String
            ' Rethrows any failure from the grade export, then returns the single string reply.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub exportGradeAsync(ByVal userId As String, ByVal password As String, ByVal xml As String)
            ' A Nothing state means this export cannot be cancelled by state.
            Me.exportGradeAsync(userId, password, xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub exportGradeAsync(ByVal userId As String, ByVal password As String, ByVal xml As String, ByVal userState As Object)
            ' The callback is created once per proxy for grade-export Async calls.
            If (Me.exportGradeOperationCompleted Is Nothing) Then
                Me.exportGradeOperationCompleted = AddressOf Me.OnexportGradeOperationCompleted
            End If
            ' Argument order must match exportGrade: user id, password, xml.
            Me.InvokeAsync("exportGrade", New Object() {userId, password, xml}, Me.exportGradeOperationCompleted, userState)
        End Sub
        
        Private Sub OnexportGradeOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached to exportGradeCompleted.
            If (Not (Me.exportGradeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards results, error, cancelled flag and state to the handler unchanged.
                RaiseEvent exportGradeCompleted(Me, New exportGradeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Makes the base class's cancellation public. The userState must be the same object
            ' passed to an Async overload. A cancelled call still raises its Completed event with
            ' Cancelled set, and reading Result then throws.
            MyBase.CancelAsync(userState)
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class authenticateUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The array from InvokeCompletedEventArgs, stored as given. Element 0 holds the reply when
        ''' the call succeeded.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the proxy's completion handler, can build
        ''' these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws before any result is read. It raises InvalidOperationException when the
                ' call was cancelled and TargetInvocationException wrapping Error when it failed.
                ' Handlers should check Error and Cancelled first, or catch.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the single "return" value of authenticateUser.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getParticipantListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the participant-list response array exactly as received.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only by the proxy's participant-list completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws on cancellation or failure, so handlers should check Error and Cancelled
                ' before reading.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the participant list returned as a single string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getInstitutionListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the institution-list response array exactly as received.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Passes the error, cancelled flag and state to AsyncCompletedEventArgs, then keeps the
        ''' array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws on cancellation or failure rather than returning a possibly missing
                ' value.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the institution list as a string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getCourseListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the course-list response array exactly as received.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only by the proxy's course-list completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws on cancellation or failure. Otherwise the call below reads the reply.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the course list as a string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class exportGradeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the grade-export response array exactly as received.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only by the proxy's grade-export completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws on cancellation or failure before the reply is read.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the string the service returned for the export.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
