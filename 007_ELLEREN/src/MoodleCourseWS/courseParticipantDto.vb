' Holds the course web service's participant record and the completion arguments for four
' asynchronous course calls. courseParticipantDto carries six string values that XML serialization
' fills from or writes to unqualified child elements. Each event-args class wraps the array of
' reply values together with the error, cancellation flag and caller state of one finished call.
' Its Result property first rethrows any failure or cancellation, then casts the first reply value
' to the call's array type: courseSiteView for the two course lookups and courseParticipantDto for
' the two roster lookups.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MoodleCourseWS
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2556.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pridaria.garbeno.com/courses")>  _
    Partial Public Class courseParticipantDto
        
        ''' <summary>
        ''' Backing fields keep values exactly as set or deserialized, with no checks, trimming or
        ''' defaults, so any of them is Nothing when its element is missing from a reply.
        ''' </summary>
        Private deviceIdField As String
        
        Private emailField As String
        
        Private firstNameField As String
        
        Private lastNameField As String
        
        Private loginIdField As String
        
        Private userIdField As String
        
        ''' <summary>
        ''' Form Unqualified matches the child element by local name with no namespace, while the
        ''' class itself keeps its XML namespace; a reply that namespace-qualifies these children
        ''' would leave the property Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property deviceId() As String
            Get
                Return Me.deviceIdField
            End Get
            Set
                Me.deviceIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property firstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set
                Me.firstNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property lastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set
                Me.lastNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property loginId() As String
            Get
                Return Me.loginIdField
            End Get
            Set
                Me.loginIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property userId() As String
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getTaughtCoursesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply values in reply order; Result reads only index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Being Friend, only code in this assembly can build the arguments, passing on the pieces
        ''' of a finished call so the base class can report Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As courseSiteView()
            Get
                ' Throws when the call was cancelled or failed, so Result can be read only after a
                ' successful call; handlers should test Error and Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' A reply without a return element gives Nothing here, and an empty results array
                ' raises IndexOutOfRangeException instead.
                Return CType(Me.results(0),courseSiteView())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getClassRosterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same wiring as the course-lookup arguments: the base class keeps the error, flag and
        ''' state, and this class keeps the reply values.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As courseParticipantDto()
            Get
                ' Reading Result after a failed or cancelled roster call throws rather than
                ' returning Nothing.
                Me.RaiseExceptionIfNecessary
                ' The first reply value is cast to the participant array; an empty roster may come
                ' back as Nothing, not as a zero-length array.
                Return CType(Me.results(0),courseParticipantDto())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getTaughtCoursesExtCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor contract as the other arguments classes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As courseSiteView()
            Get
                ' The extended course call is checked the same way before its value is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),courseSiteView())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getClassRosterExtCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor contract as the other arguments classes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As courseParticipantDto()
            Get
                Me.RaiseExceptionIfNecessary
                ' Same cast as the plain roster result, so both roster calls yield
                ' courseParticipantDto arrays.
                Return CType(Me.results(0),courseParticipantDto())
            End Get
        End Property
    End Class
    
End Namespace
