' Wraps a SOAP 1.1 web service in a client proxy with five remote operations: exportGrade,
' getInstitutionList, getParticipantList, getCourseList and getAuthorizationDetails. Each
' operation can be called three ways: blocking through Invoke, Begin/End through BeginInvoke and
' EndInvoke, or event-based through InvokeAsync, which later raises the matching Completed event.
' The event path runs through a per-operation callback field, a private On...OperationCompleted
' handler and a small AsyncCompletedEventArgs subclass that holds the raw result array. Four
' operations send strings and return a string. getAuthorizationDetails sends nothing and returns a
' getAuthorizationDetailsResponse object.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LMS.Services.Canvas

    ''' <summary>
    ''' The binding name and namespace given here are what the SoapDocumentMethod attributes on each
    ''' operation resolve against. DebuggerStepThrough makes the debugger step over every member of
    ''' the class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="canvasSyncSoap11Binding", [Namespace]:="http://service.garbeno.com")>  _
    Friend Class Canvas
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each operation has its own callback field. It stays Nothing until the first event-based
        ''' call for that operation, and the same delegate is reused for every later call.
        ''' </summary>
        Private exportGradeOperationCompleted As System.Threading.SendOrPostCallback

        Private getInstitutionListOperationCompleted As System.Threading.SendOrPostCallback

        Private getParticipantListOperationCompleted As System.Threading.SendOrPostCallback

        Private getCourseListOperationCompleted As System.Threading.SendOrPostCallback

        Private getAuthorizationDetailsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The caller must supply the endpoint address, because no default Url is set anywhere in
        ''' the class.
        ''' </summary>
        Public Sub New(ByVal url As String)
            ' Initializes the base SoapHttpClientProtocol before the Url property is assigned on
            ' it.
            MyBase.New
            Me.Url = url
        End Sub

        ''' <summary>
        ''' Only the event-based ...Async methods raise the Completed events. The blocking and
        ''' Begin/End paths never raise them.
        ''' </summary>
        Public Event exportGradeCompleted As exportGradeCompletedEventHandler

        Public Event getInstitutionListCompleted As getInstitutionListCompletedEventHandler

        Public Event getParticipantListCompleted As getParticipantListCompletedEventHandler

        Public Event getCourseListCompleted As getCourseListCompletedEventHandler

        Public Event getAuthorizationDetailsCompleted As getAuthorizationDetailsCompletedEventHandler

        ''' <summary>
        ''' Wrapped literal style sends the three arguments as child elements of an exportGrade
        ''' wrapper element. Because of IsNullable:=true, an argument of Nothing is sent as a nil
        ''' element rather than being left out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:exportGrade", RequestNamespace:="http://service.garbeno.com", ResponseNamespace:="http://service.garbeno.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function exportGrade(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal token As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal input As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal userId As String) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
            ' The object array must list its values in the same order as the method's parameters,
            ' because Invoke maps them by position. Slot 0 of the results holds the deserialized
            ' return element.
            Dim results() As Object = Me.Invoke("exportGrade", New Object() {token, input, userId})
            ' CType leaves a nil return element as Nothing rather than turning it into an empty
            ' string.
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' The caller must pass the returned IAsyncResult to EndexportGrade to get the string. A
        ''' failed call only surfaces its exception at that point.
        ''' </summary>
        Public Function BeginexportGrade(ByVal token As String, ByVal input As String, ByVal userId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("exportGrade", New Object() {token, input, userId}, callback, asyncState)
        End Function

        Public Function EndexportGrade(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke blocks if the call has not finished yet, and it rethrows any SOAP fault or
            ' transport error from the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Passes Nothing as userState, so the Completed event will carry no caller token and
        ''' CancelAsync has no token to target this call.
        ''' </summary>
        Public Overloads Sub exportGradeAsync(ByVal token As String, ByVal input As String, ByVal userId As String)
            Me.exportGradeAsync(token, input, userId, Nothing)
        End Sub

        Public Overloads Sub exportGradeAsync(ByVal token As String, ByVal input As String, ByVal userId As String, ByVal userState As Object)
            ' Creates the callback delegate only once, on the first call, so later calls do not
            ' allocate a new one.
            If (Me.exportGradeOperationCompleted Is Nothing) Then
                Me.exportGradeOperationCompleted = AddressOf Me.OnexportGradeOperationCompleted
            End If
            ' Returns at once. When the call finishes, the base class runs the callback through
            ' the AsyncOperation it captured, so handlers run on the caller's synchronization
            ' context when one exists.
            Me.InvokeAsync("exportGrade", New Object() {token, input, userId}, Me.exportGradeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs built by the base class. It carries the results, any
        ''' error, the cancelled flag and the caller's userState.
        ''' </summary>
        Private Sub OnexportGradeOperationCompleted(ByVal arg As Object)
            ' exportGradeCompletedEvent is the hidden field VB creates behind the event. If no
            ' handler is attached, the outcome is dropped, including any error.
            If (Not (Me.exportGradeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent exportGradeCompleted(Me, New exportGradeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes only the token and returns the service's return element as a string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getInstitutionList", RequestNamespace:="http://service.garbeno.com", ResponseNamespace:="http://service.garbeno.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getInstitutionList(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal token As String) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
            ' Index 0 of the results is the return element. A nil element comes back as Nothing.
            Dim results() As Object = Me.Invoke("getInstitutionList", New Object() {token})
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Pair this with EndgetInstitutionList, which blocks until completion and rethrows any
        ''' fault.
        ''' </summary>
        Public Function BegingetInstitutionList(ByVal token As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getInstitutionList", New Object() {token}, callback, asyncState)
        End Function

        Public Function EndgetInstitutionList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        Public Overloads Sub getInstitutionListAsync(ByVal token As String)
            Me.getInstitutionListAsync(token, Nothing)
        End Sub

        ''' <summary>
        ''' The userState passed here comes back unchanged in
        ''' getInstitutionListCompletedEventArgs.UserState, so callers can match each completion to
        ''' its request.
        ''' </summary>
        Public Overloads Sub getInstitutionListAsync(ByVal token As String, ByVal userState As Object)
            If (Me.getInstitutionListOperationCompleted Is Nothing) Then
                Me.getInstitutionListOperationCompleted = AddressOf Me.OngetInstitutionListOperationCompleted
            End If
            Me.InvokeAsync("getInstitutionList", New Object() {token}, Me.getInstitutionListOperationCompleted, userState)
        End Sub

        Private Sub OngetInstitutionListOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the completion is ignored silently.
            If (Not (Me.getInstitutionListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getInstitutionListCompleted(Me, New getInstitutionListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The three strings must stay in the order token, userId, courseId. The arrays in the
        ''' Begin and Async variants repeat this same order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getParticipantList", RequestNamespace:="http://service.garbeno.com", ResponseNamespace:="http://service.garbeno.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getParticipantList(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal token As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal userId As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal courseId As String) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("getParticipantList", New Object() {token, userId, courseId})
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' The argument array has to match the synchronous call's order exactly, or values would be
        ''' sent under the wrong element names.
        ''' </summary>
        Public Function BegingetParticipantList(ByVal token As String, ByVal userId As String, ByVal courseId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getParticipantList", New Object() {token, userId, courseId}, callback, asyncState)
        End Function

        Public Function EndgetParticipantList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        Public Overloads Sub getParticipantListAsync(ByVal token As String, ByVal userId As String, ByVal courseId As String)
            Me.getParticipantListAsync(token, userId, courseId, Nothing)
        End Sub

        ''' <summary>
        ''' Reuses a single delegate for every getParticipantList call, so several calls may be
        ''' pending at once, told apart only by their userState.
        ''' </summary>
        Public Overloads Sub getParticipantListAsync(ByVal token As String, ByVal userId As String, ByVal courseId As String, ByVal userState As Object)
            If (Me.getParticipantListOperationCompleted Is Nothing) Then
                Me.getParticipantListOperationCompleted = AddressOf Me.OngetParticipantListOperationCompleted
            End If
            Me.InvokeAsync("getParticipantList", New Object() {token, userId, courseId}, Me.getParticipantListOperationCompleted, userState)
        End Sub

        Private Sub OngetParticipantListOperationCompleted(ByVal arg As Object)
            If (Not (Me.getParticipantListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getParticipantListCompleted(Me, New getParticipantListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends token and userId inside a getCourseList wrapper element and reads back a single
        ''' string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getCourseList", RequestNamespace:="http://service.garbeno.com", ResponseNamespace:="http://service.garbeno.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getCourseList(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal token As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal userId As String) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("getCourseList", New Object() {token, userId})
            Return CType(results(0),String)
        End Function

        Public Function BegingetCourseList(ByVal token As String, ByVal userId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getCourseList", New Object() {token, userId}, callback, asyncState)
        End Function

        Public Function EndgetCourseList(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        Public Overloads Sub getCourseListAsync(ByVal token As String, ByVal userId As String)
            Me.getCourseListAsync(token, userId, Nothing)
        End Sub

        ''' <summary>
        ''' This is the same lazy-delegate pattern as the other operations, and the result arrives
        ''' through getCourseListCompleted.
        ''' </summary>
        Public Overloads Sub getCourseListAsync(ByVal token As String, ByVal userId As String, ByVal userState As Object)
            If (Me.getCourseListOperationCompleted Is Nothing) Then
                Me.getCourseListOperationCompleted = AddressOf Me.OngetCourseListOperationCompleted
            End If
            Me.InvokeAsync("getCourseList", New Object() {token, userId}, Me.getCourseListOperationCompleted, userState)
        End Sub

        Private Sub OngetCourseListOperationCompleted(ByVal arg As Object)
            If (Not (Me.getCourseListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getCourseListCompleted(Me, New getCourseListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Unlike the other four operations, this one uses Bare style with no request namespace, so
        ''' the request body has no wrapper element. The response is read as a whole
        ''' getAuthorizationDetailsResponse element, not as a plain string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getAuthorizationDetails", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function getAuthorizationDetails() As <System.Xml.Serialization.XmlElementAttribute("getAuthorizationDetailsResponse", [Namespace]:="http://service.garbeno.com")> getAuthorizationDetailsResponse
            ' New Object(-1) {} has an upper bound of -1, so it is an empty array: the call sends
            ' no arguments.
            Dim results() As Object = Me.Invoke("getAuthorizationDetails", New Object(-1) {})
            ' The result is the response object. Its [return] property holds the string payload
            ' and may be Nothing.
            Return CType(results(0),getAuthorizationDetailsResponse)
        End Function

        Public Function BegingetAuthorizationDetails(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getAuthorizationDetails", New Object(-1) {}, callback, asyncState)
        End Function

        ''' <summary>
        ''' EndInvoke rethrows failures here, so a caller that never calls End never sees the error.
        ''' </summary>
        Public Function EndgetAuthorizationDetails(ByVal asyncResult As System.IAsyncResult) As getAuthorizationDetailsResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),getAuthorizationDetailsResponse)
        End Function

        Public Overloads Sub getAuthorizationDetailsAsync()
            Me.getAuthorizationDetailsAsync(Nothing)
        End Sub

        ''' <summary>
        ''' No arguments are sent, and only userState is passed through to the completion event.
        ''' </summary>
        Public Overloads Sub getAuthorizationDetailsAsync(ByVal userState As Object)
            If (Me.getAuthorizationDetailsOperationCompleted Is Nothing) Then
                Me.getAuthorizationDetailsOperationCompleted = AddressOf Me.OngetAuthorizationDetailsOperationCompleted
            End If
            Me.InvokeAsync("getAuthorizationDetails", New Object(-1) {}, Me.getAuthorizationDetailsOperationCompleted, userState)
        End Sub

        Private Sub OngetAuthorizationDetailsOperationCompleted(ByVal arg As Object)
            ' The handler runs only when something has subscribed to
            ' getAuthorizationDetailsCompleted.
            If (Not (Me.getAuthorizationDetailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getAuthorizationDetailsCompleted(Me, New getAuthorizationDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Forwards to the base class. userState must be the same object given to an ...Async call
        ''' for that call to be cancelled, and its event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class

    ''' <summary>
    ''' Serializable class with an anonymous XML type, which maps the
    ''' getAuthorizationDetailsResponse element that the Bare-style operation returns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://service.garbeno.com")>  _
    Public Class getAuthorizationDetailsResponse

        ''' <summary>
        ''' Backing store for the [return] element. It stays Nothing when the element is nil or
        ''' missing.
        ''' </summary>
        Private returnField As String

        ''' <summary>
        ''' The brackets escape the VB keyword Return so the property can carry the element name
        ''' "return". IsNullable lets a nil element map to Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute([IsNullable]:=true)>  _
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
    ''' Holds the completion of an exportGrade call. The results array comes straight from
    ''' InvokeCompletedEventArgs, so slot 0 is the return string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class exportGradeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This array is Nothing or incomplete when the call failed. Result checks for that case
        ''' first, before reading from it.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so that only code in this assembly, namely the proxy's completion handler,
        ''' builds these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws a TargetInvocationException wrapping Error if the call failed, or an
                ' InvalidOperationException if it was cancelled, before the array is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds the completion of a getInstitutionList call. It works the same way as the exportGrade
    ''' arguments, with one string result.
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
                ' Reading Result after a failed or cancelled call throws here instead of returning
                ' a stale or missing value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds the completion of a getParticipantList call. Error, Cancelled and UserState come from
    ''' the base class.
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
                ' Handlers should check Error and Cancelled first, because this line throws in
                ' either case.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds the completion of a getCourseList call and exposes its return string.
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

        Public ReadOnly Property Result() As String
            Get
                ' Throws on error or cancellation, so the results(0) read below only happens after
                ' a successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds the completion of a getAuthorizationDetails call. Result is the response object, not a
    ''' string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getAuthorizationDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As getAuthorizationDetailsResponse
            Get
                ' The same guard as the other argument classes: error or cancellation raises an
                ' exception before the results are read.
                Me.RaiseExceptionIfNecessary
                ' The string payload is in the [return] property of the returned object, which may
                ' itself be Nothing.
                Return CType(Me.results(0),getAuthorizationDetailsResponse)
            End Get
        End Property
    End Class

End Namespace
