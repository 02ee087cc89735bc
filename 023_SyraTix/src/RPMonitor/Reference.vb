Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace RPMonitor

    ''' <summary>
    ''' Client for a SOAP status service, built on SoapHttpClientProtocol. Each of the three
    ''' operations has a blocking method, two async overloads, a private completion callback and a
    ''' public event. The base class serializes the arguments and picks the SOAP action from the
    ''' attribute on the blocking method whose name is passed to Invoke or InvokeAsync.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WebStatusSoap", [Namespace]:="http://webstatus.example/webservices/")>  _
    Public Class WebStatus
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each callback field stays Nothing until the first async call of its operation, then
        ''' holds one delegate that every later call of that operation reuses.
        ''' </summary>
        Private SubmitStatusOperationCompleted As System.Threading.SendOrPostCallback

        Private GetRemotePollStatusOperationCompleted As System.Threading.SendOrPostCallback

        Private GetRemotePollStatusBlindOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only after the constructor turned on default credentials because the configured
        ''' URL was local. The public UseDefaultCredentials setter and a non-local starting URL both
        ''' leave it true, and once true nothing here sets it back to false.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' The URL comes from application settings and must be an absolute URI, because
        ''' IsLocalFileSystemWebService builds a System.Uri from it and a relative or malformed
        ''' value throws from the constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed Url setter. MyBase.Url is still empty
            ' here, so the setter changes no credentials.
            Me.Url = My.MySettings.Default.SyraTix_RPMonitor_WebStatus
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This setter sets the explicit flag to true, so the next line must follow it to
                ' record that the value was chosen automatically. Swapping the two lines would
                ' keep default credentials on after a move to a remote URL.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local URL the flag is marked explicit, so later URL changes leave
                ' UseDefaultCredentials untouched.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows hides the base member rather than overriding it, so code that holds this object
        ''' as a SoapHttpClientProtocol calls the base Url setter directly and skips the credential
        ''' check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' MyBase.Url must be read before it is overwritten. When the old address was
                ' local, the credentials flag was turned on automatically, and the new address is
                ' not local, the flag is cleared so the current user's Windows credentials are not
                ' sent to a remote host.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Also Shadows, so it only takes effect when the object is typed as WebStatus. A
        ''' base-typed reference changes the value without setting the explicit flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Marks the choice as explicit so the Url setter never overrides it afterwards.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Each event is raised at most once per async call, from the matching
        ''' On...OperationCompleted method, and only when a handler is attached at that moment.
        ''' </summary>
        Public Event SubmitStatusCompleted As SubmitStatusCompletedEventHandler

        Public Event GetRemotePollStatusCompleted As GetRemotePollStatusCompletedEventHandler

        Public Event GetRemotePollStatusBlindCompleted As GetRemotePollStatusBlindCompletedEventHandler

        ''' <summary>
        ''' Invoke finds the operation by the method name string, so the "SubmitStatus" literal
        ''' below must match this method's name. The attribute supplies the SOAP action, the
        ''' namespaces and the wrapped literal document style.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webstatus.example/webservices/SubmitStatus", RequestNamespace:="http://webstatus.example/webservices/", ResponseNamespace:="http://webstatus.example/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SubmitStatus(ByVal AuthTicket As String, ByVal ID As String, ByVal Name As String, ByVal SignalStrength As Double, ByVal ResponseCount As Integer) As String
            ' The array is matched by position to this method's parameters, so its order must
            ' follow the signature. results(0) holds the returned value.
            Dim results() As Object = Me.Invoke("SubmitStatus", New Object() {AuthTicket, ID, Name, SignalStrength, ResponseCount})
            ' If the response carries no value, results(0) is Nothing and CType returns Nothing
            ' rather than throwing.
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Passes Nothing as userState, so this call cannot be singled out later by CancelAsync.
        ''' </summary>
        Public Overloads Sub SubmitStatusAsync(ByVal AuthTicket As String, ByVal ID As String, ByVal Name As String, ByVal SignalStrength As Double, ByVal ResponseCount As Integer)
            Me.SubmitStatusAsync(AuthTicket, ID, Name, SignalStrength, ResponseCount, Nothing)
        End Sub

        Public Overloads Sub SubmitStatusAsync(ByVal AuthTicket As String, ByVal ID As String, ByVal Name As String, ByVal SignalStrength As Double, ByVal ResponseCount As Integer, ByVal userState As Object)
            ' The callback delegate is created once and reused by every later call.
            If (Me.SubmitStatusOperationCompleted Is Nothing) Then
                Me.SubmitStatusOperationCompleted = AddressOf Me.OnSubmitStatusOperationCompleted
            End If
            ' The completion callback is posted through the synchronization context captured here.
            ' In Windows Forms, calls started on the UI thread raise their event on that thread.
            ' The userState value is what CancelAsync uses to find this call.
            Me.InvokeAsync("SubmitStatus", New Object() {AuthTicket, ID, Name, SignalStrength, ResponseCount}, Me.SubmitStatusOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs that the base class builds for this call. Its
        ''' results, error, cancellation flag and userState are passed on unchanged.
        ''' </summary>
        Private Sub OnSubmitStatusOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result of the call is silently dropped.
            If (Not (Me.SubmitStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args keep the whole results array. Result reads index 0, the same slot
                ' the blocking method returns.
                RaiseEvent SubmitStatusCompleted(Me, New SubmitStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webstatus.example/webservices/GetRemotePollStatus", RequestNamespace:="http://webstatus.example/webservices/", ResponseNamespace:="http://webstatus.example/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRemotePollStatus(ByVal SessionID As String, ByVal SessionTicket As String) As RemotePollStatus()
            ' Both the session ID and the ticket travel as plain string arguments, in this order,
            ' matching the method signature.
            Dim results() As Object = Me.Invoke("GetRemotePollStatus", New Object() {SessionID, SessionTicket})
            ' An empty array and Nothing are both possible results, so callers should check for
            ' both.
            Return CType(results(0),RemotePollStatus())
        End Function

        ''' <summary>
        ''' Like the other overloads that take no userState, this one cannot be singled out by
        ''' CancelAsync.
        ''' </summary>
        Public Overloads Sub GetRemotePollStatusAsync(ByVal SessionID As String, ByVal SessionTicket As String)
            Me.GetRemotePollStatusAsync(SessionID, SessionTicket, Nothing)
        End Sub

        Public Overloads Sub GetRemotePollStatusAsync(ByVal SessionID As String, ByVal SessionTicket As String, ByVal userState As Object)
            If (Me.GetRemotePollStatusOperationCompleted Is Nothing) Then
                Me.GetRemotePollStatusOperationCompleted = AddressOf Me.OnGetRemotePollStatusOperationCompleted
            End If
            ' The argument array here must keep the same order as in the blocking
            ' GetRemotePollStatus call, or the values land in the wrong request elements.
            Me.InvokeAsync("GetRemotePollStatus", New Object() {SessionID, SessionTicket}, Me.GetRemotePollStatusOperationCompleted, userState)
        End Sub

        Private Sub OnGetRemotePollStatusOperationCompleted(ByVal arg As Object)
            ' The completion handler field is read once per completion, so a handler attached
            ' after the call starts but before it ends still receives the event.
            If (Not (Me.GetRemotePollStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failed call still raises this event. The failure is carried in Error and only
                ' surfaces as an exception when Result is read.
                RaiseEvent GetRemotePollStatusCompleted(Me, New GetRemotePollStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The same operation shape as GetRemotePollStatus, but the request carries only the
        ''' session ID and no ticket.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webstatus.example/webservices/GetRemotePollStatusBlind", RequestNamespace:="http://webstatus.example/webservices/", ResponseNamespace:="http://webstatus.example/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRemotePollStatusBlind(ByVal SessionID As String) As RemotePollStatus()
            Dim results() As Object = Me.Invoke("GetRemotePollStatusBlind", New Object() {SessionID})
            ' A missing array in the response gives Nothing, so callers should test for Nothing as
            ' well as an empty array.
            Return CType(results(0),RemotePollStatus())
        End Function

        Public Overloads Sub GetRemotePollStatusBlindAsync(ByVal SessionID As String)
            ' Delegates to the overload below with Nothing as userState.
            Me.GetRemotePollStatusBlindAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub GetRemotePollStatusBlindAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.GetRemotePollStatusBlindOperationCompleted Is Nothing) Then
                Me.GetRemotePollStatusBlindOperationCompleted = AddressOf Me.OnGetRemotePollStatusBlindOperationCompleted
            End If
            ' The single-element argument array matches the one parameter of the blocking method.
            Me.InvokeAsync("GetRemotePollStatusBlind", New Object() {SessionID}, Me.GetRemotePollStatusBlindOperationCompleted, userState)
        End Sub

        Private Sub OnGetRemotePollStatusBlindOperationCompleted(ByVal arg As Object)
            ' With no subscriber the completed result is dropped and nothing is raised.
            If (Not (Me.GetRemotePollStatusBlindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds the event args from the base class's results, error, cancellation flag
                ' and userState.
                RaiseEvent GetRemotePollStatusBlindCompleted(Me, New GetRemotePollStatusBlindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels only the pending call started with the same userState. Calls started without a
        ''' userState cannot be targeted this way.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The base class matches userState against pending calls; a value that matches no
            ' pending call has no effect on them.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' True only for a localhost host on a port of 1024 or higher. Nothing makes it return
        ''' False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes this constructor throw, so callers pass only
            ' absolute URLs.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Data record returned by both poll-status operations. XmlSerializer fills it through the
    ''' implicit parameterless constructor and the public read/write properties, mapping each
    ''' property to an element of the same name in the namespace below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://webstatus.example/webservices/")>  _
    Public Class RemotePollStatus

        Private nameField As String

        Private idField As String

        ''' <summary>
        ''' If the response omits this element, the field keeps the default Date value instead of
        ''' signalling that it is missing.
        ''' </summary>
        Private lastUpdateField As Date

        Private iPAddressField As String

        ''' <summary>
        ''' Integer and Double fields also stay at zero when their elements are absent, so zero
        ''' cannot be told apart from a missing value.
        ''' </summary>
        Private responsesField As Integer

        Private signalStrengthField As Double

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        Public Property ID() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        Public Property LastUpdate() As Date
            Get
                Return Me.lastUpdateField
            End Get
            Set
                Me.lastUpdateField = value
            End Set
        End Property

        Public Property IPAddress() As String
            Get
                Return Me.iPAddressField
            End Get
            Set
                Me.iPAddressField = value
            End Set
        End Property

        Public Property Responses() As Integer
            Get
                Return Me.responsesField
            End Get
            Set
                Me.responsesField = value
            End Set
        End Property

        Public Property SignalStrength() As Double
            Get
                Return Me.signalStrengthField
            End Get
            Set
                Me.signalStrengthField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Carries the outcome of one async SubmitStatus call. Error, Cancelled and UserState come from
    ''' AsyncCompletedEventArgs, and the raw response values are kept in results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SubmitStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly (the completion callback) creates these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws when the call failed or was cancelled, so handlers should check e.Error
                ' and e.Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetRemotePollStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Stores the results array by reference without copying or checking it. Result only reads
        ''' it after the error and cancellation check.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As RemotePollStatus()
            Get
                ' RaiseExceptionIfNecessary throws InvalidOperationException when the call was
                ' cancelled, and TargetInvocationException wrapping Error when it failed.
                Me.RaiseExceptionIfNecessary
                ' On success, index 0 is the array from the response, which may be empty or
                ' Nothing.
                Return CType(Me.results(0),RemotePollStatus())
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetRemotePollStatusBlindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The same construction as the other two args classes; only the type that Result casts to
        ''' differs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As RemotePollStatus()
            Get
                ' Throws exactly as the other Result getters do, so check Error and Cancelled
                ' first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),RemotePollStatus())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each handler receives the WebStatus instance as sender and the typed args for its operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub SubmitStatusCompletedEventHandler(ByVal sender As Object, ByVal e As SubmitStatusCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetRemotePollStatusCompletedEventHandler(ByVal sender As Object, ByVal e As GetRemotePollStatusCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetRemotePollStatusBlindCompletedEventHandler(ByVal sender As Object, ByVal e As GetRemotePollStatusBlindCompletedEventArgs)

End Namespace
