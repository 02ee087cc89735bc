' Wraps a SOAP 1.1 endpoint, whose address is given at construction, exposing six remote
' operations in three calling styles each: blocking, Begin/End, and event-based. Every call goes
' through the base protocol's Invoke, BeginInvoke/EndInvoke or InvokeAsync. Each of these
' serializes an argument array in the declared parameter order and returns an object array whose
' first element holds the reply. For the event-based style, each operation keeps one completion
' delegate, created on first use and then reused. That delegate repackages the library's
' InvokeCompletedEventArgs into an operation-specific EventArgs class and raises the matching
' public event. Five operations return a plain string, while getLdapDetails returns a small
' response object that wraps one string.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Imports ELLEREN.LMS.Services.D2L

Namespace LMS.Services.D2L
    
    ''' <summary>
    ''' Client proxy bound to the SOAP binding named in the attribute. It is Friend, so only code in
    ''' this assembly can create it. DebuggerStepThrough makes the debugger step over its members,
    ''' and DesignerCategory "code" keeps the IDE from opening it in a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="d2LSyncSoap11Binding", [Namespace]:="http://service.garbeno.com")>  _
    Friend Class D2LWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks for InvokeAsync, one per operation. Each stays Nothing until its
        ''' first event-based call, then holds a delegate to the matching On...OperationCompleted
        ''' method for the life of the proxy.
        ''' </summary>
        Private exportGradeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private authenticateUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getInstitutionListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getParticipantListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getLdapDetailsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getCourseListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The url becomes the endpoint for every call this instance makes. Assigning Url again
        ''' later redirects later calls without rebuilding the proxy.
        ''' </summary>
        Public Sub New(ByVal url As String)
            MyBase.New
            ' No default address is set anywhere else, so the caller must pass a usable endpoint;
            ' each operation is posted to this Url.
            Me.Url = url
        End Sub
        
        ''' <summary>
        ''' Completion events for the event-based style. Each is raised only from its matching
        ''' On...OperationCompleted method, after the request started by the matching ...Async call
        ''' has finished, failed or been cancelled.
        ''' </summary>
        Public Event exportGradeCompleted As exportGradeCompletedEventHandler
        
        Public Event authenticateUserCompleted As authenticateUserCompletedEventHandler
        
        Public Event getInstitutionListCompleted As getInstitutionListCompletedEventHandler
        
        Public Event getParticipantListCompleted As getParticipantListCompletedEventHandler
        
        Public Event getLdapDetailsCompleted As getLdapDetailsCompletedEventHandler
        
        Public Event getCourseListCompleted As getCourseListCompletedEventHandler
        
        ''' <summary>
        ''' The attribute sends a document/literal, wrapped request: the four parameters become
        ''' child elements of an element named after the operation in the request namespace.
        ''' IsNullable lets a Nothing string go out as an explicit nil element rather than being
        ''' dropped, and the reply is read from an element named "return".
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:exportGrade", RequestNamespace:="http://service.garbeno.com", ResponseNamespace:="http://service.garbeno.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function exportGrade(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal ldapUserId As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal ldapUserKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal input As String, ByVal isLdap As Boolean) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
            ' Invoke blocks until the reply arrives. A SOAP fault or transport error is thrown
            ' from here, so no string is returned in those cases.
            Dim results() As Object = Me.Invoke("exportGrade", New Object() {ldapUserId, ldapUserKey, input, isLdap})
            ' For a wrapped reply with one "return" element, results has a single entry; a nil
            ' "return" comes back as Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the same exportGrade request without blocking. The callback runs when the reply
        ''' arrives, and the caller must then pass the IAsyncResult to EndexportGrade to get the
        ''' string or the exception.
        ''' </summary>
        Public Function BeginexportGrade(ByVal ldapUserId As String, ByVal ldapUserKey As String, ByVal input As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("exportGrade", New Object() {ldapUserId, ldapUserKey, input, isLdap}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndInvoke waits if the call is still running, rethrows any failure of the remote call,
        ''' and yields the same one-element array as the blocking form.
        ''' </summary>
        Public Function EndexportGrade(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload that starts the call with a Nothing userState.
        ''' </summary>
        Public Overloads Sub exportGradeAsync(ByVal ldapUserId As String, ByVal ldapUserKey As String, ByVal input As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean)
            Me.exportGradeAsync(ldapUserId, ldapUserKey, input, isLdap, isLdapSpecified, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form: it returns at once, and exportGradeCompleted is raised later with the
        ''' reply or the error. The userState travels with the request, so it identifies this call
        ''' to the handler and to CancelAsync.
        ''' </summary>
        Public Overloads Sub exportGradeAsync(ByVal ldapUserId As String, ByVal ldapUserKey As String, ByVal input As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean, ByVal userState As Object)
            ' Builds the completion delegate only once, so repeated calls reuse one instance
            ' instead of allocating a new one each time.
            If (Me.exportGradeOperationCompleted Is Nothing) Then
                Me.exportGradeOperationCompleted = AddressOf Me.OnexportGradeOperationCompleted
            End If
            ' InvokeAsync captures the caller's synchronization context, so the completion method,
            ' and therefore the event, normally runs back on the thread that started the call,
            ' such as a UI thread.
            Me.InvokeAsync("exportGrade", New Object() {ldapUserId, ldapUserKey, input, isLdap}, Me.exportGradeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the completion from the base protocol and turns it into the public
        ''' exportGradeCompleted event.
        ''' </summary>
        Private Sub OnexportGradeOperationCompleted(ByVal arg As Object)
            ' exportGradeCompletedEvent is the hidden backing field VB creates for the event.
            ' Checking it skips building event args when no handler is attached.
            If (Not (Me.exportGradeCompletedEvent) Is Nothing) Then
                ' The base protocol always hands its completion callback an
                ' InvokeCompletedEventArgs, which carries the result array, any exception, the
                ' cancelled flag and the caller's userState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent exportGradeCompleted(Me, New exportGradeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped literal layout as exportGrade, with the user id and password sent as the
        ''' two child elements; the reply string is read from "return".
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:authenticateUser", RequestNamespace:="http://service.garbeno.com", ResponseNamespace:="http://service.garbeno.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function authenticateUser(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal userId As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("authenticateUser", New Object() {userId, password})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Begin/End form of authenticateUser. The IAsyncResult returned here must be passed to
        ''' EndauthenticateUser to collect the reply or the exception.
        ''' </summary>
        Public Function BeginauthenticateUser(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("authenticateUser", New Object() {userId, password}, callback, asyncState)
        End Function
        
        Public Function EndauthenticateUser(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts authenticateUser with a Nothing userState.
        ''' </summary>
        Public Overloads Sub authenticateUserAsync(ByVal userId As String, ByVal password As String)
            Me.authenticateUserAsync(userId, password, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate setup and InvokeAsync path as exportGradeAsync, ending in the
        ''' authenticateUserCompleted event.
        ''' </summary>
        Public Overloads Sub authenticateUserAsync(ByVal userId As String, ByVal password As String, ByVal userState As Object)
            If (Me.authenticateUserOperationCompleted Is Nothing) Then
                Me.authenticateUserOperationCompleted = AddressOf Me.OnauthenticateUserOperationCompleted
            End If
            Me.InvokeAsync("authenticateUser", New Object() {userId, password}, Me.authenticateUserOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises authenticateUserCompleted only when a handler is attached, wrapping the base
        ''' results in authenticateUserCompletedEventArgs.
        ''' </summary>
        Private Sub OnauthenticateUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.authenticateUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent authenticateUserCompleted(Me, New authenticateUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends userId, password and isLdap in that order as wrapped literal elements. The Boolean
        ''' has no IsNullable setting and is always written.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getInstitutionList", RequestNamespace:="http://service.garbeno.com", ResponseNamespace:="http://service.garbeno.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getInstitutionList(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal userId As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal password As String, ByVal isLdap As Boolean) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("getInstitutionList", New Object() {userId, password, isLdap})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Begin/End form of getInstitutionList. Only userId, password and isLdap go into the
        ''' argument array for the request.
        ''' </summary>
        Public Function BegingetInstitutionList(ByVal userId As String, ByVal password As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getInstitutionList", New Object() {userId, password, isLdap}, callback, asyncState)
        End Function
        
        Public Function EndgetInstitutionList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts getInstitutionList with a Nothing userState.
        ''' </summary>
        Public Overloads Sub getInstitutionListAsync(ByVal userId As String, ByVal password As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean)
            Me.getInstitutionListAsync(userId, password, isLdap, isLdapSpecified, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy-delegate and InvokeAsync sequence as the other operations; the
        ''' result arrives through getInstitutionListCompleted.
        ''' </summary>
        Public Overloads Sub getInstitutionListAsync(ByVal userId As String, ByVal password As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean, ByVal userState As Object)
            If (Me.getInstitutionListOperationCompleted Is Nothing) Then
                Me.getInstitutionListOperationCompleted = AddressOf Me.OngetInstitutionListOperationCompleted
            End If
            Me.InvokeAsync("getInstitutionList", New Object() {userId, password, isLdap}, Me.getInstitutionListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base completion into getInstitutionListCompletedEventArgs and raises the
        ''' event when a handler is attached.
        ''' </summary>
        Private Sub OngetInstitutionListOperationCompleted(ByVal arg As Object)
            If (Not (Me.getInstitutionListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getInstitutionListCompleted(Me, New getInstitutionListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the LDAP user id, key, course id and flag as four wrapped elements, in that order,
        ''' and returns the "return" string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getParticipantList", RequestNamespace:="http://service.garbeno.com", ResponseNamespace:="http://service.garbeno.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getParticipantList(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal ldapUserId As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal ldapUserKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal courseId As String, ByVal isLdap As Boolean) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("getParticipantList", New Object() {ldapUserId, ldapUserKey, courseId, isLdap})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Begin/End form of getParticipantList. The argument array holds the same four values as
        ''' the blocking call.
        ''' </summary>
        Public Function BegingetParticipantList(ByVal ldapUserId As String, ByVal ldapUserKey As String, ByVal courseId As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getParticipantList", New Object() {ldapUserId, ldapUserKey, courseId, isLdap}, callback, asyncState)
        End Function
        
        Public Function EndgetParticipantList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts getParticipantList with a Nothing userState.
        ''' </summary>
        Public Overloads Sub getParticipantListAsync(ByVal ldapUserId As String, ByVal ldapUserKey As String, ByVal courseId As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean)
            Me.getParticipantListAsync(ldapUserId, ldapUserKey, courseId, isLdap, isLdapSpecified, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based getParticipantList. The delegate is created on first use, and completion is
        ''' reported through getParticipantListCompleted.
        ''' </summary>
        Public Overloads Sub getParticipantListAsync(ByVal ldapUserId As String, ByVal ldapUserKey As String, ByVal courseId As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean, ByVal userState As Object)
            If (Me.getParticipantListOperationCompleted Is Nothing) Then
                Me.getParticipantListOperationCompleted = AddressOf Me.OngetParticipantListOperationCompleted
            End If
            Me.InvokeAsync("getParticipantList", New Object() {ldapUserId, ldapUserKey, courseId, isLdap}, Me.getParticipantListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises getParticipantListCompleted with the result array, error, cancelled flag and
        ''' userState from the base protocol.
        ''' </summary>
        Private Sub OngetParticipantListOperationCompleted(ByVal arg As Object)
            If (Not (Me.getParticipantListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getParticipantListCompleted(Me, New getParticipantListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other operations, this one uses Bare style and sends no parameters. The reply
        ''' is not unwrapped from "return"; the whole getLdapDetailsResponse element is deserialized
        ''' into the class of that name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getLdapDetails", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function getLdapDetails() As <System.Xml.Serialization.XmlElementAttribute("getLdapDetailsResponse", [Namespace]:="http://service.garbeno.com")> getLdapDetailsResponse
            ' New Object(-1) {} creates a zero-length array, matching the empty parameter list.
            Dim results() As Object = Me.Invoke("getLdapDetails", New Object(-1) {})
            ' results(0) holds the deserialized response object. Its string sits in the [return]
            ' property, so callers must read one level deeper than for the other operations.
            Return CType(results(0),getLdapDetailsResponse)
        End Function
        
        ''' <summary>
        ''' Begin/End form of getLdapDetails, also sending an empty argument array.
        ''' </summary>
        Public Function BegingetLdapDetails(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getLdapDetails", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the same response object as the blocking form, or rethrows the call's failure.
        ''' </summary>
        Public Function EndgetLdapDetails(ByVal asyncResult As System.IAsyncResult) As getLdapDetailsResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),getLdapDetailsResponse)
        End Function
        
        ''' <summary>
        ''' Starts getLdapDetails with a Nothing userState.
        ''' </summary>
        Public Overloads Sub getLdapDetailsAsync()
            Me.getLdapDetailsAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based getLdapDetails; getLdapDetailsCompleted later delivers a
        ''' getLdapDetailsResponse instead of a string.
        ''' </summary>
        Public Overloads Sub getLdapDetailsAsync(ByVal userState As Object)
            If (Me.getLdapDetailsOperationCompleted Is Nothing) Then
                Me.getLdapDetailsOperationCompleted = AddressOf Me.OngetLdapDetailsOperationCompleted
            End If
            Me.InvokeAsync("getLdapDetails", New Object(-1) {}, Me.getLdapDetailsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base completion into getLdapDetailsCompletedEventArgs when a handler is
        ''' attached.
        ''' </summary>
        Private Sub OngetLdapDetailsOperationCompleted(ByVal arg As Object)
            If (Not (Me.getLdapDetailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getLdapDetailsCompleted(Me, New getLdapDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the LDAP user id, key and isLdap flag as wrapped literal elements and returns the
        ''' "return" string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getCourseList", RequestNamespace:="http://service.garbeno.com", ResponseNamespace:="http://service.garbeno.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getCourseList(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal ldapUserId As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal ldapUserKey As String, ByVal isLdap As Boolean) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("getCourseList", New Object() {ldapUserId, ldapUserKey, isLdap})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Begin/End form of getCourseList. The request carries three values.
        ''' </summary>
        Public Function BegingetCourseList(ByVal ldapUserId As String, ByVal ldapUserKey As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getCourseList", New Object() {ldapUserId, ldapUserKey, isLdap}, callback, asyncState)
        End Function
        
        Public Function EndgetCourseList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts getCourseList with a Nothing userState.
        ''' </summary>
        Public Overloads Sub getCourseListAsync(ByVal ldapUserId As String, ByVal ldapUserKey As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean)
            Me.getCourseListAsync(ldapUserId, ldapUserKey, isLdap, isLdapSpecified, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based getCourseList, using the same one-time delegate setup before calling
        ''' InvokeAsync.
        ''' </summary>
        Public Overloads Sub getCourseListAsync(ByVal ldapUserId As String, ByVal ldapUserKey As String, ByVal isLdap As Boolean, ByVal isLdapSpecified As Boolean, ByVal userState As Object)
            If (Me.getCourseListOperationCompleted Is Nothing) Then
                Me.getCourseListOperationCompleted = AddressOf Me.OngetCourseListOperationCompleted
            End If
            Me.InvokeAsync("getCourseList", New Object() {ldapUserId, ldapUserKey, isLdap}, Me.getCourseListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises getCourseListCompleted with the wrapped base results when a handler is attached.
        ''' </summary>
        Private Sub OngetCourseListOperationCompleted(ByVal arg As Object)
            If (Not (Me.getCourseListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getCourseListCompleted(Me, New getCourseListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base method to make cancellation public on this proxy. It cancels the
        ''' pending event-based call started with the same userState object, and that call's
        ''' completed event then reports Cancelled as True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class
    
    ''' <summary>
    ''' Carrier for the Bare getLdapDetails reply. AnonymousType means the serializer maps it to the
    ''' unnamed complex type inside the response element named on the method, not to a named schema
    ''' type.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://service.garbeno.com")>  _
    Public Class getLdapDetailsResponse
        
        ''' <summary>
        ''' Backing store for the [return] property. It stays Nothing when the reply's element is
        ''' nil or absent.
        ''' </summary>
        Private returnField As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The brackets let VB use the reserved word Return as the property name, so it matches the
        ''' "return" child element. IsNullable writes Nothing as an explicit nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property [return]() As String
            Get
                Return Me.returnField
            End Get
            Set
                Me.returnField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for exportGradeCompleted. The base class holds the error, cancelled flag and
    ''' userState, and this class adds the raw result array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class exportGradeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result array exactly as the base protocol produced it; only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only the proxy in this assembly builds these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Typed access to the reply string. Reading it after a failed or cancelled call throws
        ''' instead of returning.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws InvalidOperationException when the call was
                ' cancelled, or TargetInvocationException wrapping Error when the call failed.
                ' This stops a handler from reading a results array that has nothing valid in it.
                Me.RaiseExceptionIfNecessary
                ' Reached only for a completed call, where results(0) holds the deserialized
                ' "return" value, possibly Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for authenticateUserCompleted. Result works like the exportGrade version: it
    ''' checks first, then casts element 0 to String.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class authenticateUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for getInstitutionListCompleted, with the same check-then-read Result as the
    ''' other string-returning operations.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getInstitutionListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for getParticipantListCompleted; its Result throws for a failed or cancelled call
    ''' before it returns the string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getParticipantListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for getLdapDetailsCompleted. It differs from the others only in that Result
    ''' yields the response object instead of a string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getLdapDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Callers still need to read [return] on the returned object to get the string value.
        ''' </summary>
        Public ReadOnly Property Result() As getLdapDetailsResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),getLdapDetailsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for getCourseListCompleted, following the same pattern as the other string
    ''' results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getCourseListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws for a failed or cancelled call; otherwise it returns element 0 as a String.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
