Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace MoodleGradeWS
    
    ''' <summary>
    ''' Wire shape of one per-item result from the grade-posting calls. XmlSerializer matches this
    ''' namespace and the property names exactly, so renaming either stops values from binding.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2556.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pridaria.garbeno.com/grades")>  _
    Public Class gradingErrorDto
        
        ''' <summary>
        ''' Fields start as Nothing, and XmlSerializer leaves a field untouched when its element is
        ''' missing, so an absent deviceId reads back as Nothing, not an empty string.
        ''' </summary>
        Private deviceIdField As String
        
        ''' <summary>
        ''' The class has no success flag; whether an empty or Nothing errorMessage means the item
        ''' went through is left to the code that reads it.
        ''' </summary>
        Private errorMessageField As String
        
        ''' <summary>
        ''' Together with deviceId, itemTitle names which device and item the message is about.
        ''' </summary>
        Private itemTitleField As String
        
        ''' <summary>
        ''' Unqualified form writes and reads this child element without the type's namespace. Keep
        ''' it the same on every property, or that element silently stays Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property deviceId() As String
            Get
                Return Me.deviceIdField
            End Get
            Set
                ' Setters store the value as given, with no trimming or checks, so whatever is set
                ' here is written to the request unchanged.
                Me.deviceIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property errorMessage() As String
            Get
                Return Me.errorMessageField
            End Get
            Set
                Me.errorMessageField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property itemTitle() As String
            Get
                Return Me.itemTitleField
            End Get
            Set
                Me.itemTitleField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Error entry carried inside exportSessionDataDto. Both code and desc are strings, so any
    ''' comparison of code is a text comparison.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2556.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pridaria.garbeno.com/grades")>  _
    Public Class exportSessionErrorDto
        
        Private codeField As String
        
        ''' <summary>
        ''' desc is also the element name on the wire, since XmlElement gives no other name;
        ''' renaming the property changes the element it binds to.
        ''' </summary>
        Private descField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property code() As String
            Get
                ' Getters return the field directly with no default, so a missing code element
                ' returns Nothing.
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One exported entry. Its own error list sits beside courseId and exportObject, so within one
    ''' response some entries can carry errors while others carry none.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2556.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pridaria.garbeno.com/grades")>  _
    Public Class exportSessionDataDto
        
        ''' <summary>
        ''' courseId is a string, so ids are compared as text; leading zeros or spaces make two
        ''' otherwise equal ids differ.
        ''' </summary>
        Private courseIdField As String
        
        ''' <summary>
        ''' Declared String, so XmlSerializer hands back the element's text and this class does not
        ''' decode it further.
        ''' </summary>
        Private exportObjectField As String
        
        ''' <summary>
        ''' Nothing and an empty array both produce no &lt;error&gt; elements.
        ''' </summary>
        Private errorField() As exportSessionErrorDto
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property courseId() As String
            Get
                Return Me.courseIdField
            End Get
            Set
                Me.courseIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property exportObject() As String
            Get
                Return Me.exportObjectField
            End Get
            Set
                Me.exportObjectField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each array item becomes its own repeated &lt;error&gt; element, with no wrapper element.
        ''' Brackets are needed because Error is a VB keyword.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("error", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property [error]() As exportSessionErrorDto()
            Get
                ' Returns the stored array itself, not a copy, so changing its items changes this
                ' object; on read the serializer fills it with one item per error element, in
                ' document order.
                Return Me.errorField
            End Get
            Set
                Me.errorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds one level of nesting over exportSessionDataDto: a caller reads Result(i).ExportedData,
    ''' which is Nothing when that element is missing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2556.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pridaria.garbeno.com/grades")>  _
    Public Class exportSessionDataResponseDto
        
        ''' <summary>
        ''' Wraps one exportSessionDataDto. The call result is an array of these, one per exported
        ''' session entry.
        ''' </summary>
        Private exportedDataField As exportSessionDataDto
        
        ''' <summary>
        ''' With no name in XmlElement, the element name comes from the property name, so this one
        ''' is ExportedData with a capital E, unlike the other lower-case elements here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ExportedData() As exportSessionDataDto
            Get
                Return Me.exportedDataField
            End Get
            Set
                Me.exportedDataField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' deviceId and itemTitle here are the same pair gradingErrorDto returns, so a caller can match
    ''' a reported error back to the grade it sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2556.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pridaria.garbeno.com/grades")>  _
    Public Class sessionGradeDto
        
        ''' <summary>
        ''' sessionGradeDto is the grade sent per device and item title. The two Double values use
        ''' the XmlSerializer "Specified" pattern below.
        ''' </summary>
        Private deviceIdField As String
        
        Private itemTitleField As String
        
        ''' <summary>
        ''' Double starts at 0, so without the Specified flag an unset score and a real 0 look the
        ''' same in code.
        ''' </summary>
        Private pointsEarnedField As Double
        
        ''' <summary>
        ''' Starts False, so a new sessionGradeDto sends neither score until a caller turns each
        ''' flag on.
        ''' </summary>
        Private pointsEarnedFieldSpecified As Boolean
        
        Private pointsPossibleField As Double
        
        Private pointsPossibleFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property deviceId() As String
            Get
                ' No property here guards against Nothing; a grade whose deviceId is Nothing is
                ' serialized with that element left out.
                Return Me.deviceIdField
            End Get
            Set
                Me.deviceIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property itemTitle() As String
            Get
                Return Me.itemTitleField
            End Get
            Set
                Me.itemTitleField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Example: pointsEarned = 8 and pointsPossible = 10 with both flags True writes both
        ''' elements; leave pointsPossibleSpecified False and only pointsEarned = 8 goes out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property pointsEarned() As Double
            Get
                Return Me.pointsEarnedField
            End Get
            Set
                ' The setter does not touch pointsEarnedFieldSpecified; the value and its flag are
                ' set separately.
                Me.pointsEarnedField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer leaves out pointsEarned unless this is True, and sets it True only when
        ''' the element is present on read. Setting pointsEarned alone sends nothing, even for a
        ''' real score.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pointsEarnedSpecified() As Boolean
            Get
                Return Me.pointsEarnedFieldSpecified
            End Get
            Set
                Me.pointsEarnedFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing checks pointsEarned against pointsPossible; a score above the possible points is
        ''' sent as given.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property pointsPossible() As Double
            Get
                Return Me.pointsPossibleField
            End Get
            Set
                ' Likewise pointsPossibleFieldSpecified stays as it was when this setter runs.
                Me.pointsPossibleField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same rule as pointsEarnedSpecified. Set it True with pointsPossible, or the element is
        ''' left out of the request.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pointsPossibleSpecified() As Boolean
            Get
                Return Me.pointsPossibleFieldSpecified
            End Get
            Set
                Me.pointsPossibleFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One item in the array returned by listGradebookItems, with one element per item the response
    ''' lists.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2556.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pridaria.garbeno.com/grades")>  _
    Public Class gradebookItemView
        
        Private creatorField As String
        
        ''' <summary>
        ''' itemTitle uses the same field name as sessionGradeDto and gradingErrorDto, so a listed
        ''' item can be matched to posted grades by title.
        ''' </summary>
        Private itemTitleField As String
        
        ''' <summary>
        ''' There is no Specified flag here, so points is always written, and a missing element
        ''' reads back as 0.
        ''' </summary>
        Private pointsField As Double
        
        ''' <summary>
        ''' creator is kept as plain text, with no check on its content.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property creator() As String
            Get
                Return Me.creatorField
            End Get
            Set
                Me.creatorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property itemTitle() As String
            Get
                Return Me.itemTitleField
            End Get
            Set
                Me.itemTitleField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property points() As Double
            Get
                Return Me.pointsField
            End Get
            Set
                ' A negative or fractional value is stored as given; nothing in this class limits
                ' points.
                Me.pointsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Result carrier for the asynchronous createGradebookItem call. The Friend constructor means
    ''' only code in this assembly builds it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class createGradebookItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Index 0 holds the call's return value; other slots are not read here.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' exception, cancelled and userState go to the base class, which exposes them as Error,
        ''' Cancelled and UserState; results is kept by reference, not copied.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No length check: an empty or Nothing results array fails only later, when Result
            ' reads slot 0.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Each read re-runs the check and the cast, but returns the same stored object every time.
        ''' </summary>
        Public ReadOnly Property Result() As gradingErrorDto
            Get
                ' This throws if the call failed or was cancelled. Check Error and Cancelled
                ' first, or read Result inside a Try.
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing gives Nothing, so when slot 0 is Nothing Result is Nothing
                ' without an error; a value of another type throws InvalidCastException.
                Return CType(Me.results(0),gradingErrorDto)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Listing result: the only class here whose Result is an array of gradebookItemView.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class listGradebookItemsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor shape as every args class here: the three standard values go to the
        ''' base and results is stored for Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As gradebookItemView()
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing in slot 0 comes back as Nothing, not an empty array, so check for
                ' Nothing before reading Length or looping.
                Return CType(Me.results(0),gradebookItemView())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' All the CompletedEventArgs classes below follow the same rule: Result throws when the call
    ''' failed or was cancelled, otherwise it casts slot 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class postIndividualScoreCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The object array is untyped, so nothing at construction ties slot 0 to gradingErrorDto;
        ''' the type is only checked by the cast in Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns gradingErrorDto, as do the createGradebookItem, override, addTo and ByDto
        ''' classes, so code that handles one gradingErrorDto can be shared among them.
        ''' </summary>
        Public ReadOnly Property Result() As gradingErrorDto
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),gradingErrorDto)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Only the class name separates this from postIndividualScoreCompletedEventArgs, so the type
    ''' of e is what tells a handler which of the two operations finished.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class postIndividualScoreByDtoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As gradingErrorDto
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),gradingErrorDto)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Layout matches the post classes above; nothing in this class depends on the operation being
    ''' an override.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class overrideIndividualScoreCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As gradingErrorDto
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),gradingErrorDto)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The ByDto variant of the override args; Result works exactly as in
    ''' overrideIndividualScoreCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class overrideIndividualScoreByDtoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As gradingErrorDto
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),gradingErrorDto)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same single-result layout; the class itself does not combine or add scores, it only hands
    ''' back what slot 0 holds.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class addToIndividualScoreCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As gradingErrorDto
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),gradingErrorDto)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Fields, constructor and Result match addToIndividualScoreCompletedEventArgs line for line;
    ''' only the type name differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class addToIndividualScoreByDtoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As gradingErrorDto
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),gradingErrorDto)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Batch post: Result is an array of gradingErrorDto, so one call can report problems for
    ''' several items.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class postScoresCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Nothing and an empty array are both possible here; count the array before indexing it,
        ''' as Result(0) on an empty array throws IndexOutOfRangeException.
        ''' </summary>
        Public ReadOnly Property Result() As gradingErrorDto()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),gradingErrorDto())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as postScoresCompletedEventArgs, but a separate type, so a handler for one cannot
    ''' be attached to the other's delegate without changing its parameter.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class postScoresOverrideAllCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Result returns the array stored in results(0), not a copy, so sorting or changing it
        ''' also changes what later reads see.
        ''' </summary>
        Public ReadOnly Property Result() As gradingErrorDto()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),gradingErrorDto())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The most deeply nested Result here: an array of response wrappers, each holding one
    ''' exportSessionDataDto with its own error array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class exportSessionDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The cast must match what the client stores in slot 0. A type mismatch fails here at
        ''' runtime, not at compile time.
        ''' </summary>
        Public ReadOnly Property Result() As exportSessionDataResponseDto()
            Get
                Me.RaiseExceptionIfNecessary
                ' Example: a result of two entries gives Result.Length = 2, and
                ' Result(1).ExportedData.error is Nothing when that entry had no error elements,
                ' so guard it before reading Length.
                Return CType(Me.results(0),exportSessionDataResponseDto())
            End Get
        End Property
    End Class
    
End Namespace
