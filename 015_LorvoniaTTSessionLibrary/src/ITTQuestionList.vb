''' <summary>
''' Describes a question list that is a session or a version, per the nested TTQuestionListType
''' enum, whose values are spaced 1000 apart. Two Default properties let list(0) and list("key")
''' both return a question. It also exposes participants, narratives, demographics, active counts
''' and average score, along with question reordering and MakeDirty.
''' </summary>
Public Interface ITTQuestionList
    Enum TTQuestionListType
        Unknown = 0
        Session = 1000
        Version = 2000
    End Enum
    ReadOnly Property Text As String
    ReadOnly Property QuestionListType As TTQuestionListType
    ReadOnly Property Questions As IEnumerable(Of ITTQuestion)
    ReadOnly Property QuestionCount(ByVal questionType As TTQuestionType) As Integer
    Default ReadOnly Property Question(ByVal index As Integer) As ITTQuestion
    Default ReadOnly Property Question(ByVal key As String) As ITTQuestion
    ReadOnly Property Narratives(ByVal index As Integer) As TTNarrative
    ReadOnly Property Participant(ByVal deviceID As String) As TTParticipant
    ReadOnly Property ParticipantCount As Integer
    ReadOnly Property ActiveParticipants() As IEnumerable(Of TTParticipant)
    ReadOnly Property ActiveParticipantsCount() As Integer
    ReadOnly Property AverageScore() As Double
    ReadOnly Property BaseSession() As TTSession
    ReadOnly Property IsMasterList As Boolean

    Function ContainsQuestion(ByVal oQuestion As ITTQuestion) As Boolean
    Function BuildDemographics() As List(Of TTDemographic)
    Sub MoveQuestion(originalIndex As Integer, newIndex As Integer)
    Sub MakeDirty()
End Interface
