' Provides a SOAP client for a remote data service, with a blocking call and an event-based call
' for each remote operation. Each blocking method passes its arguments in order to the base Invoke
' and casts the single returned value to String. Each async method binds a private completion
' callback once, queues the request through InvokeAsync, and that callback repackages the result
' and raises the matching Completed event. The endpoint is read from application settings at
' construction, and a private flag records whether the caller chose the credential setting, so
' that moving from a localhost endpoint to another host can turn off credentials that were
' switched on only for the local case.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace IgorService
    
    ''' <summary>
    ''' WebServiceBindingAttribute names the SOAP binding and the XML namespace that the operations
    ''' belong to. DebuggerStepThrough makes the debugger step over these members. DesignerCategory
    ''' "code" opens the class in the code view rather than a designer. The base
    ''' SoapHttpClientProtocol does the serialization, the HTTP transport and the async bookkeeping.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DataWarehouseSoap", [Namespace]:="http://Scantron.com/")>  _
    Public Class DataWarehouse
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the completion callback for ValidateServerURL. It stays Nothing until the first
        ''' async call creates it, and later calls reuse it. Each of the other OperationCompleted
        ''' fields below does the same for its own operation.
        ''' </summary>
        Private ValidateServerURLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AuthenticateUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserDistrictOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSchoolListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTeacherListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAssessmentTermsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTCSListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAssessmentListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetBatchIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetStudentsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private InsertResponsesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has set UseDefaultCredentials, or when the first endpoint was not
        ''' local. While it is False, the Url setter may turn default credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Sets the endpoint from settings before anything else, because the credential decision
        ''' below depends on that URL.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url setter, so its credential check also runs during
            ' construction.
            Me.Url = My.MySettings.Default.TTSelfPaced_IgorService_DataWarehouse
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This reset has to come after the assignment above, because the shadowed
                ' UseDefaultCredentials setter has just set the flag to True. Without the reset, a
                ' later move to a non-local URL would keep the local-only credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' When the first endpoint is not local, the flag is marked as explicit, so later
                ' Url changes never alter the credential setting on their own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can also undo credentials that were
        ''' set automatically for a local endpoint.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the old URL is local, the credentials were not
                ' chosen by the caller, and the new URL is not local. For example, going from
                ' localhost on port 8080 to an address on another host turns credentials off,
                ' while going from one localhost address on port 1024 or above to another leaves
                ' them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored after the credential check, because the check reads the
                ' old value from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that the caller made a choice. The value itself
        ''' is kept in the base class.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' After this line, later Url changes leave the caller's credential choice alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised from a private callback when an async ValidateServerURL request finishes. Each
        ''' event below is the counterpart of one Async method and is raised only if a handler is
        ''' attached.
        ''' </summary>
        Public Event ValidateServerURLCompleted As ValidateServerURLCompletedEventHandler
        
        Public Event AuthenticateUserCompleted As AuthenticateUserCompletedEventHandler
        
        Public Event GetUserDistrictCompleted As GetUserDistrictCompletedEventHandler
        
        Public Event GetSchoolListCompleted As GetSchoolListCompletedEventHandler
        
        Public Event GetTeacherListCompleted As GetTeacherListCompletedEventHandler
        
        Public Event GetAssessmentTermsCompleted As GetAssessmentTermsCompletedEventHandler
        
        Public Event GetTCSListCompleted As GetTCSListCompletedEventHandler
        
        Public Event GetAssessmentListCompleted As GetAssessmentListCompletedEventHandler
        
        Public Event GetBatchIDCompleted As GetBatchIDCompletedEventHandler
        
        Public Event GetStudentsCompleted As GetStudentsCompletedEventHandler
        
        Public Event GetKeyCompleted As GetKeyCompletedEventHandler
        
        Public Event InsertResponsesCompleted As InsertResponsesCompletedEventHandler
        
        ''' <summary>
        ''' The attribute sets the SOAP action and the request and response namespaces. Literal use
        ''' with Wrapped style puts the parameters, by name, inside one element named after the
        ''' operation. Invoke finds this attribute on the calling method by the name passed to it,
        ''' so the method name and the string must stay in step.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/ValidateServerURL", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateServerURL(ByVal URL As String) As String
            ' Invoke blocks until the response arrives. A SOAP fault or a transport error is
            ' thrown here as an exception rather than returned.
            Dim results() As Object = Me.Invoke("ValidateServerURL", New Object() {URL})
            ' The response has one return value, at index 0, and it is converted to String here.
            ' The meaning of that string is decided by the service.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state. A caller that needs to tell overlapping requests
        ''' apart, or to cancel one of them, must use the overload that takes a state.
        ''' </summary>
        Public Overloads Sub ValidateServerURLAsync(ByVal URL As String)
            Me.ValidateServerURLAsync(URL, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns as soon as the request is queued. The result comes back later through
        ''' ValidateServerURLCompleted. The userState is handed back in the event args and is also
        ''' the key that CancelAsync uses.
        ''' </summary>
        Public Overloads Sub ValidateServerURLAsync(ByVal URL As String, ByVal userState As Object)
            ' Binds the delegate on first use only, so repeated calls share one callback instance.
            If (Me.ValidateServerURLOperationCompleted Is Nothing) Then
                Me.ValidateServerURLOperationCompleted = AddressOf Me.OnValidateServerURLOperationCompleted
            End If
            ' The argument array is built in the same order as the parameters of the remote
            ' operation.
            Me.InvokeAsync("ValidateServerURL", New Object() {URL}, Me.ValidateServerURLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the base class finishes the request. The base class reports it through the
        ''' SynchronizationContext that was current when the call started, so a UI caller gets the
        ''' event on its own thread.
        ''' </summary>
        Private Sub OnValidateServerURLOperationCompleted(ByVal arg As Object)
            ' VB gives each event a hidden backing field named after the event with Event added.
            ' When no handler is attached, the result is dropped without creating event args.
            If (Not (Me.ValidateServerURLCompletedEvent) Is Nothing) Then
                ' arg is the base class's completion record. It carries Results, Error, Cancelled
                ' and UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four parts are passed on unchanged. A failed or cancelled call still raises
                ' the event, with Error or Cancelled set, instead of throwing here.
                RaiseEvent ValidateServerURLCompleted(Me, New ValidateServerURLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/AuthenticateUser", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AuthenticateUser(ByVal UserName As String, ByVal Password As String) As String
            ' Arguments are sent in the order user name, then password, matching the remote
            ' signature.
            Dim results() As Object = Me.Invoke("AuthenticateUser", New Object() {UserName, Password})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AuthenticateUserAsync(ByVal UserName As String, ByVal Password As String)
            Me.AuthenticateUserAsync(UserName, Password, Nothing)
        End Sub
        
        ''' <summary>
        ''' The outcome arrives through AuthenticateUserCompleted, with the same state and
        ''' cancellation rules as the other async calls.
        ''' </summary>
        Public Overloads Sub AuthenticateUserAsync(ByVal UserName As String, ByVal Password As String, ByVal userState As Object)
            If (Me.AuthenticateUserOperationCompleted Is Nothing) Then
                Me.AuthenticateUserOperationCompleted = AddressOf Me.OnAuthenticateUserOperationCompleted
            End If
            Me.InvokeAsync("AuthenticateUser", New Object() {UserName, Password}, Me.AuthenticateUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnAuthenticateUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.AuthenticateUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AuthenticateUserCompleted(Me, New AuthenticateUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/GetUserDistrict", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserDistrict(ByVal UserName As String) As String
            Dim results() As Object = Me.Invoke("GetUserDistrict", New Object() {UserName})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetUserDistrictAsync(ByVal UserName As String)
            Me.GetUserDistrictAsync(UserName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Binds its callback once, then queues the request. The result arrives through
        ''' GetUserDistrictCompleted.
        ''' </summary>
        Public Overloads Sub GetUserDistrictAsync(ByVal UserName As String, ByVal userState As Object)
            If (Me.GetUserDistrictOperationCompleted Is Nothing) Then
                Me.GetUserDistrictOperationCompleted = AddressOf Me.OnGetUserDistrictOperationCompleted
            End If
            Me.InvokeAsync("GetUserDistrict", New Object() {UserName}, Me.GetUserDistrictOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUserDistrictOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserDistrictCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUserDistrictCompleted(Me, New GetUserDistrictCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/GetSchoolList", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSchoolList(ByVal DistrictCode As String) As String
            Dim results() As Object = Me.Invoke("GetSchoolList", New Object() {DistrictCode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetSchoolListAsync(ByVal DistrictCode As String)
            Me.GetSchoolListAsync(DistrictCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' The result arrives through GetSchoolListCompleted.
        ''' </summary>
        Public Overloads Sub GetSchoolListAsync(ByVal DistrictCode As String, ByVal userState As Object)
            If (Me.GetSchoolListOperationCompleted Is Nothing) Then
                Me.GetSchoolListOperationCompleted = AddressOf Me.OnGetSchoolListOperationCompleted
            End If
            Me.InvokeAsync("GetSchoolList", New Object() {DistrictCode}, Me.GetSchoolListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSchoolListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSchoolListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSchoolListCompleted(Me, New GetSchoolListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/GetTeacherList", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTeacherList(ByVal DistrictCode As String, ByVal SchoolCode As String) As String
            Dim results() As Object = Me.Invoke("GetTeacherList", New Object() {DistrictCode, SchoolCode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetTeacherListAsync(ByVal DistrictCode As String, ByVal SchoolCode As String)
            Me.GetTeacherListAsync(DistrictCode, SchoolCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' The result arrives through GetTeacherListCompleted.
        ''' </summary>
        Public Overloads Sub GetTeacherListAsync(ByVal DistrictCode As String, ByVal SchoolCode As String, ByVal userState As Object)
            If (Me.GetTeacherListOperationCompleted Is Nothing) Then
                Me.GetTeacherListOperationCompleted = AddressOf Me.OnGetTeacherListOperationCompleted
            End If
            Me.InvokeAsync("GetTeacherList", New Object() {DistrictCode, SchoolCode}, Me.GetTeacherListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTeacherListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTeacherListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTeacherListCompleted(Me, New GetTeacherListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/GetAssessmentTerms", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAssessmentTerms(ByVal DistrictCode As String) As String
            Dim results() As Object = Me.Invoke("GetAssessmentTerms", New Object() {DistrictCode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetAssessmentTermsAsync(ByVal DistrictCode As String)
            Me.GetAssessmentTermsAsync(DistrictCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' The result arrives through GetAssessmentTermsCompleted.
        ''' </summary>
        Public Overloads Sub GetAssessmentTermsAsync(ByVal DistrictCode As String, ByVal userState As Object)
            If (Me.GetAssessmentTermsOperationCompleted Is Nothing) Then
                Me.GetAssessmentTermsOperationCompleted = AddressOf Me.OnGetAssessmentTermsOperationCompleted
            End If
            Me.InvokeAsync("GetAssessmentTerms", New Object() {DistrictCode}, Me.GetAssessmentTermsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAssessmentTermsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAssessmentTermsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAssessmentTermsCompleted(Me, New GetAssessmentTermsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/GetTCSList", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTCSList(ByVal DistrictCode As String, ByVal SchoolCode As String, ByVal TeacherID As String) As String
            Dim results() As Object = Me.Invoke("GetTCSList", New Object() {DistrictCode, SchoolCode, TeacherID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetTCSListAsync(ByVal DistrictCode As String, ByVal SchoolCode As String, ByVal TeacherID As String)
            Me.GetTCSListAsync(DistrictCode, SchoolCode, TeacherID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The result arrives through GetTCSListCompleted.
        ''' </summary>
        Public Overloads Sub GetTCSListAsync(ByVal DistrictCode As String, ByVal SchoolCode As String, ByVal TeacherID As String, ByVal userState As Object)
            If (Me.GetTCSListOperationCompleted Is Nothing) Then
                Me.GetTCSListOperationCompleted = AddressOf Me.OnGetTCSListOperationCompleted
            End If
            Me.InvokeAsync("GetTCSList", New Object() {DistrictCode, SchoolCode, TeacherID}, Me.GetTCSListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTCSListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTCSListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTCSListCompleted(Me, New GetTCSListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/GetAssessmentList", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAssessmentList(ByVal DistrictCode As String, ByVal TeacherID As String, ByVal AssessmentTerm As String, ByVal TcsId As String) As String
            Dim results() As Object = Me.Invoke("GetAssessmentList", New Object() {DistrictCode, TeacherID, AssessmentTerm, TcsId})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetAssessmentListAsync(ByVal DistrictCode As String, ByVal TeacherID As String, ByVal AssessmentTerm As String, ByVal TcsId As String)
            Me.GetAssessmentListAsync(DistrictCode, TeacherID, AssessmentTerm, TcsId, Nothing)
        End Sub
        
        ''' <summary>
        ''' The result arrives through GetAssessmentListCompleted.
        ''' </summary>
        Public Overloads Sub GetAssessmentListAsync(ByVal DistrictCode As String, ByVal TeacherID As String, ByVal AssessmentTerm As String, ByVal TcsId As String, ByVal userState As Object)
            If (Me.GetAssessmentListOperationCompleted Is Nothing) Then
                Me.GetAssessmentListOperationCompleted = AddressOf Me.OnGetAssessmentListOperationCompleted
            End If
            Me.InvokeAsync("GetAssessmentList", New Object() {DistrictCode, TeacherID, AssessmentTerm, TcsId}, Me.GetAssessmentListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAssessmentListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAssessmentListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAssessmentListCompleted(Me, New GetAssessmentListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/GetBatchID", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBatchID() As String
            ' New Object(-1) {} creates an empty array, so the request body has no parameter
            ' elements.
            Dim results() As Object = Me.Invoke("GetBatchID", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetBatchIDAsync()
            Me.GetBatchIDAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The empty argument array matches the one used by the blocking call.
        ''' </summary>
        Public Overloads Sub GetBatchIDAsync(ByVal userState As Object)
            If (Me.GetBatchIDOperationCompleted Is Nothing) Then
                Me.GetBatchIDOperationCompleted = AddressOf Me.OnGetBatchIDOperationCompleted
            End If
            Me.InvokeAsync("GetBatchID", New Object(-1) {}, Me.GetBatchIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetBatchIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetBatchIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetBatchIDCompleted(Me, New GetBatchIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/GetStudents", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStudents(ByVal DistrictCode As String, ByVal SchoolCode As String, ByVal TeacherID As String, ByVal TCSID As String) As String
            Dim results() As Object = Me.Invoke("GetStudents", New Object() {DistrictCode, SchoolCode, TeacherID, TCSID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetStudentsAsync(ByVal DistrictCode As String, ByVal SchoolCode As String, ByVal TeacherID As String, ByVal TCSID As String)
            Me.GetStudentsAsync(DistrictCode, SchoolCode, TeacherID, TCSID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The result arrives through GetStudentsCompleted.
        ''' </summary>
        Public Overloads Sub GetStudentsAsync(ByVal DistrictCode As String, ByVal SchoolCode As String, ByVal TeacherID As String, ByVal TCSID As String, ByVal userState As Object)
            If (Me.GetStudentsOperationCompleted Is Nothing) Then
                Me.GetStudentsOperationCompleted = AddressOf Me.OnGetStudentsOperationCompleted
            End If
            Me.InvokeAsync("GetStudents", New Object() {DistrictCode, SchoolCode, TeacherID, TCSID}, Me.GetStudentsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetStudentsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetStudentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetStudentsCompleted(Me, New GetStudentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/GetKey", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetKey(ByVal AssessmentID As String) As String
            Dim results() As Object = Me.Invoke("GetKey", New Object() {AssessmentID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetKeyAsync(ByVal AssessmentID As String)
            Me.GetKeyAsync(AssessmentID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The result arrives through GetKeyCompleted.
        ''' </summary>
        Public Overloads Sub GetKeyAsync(ByVal AssessmentID As String, ByVal userState As Object)
            If (Me.GetKeyOperationCompleted Is Nothing) Then
                Me.GetKeyOperationCompleted = AddressOf Me.OnGetKeyOperationCompleted
            End If
            Me.InvokeAsync("GetKey", New Object() {AssessmentID}, Me.GetKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetKeyCompleted(Me, New GetKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Scantron.com/InsertResponses", RequestNamespace:="http://Scantron.com/", ResponseNamespace:="http://Scantron.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InsertResponses(ByVal SessionData As String) As String
            Dim results() As Object = Me.Invoke("InsertResponses", New Object() {SessionData})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub InsertResponsesAsync(ByVal SessionData As String)
            Me.InsertResponsesAsync(SessionData, Nothing)
        End Sub
        
        ''' <summary>
        ''' Because completion is reported only through InsertResponsesCompleted, a caller that
        ''' ignores that event will not see a failed upload.
        ''' </summary>
        Public Overloads Sub InsertResponsesAsync(ByVal SessionData As String, ByVal userState As Object)
            If (Me.InsertResponsesOperationCompleted Is Nothing) Then
                Me.InsertResponsesOperationCompleted = AddressOf Me.OnInsertResponsesOperationCompleted
            End If
            Me.InvokeAsync("InsertResponses", New Object() {SessionData}, Me.InsertResponsesOperationCompleted, userState)
        End Sub
        
        Private Sub OnInsertResponsesOperationCompleted(ByVal arg As Object)
            If (Not (Me.InsertResponsesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InsertResponsesCompleted(Me, New InsertResponsesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending async call that was started with this same userState. Calls started
        ''' through the overloads without a state pass Nothing, so they cannot be picked out one by
        ''' one here.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats an endpoint as local when its host is localhost, in any letter case, and its port
        ''' is 1024 or above. For example, a localhost URL on port 8080 returns True, while one on
        ''' the default HTTP port 80 returns False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL counts as not local, so the Url setter can compare against a base URL
            ' that has not been set yet.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes the Uri constructor throw, and that exception
            ' reaches whichever constructor or setter called this.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions must hold. A non-localhost host returns False on any port.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
