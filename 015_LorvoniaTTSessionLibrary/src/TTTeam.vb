''' <summary>
''' Groups participants of one session into a team and derives team figures from their responses,
''' which are looked up in each question by the member's assigned device ID. The team score for a
''' question is the average points of the counted members, and TeamScore adds these averages over
''' all questions of the parent session. Response counts, per-team results and MVP picks reuse the
''' same device-ID lookup.
''' </summary>
Public Class TTTeam
    Private sTeamName As String
    Private oParticipants As List(Of TTParticipant)
    ''' <summary>
    ''' Used only by TeamScore, to enumerate the session's questions.
    ''' </summary>
    Private oParent As TTSession

    Public Sub New(ByVal sName As String, oSession As TTSession)
        sTeamName = sName
        oParticipants = New List(Of TTParticipant)
        oParent = oSession
    End Sub

    Public ReadOnly Property TeamName() As String
        Get
            Return sTeamName
        End Get
    End Property

    Public ReadOnly Property Participants() As IEnumerable(Of TTParticipant)
        Get
            Return oParticipants
        End Get
    End Property

    ''' <summary>
    ''' An index at or past the end returns Nothing instead of throwing; a negative index still
    ''' reaches List and throws.
    ''' </summary>
    Public ReadOnly Property Participants(ByVal index As Integer) As TTParticipant
        Get
            If index < oParticipants.Count Then
                Return oParticipants(index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ParticipantCount() As Integer
        Get
            Return oParticipants.Count
        End Get
    End Property

    ''' <summary>
    ''' Rejects only Nothing; the same participant can be added twice.
    ''' </summary>
    Public Function AddParticipant(oParticipant As TTParticipant) As Boolean
        If oParticipant IsNot Nothing Then
            oParticipants.Add(oParticipant)
            Return True
        End If

        Return False
    End Function

    Public Function InsertParticipantAtIndex(participant As TTParticipant, index As Integer) As Boolean
        ' The index must point at an existing slot, so inserting at the end (index equal to the
        ' count) returns False; AddParticipant covers appending.
        If participant IsNot Nothing AndAlso index < oParticipants.Count Then
            oParticipants.Insert(index, participant)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Matches by reference identity, not by value.
    ''' </summary>
    Public Function RemoveParticipant(oParticipant As TTParticipant) As Boolean
        Dim i As Integer

        While i < oParticipants.Count
            If oParticipants.Item(i) Is oParticipant Then
                oParticipants.Remove(oParticipant)
                Return True
            End If

            i += 1
        End While

        Return False
    End Function

    Public Function RemoveParticipantAtIndex(index As Integer) As Boolean
        If index < oParticipants.Count Then
            oParticipants.RemoveAt(index)
            Return True
        End If

        Return False
    End Function

    Public Function TeamScore(Optional includeNonResponders As Boolean = False) As Double
        Dim total As Double = 0

        For Each oQuestion As TTQuestion In oParent.Questions
            total += TeamScoreForQuestion(oQuestion, includeNonResponders)
        Next

        Return total
    End Function

    ''' <summary>
    ''' Averages points over members who answered this question. With includeNonResponders, members
    ''' who answered other questions but not this one count as zero; members with no responses at
    ''' all are never counted. For example, two answers of 10 and 6 plus one such member give 8 by
    ''' default and about 5.33 included.
    ''' </summary>
    Public Function TeamScoreForQuestion(oQuestion As TTQuestion, Optional includeNonResponders As Boolean = False) As Double
        Dim oParticipant As TTParticipant
        Dim average As Double
        Dim total As Double
        Dim count As Integer
        Dim oResponse As TTResponse

        If oQuestion IsNot Nothing Then
            total = 0
            count = 0
            For Each oParticipant In Me.oParticipants
                oResponse = oQuestion.Responses(oParticipant.AssignedDeviceID)
                If oResponse IsNot Nothing Then
                    count += 1
                    total += oResponse.Points
                ElseIf includeNonResponders AndAlso oParticipant.ResponseCount > 0 Then
                    count += 1
                End If
            Next
            If count > 0 Then
                average = total / count
            Else
                average = 0
            End If

            Return average
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Always uses the default, so non-responders are excluded; Nothing yields 0.
    ''' </summary>
    Public Function TeamScoreForQuestions(oQuestions As List(Of TTQuestion)) As Double
        Dim oQuestion As TTQuestion
        Dim total As Double

        If oQuestions IsNot Nothing Then
            total = 0
            For Each oQuestion In oQuestions
                total += TeamScoreForQuestion(oQuestion)
            Next


            Return total
        End If

        Return 0
    End Function

    Public Function ResponseCountForQuestion(oQuestion As TTQuestion) As Integer
        Dim oParticipant As TTParticipant
        Dim count As Integer

        If oQuestion IsNot Nothing Then
            count = 0
            For Each oParticipant In Me.oParticipants
                If oQuestion.Responses(oParticipant.AssignedDeviceID) IsNot Nothing Then
                    count += 1
                End If
            Next

            Return count
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Passes only this team's members, so the question's tally covers the team alone.
    ''' </summary>
    Public Function GetResults(oQuestion As TTQuestion) As TTResults
        Return oQuestion.GetResults(Me.oParticipants)
    End Function

    ''' <summary>
    ''' Picks the highest RunningPoints; on a tie the name that sorts later under StrComp wins, so
    ''' "Ben" beats "Ann".
    ''' </summary>
    Public Function GetTeamMVP() As TTParticipant
        Dim highestPlayer As TTParticipant
        Dim currentPlayer As TTParticipant

        If oParticipants.Count = 0 Then
            Return Nothing
        End If

        highestPlayer = oParticipants.Item(0)

        For Each currentPlayer In oParticipants
            If highestPlayer.RunningPoints < currentPlayer.RunningPoints Then
                highestPlayer = currentPlayer
            ElseIf highestPlayer.RunningPoints = currentPlayer.RunningPoints AndAlso StrComp(highestPlayer.DisplayName, currentPlayer.DisplayName) < 0 Then
                highestPlayer = currentPlayer
            End If
        Next

        Return highestPlayer
    End Function

    ''' <summary>
    ''' Starting from Double.MinValue lets the first responder always take the lead; ties use the
    ''' same name rule. If no member answered, the first member is returned anyway.
    ''' </summary>
    Public Function GetTeamMVP(oQuestion As TTQuestion) As TTParticipant
        Dim oReturnedPlayer As TTParticipant
        Dim oCurrentParticipant As TTParticipant
        Dim oResponse As TTResponse
        Dim highScore As Double

        If oParticipants.Count = 0 Then
            Return Nothing
        End If

        highScore = Double.MinValue
        oReturnedPlayer = oParticipants.Item(0)
        For Each oCurrentParticipant In oParticipants
            oResponse = oQuestion.Responses(oCurrentParticipant.AssignedDeviceID)
            If oResponse IsNot Nothing Then
                If highScore < oResponse.Points Then
                    oReturnedPlayer = oCurrentParticipant
                    highScore = oResponse.Points
                ElseIf highScore = oResponse.Points AndAlso StrComp(oReturnedPlayer.DisplayName, oCurrentParticipant.DisplayName) < 0 Then
                    oReturnedPlayer = oCurrentParticipant
                    highScore = oResponse.Points
                End If
            End If
        Next

        Return oReturnedPlayer
    End Function
End Class
