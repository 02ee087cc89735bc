Imports System.Collections.Generic
Imports TorleVia.LMS.API
Imports System

Namespace LMS.Services
	''' <summary>
	''' Base class for each learning-service adapter. Callers drive it step by step through the
	''' DisplayStep event, and read Success and ErrorMessage after each call.
	''' </summary>
	Friend MustInherit Class LMSServiceAdapter

		''' <summary>
		''' Abstract base for learning-service adapters: the shared Create method maps a service
		''' name to a concrete subclass, which implements each operation such as authenticate,
		''' getCourses or addGrades. Subclasses fill the protected lists and fields, and callers
		''' read them through the read-only properties. Subclasses report progress through
		''' RaiseDisplayStep and RaiseAuthenticated, and record outcomes in Success and
		''' ErrorMessage.
		''' </summary>
		Public MustOverride ReadOnly Property Name() As String
		Public MustOverride Sub authenticate()
		Public MustOverride Sub getInstitutions()
		Public MustOverride Sub getCourses()
		Public MustOverride Sub getParticipantList()
		Public MustOverride Sub getGradebookDescriptors()
		Public MustOverride Sub addGrades()
		Public MustOverride Sub updateGrades()
		Public MustOverride Sub addResponses()
        Public MustOverride Sub emailGrades()
		Public MustOverride Function SupportsTask(oTest As LMSTask) As Boolean
		Public MustOverride Function StepBack() As Boolean
		Public MustOverride Sub StartTask(oTask As LMSTask)
		Public MustOverride Function IsValidSession(oSession As Lorvonia.TTSessionLibrary.TTSession) As Boolean

		''' <summary>
		''' Each list is created once per instance, and the read-only properties below return these
		''' same instances, so callers see a subclass's additions and can also change the lists
		''' themselves.
		''' </summary>
		Protected _Courses As New List(Of LMSCourse)
		Protected _Institutions As New List(Of LMSInstitution)
		Protected _Students As New List(Of LMSStudent)
        Protected _GradebookDescriptors As New List(Of LMSGradebookDescriptor)
        ''' <summary>
        ''' _ParticipantList has no initializer, so ParticipantList returns Nothing until a subclass
        ''' assigns it.
        ''' </summary>
        Protected _ParticipantList As Lorvonia.TTSessionLibrary.TTParticipantList
        Protected _Session As Lorvonia.TTSessionLibrary.TTSession = Nothing
  
		''' <summary>
		''' Success starts False and ErrorMessage empty, and nothing in this class resets them, so
		''' they keep whatever value was last set.
		''' </summary>
		Public Property Success As Boolean = False
		Public Property ErrorMessage As String = ""
		''' <summary>
		''' Matches the name case-insensitively. Unknown names return Nothing, so callers must check
		''' the result.
		''' </summary>
		Public Shared Function Create(sLMS As String) As LMSServiceAdapter

			' For example "Acuity" becomes "ACUITY" and yields an AccuityServiceAdapter, while
			' "Moodle" falls to Case Else.
			Select Case UCase(sLMS)
				Case "ACUITY"
					Return New Accuity.AccuityServiceAdapter
				Case "IGOR"
					Return New Igor.IgorServiceAdapter
				Case Else
					Return Nothing
			End Select

		End Function

        ''' <summary>
        ''' A Visual Basic event can only be raised inside its declaring class, so subclasses fire
        ''' these events through the protected Raise methods below.
        ''' </summary>
        Public Event Authenticated()
        Public Delegate Sub DisplayStepEventHandler(CurrentStep As LMSStep)
        Public Event DisplayStep As DisplayStepEventHandler

		''' <summary>
		''' SuccessStatus is ByRef so a handler can report back whether re-authentication worked.
		''' </summary>
		Public Delegate Sub ReAuthenticateEventHandler(ByRef SuccessStatus As Boolean)
		Public Event ReAuthenticate As ReAuthenticateEventHandler
		Public Property CurrentStep() As LMSStep
		Public Property Institution() As LMSInstitution
		Public Property Course() As LMSCourse
		Public Property GradebookDescriptor() As LMSGradebookDescriptor
		Public Property ReportInfo As ILMSReportDescriptor

		''' <summary>
		''' The property only wraps _Session, which starts as Nothing.
		''' </summary>
		Public Property Session As Lorvonia.TTSessionLibrary.TTSession
			Get
				Return _Session
			End Get
			Set(value As Lorvonia.TTSessionLibrary.TTSession)
				_Session = value
			End Set
		End Property


		''' <summary>
		''' CurrentStep is set before the event fires, so handlers that read it see the new step.
		''' </summary>
		Protected Sub RaiseDisplayStep(oStep As LMSStep)
			CurrentStep = oStep
			RaiseEvent DisplayStep(oStep)
		End Sub
		Protected Sub RaiseAuthenticated()
			RaiseEvent Authenticated()
		End Sub

		Public Property Username() As String = ""
		Public Property Password() As String = ""
		Public Property URL() As String = ""
		Public ReadOnly Property Institutions() As List(Of LMSInstitution)
			Get
				Return _Institutions
			End Get
		End Property
		Public ReadOnly Property Courses() As List(Of LMSCourse)
			Get
				Return _Courses
			End Get
		End Property
		Public ReadOnly Property GradebookDescriptors() As List(Of LMSGradebookDescriptor)
			Get
				Return _GradebookDescriptors
			End Get
		End Property

		Public ReadOnly Property Students() As List(Of LMSStudent)
			Get
				Return _Students
			End Get
		End Property

        Public ReadOnly Property ParticipantList() As Lorvonia.TTSessionLibrary.TTParticipantList
            Get
                Return _ParticipantList
            End Get
        End Property
		''' <summary>
		''' These hooks have empty bodies, so calling them on a subclass that does not override them
		''' does nothing.
		''' </summary>
		Public Overridable Sub StartTestImport()

		End Sub
		Public Overridable Sub StartTextExport()

		End Sub
		''' <summary>
		''' A protected constructor means instances exist only as subclasses, such as those returned
		''' by Create.
		''' </summary>
		Protected Sub New()
		    MyBase.New
		End Sub

	End Class
End Namespace
