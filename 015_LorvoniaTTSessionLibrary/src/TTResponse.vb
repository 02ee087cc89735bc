' Stores one device's answer to one question together with the responder and question it links. It
' also keeps its scoring state, points and timestamp, and renders the answer for display. Question
' scoring writes State and _points directly, and SetPoints and UnsetPoints switch between a manual
' value and a rescore. Remove and RemoveWithHistory drop the response from each dictionary that
' indexes it. Responses sort by time through CompareTo.
Imports Turning
Imports System.Xml
Imports System.Web
Imports Newtonsoft.Json

Public Class TTResponse
    Implements IComparable(Of TTResponse)

    ''' <summary>
    ''' Scoring outcome; stays NoValue until the question scores the response.
    ''' </summary>
    <JsonIgnore> Public State As TTValueType = TTValueType.NoValue
    ''' <summary>
    ''' Defaults to the time the object was created; AddResponse overwrites it with the received
    ''' timestamp.
    ''' </summary>
    <JsonIgnore> Public Time As Date = Now
  
    Friend myResponse As String = Nothing
    ''' <summary>
    ''' Optional unprocessed form of the response; when Nothing, RawResponse falls back to Response.
    ''' </summary>
    Friend _rawResponse As String = Nothing
    <JsonIgnore> Public GoodMatches As Integer = 0 'For categorization questions, stores number correct
    <JsonIgnore> Public AlreadyScored As Boolean = False

    <JsonIgnore> Public Responder As TTResponder
    <JsonIgnore> Public Question As TTQuestion

    <JsonIgnore> Public Property Invalid As Boolean = False


#Region "Points and manual points"
    ''' <summary>
    ''' Written directly by question scoring such as InternalScore, or by SetPoints.
    ''' </summary>
    Friend _points As Double = 0
    Friend _manualPoints As Boolean = False
#End Region

    ''' <summary>
    ''' Friend, so responses can only be created within this library, for example through a
    ''' question's GetNewResponseObject.
    ''' </summary>
    Friend Sub New()
    End Sub

#Region "Response Property"

    <JsonIgnore> Public Overridable Property Response() As String
        Get
            Return myResponse
        End Get
        Friend Set(ByVal New_Response As String)
            myResponse = New_Response
        End Set
    End Property

    ''' <summary>
    ''' Returns a version of the response suitable for formatting in 
    ''' something like CSV
    ''' </summary>
    <JsonIgnore> Public Overridable ReadOnly Property ReportResponse As String
        Get
            Return myResponse
        End Get
    End Property

    ''' <summary>
    ''' Return a version of the response suitable for persistence to XML
    ''' </summary>
    <JsonIgnore> Public Overridable ReadOnly Property StoredResponse As String
        Get
            Return Response
        End Get
    End Property
#End Region

#Region "Answers"
    ''' <summary>
    ''' For question types that use a response in the form of 
    ''' a string of letters/numbers, it breaks them into an array.
    ''' For other question types, a one-element array is returned.
    ''' </summary>
    ''' <param name="adjustBulletsForVersion">adjust bullets based on
    ''' version mapping if true</param>
    ''' <param name="htmlFormatted">use HTML bold to highlight bullets if true</param>
    <JsonIgnore> Default Public ReadOnly Property Answers(adjustBulletsForVersion As Boolean, _
                          Optional htmlFormatted As Boolean = False, _
                          Optional bulletsOnly As Boolean = False, _
                          Optional includeBullets As Boolean = True) _
                          As String()
        Get
            Dim retVal() As String

            ' For choice-based questions, each character of Response is one single-digit choice
            ' index; a response "13" yields two entries, one for choice 1 and one for choice 3.
            Select Case Question.TPQuestionType
                Case TTQuestionType.SingleResponse, TTQuestionType.MultiResponse, _
                    TTQuestionType.Matching, TTQuestionType.PriorityRanking
                    Dim oQuestion As MultiChoiceQuestion = DirectCast(Question, MultiChoiceQuestion)
                    ReDim retVal(Response.Length - 1)
                    For I As Integer = 0 To Response.Length - 1
                        Dim letterIndex As Integer
                        Try
                            Dim iChoice As Integer = CType(Response.Substring(I, 1), Integer)
                            If includeBullets Then
                                'Adjust bullets based on version, if applicable
                                If Not adjustBulletsForVersion Then
                                    letterIndex = iChoice
                                Else
                                    ' For versioned questions, the whole response is converted for
                                    ' the responder's version and the character at the same
                                    ' position gives the bullet. The answer text still comes from
                                    ' the stored choice.
                                    letterIndex = CType(DirectCast(Me.Responder.Version(CType(Question.Key, Integer)), TTVersionedMultiChoiceQuestion). _
                                                ConvertResponseForVersion(Me.Response). _
                                                Substring(I, 1), Integer)
                                End If
                                Dim answerText As String
                                Dim separator As String
                                If Not bulletsOnly Then
                                    answerText = oQuestion.AnswerLookup(iChoice).Text
                                    separator = ". "
                                Else
                                    answerText = String.Empty
                                    separator = String.Empty
                                End If
                                Dim bulletArrayIndex As Integer
                                If oQuestion.BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then
                                    ' For non-zero-based bullet styles, choice digits map to
                                    ' bullet positions as 1 to 0, 9 to 8 and 0 to 9.
                                    bulletArrayIndex = (letterIndex + 9) Mod 10
                                Else
                                    bulletArrayIndex = letterIndex
                                End If
                                If Not htmlFormatted Then
                                    answerText = oQuestion.GetBullet(bulletArrayIndex) & separator & answerText
                                Else
                                    ' Only the answer text is HTML-encoded; the bullet and
                                    ' separator are wrapped in bold as they are.
                                    answerText = "<b>" & oQuestion.GetBullet(bulletArrayIndex) & separator & "</b>" & HttpUtility.HtmlEncode(answerText)
                                End If
                                retVal(I) = answerText
                            Else
                                'HACK: Needed for LegacyPresenter support
                                'New method of determining bullet and associated answer
                                retVal(I) = oQuestion.AnswerLookup(iChoice).Text
                            End If
                        Catch ex As Exception
                            ' Any character that cannot be parsed or looked up is shown as the raw
                            ' character.
                            retVal(I) = Response.Substring(I, 1)
                        End Try
                        ' Entries longer than 32 characters are cut to 32 and followed by "...".
                        If retVal(I).Length > 32 Then retVal(I) = retVal(I).Substring(0, 32) & "..."
                    Next
                Case Else
                    'Short answer and numeric question types
                    ReDim retVal(0)
                    ' Spaces become &nbsp; so runs of spaces survive HTML rendering. The result
                    ' always has exactly one element.
                    retVal(0) = HttpUtility.HtmlEncode(Response).Replace(" ", "&nbsp;")
            End Select

            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Parses the response digits the same way as Answers, but returns the answer objects.
    ''' Unparseable digits and missing answers are skipped silently, and other question types return
    ''' an empty list.
    ''' </summary>
    <JsonIgnore> Public ReadOnly Property MultiChoiceAnswers() As List(Of TTAnswer)
        Get
            Dim retVal As New List(Of TTAnswer)
            Select Case Question.TPQuestionType
                Case TTQuestionType.SingleResponse, TTQuestionType.MultiResponse, _
                    TTQuestionType.Matching, TTQuestionType.PriorityRanking
                    Dim oQuestion As MultiChoiceQuestion = DirectCast(Question, MultiChoiceQuestion)
                    For I As Integer = 0 To Response.Length - 1
                        Try
                            Dim iChoice As Integer = CType(Response.Substring(I, 1), Integer)
                            Dim answer As TTAnswer = oQuestion.AnswerLookup(iChoice)
                            If answer IsNot Nothing Then retVal.Add(answer)
                        Catch ex As Exception
                        End Try
                    Next
                Case Else
                    'Short answer and numeric question types
            End Select
            Return retVal
        End Get
    End Property
#End Region

#Region "Raw Response"

    ''' <summary>
    ''' Return the raw response, most useful for multiple response questions
    ''' potentially needed for math preferences
    ''' </summary>
    <JsonIgnore> Public ReadOnly Property RawResponse As String
        Get
            If _rawResponse Is Nothing Then Return Response
            Return _rawResponse
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Points associated with response
    ''' </summary>
    <JsonIgnore> Public ReadOnly Property Points() As Double
        Get
            Return _points
        End Get
    End Property

    ''' <summary>
    ''' Overrides the computed points and sets the manual flag.
    ''' </summary>
    Public Sub SetPoints(ByVal dPts As Double)
        _points = dPts
        _manualPoints = True
    End Sub

    ''' <summary>
    ''' Clears the manual flag and asks the question to score this response again, which recomputes
    ''' _points.
    ''' </summary>
    Public Sub UnsetPoints(ByVal dPts As Double)
        _manualPoints = False
        Question.Score(Me)
    End Sub

    ''' <summary>
    ''' Remove response from list
    ''' </summary>
    Public Sub Remove()
        ' Question.Key must convert to an integer whenever the responder has a version map.
        Responder._responses.Remove(Question.Key)
        If Responder.Version IsNot Nothing AndAlso Responder.Version(CType(Question.Key, Integer)) IsNot Nothing Then
            DirectCast(Responder.Version(CType(Question.Key, Integer)), TTVersionedQuestion)._responses.Remove(Responder.DeviceID)
        End If
        ' The answer history is left in place; RemoveWithHistory also drops it.
        Question._responses.Remove(Responder.DeviceID)
    End Sub

    ''' <summary>
    ''' Remove response from list, including history
    ''' </summary>
    Public Sub RemoveWithHistory()
        Responder._responses.Remove(Question.Key)
        If Responder.Version IsNot Nothing AndAlso Responder.Version(CType(Question.Key, Integer)) IsNot Nothing Then
            DirectCast(Responder.Version(CType(Question.Key, Integer)), TTVersionedQuestion)._responses.Remove(Responder.DeviceID)
        End If
        Question._responses.Remove(Responder.DeviceID)
        Question._responseHistory.Remove(Responder.DeviceID)
    End Sub

    ''' <summary>
    ''' Responses with no responder or no participant count with weight 1, which is what GetResults
    ''' adds to result counts.
    ''' </summary>
    <JsonIgnore> Public ReadOnly Property VotingWeight As Double
        Get
            If Responder Is Nothing OrElse Responder.Participant Is Nothing Then Return 1
            Return Responder.Participant.VotingWeight
        End Get
    End Property

    ''' <summary>
    ''' Orders responses chronologically; other must not be Nothing.
    ''' </summary>
    Public Function CompareTo(ByVal other As TTResponse) As Integer Implements IComparable(Of TTResponse).CompareTo
        Return Time.CompareTo(other.Time)
    End Function
End Class
