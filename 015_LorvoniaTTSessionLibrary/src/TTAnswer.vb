' Represents one choice of a multiple-choice question: plain text, HTML, value type, points,
' attached files and a free-form property bag. Most setters raise PropertyChanged, and Text,
' ValueType, SetPoints and UnsetPoints also notify the owning question's Parent through
' RaiseQuestionChanged. Points follow the question's ScoringInfo for the answer's value type,
' unless SetPoints fixes a value that stays until UnsetPoints. Because those setters go through
' _question.Parent, the owning question must have a parent before they are used.
Imports System.Drawing.Imaging
Imports System.ComponentModel

''' <summary> Answer class for multichoice questions. Each Answer object represents a single possible choice.</summary>
Public Class TTAnswer
    Implements INotifyPropertyChanged

    Private _ID As Guid
    Private _text As String = String.Empty
    Private _html As String = String.Empty
    ''' <summary>
    ''' Used by the Points getter only while _isOverridden is True.
    ''' </summary>
    Private _points As Double
    Private _isOverridden As Boolean = False
    Private _valueType As TTValueType = TTValueType.NoValue

    ''' <summary>
    ''' Owning question, cast from TTQuestion in the constructor.
    ''' </summary>
    Private _question As MultiChoiceQuestion

    ''' <summary>
    ''' Created on the first write through the indexer. Keys are stored upper-cased.
    ''' </summary>
    Protected _properties As SortedList(Of String, String)
    ''' <summary>
    ''' Stores paths with forward slashes and trimmed ends, with no duplicates.
    ''' </summary>
    Friend _files As New List(Of String)

    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property
    ''' <summary>Notify client of property changes</summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>Text of answer.</summary>
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            If value = _text Then Return

            ' Strips only carriage returns and line feeds at the ends, not spaces.
            value = value.Trim(ControlChars.CrLf.ToCharArray())

            _text = value
            NotifyPropertyChanged("Text")
            _question.Parent.RaiseQuestionChanged(_question)
        End Set
    End Property
    Public Property HTML() As String
        Get
            Return _html
        End Get
        Set(ByVal value As String)
            If value = _html Then Return

            _html = value
            ' HTML changes raise PropertyChanged but do not call RaiseQuestionChanged, unlike
            ' Text.
            NotifyPropertyChanged("HTML")
        End Set
    End Property
    Public ReadOnly Property HTMLWithFullImagePaths() As String
        Get
            ' Rewrites image paths in HTML against the session's WorkingDirectory.
            Return ConvertImagePathsToFull(HTML, Question.Parent.WorkingDirectory, False)
        End Get
    End Property
    ''' <summary> Answer value (Correct, Incorrect or NoValue)</summary>
    Public Property ValueType() As TTValueType
        Get
            Return _valueType
        End Get
        Set(ByVal value As TTValueType)
            If _valueType = value Then Return

            _valueType = value
            ' While an override is in effect, _points keeps the overridden value.
            If Not _isOverridden Then
                Select Case value
                    Case TTValueType.Correct
                        _points = _question.ScoringInfo.Correct
                    Case TTValueType.Incorrect
                        _points = _question.ScoringInfo.Incorrect
                    Case TTValueType.NoValue
                        _points = 0
                End Select
            End If

            NotifyPropertyChanged("ValueType")
            _question.Parent.RaiseQuestionChanged(_question)
        End Set
    End Property

    Friend Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
    ''' <summary>The Question to which this answer belongs.</summary>
    Public ReadOnly Property Question() As MultiChoiceQuestion
        Get
            Return _question
        End Get
    End Property

    Public ReadOnly Property Files() As IEnumerable(Of String)
        Get
            Return _files
        End Get
    End Property
    Public Sub AddFile(ByVal sFile As String)
        ' Normalizes the path so that "a\b.png" and " a/b.png" count as the same entry.
        sFile = Replace(Trim(sFile), "\", "/")
        If Not _files.Contains(sFile) Then _files.Add(sFile)
    End Sub
    Public Sub DeleteFile(ByVal sFile As String)
        ' Applies the same normalization as AddFile so that removal matches the stored form.
        _files.Remove(Replace(Trim(sFile), "\", "/"))
    End Sub

    Public Sub ClearFiles()
        _files.Clear()
    End Sub

    Default Public Property TTProperty(ByVal key As String) As String
        Get
            ' Keys are case-insensitive. "HTMLTEXT" maps to the HTML property instead of the bag.
            key = UCase(key)
            If key = "HTMLTEXT" Then
                Return HTML
            End If

            ' Returns Nothing when the bag was never created or the key is absent.
            If _properties Is Nothing Then Return Nothing
            If _properties.ContainsKey(key) Then
                Return _properties.Item(key)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As String)
            key = UCase(key)

            If key = "HTMLTEXT" Then
                HTML = value
            Else
                If _properties Is Nothing Then
                    _properties = New SortedList(Of String, String)
                    _properties.Add(key, value)
                Else
                    If _properties.ContainsKey(key) Then
                        _properties.Item(key) = value
                    Else
                        _properties.Add(key, value)
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>Copy properties from one answer to this one (also handles setteing _ID)</summary>
    Friend Sub CopyAnswer(ByVal oSource As TTAnswer)
        ' Text and HTML go through their setters, so change events fire. Points, override flag and
        ' value type are copied straight into fields without events. ID is left as it is.
        Me.Text = oSource.Text
        Me.HTML = oSource.HTML
        _points = oSource._points
        _isOverridden = oSource._isOverridden
        _valueType = oSource._valueType

        If _properties Is Nothing Then _properties = New SortedList(Of String, String)
        Dim sVal As String

        If oSource._properties IsNot Nothing Then
            For Each sVal In oSource._properties.Keys
                ' SortedList.Add throws if this answer's bag already holds the same key.
                _properties.Add(sVal, oSource._properties.Item(sVal))
            Next
        End If

        For Each sVal In oSource.Files
            AddFile(sVal)
        Next 'sVal
    End Sub
    ''' <summary>Determine if answer is correct</summary>
    Public ReadOnly Property IsCorrect() As Boolean
        Get
            If _valueType = TTValueType.Correct Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>Determine if answer's point value has been overridden</summary>
    Public ReadOnly Property IsOverriden() As Boolean
        Get
            Return _isOverridden
        End Get
    End Property
    ''' <summary>Will override the point value if different from current values</summary>
    Public Sub SetPoints(newPoints As Double)
        ' Repeating the current override does nothing. The first call always marks an override,
        ' even if the value equals the scoring default.
        If _isOverridden AndAlso newPoints = _points Then Return
        _isOverridden = True
        ' Clamped to the range -10000..10000, so 25000 becomes 10000.
        If newPoints > 10000 Then
            _points = 10000
        ElseIf newPoints < -10000 Then
            _points = -10000
        Else
            _points = newPoints
        End If
        NotifyPropertyChanged("Points")
        _question.Parent.RaiseQuestionChanged(_question)
    End Sub
    ''' <summary>Only act if overridden to remove that override and default back to score otherwise</summary>
    Public Sub UnsetPoints()
        ' _points is kept but ignored by Points until SetPoints is called again.
        If Not _isOverridden Then Return
        _isOverridden = False
        NotifyPropertyChanged("Points")
        _question.Parent.RaiseQuestionChanged(_question)
    End Sub
    ''' <summary>The point value for the answer. Can be overridden, otherwise it follows the question's scoring for the answer's value type.</summary>
    Public ReadOnly Property Points() As Double
        Get
            ' Example: not overridden, ValueType Correct and question Correct = 100, so this
            ' returns 100 and follows later changes to the question's scoring.
            If _isOverridden Then Return _points

            Select Case _valueType
                Case TTValueType.Correct
                    Return _question.ScoringInfo.Correct
                Case TTValueType.Incorrect
                    Return _question.ScoringInfo.Incorrect
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public Sub New(ByVal question As TTQuestion, ByVal answerText As String)
        ID = Guid.NewGuid
        ' The constructor raises no events. CType throws InvalidCastException if the question is
        ' not a MultiChoiceQuestion.
        answerText = answerText.Trim(ControlChars.CrLf.ToCharArray())
        _text = answerText
        _points = 0
        _question = CType(question, MultiChoiceQuestion)
        _valueType = TTValueType.NoValue
    End Sub
End Class
