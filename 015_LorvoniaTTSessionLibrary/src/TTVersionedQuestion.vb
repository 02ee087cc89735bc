' Wraps a base TTQuestion so it can appear in a TTVersion. Most properties read and write straight
' through to the base. The Text, HTML, HTMLRationale and NarrativeGUID setters raise
' PropertyChanged only when the value really changes. Each response is stored on the base and also
' tracked in this wrapper's own list keyed by device ID. ResponseCount, TotalCorrect and
' PercentCorrect count only the responses received through this version. Results, scoring and HTML
' generation are delegated to the base, and Save writes only the base GUID.
Imports System.Xml
Imports System.Drawing
Imports System.ComponentModel

Public Class TTVersionedQuestion
    Implements ITTQuestion
    Implements INotifyPropertyChanged

#Region "Constructors/Destructors"
    ''' <summary>
    ''' _version owns the wrapper's place in a question list. _base holds the content and the full
    ''' set of responses.
    ''' </summary>
    Friend _version As TTVersion
    Friend _base As TTQuestion
    Public Sub New(ByVal baseQuestion As TTQuestion, ByVal version As TTVersion)
        _base = baseQuestion

        _version = version
    End Sub


#End Region

#Region "Properties Fom TTQuestion"
    Public Property Text As String Implements ITTQuestion.Text
        Get
            Return _base.Text
        End Get
        Set(ByVal Value As String)
            ' The value is written to the base, so other wrappers over the same base see it, but
            ' only this wrapper raises the event.
            If _base.Text <> Value Then
                _base.Text = Value
                NotifyPropertyChanged("Text")
            End If

        End Set
    End Property

    Public Property HTML As String Implements ITTQuestion.HTML
        Get
            Return _base.HTML
        End Get
        Set(ByVal Value As String)
            If _base.HTML <> Value Then
                _base.HTML = Value
                NotifyPropertyChanged("HTML")
            End If
        End Set
    End Property

    Public Property HTMLRationale As String Implements ITTQuestion.HTMLRationale
        Get
            Return _base.HTMLRationale
        End Get
        Set(ByVal Value As String)
            If _base.HTMLRationale <> Value Then
                _base.HTMLRationale = Value
                NotifyPropertyChanged("HTMLRationale")
            End If
        End Set
    End Property

    Public ReadOnly Property HTMLWithFullImagePaths As String Implements ITTQuestion.HTMLWithFullImagePaths
        Get
            ' Image paths are made absolute against the working directory of the parent version's
            ' base session.
            Return Common.ConvertImagePathsToFull(HTML, Me.Parent.BaseSession.WorkingDirectory, False)
        End Get
    End Property

    Public ReadOnly Property HTMLRationaleWithFullImagePaths As String Implements ITTQuestion.HTMLRationaleWithFullImagePaths
        Get
            Return Common.ConvertImagePathsToFull(HTMLRationale, Me.Parent.BaseSession.WorkingDirectory, False)
        End Get
    End Property

    Public Property NarrativeGUID As Guid Implements ITTQuestion.NarrativeGUID
        Get
            Return _base.NarrativeGUID
        End Get
        Set(value As Guid)
            If _base.NarrativeGUID <> value Then
                _base.NarrativeGUID = value
                NotifyPropertyChanged("NarrativeGUID")
            End If
        End Set
    End Property

    Public Property Key As String Implements ITTQuestion.Key
        Get
            Return _base.Key
        End Get
        Set(value As String)
            ' Writes through without a PropertyChanged notification.
            _base.Key = value
        End Set
    End Property

    Public ReadOnly Property TPQuestionType As TTQuestionType Implements ITTQuestion.TPQuestionType
        Get
            Return _base.TPQuestionType
        End Get
    End Property

    Public ReadOnly Property MaxPoints As Double
        Get
            Return _base.MaxPoints
        End Get
    End Property

    Public ReadOnly Property IsVersion As Boolean Implements ITTQuestion.IsVersion
        Get
            ' Always True, which tells a version wrapper apart from a plain question.
            Return True
        End Get
    End Property

    Public ReadOnly Property Index As Integer
        Get
            ' The position of the base question in the parent's Questions, found by reference.
            ' Returns -1 if it is not there.
            Dim i As Integer = 0
            For Each q As TTQuestion In Parent.Questions
                If q Is Base Then Return i
                i = i + 1
            Next
            Return -1
        End Get
    End Property

    Public Property IsPictureQuestion As Boolean Implements ITTQuestion.IsPictureQuestion
        Get
            Return _base.IsPictureQuestion
        End Get
        Set(value As Boolean)
            _base.IsPictureQuestion = value
        End Set
    End Property

    ''' <summary>
    ''' The base decides whether a response is accepted. Only a non-Nothing result is tracked
    ''' locally, and a repeat from the same device replaces the entry.
    ''' </summary>
    Public Overridable Function AddResponse(deviceID As String, response As String, timeStamp As Date) As TTResponse Implements ITTQuestion.AddResponse
        Dim resp As TTResponse = _base.AddResponse(deviceID, response, timeStamp)
        If resp IsNot Nothing Then
            If _responses.ContainsKey(deviceID) Then
                _responses(deviceID) = resp
            Else
                _responses.Add(deviceID, resp)
            End If
        End If
        Return resp
    End Function

    ''' <summary>
    ''' The local entry is dropped whatever the base reports. The return value is the base's result.
    ''' </summary>
    Public Overridable Function RemoveResponse(ByVal deviceID As String) As Boolean
        Dim removed As Boolean = _base.RemoveResponse(deviceID)
        _responses.Remove(deviceID)
        Return removed
    End Function


    ''' <summary>
    ''' Counts only responses added through this wrapper, not every response on the base.
    ''' </summary>
    Public ReadOnly Property ResponseCount() As Integer Implements ITTQuestion.ResponseCount
        Get
            Return _responses.Count
        End Get
    End Property

    ''' <summary>
    ''' The SortedList keeps Responses enumerated and indexed in device ID order.
    ''' </summary>
    Friend _responses As New SortedList(Of String, TTResponse)
    Public ReadOnly Property Responses() As IEnumerable(Of TTResponse)
        Get
            Return _responses.Values
        End Get
    End Property

    Public ReadOnly Property Responses(responseIndex As Integer) As TTResponse
        Get
            If responseIndex >= 0 And responseIndex < _responses.Count Then
                Return _responses.Values(responseIndex)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Responses(ByVal deviceID As String) As TTResponse
        Get
            ' This lookup goes to the base's response dictionary, not the local list, so it also
            ' finds responses given through other versions. The ID is passed through
            ' PublicMethods.LTrimZeros first.
            deviceID = PublicMethods.LTrimZeros(deviceID)
            If Base._responses.ContainsKey(deviceID) Then
                Return _base._responses(deviceID)
            End If
            Return Nothing
        End Get
    End Property


    Public Overridable ReadOnly Property ResponseHistoryEntries(sDeviceID As String) As IEnumerable(Of ResponseEntry) Implements ITTQuestion.ResponseHistoryEntries
        Get
            Return Base.ResponseHistoryEntries(sDeviceID)
        End Get
    End Property


    Public Sub Remove() Implements ITTQuestion.Remove
        ' Takes only this wrapper out of the version's question list. The base question is
        ' untouched.
        _version._questions.Remove(Me)
    End Sub

    Public Overridable Function GetResults() As TTResults Implements ITTQuestion.GetResults
        Return GetResults(_version.Participants)
    End Function

    Public Overridable Function GetResults(oList As ICollection(Of TTParticipant)) As TTResults Implements ITTQuestion.GetResults
        ' A Nothing list falls back to GetResults(), which uses the version's participants.
        If Not IsNothing(oList) Then
            Return _base.GetResults(oList)
        End If
        Return GetResults()
    End Function

    ''' <summary>
    ''' Scores every response the base holds, including those given through other versions.
    ''' </summary>
    Public Sub Score() Implements ITTQuestion.Score
        For Each oResponse As TTResponse In _base._responses.Values
            _base.Score(oResponse)
        Next
    End Sub

    Public Sub Score(response As TTResponse) Implements ITTQuestion.Score
        _base.Score(response)
    End Sub

    Public Function TotalCorrect() As Integer Implements ITTQuestion.TotalCorrect
        Dim nCorrect As Integer = 0
        For Each oResponse As TTResponse In _responses.Values
            ' Scores each local response only while the base's _scored flag is False. The count
            ' then covers only this version's responses.
            If _base._scored = False Then
                _base.Score(oResponse)
            End If
            If oResponse.State = TTValueType.Correct Then nCorrect += 1
        Next

        Return nCorrect
    End Function


    Public Function PercentCorrect() As Double Implements ITTQuestion.PercentCorrect
        If _responses.Count > 0 Then
            ' Gives a fraction from 0 to 1 with no rounding: 3 correct of 4 gives 0.75. With no
            ' responses it returns 0.0.
            Return TotalCorrect() / _responses.Count
        Else
            Return 0.0
        End If
    End Function

    Public Overridable ReadOnly Property IsGraded As Boolean
        Get
            Return _base.IsGraded
        End Get
    End Property

    Public ReadOnly Property Base As TTQuestion Implements ITTQuestion.Base
        Get
            Return _base
        End Get
    End Property

    Public ReadOnly Property Parent As ITTQuestionList
        Get
            Return _version
        End Get
    End Property

    Public ReadOnly Property ScoringInfo As TTScoringInfo Implements ITTQuestion.ScoringInfo
        Get
            Return _base.ScoringInfo
        End Get
    End Property

    Public ReadOnly Property Standards As List(Of TTStandard)
        Get
            Return _base.Standards
        End Get
    End Property

    Public ReadOnly Property HasStandard(oGUID As Guid) As TTStandard
        Get
            For nStandard As Integer = 0 To Standards.Count - 1
                ' Both sides are upper-cased, so the comparison ignores case. Guid.ToString gives
                ' the hyphenated form without braces, so IDs stored in another layout will not
                ' match. Returns the first match, or Nothing.
                If UCase(Standards(nStandard).ID) = UCase(oGUID.ToString) Then
                    Return Standards(nStandard)
                End If
            Next
            Return Nothing
        End Get

    End Property

#End Region

#Region "Methods"
    Public Overridable Function GetQuestionHTML(Optional ByVal showCorrectAnswer As Boolean = True) As String Implements ITTQuestion.GetQuestionHTML
        Return _base.GetQuestionHTML(showCorrectAnswer)
    End Function

    Public Overridable Function GetPresentationHTML(Optional ByVal showCorrectAnswer As Boolean = True) As String Implements ITTQuestion.GetPresentationHTML
        Return _base.GetPresentationHTML(showCorrectAnswer)
    End Function

    Public Overridable Function GetResponseWareQuestionHTML(Optional ByVal showCorrectAnswer As Boolean = True) As String Implements ITTQuestion.GetResponseWareQuestionHTML
        Return _base.GetResponseWareQuestionHTML(showCorrectAnswer)
    End Function

    ''' <summary>
    ''' Prepares the object for writing to file
    ''' </summary>
    ''' <param name="xWriter">The System.Xml Writer object currently in use</param>
    Public Overridable Sub Save(ByRef xWriter As XmlWriter)
        'write the start element
        xWriter.WriteStartElement("question")

        'write the child elements
        XMLMethods.SimpleNode(xWriter, "guid", PublicMethods.ShowGUID(_base.GUID))

        'write the end element
        xWriter.WriteEndElement()
    End Sub
#End Region


#Region "INotifyPropertyChanged Interface"
    'implement the INotifyPropertyChanged interface so contained controls can update if
    'someone else changes the properties
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised by the property setters here and by the answer-list changes in derived classes.
    ''' </summary>
    Friend Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
#End Region
End Class
