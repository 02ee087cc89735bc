Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace AcuityService
    
    ''' <summary>
    ''' SOAP client for the clicker service binding. Each operation has a blocking form that returns
    ''' the server's value and an Async form that reports through its own Completed event. The
    ''' XmlInclude for baseVO lets the serializer handle value types derived from it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ClickerServicePortBinding", [Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(baseVO))>  _
    Public Class ClickerService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One completion callback per operation, filled in lazily by the matching Async method.
        ''' </summary>
        Private getVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private authenticateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getDistrictListByUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getSchoolListByUserAndDistrictOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getClassListByUserAndSchoolOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getSubjectsByUserAndClassOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getAssessmentListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getAssignmentListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private generateClassRosterForAssignmentsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private submitStudentResponsesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while UseDefaultCredentials still holds the value the constructor chose for a
        ''' local endpoint. Once a caller sets that property, later Url changes leave the
        ''' credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings. A localhost endpoint on port 1024 or above
        ''' gets default credentials automatically, and this is not counted as an explicit choice.
        ''' Any other endpoint is marked explicit, so the Url setter never touches its credentials.
        ''' </summary>
        Public Sub New()
            ' MyBase.New runs the base protocol constructor first, so the base Url and
            ' UseDefaultCredentials already hold their initial values when the shadowed setters
            ' below first read them.
            MyBase.New
            ' Assigning through Me.Url runs the shadowed setter declared below rather than the
            ' base property directly. useDefaultCredentialsSetExplicitly is still False here, as
            ' every new Boolean field is, so the setter's reset rule applies in its usual way.
            Me.Url = Global.TorleVia.My.MySettings.Default.TorleVia_com_lorriria_acuityuat_ClickerService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter. That setter raises
                ' useDefaultCredentialsSetExplicitly to True as a side effect.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint is marked explicit even though nothing was assigned. From
                ' then on the Url setter never changes UseDefaultCredentials, which keeps whatever
                ' value the base class started with.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows so that changing the address can also correct the automatic credential choice
        ''' described above.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reading touches no extra state. Only writes take part in the credential
                ' bookkeeping.
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The address is stored last, so the test above compares the old address with the
                ' new one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows so that every assignment is recorded as explicit.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' A read never touches useDefaultCredentialsSetExplicitly. Only assignments count
                ' as a choice.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Even assigning the value the property already holds counts as explicit. After
                ' that, no later Url change alters the credentials.
                MyBase.UseDefaultCredentials = value
                ' Recording the explicit choice stops the Url setter from resetting a value the
                ' caller picked.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' For each event declared like this, Visual Basic creates a hidden backing field named
        ''' with an "Event" suffix, such as getVersionCompletedEvent. The On...OperationCompleted
        ''' methods test that field to find out whether any handler is attached.
        ''' </summary>
        Public Event getVersionCompleted As getVersionCompletedEventHandler
        
        Public Event authenticateCompleted As authenticateCompletedEventHandler
        
        Public Event getDistrictListByUserCompleted As getDistrictListByUserCompletedEventHandler
        
        Public Event getSchoolListByUserAndDistrictCompleted As getSchoolListByUserAndDistrictCompletedEventHandler
        
        Public Event getClassListByUserAndSchoolCompleted As getClassListByUserAndSchoolCompletedEventHandler
        
        Public Event getSubjectsByUserAndClassCompleted As getSubjectsByUserAndClassCompletedEventHandler
        
        Public Event getAssessmentListCompleted As getAssessmentListCompletedEventHandler
        
        Public Event getAssignmentListCompleted As getAssignmentListCompletedEventHandler
        
        Public Event generateClassRosterForAssignmentsCompleted As generateClassRosterForAssignmentsCompletedEventHandler
        
        Public Event submitStudentResponsesCompleted As submitStudentResponsesCompletedEventHandler
        
        ''' <summary>
        ''' The empty SOAP action means the request carries an empty action header. Literal use with
        ''' Wrapped parameters puts the parameters inside one element named after the operation, in
        ''' the request namespace. The Unqualified forms mean the arg and return child elements
        ''' carry no namespace. Every operation below uses the same attribute values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getVersion() As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' New Object(-1) {} is an empty array, because getVersion takes no parameters.
            ' results(0) holds the unwrapped "return" element.
            Dim results() As Object = Me.Invoke("getVersion", New Object(-1) {})
            ' If the response has no return element, results(0) is Nothing and the caller receives
            ' Nothing rather than an empty string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Every call made through this overload passes Nothing as its userState, so such calls
        ''' cannot be told apart by UserState in the completed event.
        ''' </summary>
        Public Overloads Sub getVersionAsync()
            Me.getVersionAsync(Nothing)
        End Sub
        
        Public Overloads Sub getVersionAsync(ByVal userState As Object)
            ' The callback delegate is created on the first Async call and reused by every later
            ' one.
            If (Me.getVersionOperationCompleted Is Nothing) Then
                ' AddressOf binds the callback to this client instance. Every getVersion call,
                ' whatever its userState, reports through this one delegate.
                Me.getVersionOperationCompleted = AddressOf Me.OngetVersionOperationCompleted
            End If
            ' userState comes back unchanged in the completed event arguments. It is also the key
            ' CancelAsync uses to find this call. The completion callback is posted through the
            ' synchronization context current when this method runs, so a call started on the
            ' Windows Forms UI thread reports back on that thread.
            Me.InvokeAsync("getVersion", New Object(-1) {}, Me.getVersionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs the base class builds when the call ends, whether it
        ''' succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OngetVersionOperationCompleted(ByVal arg As Object)
            ' The result is wrapped only when a handler is attached. With no subscriber, both the
            ' returned value and any error from the call are discarded without notice.
            If (Not (Me.getVersionCompletedEvent) Is Nothing) Then
                ' Results holds the unwrapped return values in response order. Error is set
                ' instead when the call faulted, so both are forwarded untouched.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The three-part pattern repeats for every operation below: a blocking method, a
                ' pair of Async overloads, and a callback that raises that operation's Completed
                ' event. Handlers attached to the event run one after another on the posting
                ' thread, and each receives the same event-argument object.
                RaiseEvent getVersionCompleted(Me, New getVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function authenticate(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg1 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Long
            ' If the response carries no value, CType turns Nothing into 0 for a Long rather than
            ' throwing.
            Dim results() As Object = Me.Invoke("authenticate", New Object() {arg0, arg1})
            ' A Long travels as xsd:long text, so the conversion here takes a number that was
            ' already parsed by the serializer, and no string parsing happens at this point.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' The two strings are forwarded in the same order as in the blocking form. Values are
        ''' matched to parameters by their position in the argument array, not by name.
        ''' </summary>
        Public Overloads Sub authenticateAsync(ByVal arg0 As String, ByVal arg1 As String)
            Me.authenticateAsync(arg0, arg1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Like the blocking form, no check is made on arg0 or arg1 before sending. A Nothing
        ''' string is passed on to the serializer as it is.
        ''' </summary>
        Public Overloads Sub authenticateAsync(ByVal arg0 As String, ByVal arg1 As String, ByVal userState As Object)
            If (Me.authenticateOperationCompleted Is Nothing) Then
                Me.authenticateOperationCompleted = AddressOf Me.OnauthenticateOperationCompleted
            End If
            ' InvokeAsync returns at once. Any network or SOAP fault reaches the caller only
            ' through Error in authenticateCompleted, never as an exception from this call.
            Me.InvokeAsync("authenticate", New Object() {arg0, arg1}, Me.authenticateOperationCompleted, userState)
        End Sub
        
        Private Sub OnauthenticateOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the Long returned by the server is dropped.
            If (Not (Me.authenticateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The authenticateCompletedEventArgs receives the whole Results array, and the
                ' Long sits at position 0.
                RaiseEvent authenticateCompleted(Me, New authenticateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getDistrictListByUser(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As Long) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> nameIdContainerVO
            ' arg0 is sent as given. Zero or negative values are not rejected on the client side.
            Dim results() As Object = Me.Invoke("getDistrictListByUser", New Object() {arg0})
            ' The container is a reference type, so a response without a "return" element yields
            ' Nothing here rather than an empty container.
            Return CType(results(0),nameIdContainerVO)
        End Function
        
        ''' <summary>
        ''' This is the same as the overload below with a Nothing userState.
        ''' </summary>
        Public Overloads Sub getDistrictListByUserAsync(ByVal arg0 As Long)
            Me.getDistrictListByUserAsync(arg0, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback field is shared by all getDistrictListByUser calls, so many can be pending
        ''' at once, each told apart by its userState.
        ''' </summary>
        Public Overloads Sub getDistrictListByUserAsync(ByVal arg0 As Long, ByVal userState As Object)
            If (Me.getDistrictListByUserOperationCompleted Is Nothing) Then
                Me.getDistrictListByUserOperationCompleted = AddressOf Me.OngetDistrictListByUserOperationCompleted
            End If
            ' The argument array has one item, matching the single Long parameter of
            ' getDistrictListByUser.
            Me.InvokeAsync("getDistrictListByUser", New Object() {arg0}, Me.getDistrictListByUserOperationCompleted, userState)
        End Sub
        
        Private Sub OngetDistrictListByUserOperationCompleted(ByVal arg As Object)
            ' The hidden getDistrictListByUserCompletedEvent field is Nothing until a handler is
            ' added with AddHandler or Handles.
            If (Not (Me.getDistrictListByUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The container type for this event is nameIdContainerVO. A missing return element
                ' reaches the handler as Nothing, as it does in the blocking form.
                RaiseEvent getDistrictListByUserCompleted(Me, New getDistrictListByUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSchoolListByUserAndDistrict(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg1 As Long) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> nameIdContainerVO
            ' Both parameters are Long, so passing them in swapped order still type-checks. The
            ' client cannot detect the mistake, and the server receives the values as arg0 and
            ' arg1 in array order.
            Dim results() As Object = Me.Invoke("getSchoolListByUserAndDistrict", New Object() {arg0, arg1})
            ' Nothing is returned when the response lacks a return element.
            Return CType(results(0),nameIdContainerVO)
        End Function
        
        Public Overloads Sub getSchoolListByUserAndDistrictAsync(ByVal arg0 As Long, ByVal arg1 As Long)
            ' userState is Nothing for calls made through this overload.
            Me.getSchoolListByUserAndDistrictAsync(arg0, arg1, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate is created once and then reused, so attaching handlers before or after the
        ''' first call makes no difference to which callback runs.
        ''' </summary>
        Public Overloads Sub getSchoolListByUserAndDistrictAsync(ByVal arg0 As Long, ByVal arg1 As Long, ByVal userState As Object)
            If (Me.getSchoolListByUserAndDistrictOperationCompleted Is Nothing) Then
                Me.getSchoolListByUserAndDistrictOperationCompleted = AddressOf Me.OngetSchoolListByUserAndDistrictOperationCompleted
            End If
            ' The array order arg0, arg1 must match the blocking method's parameter order, because
            ' the base class maps values to parameters by position.
            Me.InvokeAsync("getSchoolListByUserAndDistrict", New Object() {arg0, arg1}, Me.getSchoolListByUserAndDistrictOperationCompleted, userState)
        End Sub
        
        Private Sub OngetSchoolListByUserAndDistrictOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the returned list and any error are discarded.
            If (Not (Me.getSchoolListByUserAndDistrictCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This passes the results, error, cancellation flag and userState straight
                ' through.
                RaiseEvent getSchoolListByUserAndDistrictCompleted(Me, New getSchoolListByUserAndDistrictCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getClassListByUserAndSchool(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg1 As Long) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> nameIdContainerVO
            ' This has the same wrapping and Nothing behaviour as the other nameIdContainerVO
            ' operations. Only the operation name in the request differs.
            Dim results() As Object = Me.Invoke("getClassListByUserAndSchool", New Object() {arg0, arg1})
            Return CType(results(0),nameIdContainerVO)
        End Function
        
        Public Overloads Sub getClassListByUserAndSchoolAsync(ByVal arg0 As Long, ByVal arg1 As Long)
            ' userState is Nothing for calls made through this overload.
            Me.getClassListByUserAndSchoolAsync(arg0, arg1, Nothing)
        End Sub
        
        Public Overloads Sub getClassListByUserAndSchoolAsync(ByVal arg0 As Long, ByVal arg1 As Long, ByVal userState As Object)
            ' This uses lazy creation, the same as every other operation in this class.
            If (Me.getClassListByUserAndSchoolOperationCompleted Is Nothing) Then
                Me.getClassListByUserAndSchoolOperationCompleted = AddressOf Me.OngetClassListByUserAndSchoolOperationCompleted
            End If
            ' The operation name string must match the method name the SOAP attributes describe,
            ' or the base class cannot find its parameter metadata.
            Me.InvokeAsync("getClassListByUserAndSchool", New Object() {arg0, arg1}, Me.getClassListByUserAndSchoolOperationCompleted, userState)
        End Sub
        
        Private Sub OngetClassListByUserAndSchoolOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the result is dropped without notice.
            If (Not (Me.getClassListByUserAndSchoolCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getClassListByUserAndSchoolCompleted(Me, New getClassListByUserAndSchoolCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSubjectsByUserAndClass(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg1 As Long) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> nameIdContainerVO
            ' The request carries two Long elements, arg0 and arg1. The reply is read into a
            ' nameIdContainerVO, and a missing reply element gives Nothing.
            Dim results() As Object = Me.Invoke("getSubjectsByUserAndClass", New Object() {arg0, arg1})
            Return CType(results(0),nameIdContainerVO)
        End Function
        
        Public Overloads Sub getSubjectsByUserAndClassAsync(ByVal arg0 As Long, ByVal arg1 As Long)
            ' userState is Nothing for calls made through this overload.
            Me.getSubjectsByUserAndClassAsync(arg0, arg1, Nothing)
        End Sub
        
        Public Overloads Sub getSubjectsByUserAndClassAsync(ByVal arg0 As Long, ByVal arg1 As Long, ByVal userState As Object)
            If (Me.getSubjectsByUserAndClassOperationCompleted Is Nothing) Then
                Me.getSubjectsByUserAndClassOperationCompleted = AddressOf Me.OngetSubjectsByUserAndClassOperationCompleted
            End If
            ' The call returns immediately, and the outcome arrives later through
            ' getSubjectsByUserAndClassCompleted.
            Me.InvokeAsync("getSubjectsByUserAndClass", New Object() {arg0, arg1}, Me.getSubjectsByUserAndClassOperationCompleted, userState)
        End Sub
        
        Private Sub OngetSubjectsByUserAndClassOperationCompleted(ByVal arg As Object)
            ' Only an attached handler causes the result to be wrapped.
            If (Not (Me.getSubjectsByUserAndClassCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getSubjectsByUserAndClassCompleted(Me, New getSubjectsByUserAndClassCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getAssessmentList(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg1 As Long) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> nameIdContainerVO
            ' The two Long values are sent in array order, and the result converts to
            ' nameIdContainerVO, or Nothing if it is absent.
            Dim results() As Object = Me.Invoke("getAssessmentList", New Object() {arg0, arg1})
            Return CType(results(0),nameIdContainerVO)
        End Function
        
        Public Overloads Sub getAssessmentListAsync(ByVal arg0 As Long, ByVal arg1 As Long)
            ' userState is Nothing for calls made through this overload.
            Me.getAssessmentListAsync(arg0, arg1, Nothing)
        End Sub
        
        Public Overloads Sub getAssessmentListAsync(ByVal arg0 As Long, ByVal arg1 As Long, ByVal userState As Object)
            If (Me.getAssessmentListOperationCompleted Is Nothing) Then
                Me.getAssessmentListOperationCompleted = AddressOf Me.OngetAssessmentListOperationCompleted
            End If
            ' As in the blocking form, the argument order must follow the method signature.
            Me.InvokeAsync("getAssessmentList", New Object() {arg0, arg1}, Me.getAssessmentListOperationCompleted, userState)
        End Sub
        
        Private Sub OngetAssessmentListOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the result and any error are discarded.
            If (Not (Me.getAssessmentListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getAssessmentListCompleted(Me, New getAssessmentListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getAssignmentList(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg1 As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg2 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> nameIdContainerVO
            ' arg2 is sent as given. A Nothing string is not replaced with an empty one.
            Dim results() As Object = Me.Invoke("getAssignmentList", New Object() {arg0, arg1, arg2})
            Return CType(results(0),nameIdContainerVO)
        End Function
        
        Public Overloads Sub getAssignmentListAsync(ByVal arg0 As Long, ByVal arg1 As Long, ByVal arg2 As String)
            ' userState is Nothing for calls made through this overload. arg2 is forwarded
            ' unchanged, including Nothing.
            Me.getAssignmentListAsync(arg0, arg1, arg2, Nothing)
        End Sub
        
        Public Overloads Sub getAssignmentListAsync(ByVal arg0 As Long, ByVal arg1 As Long, ByVal arg2 As String, ByVal userState As Object)
            If (Me.getAssignmentListOperationCompleted Is Nothing) Then
                Me.getAssignmentListOperationCompleted = AddressOf Me.OngetAssignmentListOperationCompleted
            End If
            ' This has three arguments, two Long values and then the string, in the same order as
            ' the blocking getAssignmentList.
            Me.InvokeAsync("getAssignmentList", New Object() {arg0, arg1, arg2}, Me.getAssignmentListOperationCompleted, userState)
        End Sub
        
        Private Sub OngetAssignmentListOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the result and any error are discarded.
            If (Not (Me.getAssignmentListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getAssignmentListCompleted(Me, New getAssignmentListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The nil rule works this way. Because the array parameter has XmlElement with IsNullable
        ''' True, each item becomes its own arg2 element directly inside the request element, with
        ''' no wrapper element around the list. A Nothing item is still written, as an empty arg2
        ''' marked xsi:nil="true", so positions are kept. For example, {"a", Nothing, "b"} produces
        ''' three arg2 elements, and the second is nil.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function generateClassRosterForAssignments(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg1 As Long, <System.Xml.Serialization.XmlElementAttribute("arg2", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)> ByVal arg2() As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> testSessionInfoVO
            ' A Nothing array writes no arg2 elements at all, so on the wire it looks the same as
            ' an empty array.
            Dim results() As Object = Me.Invoke("generateClassRosterForAssignments", New Object() {arg0, arg1, arg2})
            ' The reply is read as a testSessionInfoVO, and it is Nothing when the response has no
            ' return element.
            Return CType(results(0),testSessionInfoVO)
        End Function
        
        Public Overloads Sub generateClassRosterForAssignmentsAsync(ByVal arg0 As Long, ByVal arg1 As Long, ByVal arg2() As String)
            ' userState is Nothing for calls made through this overload.
            Me.generateClassRosterForAssignmentsAsync(arg0, arg1, arg2, Nothing)
        End Sub
        
        Public Overloads Sub generateClassRosterForAssignmentsAsync(ByVal arg0 As Long, ByVal arg1 As Long, ByVal arg2() As String, ByVal userState As Object)
            If (Me.generateClassRosterForAssignmentsOperationCompleted Is Nothing) Then
                Me.generateClassRosterForAssignmentsOperationCompleted = AddressOf Me.OngenerateClassRosterForAssignmentsOperationCompleted
            End If
            ' The array is passed by reference into the argument list, not copied here.
            Me.InvokeAsync("generateClassRosterForAssignments", New Object() {arg0, arg1, arg2}, Me.generateClassRosterForAssignmentsOperationCompleted, userState)
        End Sub
        
        Private Sub OngenerateClassRosterForAssignmentsOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the roster result is discarded.
            If (Not (Me.generateClassRosterForAssignmentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent generateClassRosterForAssignmentsCompleted(Me, New generateClassRosterForAssignmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The same nil rule applies to Nothing items in arg1.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", ResponseNamespace:="http://lorriria.belsadex-hill.com/Acuity/Clicker", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub submitStudentResponses(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlIgnoreAttribute()> ByVal arg0Specified As Boolean, <System.Xml.Serialization.XmlElementAttribute("arg1", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)> ByVal arg1() As studentResponseVO)
            ' The serializer pairs arg0Specified with arg0 through its name, and XmlIgnore keeps
            ' the flag itself off the wire. When the flag is False, no arg0 element is written,
            ' whatever date arg0 holds. When it is True, the date is written as xsd:dateTime. The
            ' array Invoke returns is ignored because this operation has no return element.
            Me.Invoke("submitStudentResponses", New Object() {arg0, arg0Specified, arg1})
        End Sub
        
        Public Overloads Sub submitStudentResponsesAsync(ByVal arg0 As Date, ByVal arg0Specified As Boolean, ByVal arg1() As studentResponseVO)
            ' The Specified flag has to be passed here as well. To leave the date out, pass False
            ' rather than a default Date value.
            Me.submitStudentResponsesAsync(arg0, arg0Specified, arg1, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is stored with the pending call and comes back in the AsyncCompletedEventArgs
        ''' raised below.
        ''' </summary>
        Public Overloads Sub submitStudentResponsesAsync(ByVal arg0 As Date, ByVal arg0Specified As Boolean, ByVal arg1() As studentResponseVO, ByVal userState As Object)
            If (Me.submitStudentResponsesOperationCompleted Is Nothing) Then
                Me.submitStudentResponsesOperationCompleted = AddressOf Me.OnsubmitStudentResponsesOperationCompleted
            End If
            ' The argument array includes the flag in the second position, matching the blocking
            ' submitStudentResponses, so that the serializer can pair it with arg0.
            Me.InvokeAsync("submitStudentResponses", New Object() {arg0, arg0Specified, arg1}, Me.submitStudentResponsesOperationCompleted, userState)
        End Sub
        
        Private Sub OnsubmitStudentResponsesOperationCompleted(ByVal arg As Object)
            ' Without a handler, a failed submission raises nothing, and its Error is lost.
            If (Not (Me.submitStudentResponsesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This operation returns nothing, so subscribers get plain AsyncCompletedEventArgs
                ' with only Error, Cancelled and UserState and no Result.
                RaiseEvent submitStudentResponsesCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels only the pending call started with this same userState. Its Completed event then
        ''' reports Cancelled = True, and reading Result from the event arguments would throw.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This only forwards to the base class. Shadows lets callers that hold a
            ' ClickerService reference reach it directly. For example, with getVersionAsync calls
            ' pending under states "a" and "b", CancelAsync("b") leaves "a" running.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URL whose host text is localhost and whose port is
        ''' 1024 or higher. Both the constructor and the Url setter rely on this test.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty address returns False before any parsing happens, so no Uri is
            ' built for it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes the Uri constructor throw UriFormatException.
            ' Neither caller in this class catches it.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Every other absolute address, including localhost on a port below 1024, is treated
            ' as non-local.
            Return false
        End Function
    End Class
    
End Namespace
