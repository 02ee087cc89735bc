' The clicker service's data classes and Completed event types (the rest of its web-reference code), written from their callers.
Option Strict Off
Option Explicit On

Imports System.Xml.Schema
Imports System.Xml.Serialization

Namespace AcuityService

    ''' <summary>
    ''' Root of every value class in this file. Each subclass repeats the same XmlType namespace, so
    ''' XmlSerializer writes and reads all of them as types in one schema namespace. baseVO itself
    ''' adds no elements.
    ''' </summary>
    <XmlType([Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker")>
    Public Class baseVO
    End Class

    <XmlType([Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker")>
    Public Class nameIdVO
        Inherits baseVO
        ''' <summary>
        ''' Unqualified form means the child element is written without a namespace, while its
        ''' enclosing type stays in the XmlType namespace. A missing id element leaves the Long at
        ''' 0, which cannot be told apart from a real 0.
        ''' </summary>
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public id As Long
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public name As String
    End Class

    <XmlType([Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker")>
    Public Class assessmentInfoVO
        Inherits baseVO
        ''' <summary>
        ''' Both IDs here are strings, unlike the Long ids of nameIdVO, so callers pass testId on as
        ''' text.
        ''' </summary>
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public testId As String
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public testName As String
    End Class

    <XmlType([Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker")>
    Public Class assignmentInfoVO
        Inherits baseVO
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public assignmentId As String
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public name As String
        ''' <summary>
        ''' Dates travel as plain strings, and nothing in this class parses or checks their format.
        ''' </summary>
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public startDate As String
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public endDate As String
    End Class

    ''' <summary>One level of the district, school, class, subject, assessment and assignment cascade; each reply fills one list.</summary>
    <XmlType([Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker")>
    Public Class nameIdContainerVO
        Inherits baseVO
        ''' <summary>
        ''' Each array is flattened: every item is a repeated sibling element named after the field,
        ''' with no wrapper element. When a reply carries no element of a name, that field is left
        ''' Nothing rather than an empty array. A reader of the one filled list must check it for
        ''' Nothing and must not expect the other lists to be set.
        ''' </summary>
        <XmlElement("districtList", Form:=XmlSchemaForm.Unqualified)> Public districtList() As nameIdVO
        <XmlElement("schoolList", Form:=XmlSchemaForm.Unqualified)> Public schoolList() As nameIdVO
        <XmlElement("classList", Form:=XmlSchemaForm.Unqualified)> Public classList() As nameIdVO
        <XmlElement("subjectList", Form:=XmlSchemaForm.Unqualified)> Public subjectList() As nameIdVO
        <XmlElement("assessmentList", Form:=XmlSchemaForm.Unqualified)> Public assessmentList() As assessmentInfoVO
        <XmlElement("assignmentList", Form:=XmlSchemaForm.Unqualified)> Public assignmentList() As assignmentInfoVO
    End Class

    <XmlType([Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker")>
    Public Class questionInfoVO
        Inherits baseVO
        ''' <summary>
        ''' noOfChoices is an Integer count of answer choices. correctAnswer is text, so comparing
        ''' it with a response is a string comparison.
        ''' </summary>
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public noOfChoices As Integer
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public correctAnswer As String
    End Class

    <XmlType([Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker")>
    Public Class studentInfoVO
        Inherits baseVO
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public firstName As String
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public lastName As String
        ''' <summary>
        ''' studentId is a Long, the same type studentResponseVO sends back, so a roster entry's ID
        ''' can be passed on unchanged.
        ''' </summary>
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public studentId As Long
    End Class

    <XmlType([Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker")>
    Public Class testSessionInfoVO
        Inherits baseVO
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public testId As String
        ''' <summary>
        ''' questionList and studentList are flattened the same way as the container lists. The two
        ''' arrays are independent, and nothing here ties their lengths together.
        ''' </summary>
        <XmlElement("questionList", Form:=XmlSchemaForm.Unqualified)> Public questionList() As questionInfoVO
        <XmlElement("studentList", Form:=XmlSchemaForm.Unqualified)> Public studentList() As studentInfoVO
    End Class

    <XmlType([Namespace]:="http://lorriria.belsadex-hill.com/Acuity/Clicker")>
    Public Class studentResponseVO
        Inherits baseVO
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public testId As String
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public queueKey As Long
        <XmlElement(Form:=XmlSchemaForm.Unqualified)> Public studentId As Long
        ''' <summary>
        ''' Each answer becomes its own answers element, in array order. This class carries no
        ''' question index, so an answer's position in the array is what pairs it with a question.
        ''' </summary>
        <XmlElement("answers", Form:=XmlSchemaForm.Unqualified)> Public answers() As String
    End Class

    ''' <summary>The reply of an Async call: Result throws the call's error, or when it was cancelled.</summary>
    Public Class ClickerCompletedEventArgs(Of T)
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        ''' <summary>
        ''' Holds the reply's output values as the proxy passed them. Only element 0 is ever read.
        ''' </summary>
        Private ReadOnly results() As Object
        ''' <summary>
        ''' Friend, so only code in this assembly builds these. The exception and cancelled flag go
        ''' to the base class, which Result consults before touching results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        ''' <summary>
        ''' RaiseExceptionIfNecessary throws first: an InvalidOperationException when the call was
        ''' cancelled, or a TargetInvocationException wrapping Error when it failed. Only after that
        ''' is results(0) cast to T, so a handler should check Error and Cancelled before reading
        ''' Result.
        ''' </summary>
        Public ReadOnly Property Result() As T
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), T)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each Async call has a delegate and an args class. The args subclasses only fix T, which
    ''' gives handlers a typed Result, here a String.
    ''' </summary>
    Public Delegate Sub getVersionCompletedEventHandler(ByVal sender As Object, ByVal e As getVersionCompletedEventArgs)
    Public Class getVersionCompletedEventArgs : Inherits ClickerCompletedEventArgs(Of String)
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub authenticateCompletedEventHandler(ByVal sender As Object, ByVal e As authenticateCompletedEventArgs)
    ''' <summary>
    ''' authenticate yields a Long through Result.
    ''' </summary>
    Public Class authenticateCompletedEventArgs : Inherits ClickerCompletedEventArgs(Of Long)
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub getDistrictListByUserCompletedEventHandler(ByVal sender As Object, ByVal e As getDistrictListByUserCompletedEventArgs)
    ''' <summary>
    ''' The six list calls, from district down to assignment, all return nameIdContainerVO. Which of
    ''' its arrays is filled depends on the call.
    ''' </summary>
    Public Class getDistrictListByUserCompletedEventArgs : Inherits ClickerCompletedEventArgs(Of nameIdContainerVO)
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub getSchoolListByUserAndDistrictCompletedEventHandler(ByVal sender As Object, ByVal e As getSchoolListByUserAndDistrictCompletedEventArgs)
    Public Class getSchoolListByUserAndDistrictCompletedEventArgs : Inherits ClickerCompletedEventArgs(Of nameIdContainerVO)
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub getClassListByUserAndSchoolCompletedEventHandler(ByVal sender As Object, ByVal e As getClassListByUserAndSchoolCompletedEventArgs)
    Public Class getClassListByUserAndSchoolCompletedEventArgs : Inherits ClickerCompletedEventArgs(Of nameIdContainerVO)
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub getSubjectsByUserAndClassCompletedEventHandler(ByVal sender As Object, ByVal e As getSubjectsByUserAndClassCompletedEventArgs)
    Public Class getSubjectsByUserAndClassCompletedEventArgs : Inherits ClickerCompletedEventArgs(Of nameIdContainerVO)
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub getAssessmentListCompletedEventHandler(ByVal sender As Object, ByVal e As getAssessmentListCompletedEventArgs)
    Public Class getAssessmentListCompletedEventArgs : Inherits ClickerCompletedEventArgs(Of nameIdContainerVO)
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub getAssignmentListCompletedEventHandler(ByVal sender As Object, ByVal e As getAssignmentListCompletedEventArgs)
    Public Class getAssignmentListCompletedEventArgs : Inherits ClickerCompletedEventArgs(Of nameIdContainerVO)
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub generateClassRosterForAssignmentsCompletedEventHandler(ByVal sender As Object, ByVal e As generateClassRosterForAssignmentsCompletedEventArgs)
    ''' <summary>
    ''' The roster call returns a testSessionInfoVO holding the question and student lists.
    ''' </summary>
    Public Class generateClassRosterForAssignmentsCompletedEventArgs : Inherits ClickerCompletedEventArgs(Of testSessionInfoVO)
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    ''' <summary>
    ''' submitStudentResponses returns nothing, so its handler gets the plain
    ''' AsyncCompletedEventArgs with no Result. Success is known only from Error being Nothing and
    ''' Cancelled being False.
    ''' </summary>
    Public Delegate Sub submitStudentResponsesCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

End Namespace
