' Wraps a SOAP course service for a client program. Each of the four operations has a blocking
' call that sends the request through the base Invoke and returns the first result, plus two Async
' overloads that go through InvokeAsync. When an async call finishes, a callback delegate, created
' on first use and kept in a field, wraps the completion data in a typed event-args object and
' raises the matching Completed event. Url and UseDefaultCredentials are redeclared so that
' default credentials can be turned on for a localhost endpoint and turned off again when the URL
' moves elsewhere, unless the caller set them. courseSiteView is the data type returned by the
' course-listing calls.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MoodleCourseWS
    
    ''' <summary>
    ''' Every operation below passes its method name as a string to Invoke or InvokeAsync, and the
    ''' parameter order in the object array must match the order the service expects. Renaming a
    ''' method here without changing that string keeps the request unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CoursesWSPortBinding", [Namespace]:="http://ws.turningtool.garbeno.com/courses")>  _
    Public Class CoursesService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for getTaughtCoursesAsync. It stays Nothing until the first async
        ''' call, then is reused for every later call.
        ''' </summary>
        Private getTaughtCoursesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for getClassRosterAsync, created lazily in the same way.
        ''' </summary>
        Private getClassRosterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for getTaughtCoursesExtAsync, created lazily in the same way.
        ''' </summary>
        Private getTaughtCoursesExtOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for getClassRosterExtAsync, created lazily in the same way.
        ''' </summary>
        Private getClassRosterExtOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor turned on default credentials for a localhost endpoint.
        ''' The Url setter clears those credentials only while this is False, so a caller's own
        ''' choice is never overwritten.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigning through the shadowed Url runs its setter before the credential flag below
            ' is decided.
            Me.Url = My.MySettings.Default.ELLEREN_MoodleCourseWS_CoursesService
            ' For example, localhost on port 8080 counts as local, so default credentials are
            ' switched on. localhost on port 80 does not, because the port is below 1024.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed setter, which sets the flag to True. Setting the
                ' flag back to False must come after this line, or a later move to a remote URL
                ' would keep the credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint marks the credentials as caller-owned, so the Url setter
                ' never changes them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. If the old URL is localhost on port 8080, the
                ' flag is still False and the new URL is a remote host, then default credentials
                ' are cleared. Moving between two local URLs leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used so the flag stays False and the automatic credential handling
                    ' still applies to later URL changes.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, marks the credentials as set by the caller.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event getTaughtCoursesCompleted As getTaughtCoursesCompletedEventHandler
        
        '''<remarks/>
        Public Event getClassRosterCompleted As getClassRosterCompletedEventHandler
        
        '''<remarks/>
        Public Event getTaughtCoursesExtCompleted As getTaughtCoursesExtCompletedEventHandler
        
        '''<remarks/>
        Public Event getClassRosterExtCompleted As getClassRosterExtCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.turningtool.garbeno.com/courses", ResponseNamespace:="http://ws.turningtool.garbeno.com/courses", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getTaughtCourses(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> courseSiteView()
            ' The response fields arrive in an object array with the return value at index 0. If
            ' that value is Nothing, the cast returns Nothing, not an empty array. Errors from the
            ' call propagate as exceptions to the caller.
            Dim results() As Object = Me.Invoke("getTaughtCourses", New Object() {encryptedUserId, encryptedPassword})
            Return CType(results(0),courseSiteView())
        End Function
        
        '''<remarks/>
        Public Overloads Sub getTaughtCoursesAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String)
            ' Passing Nothing as userState means this call cannot be told apart from others in the
            ' completion event or in CancelAsync.
            Me.getTaughtCoursesAsync(encryptedUserId, encryptedPassword, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getTaughtCoursesAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal userState As Object)
            If (Me.getTaughtCoursesOperationCompleted Is Nothing) Then
                Me.getTaughtCoursesOperationCompleted = AddressOf Me.OngetTaughtCoursesOperationCompleted
            End If
            ' This returns at once. The callback runs later with InvokeCompletedEventArgs holding
            ' the results, any error, the cancelled flag and the userState passed here.
            Me.InvokeAsync("getTaughtCourses", New Object() {encryptedUserId, encryptedPassword}, Me.getTaughtCoursesOperationCompleted, userState)
        End Sub
        
        Private Sub OngetTaughtCoursesOperationCompleted(ByVal arg As Object)
            ' getTaughtCoursesCompletedEvent is the backing delegate that Visual Basic keeps for
            ' the event. When no handler is attached, the completion, including any error, is
            ' dropped without notice.
            If (Not (Me.getTaughtCoursesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getTaughtCoursesCompleted(Me, New getTaughtCoursesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.turningtool.garbeno.com/courses", ResponseNamespace:="http://ws.turningtool.garbeno.com/courses", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getClassRoster(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> courseParticipantDto()
            ' Same pattern as getTaughtCourses, with siteId sent as the third parameter. The
            ' result is cast to an array of participant records.
            Dim results() As Object = Me.Invoke("getClassRoster", New Object() {encryptedUserId, encryptedPassword, siteId})
            Return CType(results(0),courseParticipantDto())
        End Function
        
        '''<remarks/>
        Public Overloads Sub getClassRosterAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String)
            ' Forwards to the four-argument overload with no userState.
            Me.getClassRosterAsync(encryptedUserId, encryptedPassword, siteId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getClassRosterAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal userState As Object)
            ' The delegate is created once and shared by every pending getClassRoster call.
            ' userState is what separates their completions.
            If (Me.getClassRosterOperationCompleted Is Nothing) Then
                Me.getClassRosterOperationCompleted = AddressOf Me.OngetClassRosterOperationCompleted
            End If
            Me.InvokeAsync("getClassRoster", New Object() {encryptedUserId, encryptedPassword, siteId}, Me.getClassRosterOperationCompleted, userState)
        End Sub
        
        Private Sub OngetClassRosterOperationCompleted(ByVal arg As Object)
            If (Not (Me.getClassRosterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded unchanged into the typed
                ' args for subscribers.
                RaiseEvent getClassRosterCompleted(Me, New getClassRosterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.turningtool.garbeno.com/courses", ResponseNamespace:="http://ws.turningtool.garbeno.com/courses", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getTaughtCoursesExt(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> courseSiteView()
            ' Same request shape as getTaughtCourses, but under a different operation name, and it
            ' returns the same courseSiteView array type.
            Dim results() As Object = Me.Invoke("getTaughtCoursesExt", New Object() {encryptedUserId, encryptedPassword})
            Return CType(results(0),courseSiteView())
        End Function
        
        '''<remarks/>
        Public Overloads Sub getTaughtCoursesExtAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String)
            Me.getTaughtCoursesExtAsync(encryptedUserId, encryptedPassword, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getTaughtCoursesExtAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal userState As Object)
            If (Me.getTaughtCoursesExtOperationCompleted Is Nothing) Then
                Me.getTaughtCoursesExtOperationCompleted = AddressOf Me.OngetTaughtCoursesExtOperationCompleted
            End If
            ' Uses its own callback field, so completions of this call never raise
            ' getTaughtCoursesCompleted.
            Me.InvokeAsync("getTaughtCoursesExt", New Object() {encryptedUserId, encryptedPassword}, Me.getTaughtCoursesExtOperationCompleted, userState)
        End Sub
        
        Private Sub OngetTaughtCoursesExtOperationCompleted(ByVal arg As Object)
            If (Not (Me.getTaughtCoursesExtCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getTaughtCoursesExtCompleted(Me, New getTaughtCoursesExtCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.turningtool.garbeno.com/courses", ResponseNamespace:="http://ws.turningtool.garbeno.com/courses", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getClassRosterExt(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> courseParticipantDto()
            ' Same parameters and result type as getClassRoster, sent under the operation name
            ' getClassRosterExt.
            Dim results() As Object = Me.Invoke("getClassRosterExt", New Object() {encryptedUserId, encryptedPassword, siteId})
            Return CType(results(0),courseParticipantDto())
        End Function
        
        '''<remarks/>
        Public Overloads Sub getClassRosterExtAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String)
            Me.getClassRosterExtAsync(encryptedUserId, encryptedPassword, siteId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getClassRosterExtAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal userState As Object)
            If (Me.getClassRosterExtOperationCompleted Is Nothing) Then
                Me.getClassRosterExtOperationCompleted = AddressOf Me.OngetClassRosterExtOperationCompleted
            End If
            ' Completion is routed through OngetClassRosterExtOperationCompleted to
            ' getClassRosterExtCompleted.
            Me.InvokeAsync("getClassRosterExt", New Object() {encryptedUserId, encryptedPassword, siteId}, Me.getClassRosterExtOperationCompleted, userState)
        End Sub
        
        Private Sub OngetClassRosterExtOperationCompleted(ByVal arg As Object)
            ' As with the other callbacks, there is no event when nobody has subscribed.
            If (Not (Me.getClassRosterExtCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getClassRosterExtCompleted(Me, New getClassRosterExtCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Passes through to the base class, which cancels a pending async call started with
            ' this same userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as local for the automatic default-credential
        ''' handling in the constructor and the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL counts as not local, so a Nothing base Url never sets off the
            ' credential reset.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL string makes the Uri constructor throw, and that
            ' exception escapes from the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2556.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.turningtool.garbeno.com/courses")>  _
    Public Class courseSiteView
        
        ''' <summary>
        ''' Backing fields for the five string elements. An element missing from the response leaves
        ''' its field Nothing, and the unqualified form means the child elements are read without a
        ''' namespace.
        ''' </summary>
        Private idField As String
        
        Private providerGroupIdField As String
        
        Private referenceField As String
        
        Private titleField As String
        
        Private typeField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property providerGroupId() As String
            Get
                Return Me.providerGroupIdField
            End Get
            Set
                Me.providerGroupIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property reference() As String
            Get
                Return Me.referenceField
            End Get
            Set
                Me.referenceField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
    End Class
    
End Namespace
