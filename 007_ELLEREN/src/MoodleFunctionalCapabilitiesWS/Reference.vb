' Calls the remote functional-capability operation over SOAP, either blocking or asynchronously,
' and maps its reply to an array of capability records. The client reads its address from
' application settings and turns on default Windows credentials only when that address is a
' localhost port of 1024 or above. It tracks whether the caller set the credentials option, so
' moving the address off localhost drops credentials that were switched on automatically but keeps
' ones the caller chose. Asynchronous calls share one cached callback, which raises the completion
' event with an arguments object whose Result rethrows any failure.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MoodleFunctionalCapabilitiesWS
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FunctionalCapabilityWSPortBinding", [Namespace]:="http://ws.pridaria.garbeno.com/functions")>  _
    Partial Public Class FunctionalCapabilityService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first asynchronous call and reused after that, so every call routes
        ''' through the same completion handler.
        ''' </summary>
        Private getFunctionalCapabilitiesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller, or a non-local starting address, has fixed the credentials choice;
        ''' the Url setter then leaves UseDefaultCredentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigning through the shadowed Url setter runs its localhost check; the flag is
            ' still False here, so the address from settings is used as it is.
            Me.Url = My.MySettings.Default.ELLEREN_MoodleFunctionalCapabilitiesWS_FunctionalCapabilityService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowed setter also sets the flag to True, so the next line must run after
                ' it to mark the choice as automatic.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the old address is local, the caller never set
                ' credentials, and the new address is not local. For example, moving from
                ' localhost:8080 to a remote host clears the automatic credentials, while moving
                ' from one localhost port to another keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes through MyBase so the flag stays False and a later move back to
                    ' localhost is still handled as automatic.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any explicit assignment, True or False, locks the choice against later changes
                ' of Url.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised for every asynchronous call that finishes, fails or is cancelled, as long as a
        ''' handler is attached.
        ''' </summary>
        Public Event getFunctionalCapabilitiesCompleted As getFunctionalCapabilitiesCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/functions", ResponseNamespace:="http://ws.pridaria.garbeno.com/functions", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getFunctionalCapabilities(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> functionalCapabilityDto()
            ' Invoke sends the two strings in this order as children of the wrapped request
            ' element and blocks until the reply arrives; SOAP faults and transport errors surface
            ' as exceptions.
            Dim results() As Object = Me.Invoke("getFunctionalCapabilities", New Object() {encryptedUserId, encryptedPassword})
            Return CType(results(0),functionalCapabilityDto())
        End Function
        
        Public Overloads Sub getFunctionalCapabilitiesAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String)
            Me.getFunctionalCapabilitiesAsync(encryptedUserId, encryptedPassword, Nothing)
        End Sub
        
        Public Overloads Sub getFunctionalCapabilitiesAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal userState As Object)
            ' The delegate is created lazily once; the check keeps repeated calls from replacing
            ' it.
            If (Me.getFunctionalCapabilitiesOperationCompleted Is Nothing) Then
                Me.getFunctionalCapabilitiesOperationCompleted = AddressOf Me.OngetFunctionalCapabilitiesOperationCompleted
            End If
            ' userState is passed through to the completion event and also serves as the key for
            ' CancelAsync.
            Me.InvokeAsync("getFunctionalCapabilities", New Object() {encryptedUserId, encryptedPassword}, Me.getFunctionalCapabilitiesOperationCompleted, userState)
        End Sub
        
        Private Sub OngetFunctionalCapabilitiesOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the finished result is silently dropped.
            If (Not (Me.getFunctionalCapabilitiesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied from the framework's
                ' completion arguments, so failures reach the handler rather than being thrown
                ' here.
                RaiseEvent getFunctionalCapabilitiesCompleted(Me, New getFunctionalCapabilitiesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call started with the same userState; its
            ' completion event then reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing or empty address counts as not local rather than being parsed.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A malformed or relative address makes the Uri constructor throw UriFormatException,
            ' which propagates to the constructor or Url setter that called this method.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The host test ignores case, and the port must be 1024 or more: localhost:8080 counts
            ' as local, but localhost on the default port 80 or a loopback IP address does not.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2556.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pridaria.garbeno.com/functions")>  _
    Partial Public Class functionalCapabilityDto
        
        Private descriptionField As String
        
        Private nameField As String
        
        ''' <summary>
        ''' Kept as a flat array; XmlSerializer writes each entry as a separate permissions element
        ''' with no wrapper element.
        ''' </summary>
        Private permissionsField() As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable True writes a Nothing entry as an element marked xsi:nil instead of leaving
        ''' it out, so positions in the array are kept.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("permissions", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property permissions() As String()
            Get
                Return Me.permissionsField
            End Get
            Set
                Me.permissionsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getFunctionalCapabilitiesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Built only inside this assembly, from the completion handler's copy of the framework's
        ''' arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As functionalCapabilityDto()
            Get
                ' Throws when the call failed or was cancelled, so handlers must test Error and
                ' Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' Casts the first reply value; a reply with no capabilities may give Nothing
                ' rather than an empty array.
                Return CType(Me.results(0),functionalCapabilityDto())
            End Get
        End Property
    End Class
    
End Namespace
