Imports System
Imports System.Collections.Generic
Imports System.Linq

''' <summary>
''' Store information about a specific change in responses or
''' participants.  Should be used only in cases where passing the
''' session was not possible or too much of a processing burden.
''' </summary>
Public Class AKProgress
    ' Identifies the type of change this structure represents.
    Private eProgressType As AKProgressType

    ' One of these will contain data depending on the change
    ' taking place.
    Private oParticipant As Lorvonia.TTSessionLibrary.TTParticipant
    ''' <summary>
    ''' Nothing for feedback, answer and participant records, and for response records built
    ''' from a participant and index.
    ''' </summary>
    Private oResponse As Lorvonia.TTSessionLibrary.TTResponse

    ' Additional information
    Private iQuestionIndex As Integer = -1

    ' Commonly referenced values that may exist in either a 
    ' response or a participant.
    Private sDeviceID As String
    ''' <summary>
    ''' Set only by the feedback constructor; other records leave it Nothing.
    ''' </summary>
    Private sFeedback As String
    ''' <summary>
    ''' Left at DateTime.MinValue except in feedback records.
    ''' </summary>
    Private oTimeStamp As DateTime

    ' The question which has changed (ie, responses are in).
    Private oQuestion As Lorvonia.TTSessionLibrary.TTQuestion

    ''' <summary>
    ''' Create a progress record that indicates a participant's info 
    ''' has been updated.
    ''' </summary>
    Public Sub New(ByVal _Participant As Lorvonia.TTSessionLibrary.TTParticipant)

        oParticipant = _Participant
        sDeviceID = ControlModule.GetParticipantDeviceID(oParticipant)

        ' Participant records keep QuestionIndex at -1 and Response at Nothing.
        eProgressType = AKProgressType.UpdateParticipantInfo

    End Sub

    ''' <summary>
    ''' Create a progress record that indicates a response for a
    ''' specific question has been added.
    ''' </summary>
    ''' <param name="QuestionIndex">A zero-based index that represents the
    ''' index of the question this response was given to.  It should normally
    ''' be the length of the list of responses.</param>
    Public Sub New(ByVal _Response As Lorvonia.TTSessionLibrary.TTResponse, ByVal QuestionIndex As Integer)

        ' The response must have a responder; a Nothing response or responder throws here.
        oParticipant = _Response.Responder.Participant
        sDeviceID = ControlModule.GetParticipantDeviceID(oParticipant)

        oResponse = _Response
        iQuestionIndex = QuestionIndex

        eProgressType = AKProgressType.UpdateResponse

    End Sub

    ''' <summary>
    ''' Create a progress record that indicates a response for a
    ''' specific question has been added.
    ''' </summary>
    ''' <param name="Participant">The participant this response was from.</param>
    ''' <param name="questionIndex">The zero-based index of the question
    ''' in the questions list.</param>
    Public Sub New(ByVal Participant As Lorvonia.TTSessionLibrary.TTParticipant, ByVal questionIndex As Integer)
        oParticipant = Participant
        sDeviceID = ControlModule.GetParticipantDeviceID(oParticipant)

        oResponse = Nothing
        iQuestionIndex = questionIndex

        ' Same type as the response constructor but Response stays Nothing, so consumers must
        ' check Response before using it.
        eProgressType = AKProgressType.UpdateResponse

    End Sub

    ''' <summary>
    ''' Create a progress record that indicates a feedback has been
    ''' added.
    ''' </summary>
    ''' <param name="_DeviceID">The device ID which sent the feedback
    ''' (System.Guid.ToString())</param>
    ''' <param name="_Feedback">The feedback to display.</param>
    ''' <param name="_TimeStamp">The time the feedback was received.</param>
    Public Sub New(ByVal _DeviceID As String, ByVal _Feedback As String, ByVal _TimeStamp As DateTime)

        ' Feedback records carry no participant; DeviceID is the string passed in, not looked
        ' up.
        oParticipant = Nothing
        sDeviceID = _DeviceID
        sFeedback = _Feedback
        oTimeStamp = _TimeStamp

        eProgressType = AKProgressType.UpdateFeedback

    End Sub

    ''' <summary>
    ''' Create a progress record that indicates the teacher has revealed
    ''' the answer to a question.
    ''' </summary>
    ''' <param name="_Question">The question to be updated.</param>
    Public Sub New(ByVal _Question As Lorvonia.TTSessionLibrary.TTQuestion)
        oQuestion = _Question

        ' Answer records hold only the question; Participant and DeviceID are Nothing and
        ' QuestionIndex is -1.
        eProgressType = AKProgressType.UpdateAnswer
    End Sub

#Region " Properties "

    ''' <summary>
    ''' Tells which of the other properties were filled for this record.
    ''' </summary>
    Public ReadOnly Property ProgressType() As AKProgressType
        Get
            Return Me.eProgressType
        End Get
    End Property

    Public ReadOnly Property Participant() As Lorvonia.TTSessionLibrary.TTParticipant
        Get
            Return Me.oParticipant
        End Get
    End Property

    Public ReadOnly Property Response() As Lorvonia.TTSessionLibrary.TTResponse
        Get
            Return Me.oResponse
        End Get
    End Property

    ''' <summary>
    ''' -1 unless the record is an UpdateResponse.
    ''' </summary>
    Public ReadOnly Property QuestionIndex() As Integer
        Get
            Return Me.iQuestionIndex
        End Get
    End Property

    Public ReadOnly Property DeviceID() As String
        Get
            Return Me.sDeviceID
        End Get
    End Property


    Public ReadOnly Property Feedback() As String
        Get
            Return Me.sFeedback
        End Get
    End Property

    Public ReadOnly Property TimeStamp() As DateTime
        Get
            Return Me.oTimeStamp
        End Get
    End Property

    Public ReadOnly Property Question() As Lorvonia.TTSessionLibrary.TTQuestion
        Get
            Return Me.oQuestion
        End Get
    End Property

#End Region

End Class   'AKProgress
