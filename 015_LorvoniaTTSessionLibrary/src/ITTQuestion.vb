' Defines the contract every session question meets: its text and HTML, its type, key and scoring
' info, and the responses gathered for it. Because it inherits INotifyPropertyChanged,
' implementers can notify bound views when a property changes. Responses enter through AddResponse
' with a device ID, response text and time stamp. Score, GetResults and the correct-count members
' then work from them.
Imports System.ComponentModel

Public Interface ITTQuestion
    Inherits INotifyPropertyChanged
    Property Text As String
    Property HTML As String
    Property HTMLRationale As String

    ReadOnly Property HTMLWithFullImagePaths() As String
    ReadOnly Property HTMLRationaleWithFullImagePaths() As String
    Property NarrativeGUID As Guid 'the narrative (if any) this question belongs to. This Guid always belongs to the master question list, so be careful with it.
    ReadOnly Property TPQuestionType() As TTQuestionType
    Property Key As String
    Property IsPictureQuestion As Boolean
    ReadOnly Property ScoringInfo() As TTScoringInfo
    ReadOnly Property IsVersion As Boolean
    ReadOnly Property Base As TTQuestion
    ReadOnly Property ResponseCount As Integer

    ReadOnly Property ResponseHistoryEntries(ByVal sDeviceID As String) As IEnumerable(Of ResponseEntry)

    ''' <summary>
    ''' showCorrectAnswer defaults to True in all three HTML builders, so callers must pass False to
    ''' hide the answer.
    ''' </summary>
    Function GetQuestionHTML(Optional showCorrectAnswer As Boolean = True) As String
    Function GetPresentationHTML(Optional showCorrectAnswer As Boolean = True) As String
    Function GetResponseWareQuestionHTML(Optional showCorrectAnswer As Boolean = True) As String
    Function AddResponse(deviceID As String, response As String, timeStamp As Date) As TTResponse
    Function TotalCorrect() As Integer
    Function PercentCorrect() As Double
    Function GetResults() As TTResults
    ''' <summary>
    ''' Unlike the parameterless overload, this one takes an explicit participant collection.
    ''' </summary>
    Function GetResults(ByVal oList As ICollection(Of TTParticipant)) As TTResults
    Sub Remove()
    Sub Score()
    Sub Score(ByVal response As TTResponse)

End Interface
