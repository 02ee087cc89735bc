''' <summary>
''' Splits a list of participants into named groups. The grouping comes either from a participant
''' header's choices or from a question's answers, with optional Correct and Incorrect groups added
''' after them. _names and _participantList are kept parallel by index.
''' </summary>
Public Class TTDemographic
    ''' <summary>
    ''' Creates a TTDemographic based on the specified selector.
    ''' </summary>
    ''' <param name="participants">The list of possible TTParticipants.</param>
    ''' <param name="question">An ITTQuestion which matches the response type used for segmentation. For graded questions, correct / incorrect segments are automatically created.</param>
    ''' <param name="suppressGradeGroups">Specifies whether to automatically suppress creation of graded correct/incorrect segments.</param>
    ''' <returns>A demographic containing the names of the segments (if any) as well as the lists of TTParticipants corresponding to each segment.</returns>
    Public Shared Function MakeDemographic(participants As List(Of TTParticipant), question As TTQuestion, Optional suppressGradeGroups As Boolean = False) As TTDemographic
        ' Returns Nothing when there is no question, and when the question is neither single
        ' response nor graded.
        If question Is Nothing Then
            Return Nothing
        ElseIf question.BaseQuestionType = TTQuestionType.SingleResponse Then
            Return New TTDemographic(participants, question, suppressGradeGroups)
        ElseIf question.IsGraded Then
            Return New TTDemographic(participants, question, suppressGradeGroups)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Creates the TTDemographic based on the specified selector.
    ''' </summary>
    ''' <param name="oList">The list of possible TTParticipants.</param>
    ''' <param name="oHeader">An instance of TTParticipantHeader which matches the segmentation property.</param>
    ''' <returns>A demographic containing the names of the segments (if any) as well as the lists of TTParticipants corresponding to each segment.</returns>
    Public Shared Function MakeDemographic(oList As List(Of TTParticipant), oHeader As TTParticipantHeader) As TTDemographic
        Return New TTDemographic(oList, oHeader)
    End Function

    ''' <summary>
    ''' Combines the two demographic lists to create a combined list of TTParticipants.
    ''' </summary>
    ''' <param name="oList1">An existing list of TTParticipants.</param>
    ''' <param name="oList2">An existing list of TTParticipants.</param>
    ''' <returns>The combined list of TTParticipants.</returns>
    ''' <remarks>Combined list contains elements from both input lists with no duplicates.</remarks>
    Public Shared Function MergeInclusive(oList1 As List(Of TTParticipant), oList2 As List(Of TTParticipant)) As List(Of TTParticipant)
        ' Duplicates within oList1 are kept. Only the entries from oList2 are checked, so the
        ' result holds oList1 in order, followed by the new entries from oList2.
        Dim lstMerged As New List(Of TTParticipant)

        'Add both lists - but check for duplicates
        For Each oParticipant As TTParticipant In oList1
            lstMerged.Add(oParticipant)
        Next
        For Each oParticipant As TTParticipant In oList2
            If Not lstMerged.Contains(oParticipant) Then lstMerged.Add(oParticipant)
        Next

        Return lstMerged
    End Function

    ''' <summary>
    ''' Combines the two demographic lists so that only common elements remain in the new demographic list.
    ''' </summary>
    ''' <param name="oList1">An existing list of TTParticipants.</param>
    ''' <param name="oList2">An existing list of TTParticipants.</param>
    ''' <returns>The new list of TTParticipants created by removing all elements in <paramref name="oList1"/> which do not have a corresponding element in <paramref name="oList2"/>.</returns>
    Public Shared Function MergeExclusive(oList1 As List(Of TTParticipant), oList2 As List(Of TTParticipant)) As List(Of TTParticipant)
        Dim lstMerged As New List(Of TTParticipant)

        ' Keeps the order of oList1, along with any duplicates it contains.
        For Each oParticipant As TTParticipant In oList1
            If oList2.Contains(oParticipant) Then lstMerged.Add(oParticipant)
        Next

        Return lstMerged
    End Function

    ''' <summary>
    ''' The list of TTParticipants used to create this TTDemographic.
    ''' </summary>
    Private _ParentList As List(Of TTParticipant)
    Private _Header As TTParticipantHeader
    Private _Question As TTQuestion

    ''' <summary>
    ''' Returns a String array containing the names of the groups present in this TTDemographic
    ''' </summary>
    Private _names As New List(Of String)

    ''' <summary>
    ''' Returns an array of Lists of TTParticipants grouped within each named group.
    ''' </summary>
    Private _participantList As New List(Of List(Of TTParticipant))

    ''' <summary>
    ''' Returns a list of all of the valid group options based on the list of TTParticipants.
    ''' </summary>
    Private _groupOptions As New List(Of TTDemographicGroupOption)

    Public Enum TTDemographicType
        ParticipantListHeader
        Question
    End Enum

    Public ReadOnly Property DemographicType As TTDemographicType = TTDemographicType.ParticipantListHeader

    Private _displayName As String

    Public ReadOnly Property Name As String
        Get
            ' Precedence: the header name, then a non-empty group name on a single response
            ' question, then the question text.
            If _Header IsNot Nothing Then
                Return _Header.Name
            ElseIf (_Question.BaseQuestionType = TTQuestionType.SingleResponse) Then
                Dim mQ As MultiChoiceQuestion = _Question
                If mQ.GroupName <> String.Empty Then Return mQ.GroupName
            End If
            Return _Question.Text
        End Get
    End Property

    Public Property DisplayName As String
        Get
            ' While no display name has been set, or after it is set to Nothing, this falls back
            ' to Name.
            If IsNothing(_displayName) Then
                Return Name
            End If
            Return _displayName
        End Get
        Set
            _displayName = Value
        End Set
    End Property

#Region "Constructors"
    Private Sub New(oParent As List(Of TTParticipant), oHeader As TTParticipantHeader)
        _ParentList = oParent
        _Header = oHeader
        _DemographicType = TTDemographicType.ParticipantListHeader
        ' A header that is not a grouping header produces a demographic with zero groups.
        If _Header.Group Then
            RefreshData()
        End If
    End Sub

    Private Sub New(parent As List(Of TTParticipant), question As TTQuestion, suppressGradeGroups As Boolean)
        _ParentList = parent
        _Header = Nothing
        _Question = question
        _DemographicType = TTDemographicType.Question
        RefreshData(suppressGradeGroups)
    End Sub

    Private Sub RefreshData(Optional suppressGradeGroups As Boolean = False)
        Dim lstCorrect As New List(Of TTParticipant)
        Dim lstIncorrect As New List(Of TTParticipant)
        If _Header IsNot Nothing Then
            _names.Clear()
            ' A participant joins a group only when its header value equals the choice text
            ' exactly. Values that match no choice leave the participant in no group.
            For j As Integer = 0 To _Header.ChoiceCount - 1
                _names.Add(_Header(j))
                Dim lstParticipants As New List(Of TTParticipant)
                lstParticipants.Clear()
                _participantList.Add(lstParticipants)
                For i As Integer = 0 To _ParentList.Count - 1
                    If _ParentList(i).Header(_Header.Name) = _Header(j) Then
                        lstParticipants.Add(_ParentList(i))
                    End If
                Next
            Next
        ElseIf (_Question IsNot Nothing) Then
            If _Question.BaseQuestionType = TTQuestionType.SingleResponse Then
                Dim sQuestion As MultiChoiceQuestion = _Question
                _names.Clear()

                For i As Integer = 0 To sQuestion.AnswerCount - 1
                    Dim answerText As String = sQuestion.Answers(i).Text
                    Dim j As Integer = 1
                    ' Answers with the same text get a numbered suffix, starting at 1, until the
                    ' name is unique, because lookups by name return the first match.
                    While _names.Contains(answerText)
                        answerText = DisplayString(My.Resources.Localization.DuplicateAnswerTextSpecifier, sQuestion.Answers(i).Text, CStr(j))
                        j += 1
                    End While
                    _names.Add(answerText)
                    Dim lstParticipants As New List(Of TTParticipant)
                    lstParticipants.Clear()
                    _participantList.Add(lstParticipants)
                Next

                ' Participants without an assigned device are skipped, along with any participant
                ' who has no response to this question.
                For j As Integer = 0 To _ParentList.Count - 1
                    Dim strID As String = _ParentList(j).AssignedDeviceID
                    If (strID IsNot Nothing) AndAlso strID <> String.Empty Then
                        Dim oResponse As TTResponse = _ParentList(j).Responses(CInt(sQuestion.Key))
                        If oResponse IsNot Nothing Then
                            Dim lstLookup As List(Of TTParticipant)
                            ' Each character of the response selects an answer group. With
                            ' NUMERIC_ZERO bullets, '0' is answer 0. Otherwise '1' is answer 0 and
                            ' '0' is answer 9. For example, "13" selects groups 0 and 2. Val
                            ' returns 0 for a non-digit.
                            For Each c As Char In oResponse.Response
                                If sQuestion.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                                    lstLookup = _participantList(Val(c))
                                Else
                                    If Val(c) = 0 Then
                                        lstLookup = _participantList(9)
                                    Else
                                        lstLookup = _participantList(Val(c) - 1)
                                    End If
                                End If

                                ' A participant's characters are all handled before the next
                                ' participant, so comparing against the last entry is enough to
                                ' stop a repeated character such as "11" from adding the same
                                ' participant twice.
                                If lstLookup.Count = 0 OrElse lstLookup(lstLookup.Count - 1) IsNot _ParentList(j) Then
                                    lstLookup.Add(_ParentList(j))
                                End If
                            Next

                            If oResponse.State = TTValueType.Correct Then
                                lstCorrect.Add(_ParentList(j))
                            ElseIf oResponse.State = TTValueType.Incorrect Then
                                lstIncorrect.Add(_ParentList(j))
                            End If
                        End If
                    End If
                Next

            ElseIf _Question.IsGraded Then
                For j As Integer = 0 To _ParentList.Count - 1
                    Dim strID As String = _ParentList(j).AssignedDeviceID
                    If (strID IsNot Nothing) AndAlso strID <> String.Empty Then
                        Dim oResponse As TTResponse = _ParentList(j).Responses(CInt(_Question.Key))
                        If oResponse IsNot Nothing Then
                            If oResponse.State = TTValueType.Correct Then
                                lstCorrect.Add(_ParentList(j))
                            ElseIf oResponse.State = TTValueType.Incorrect Then
                                lstIncorrect.Add(_ParentList(j))
                            End If
                        End If
                    End If
                Next
            End If
        End If
        ' Both grade groups are added together, even when one of them is empty, and they always
        ' come after the answer or choice groups. The header path never fills these lists.
        If Not suppressGradeGroups Then
            If lstCorrect.Count > 0 OrElse lstIncorrect.Count > 0 Then
                _names.Add(My.Resources.Localization.Correct)
                _participantList.Add(lstCorrect)
                _names.Add(My.Resources.Localization.Incorrect)
                _participantList.Add(lstIncorrect)
            End If
        End If
        ' Each option receives the same list object as _participantList, not a copy.
        For i As Integer = 0 To _names.Count - 1
            _groupOptions.Add(New TTDemographicGroupOption(_names(i), _participantList(i), Me))
        Next
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Retrieves the list of TTParticipants for the specified group.
    ''' </summary>
    ''' <param name="lookupName">The name of the group to retreive.</param>
    ''' <returns>A list of TTParticipants corresponding to the specified name, or Nothing if the group is not part of this demographic.</returns>
    Public Function GetGroup(lookupName As String) As List(Of TTParticipant)
        For i As Integer = 0 To _names.Count - 1
            If lookupName = _names(i) Then Return _participantList(i)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the name of the Group at position <paramref name="index"/>, or an empty string (String.Empty) if <paramref name="index"/> is out of range.
    ''' </summary>
    ''' <param name="index">The index of the group to lookup.</param>
    ''' <value>The name of the group at position <paramref name="index"/>.</value>
    ''' <returns>The name of the group.</returns>
    Default Public Property GroupName(index As Integer) As String
        Get
            ' Any index outside the range returns String.Empty instead of throwing.
            If index > -1 AndAlso index < _names.Count Then
                Return _names(index)
            Else
                Return String.Empty 'An invalid value!
            End If
        End Get
        Set(value As String)
            If index > -1 AndAlso index < _names.Count Then
                ' Only _names is renamed. The matching TTDemographicGroupOption keeps its old
                ' Name, so a lookup by name through DemographicGroupOptions still uses the old
                ' one.
                _names(index) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the list of TTParticipants for the specified group.
    ''' </summary>
    ''' <returns>The list of TTParticipants corresponding to group <paramref name="sName"/>  or an empty list if the group is not part of this demographic.</returns>
    Public ReadOnly Property GroupList(sName As String) As List(Of TTParticipant)
        Get
            For i As Integer = 0 To _names.Count - 1
                If _names(i) = sName Then Return _participantList(i)
            Next
            Return New List(Of TTParticipant) 'Invalid list and name pairing
        End Get

    End Property

    ''' <summary>
    ''' Returns the list of TTParticipants for the specified group.
    ''' </summary>
    ''' <param name="index">The zero-based index of the group.</param>
    ''' <returns>The list of TTParticipants corresponding to group <paramref name="index"/>  or an empty list if <paramref name="index"/> is out of range.</returns>
    Public ReadOnly Property GroupList(index As Integer) As List(Of TTParticipant)
        Get
            If index > -1 AndAlso index < _names.Count Then
                Return _participantList(index)
            Else
                Return New List(Of TTParticipant) 'Default behavior is to return an empty list
            End If
        End Get

    End Property

    ''' <summary>
    ''' Returns the count of Groups in this TTDemographic.
    ''' </summary>
    ''' <value>The number of groups in the TTDemographic.</value>
    ''' <returns>The number of groups in the TTDemographic.</returns>
    Public ReadOnly Property GroupCount As Integer
        Get
            'The count is the same for both lists.
            Return _names.Count
        End Get

    End Property
    ''' <summary>
    ''' Returns a collection of TTDemographicGroupOption objects containing the TTDemographicGroupOption instances associated with this object.
    ''' </summary>
    ''' <value>The list of TTDemographicGroupOption instances defined by this demographic.</value>
    ''' <returns>The list of TTDemographicGroupOptions available to be selected for this demographic.</returns>
    Public ReadOnly Property DemographicGroupOptions As List(Of TTDemographicGroupOption)
        Get
            Return _groupOptions
        End Get
    End Property

    ''' <summary>
    ''' Returns a specific TTDemographicGroupOption instance from the _groupOptions collection.
    ''' </summary>
    ''' <param name="index">The index of the option to return. Must be positive index whose value is less than _groupOptions.Count.</param>
    ''' <value>A TTDemographicGroupOption corresponding to the specified index in the DemographicGroupOptions list.</value>
    ''' <returns>The specified demographic group option, or <c>Nothing</c> if the <paramref name="index"/> is out of range.</returns>
    Public ReadOnly Property DemographicGroupOptions(index As Integer) As TTDemographicGroupOption
        Get
            ' An index past the end returns Nothing.
            If index >= _groupOptions.Count Then Return Nothing
            Return _groupOptions(index)
        End Get
    End Property

    ''' <summary>
    ''' Returns a specific TTDemographicGroupOption instance from the _groupOptions collection.
    ''' </summary>
    ''' <param name="specificGroup">The name of the option to return. Must be the Name of the TTDemographicGroupOption.</param>
    ''' <value>A TTDemographicGroupOption corresponding to the specified group name in the _groupOptions list.</value>
    ''' <returns>The specified demographic group option, or <c>Nothing</c> if the <c>specificGroup</c> option in not defined in _groupOptions list.</returns>
    Public ReadOnly Property DemographicGroupOptions(specificGroup As String) As TTDemographicGroupOption
        Get
            For i As Integer = 0 To _groupOptions.Count - 1
                If specificGroup = _groupOptions(i).Name Then Return _groupOptions(i)
            Next
            Return Nothing
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Indicates whether the two TTDemographic objects represent the same initial selector.
    ''' </summary>
    ''' <param name="demographic">The demographic to compare.</param>
    ''' <returns>Whether the <paramref name="demographic"/> represents the same TTQuestion or TTParticipantListHeader as the current TTDemographic.</returns>
    Public Function HasSameOrigin(demographic As TTDemographic) As Boolean
        ' Header demographics are treated as the same origin when their names match. Question
        ' demographics are treated as the same when their question Keys match.
        If demographic.DemographicType = _DemographicType Then
            If (_DemographicType = TTDemographicType.ParticipantListHeader) Then
                Return demographic.Name = Name
            ElseIf Not IsNothing(_Question) Then
                Return demographic._Question.Key = _Question.Key
            End If
        End If
        Return False
    End Function

    Public Function GetGroupResults(specificGroupName As String, oQuestion As ITTQuestion) As TTResults
        ' specificGroupName has to match an option Name. The lookup returns Nothing when nothing
        ' matches.
        Dim triggerOption As TTDemographicGroupOption = DemographicGroupOptions(specificGroupName)
        Return oQuestion.GetResults(triggerOption.Participants)
    End Function

    Public Function GetGroupResults(specificGroupIndex As Integer, oQuestion As ITTQuestion) As TTResults
        Dim triggerOption As TTDemographicGroupOption = DemographicGroupOptions(specificGroupIndex)
        Return oQuestion.GetResults(triggerOption.Participants)
    End Function
#End Region

End Class
