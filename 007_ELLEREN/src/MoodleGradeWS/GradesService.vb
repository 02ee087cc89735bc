Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MoodleGradeWS
    
    ''' <summary>
    ''' SOAP client for the grades service. Each operation has a blocking method, two asynchronous
    ''' overloads, a private completion callback and a public Completed event. The endpoint address
    ''' comes from application settings unless Url is set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GradesWSPortBinding", [Namespace]:="http://ws.pridaria.garbeno.com/grades")>  _
    Public Class GradesService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these callback fields stays Nothing until its operation is first called
        ''' asynchronously.
        ''' </summary>
        Private createGradebookItemOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the delegate to OnlistGradebookItemsOperationCompleted once
        ''' listGradebookItemsAsync has run; every later asynchronous list call hands this same
        ''' delegate to InvokeAsync.
        ''' </summary>
        Private listGradebookItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by postIndividualScoreAsync on its first run and reused afterwards, so each
        ''' postIndividualScore completion always lands in OnpostIndividualScoreOperationCompleted.
        ''' </summary>
        Private postIndividualScoreOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by postIndividualScoreByDtoAsync and read only there; it routes completions of
        ''' that operation to its own callback, separate from the plain postIndividualScore one.
        ''' </summary>
        Private postIndividualScoreByDtoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by overrideIndividualScoreAsync; keeping one field per operation is what lets
        ''' each completion raise the event of its own operation and not a neighbour's.
        ''' </summary>
        Private overrideIndividualScoreOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by overrideIndividualScoreByDtoAsync on its first run and passed unchanged to
        ''' InvokeAsync on every later call of that operation.
        ''' </summary>
        Private overrideIndividualScoreByDtoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by addToIndividualScoreAsync; until that method runs once, the field stays
        ''' Nothing and nothing else reads it.
        ''' </summary>
        Private addToIndividualScoreOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by addToIndividualScoreByDtoAsync and reused for each of its later calls.
        ''' </summary>
        Private addToIndividualScoreByDtoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by postScoresAsync; the batch operation has its own callback, so its array
        ''' results reach postScoresCompleted and no other event.
        ''' </summary>
        Private postScoresOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by postScoresOverrideAllAsync and reused for every later call of that batch
        ''' operation.
        ''' </summary>
        Private postScoresOverrideAllOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by exportSessionDataAsync; completions of the export call are routed through it
        ''' to exportSessionDataCompleted.
        ''' </summary>
        Private exportSessionDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once UseDefaultCredentials has been assigned through this class, or when the
        ''' settings address at construction is not a local service. While it is false, the Url
        ''' setter may turn default credentials back off. Once it is true, the Url setter never
        ''' changes them.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Me.Url goes through the shadowed setter. Because MyBase.Url is still Nothing at that
        ''' point, the setter's check cannot fire during construction.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The endpoint address is read from application settings, so a different server needs
            ' only a settings change.
            Me.Url = My.MySettings.Default.ELLEREN_MoodleGradeWS_GradesService
            ' With a local settings address, default credentials start on but stay open to change
            ' by the Url setter. Any other address marks the choice as made, so later Url changes
            ' never touch the credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed UseDefaultCredentials setter, which
                ' also sets useDefaultCredentialsSetExplicitly to true. The next line must come
                ' after it to clear the flag again; swapping the two would leave the flag true and
                ' the Url setter would then never adjust credentials for a local settings address.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' No credential assignment happens on this branch, so UseDefaultCredentials keeps
                ' the base default; only the flag changes, which freezes the credentials against
                ' later Url changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This property shadows the base property instead of overriding it. Code that sets Url
        ''' through a reference typed as SoapHttpClientProtocol skips the credential handling below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold for the switch-off. Example: the settings give a
                ' localhost address on port 8080, so construction turned default credentials on
                ' and left the flag false; assigning a remote host then finds the old address
                ' local, the flag false and the new address not local, and turns them off.
                ' Assigning localhost on port 9090 instead leaves them on, and so does any change
                ' made after UseDefaultCredentials was assigned through this class.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writing to MyBase leaves the flag false, so this switch-off does not count
                    ' as the caller's own choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The check above reads MyBase.Url before this assignment, so it compares the old
                ' address with the new one. Moving this line first would test the new address
                ' against itself, and the condition could never hold.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This also shadows instead of overriding. Only assignments made through this type set
        ''' useDefaultCredentialsSetExplicitly; an assignment through a base-typed reference leaves
        ''' the flag unchanged.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads the base value directly, so it also reflects changes made by the Url
                ' setter through MyBase.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' The flag is set even when the value equals the current one, so assigning the
                ' same value once after construction is enough to stop the Url setter from ever
                ' touching credentials again.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised from OncreateGradebookItemOperationCompleted when a createGradebookItemAsync call
        ''' ends, whether it succeeded, failed or was cancelled, and only if a handler is attached
        ''' at that moment.
        ''' </summary>
        Public Event createGradebookItemCompleted As createGradebookItemCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnlistGradebookItemsOperationCompleted; its argument carries the item array
        ''' from the response, or the error if the call failed.
        ''' </summary>
        Public Event listGradebookItemsCompleted As listGradebookItemsCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnpostIndividualScoreOperationCompleted after postIndividualScoreAsync ends;
        ''' the blocking postIndividualScore never raises it.
        ''' </summary>
        Public Event postIndividualScoreCompleted As postIndividualScoreCompletedEventHandler
        
        ''' <summary>
        ''' Raised only for calls started through postIndividualScoreByDtoAsync.
        ''' </summary>
        Public Event postIndividualScoreByDtoCompleted As postIndividualScoreByDtoCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnoverrideIndividualScoreOperationCompleted after
        ''' overrideIndividualScoreAsync ends.
        ''' </summary>
        Public Event overrideIndividualScoreCompleted As overrideIndividualScoreCompletedEventHandler
        
        ''' <summary>
        ''' Raised only for calls started through overrideIndividualScoreByDtoAsync.
        ''' </summary>
        Public Event overrideIndividualScoreByDtoCompleted As overrideIndividualScoreByDtoCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnaddToIndividualScoreOperationCompleted after addToIndividualScoreAsync
        ''' ends.
        ''' </summary>
        Public Event addToIndividualScoreCompleted As addToIndividualScoreCompletedEventHandler
        
        ''' <summary>
        ''' Raised only for calls started through addToIndividualScoreByDtoAsync.
        ''' </summary>
        Public Event addToIndividualScoreByDtoCompleted As addToIndividualScoreByDtoCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnpostScoresOperationCompleted; its argument carries the array result of the
        ''' batch call.
        ''' </summary>
        Public Event postScoresCompleted As postScoresCompletedEventHandler
        
        ''' <summary>
        ''' Raised only for calls started through postScoresOverrideAllAsync.
        ''' </summary>
        Public Event postScoresOverrideAllCompleted As postScoresOverrideAllCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnexportSessionDataOperationCompleted after exportSessionDataAsync ends.
        ''' </summary>
        Public Event exportSessionDataCompleted As exportSessionDataCompletedEventHandler
        
        ''' <summary>
        ''' The request and response are wrapped in an element named after the operation, in the
        ''' service namespace. The parameter elements are unqualified, so they carry no namespace.
        ''' The SOAPAction header is left empty. The server matches on this exact shape, so changing
        ''' the binding style, the namespaces or the Form setting on any parameter changes the
        ''' message it receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function createGradebookItem(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal itemTitle As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal pointsPossible As Double) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradingErrorDto
            ' The argument array must follow the order of the method's parameters. Invoke maps
            ' values to XML elements by position, so swapping two entries sends each value under
            ' the other's element name. A SOAP fault from the server arrives as a SoapException
            ' thrown from this call.
            Dim results() As Object = Me.Invoke("createGradebookItem", New Object() {encryptedUserId, encryptedPassword, siteId, itemTitle, pointsPossible})
            ' results(0) holds the element named return. If the response has no such element, this
            ' returns Nothing.
            Return CType(results(0),gradingErrorDto)
        End Function
        
        ''' <summary>
        ''' This form passes Nothing as userState. Such a call cannot be picked out by a userState
        ''' for CancelAsync or in the completion event.
        ''' </summary>
        Public Overloads Sub createGradebookItemAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal itemTitle As String, ByVal pointsPossible As Double)
            ' Forwards all five values unchanged, so both overloads put the same message on the
            ' wire.
            Me.createGradebookItemAsync(encryptedUserId, encryptedPassword, siteId, itemTitle, pointsPossible, Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-null userState should differ from that of every call still outstanding on this
        ''' instance; the base InvokeAsync rejects a state already in use with an ArgumentException.
        ''' </summary>
        Public Overloads Sub createGradebookItemAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal itemTitle As String, ByVal pointsPossible As Double, ByVal userState As Object)
            ' The callback delegate is created on first use and then reused by every later call of
            ' this operation.
            If (Me.createGradebookItemOperationCompleted Is Nothing) Then
                Me.createGradebookItemOperationCompleted = AddressOf Me.OncreateGradebookItemOperationCompleted
            End If
            ' The operation name must equal the name of the blocking method above. InvokeAsync
            ' finds the SOAP metadata through that name, so renaming the blocking method breaks
            ' this call as well. The completion callback runs on the context captured when the
            ' call started, so a call made from the UI thread raises its event on the UI thread.
            Me.InvokeAsync("createGradebookItem", New Object() {encryptedUserId, encryptedPassword, siteId, itemTitle, pointsPossible}, Me.createGradebookItemOperationCompleted, userState)
        End Sub
        
        Private Sub OncreateGradebookItemOperationCompleted(ByVal arg As Object)
            ' If no handler is attached when the call completes, the result is dropped, including
            ' any error or cancellation. Attach handlers before starting the asynchronous call.
            If (Not (Me.createGradebookItemCompletedEvent) Is Nothing) Then
                ' The argument object carries Results, Error, Cancelled and UserState, and all
                ' four are passed into the event arguments unchanged.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent createGradebookItemCompleted(Me, New createGradebookItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function listGradebookItems(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradebookItemView()
            ' Only the credentials and siteId are sent; the request carries no item title or
            ' points, so the argument array has three entries in parameter order.
            Dim results() As Object = Me.Invoke("listGradebookItems", New Object() {encryptedUserId, encryptedPassword, siteId})
            ' The return value is a flat array with no wrapping element, so each gradebookItemView
            ' arrives as its own return element and they are gathered into this array in response
            ' order.
            Return CType(results(0),gradebookItemView())
        End Function
        
        Public Overloads Sub listGradebookItemsAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String)
            ' Passing Nothing as userState means several such calls may run at once without
            ' clashing, but none of them can be singled out by CancelAsync.
            Me.listGradebookItemsAsync(encryptedUserId, encryptedPassword, siteId, Nothing)
        End Sub
        
        Public Overloads Sub listGradebookItemsAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal userState As Object)
            ' The delegate is built once per instance; later calls skip this block and reuse it.
            If (Me.listGradebookItemsOperationCompleted Is Nothing) Then
                Me.listGradebookItemsOperationCompleted = AddressOf Me.OnlistGradebookItemsOperationCompleted
            End If
            ' The operation name must match listGradebookItems exactly, since InvokeAsync looks up
            ' that method's SOAP attributes through it.
            Me.InvokeAsync("listGradebookItems", New Object() {encryptedUserId, encryptedPassword, siteId}, Me.listGradebookItemsOperationCompleted, userState)
        End Sub
        
        Private Sub OnlistGradebookItemsOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the finished list and any error are dropped without trace.
            If (Not (Me.listGradebookItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied straight from the base
                ' arguments, so a handler sees the same userState it passed in.
                RaiseEvent listGradebookItemsCompleted(Me, New listGradebookItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function postIndividualScore(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal itemTitle As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal deviceId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal pointsEarned As Double, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal pointsPossible As Double) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradingErrorDto
            ' Seven values in parameter order. Both point values are Double, so swapping them
            ' compiles and sends without complaint: a call with 8 and 10 sends pointsEarned 8 and
            ' pointsPossible 10, but the swapped array would send 10 earned out of 8 possible.
            Dim results() As Object = Me.Invoke("postIndividualScore", New Object() {encryptedUserId, encryptedPassword, siteId, itemTitle, deviceId, pointsEarned, pointsPossible})
            ' A SOAP fault from the server is thrown before this line as a SoapException; reaching
            ' this cast means the server answered normally.
            Return CType(results(0),gradingErrorDto)
        End Function
        
        Public Overloads Sub postIndividualScoreAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal itemTitle As String, ByVal deviceId As String, ByVal pointsEarned As Double, ByVal pointsPossible As Double)
            ' Forwards all seven values, keeping pointsEarned before pointsPossible as in the
            ' blocking method.
            Me.postIndividualScoreAsync(encryptedUserId, encryptedPassword, siteId, itemTitle, deviceId, pointsEarned, pointsPossible, Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes the same seven values as postIndividualScore plus userState, which travels only to
        ''' the completion event and is not sent to the server.
        ''' </summary>
        Public Overloads Sub postIndividualScoreAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal itemTitle As String, ByVal deviceId As String, ByVal pointsEarned As Double, ByVal pointsPossible As Double, ByVal userState As Object)
            If (Me.postIndividualScoreOperationCompleted Is Nothing) Then
                Me.postIndividualScoreOperationCompleted = AddressOf Me.OnpostIndividualScoreOperationCompleted
            End If
            ' The argument order here must match the blocking postIndividualScore; the two arrays
            ' are kept in step by hand.
            Me.InvokeAsync("postIndividualScore", New Object() {encryptedUserId, encryptedPassword, siteId, itemTitle, deviceId, pointsEarned, pointsPossible}, Me.postIndividualScoreOperationCompleted, userState)
        End Sub
        
        Private Sub OnpostIndividualScoreOperationCompleted(ByVal arg As Object)
            If (Not (Me.postIndividualScoreCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler reading the result must first check Error and Cancelled, because a
                ' failed call passes its exception here in place of a response.
                RaiseEvent postIndividualScoreCompleted(Me, New postIndividualScoreCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function postIndividualScoreByDto(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal sessionGradeDto As sessionGradeDto) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradingErrorDto
            ' The sessionGradeDto object is serialized as one nested element named after the
            ' parameter. If it is Nothing, the serializer omits that element and the request
            ' carries only the credentials and siteId.
            Dim results() As Object = Me.Invoke("postIndividualScoreByDto", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDto})
            Return CType(results(0),gradingErrorDto)
        End Function
        
        Public Overloads Sub postIndividualScoreByDtoAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDto As sessionGradeDto)
            ' Forwards the same DTO reference; it is serialized only when InvokeAsync builds the
            ' request, so changes made to it before then may be sent.
            Me.postIndividualScoreByDtoAsync(encryptedUserId, encryptedPassword, siteId, sessionGradeDto, Nothing)
        End Sub
        
        Public Overloads Sub postIndividualScoreByDtoAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDto As sessionGradeDto, ByVal userState As Object)
            If (Me.postIndividualScoreByDtoOperationCompleted Is Nothing) Then
                Me.postIndividualScoreByDtoOperationCompleted = AddressOf Me.OnpostIndividualScoreByDtoOperationCompleted
            End If
            ' The DTO goes in the fourth position, matching the blocking postIndividualScoreByDto.
            Me.InvokeAsync("postIndividualScoreByDto", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDto}, Me.postIndividualScoreByDtoOperationCompleted, userState)
        End Sub
        
        Private Sub OnpostIndividualScoreByDtoOperationCompleted(ByVal arg As Object)
            If (Not (Me.postIndividualScoreByDtoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState pass through unchanged, as in every
                ' other completion callback here.
                RaiseEvent postIndividualScoreByDtoCompleted(Me, New postIndividualScoreByDtoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function overrideIndividualScore(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal itemTitle As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal deviceId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal pointsEarned As Double, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal pointsPossible As Double) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradingErrorDto
            ' Same seven values and the same message shape as postIndividualScore; on the wire
            ' only the operation name differs, so the server tells the two apart by that name
            ' alone.
            Dim results() As Object = Me.Invoke("overrideIndividualScore", New Object() {encryptedUserId, encryptedPassword, siteId, itemTitle, deviceId, pointsEarned, pointsPossible})
            Return CType(results(0),gradingErrorDto)
        End Function
        
        Public Overloads Sub overrideIndividualScoreAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal itemTitle As String, ByVal deviceId As String, ByVal pointsEarned As Double, ByVal pointsPossible As Double)
            ' Forwards all seven values with Nothing as userState.
            Me.overrideIndividualScoreAsync(encryptedUserId, encryptedPassword, siteId, itemTitle, deviceId, pointsEarned, pointsPossible, Nothing)
        End Sub
        
        Public Overloads Sub overrideIndividualScoreAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal itemTitle As String, ByVal deviceId As String, ByVal pointsEarned As Double, ByVal pointsPossible As Double, ByVal userState As Object)
            If (Me.overrideIndividualScoreOperationCompleted Is Nothing) Then
                Me.overrideIndividualScoreOperationCompleted = AddressOf Me.OnoverrideIndividualScoreOperationCompleted
            End If
            ' The operation name must match overrideIndividualScore exactly, or InvokeAsync cannot
            ' find the method's SOAP metadata.
            Me.InvokeAsync("overrideIndividualScore", New Object() {encryptedUserId, encryptedPassword, siteId, itemTitle, deviceId, pointsEarned, pointsPossible}, Me.overrideIndividualScoreOperationCompleted, userState)
        End Sub
        
        Private Sub OnoverrideIndividualScoreOperationCompleted(ByVal arg As Object)
            If (Not (Me.overrideIndividualScoreCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised on the context captured when overrideIndividualScoreAsync
                ' was called.
                RaiseEvent overrideIndividualScoreCompleted(Me, New overrideIndividualScoreCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function overrideIndividualScoreByDto(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal sessionGradeDto As sessionGradeDto) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradingErrorDto
            ' Same shape as postIndividualScoreByDto: credentials, siteId and one nested DTO
            ' element; a Nothing DTO is left out of the request.
            Dim results() As Object = Me.Invoke("overrideIndividualScoreByDto", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDto})
            Return CType(results(0),gradingErrorDto)
        End Function
        
        Public Overloads Sub overrideIndividualScoreByDtoAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDto As sessionGradeDto)
            ' Forwards the DTO and passes Nothing as userState.
            Me.overrideIndividualScoreByDtoAsync(encryptedUserId, encryptedPassword, siteId, sessionGradeDto, Nothing)
        End Sub
        
        Public Overloads Sub overrideIndividualScoreByDtoAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDto As sessionGradeDto, ByVal userState As Object)
            If (Me.overrideIndividualScoreByDtoOperationCompleted Is Nothing) Then
                Me.overrideIndividualScoreByDtoOperationCompleted = AddressOf Me.OnoverrideIndividualScoreByDtoOperationCompleted
            End If
            ' Argument order matches overrideIndividualScoreByDto: credentials, siteId, then the
            ' DTO.
            Me.InvokeAsync("overrideIndividualScoreByDto", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDto}, Me.overrideIndividualScoreByDtoOperationCompleted, userState)
        End Sub
        
        Private Sub OnoverrideIndividualScoreByDtoOperationCompleted(ByVal arg As Object)
            If (Not (Me.overrideIndividualScoreByDtoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed through unchanged alongside Results.
                RaiseEvent overrideIndividualScoreByDtoCompleted(Me, New overrideIndividualScoreByDtoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function addToIndividualScore(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal itemTitle As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal deviceId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal pointsEarned As Double, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal pointsPossible As Double) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradingErrorDto
            ' Same seven values as postIndividualScore and overrideIndividualScore, in the same
            ' order; again only the operation name tells the server which of the three actions to
            ' take.
            Dim results() As Object = Me.Invoke("addToIndividualScore", New Object() {encryptedUserId, encryptedPassword, siteId, itemTitle, deviceId, pointsEarned, pointsPossible})
            Return CType(results(0),gradingErrorDto)
        End Function
        
        Public Overloads Sub addToIndividualScoreAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal itemTitle As String, ByVal deviceId As String, ByVal pointsEarned As Double, ByVal pointsPossible As Double)
            ' Forwards all seven values with Nothing as userState.
            Me.addToIndividualScoreAsync(encryptedUserId, encryptedPassword, siteId, itemTitle, deviceId, pointsEarned, pointsPossible, Nothing)
        End Sub
        
        Public Overloads Sub addToIndividualScoreAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal itemTitle As String, ByVal deviceId As String, ByVal pointsEarned As Double, ByVal pointsPossible As Double, ByVal userState As Object)
            If (Me.addToIndividualScoreOperationCompleted Is Nothing) Then
                Me.addToIndividualScoreOperationCompleted = AddressOf Me.OnaddToIndividualScoreOperationCompleted
            End If
            ' The operation name must match addToIndividualScore exactly for InvokeAsync to find
            ' its SOAP metadata.
            Me.InvokeAsync("addToIndividualScore", New Object() {encryptedUserId, encryptedPassword, siteId, itemTitle, deviceId, pointsEarned, pointsPossible}, Me.addToIndividualScoreOperationCompleted, userState)
        End Sub
        
        Private Sub OnaddToIndividualScoreOperationCompleted(ByVal arg As Object)
            If (Not (Me.addToIndividualScoreCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised only if a handler is attached when the call finishes.
                RaiseEvent addToIndividualScoreCompleted(Me, New addToIndividualScoreCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function addToIndividualScoreByDto(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal sessionGradeDto As sessionGradeDto) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradingErrorDto
            ' One nested DTO element after the credentials and siteId; the message shape matches
            ' the other two ByDto operations.
            Dim results() As Object = Me.Invoke("addToIndividualScoreByDto", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDto})
            Return CType(results(0),gradingErrorDto)
        End Function
        
        Public Overloads Sub addToIndividualScoreByDtoAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDto As sessionGradeDto)
            ' Forwards the DTO and passes Nothing as userState.
            Me.addToIndividualScoreByDtoAsync(encryptedUserId, encryptedPassword, siteId, sessionGradeDto, Nothing)
        End Sub
        
        Public Overloads Sub addToIndividualScoreByDtoAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDto As sessionGradeDto, ByVal userState As Object)
            If (Me.addToIndividualScoreByDtoOperationCompleted Is Nothing) Then
                Me.addToIndividualScoreByDtoOperationCompleted = AddressOf Me.OnaddToIndividualScoreByDtoOperationCompleted
            End If
            ' Argument order matches addToIndividualScoreByDto.
            Me.InvokeAsync("addToIndividualScoreByDto", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDto}, Me.addToIndividualScoreByDtoOperationCompleted, userState)
        End Sub
        
        Private Sub OnaddToIndividualScoreByDtoOperationCompleted(ByVal arg As Object)
            If (Not (Me.addToIndividualScoreByDtoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState go to the handler unchanged.
                RaiseEvent addToIndividualScoreByDtoCompleted(Me, New addToIndividualScoreByDtoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function postScores(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String, <System.Xml.Serialization.XmlElementAttribute("sessionGradeDtos", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal sessionGradeDtos() As sessionGradeDto) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradingErrorDto()
            ' The array parameter carries an element name but no wrapping element, so each DTO
            ' becomes its own sessionGradeDtos element directly inside the request: two DTOs give
            ' two such elements. A Nothing array and an empty array both produce none, so the
            ' server receives the same request for either.
            Dim results() As Object = Me.Invoke("postScores", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDtos})
            ' The result is likewise a flat array built from repeated return elements; this code
            ' does not pair them with the input DTOs, so any link between the two comes from what
            ' the server sends.
            Return CType(results(0),gradingErrorDto())
        End Function
        
        Public Overloads Sub postScoresAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDtos() As sessionGradeDto)
            ' Forwards the array reference; it is serialized when the request is built, so changes
            ' made to the array before that point may be sent.
            Me.postScoresAsync(encryptedUserId, encryptedPassword, siteId, sessionGradeDtos, Nothing)
        End Sub
        
        Public Overloads Sub postScoresAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDtos() As sessionGradeDto, ByVal userState As Object)
            If (Me.postScoresOperationCompleted Is Nothing) Then
                Me.postScoresOperationCompleted = AddressOf Me.OnpostScoresOperationCompleted
            End If
            ' The array goes in the fourth position, as in the blocking postScores.
            Me.InvokeAsync("postScores", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDtos}, Me.postScoresOperationCompleted, userState)
        End Sub
        
        Private Sub OnpostScoresOperationCompleted(ByVal arg As Object)
            If (Not (Me.postScoresCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler gets the gradingErrorDto array through Results, copied unchanged along
                ' with Error, Cancelled and UserState.
                RaiseEvent postScoresCompleted(Me, New postScoresCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function postScoresOverrideAll(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal siteId As String, <System.Xml.Serialization.XmlElementAttribute("sessionGradeDtos", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal sessionGradeDtos() As sessionGradeDto) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> gradingErrorDto()
            ' Same flat array shape as postScores; only the operation name differs on the wire.
            Dim results() As Object = Me.Invoke("postScoresOverrideAll", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDtos})
            ' Returns the flat array gathered from the return elements, in response order.
            Return CType(results(0),gradingErrorDto())
        End Function
        
        Public Overloads Sub postScoresOverrideAllAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDtos() As sessionGradeDto)
            ' Forwards the array with Nothing as userState.
            Me.postScoresOverrideAllAsync(encryptedUserId, encryptedPassword, siteId, sessionGradeDtos, Nothing)
        End Sub
        
        Public Overloads Sub postScoresOverrideAllAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal siteId As String, ByVal sessionGradeDtos() As sessionGradeDto, ByVal userState As Object)
            If (Me.postScoresOverrideAllOperationCompleted Is Nothing) Then
                Me.postScoresOverrideAllOperationCompleted = AddressOf Me.OnpostScoresOverrideAllOperationCompleted
            End If
            ' The operation name must match postScoresOverrideAll exactly for InvokeAsync to find
            ' its SOAP metadata.
            Me.InvokeAsync("postScoresOverrideAll", New Object() {encryptedUserId, encryptedPassword, siteId, sessionGradeDtos}, Me.postScoresOverrideAllOperationCompleted, userState)
        End Sub
        
        Private Sub OnpostScoresOverrideAllOperationCompleted(ByVal arg As Object)
            If (Not (Me.postScoresOverrideAllCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised on the context captured when postScoresOverrideAllAsync was called.
                RaiseEvent postScoresOverrideAllCompleted(Me, New postScoresOverrideAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://ws.pridaria.garbeno.com/grades", ResponseNamespace:="http://ws.pridaria.garbeno.com/grades", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function exportSessionData(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedUserId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal encryptedPassword As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal exportData As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> exportSessionDataResponseDto()
            ' Unlike every other operation here, no siteId is sent; the request is the two
            ' credentials and the single exportData string, in that order.
            Dim results() As Object = Me.Invoke("exportSessionData", New Object() {encryptedUserId, encryptedPassword, exportData})
            ' Each exportSessionDataResponseDto arrives as its own return element and is gathered
            ' into this array in response order.
            Return CType(results(0),exportSessionDataResponseDto())
        End Function
        
        Public Overloads Sub exportSessionDataAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal exportData As String)
            ' Forwards the three strings with Nothing as userState.
            Me.exportSessionDataAsync(encryptedUserId, encryptedPassword, exportData, Nothing)
        End Sub
        
        Public Overloads Sub exportSessionDataAsync(ByVal encryptedUserId As String, ByVal encryptedPassword As String, ByVal exportData As String, ByVal userState As Object)
            If (Me.exportSessionDataOperationCompleted Is Nothing) Then
                Me.exportSessionDataOperationCompleted = AddressOf Me.OnexportSessionDataOperationCompleted
            End If
            ' The operation name must match exportSessionData exactly for InvokeAsync to find its
            ' SOAP metadata.
            Me.InvokeAsync("exportSessionData", New Object() {encryptedUserId, encryptedPassword, exportData}, Me.exportSessionDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnexportSessionDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.exportSessionDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState reach the handler unchanged.
                RaiseEvent exportSessionDataCompleted(Me, New exportSessionDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the outstanding call that was started with this userState. Calls started with
        ''' Nothing as their state cannot be picked out this way.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' A cancelled call still goes through its completion callback, so its Completed event
            ' fires with Cancelled set, provided a handler is attached.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address counts as a local service; the constructor and the Url setter
        ''' both use the answer to decide how to handle default credentials.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing or empty address returns false before the Uri constructor is reached. So a
            ' Url that starts as Nothing never counts as a local service.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A string that is not an absolute URI makes the Uri constructor throw
            ' UriFormatException. That exception escapes from the constructor or from the Url
            ' setter, because nothing here catches it.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Only this branch leads the constructor to turn default credentials on.
                Return true
            End If
            ' Any remote host, or localhost on a port below 1024, ends here.
            Return false
        End Function
    End Class
    
End Namespace
