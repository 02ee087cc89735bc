' Holds the settings a question list is built from: scoring values, question type and choice
' count, bullet style, fonts and sizes for question, answer, rationale, narrative and standard
' text, display flags, a countdown and a response grid. The constructor fills every field with a
' default. Save writes the fields as child elements of one questionlisttemplate element, and Load
' reads them back by the same element names, so the two must change together. CreateCopy gives a
' separate duplicate, and ToString and GetDisplayName supply the text shown for templates and
' question types.
Imports System.Xml

''' <summary>
''' Each setting has a private backing field and a plain pass-through property, so no setter checks
''' ranges; negative sizes or counts are stored and saved as given.
''' </summary>
Public Class TTQuestionListTemplate

    Private _Name As String
    Private _CorrectValue As Double
    Private _IncorrectValue As Double
    Private _NumberOfQuestions As Integer
    Private _QuestionType As TTExternalQuestionType
    Private _NumberOfChoices As Integer
    Private _BulletStyle As TTBulletStyle
    Private _QuestionFont As String
    Private _QuestionFontSize As Integer
    Private _AnswerFont As String
    Private _AnswerFontSize As Integer
    Private _ShowResults As Boolean
    Private _CorrectAnswerIndicator As Boolean
    Private _CountdownTimer As Boolean
    Private _CountdownTime As Integer
    Private _ResponseGrid As TTQuestion.TTResponseGrid
    Private _RationaleFont As String
    Private _RationaleFontSize As Integer
    Private _NarrativeFont As String
    Private _NarrativeFontSize As Integer
    Private _StandardFont As String
    Private _StandardFontSize As Integer

    ''' <summary>
    ''' A new instance has complete defaults, and Load relies on this: an element missing from the
    ''' XML leaves the constructor's value in place instead of zero or Nothing.
    ''' </summary>
    Public Sub New()

        Name = String.Empty

        CorrectValue = 1
        IncorrectValue = 0

        ' One question by default; this count and Name are written only by template saves, so a
        ' non-template save loaded into a new instance comes back with 1 and an empty name.
        NumberOfQuestions = 1

        'GENERAL
        QuestionType = TTExternalQuestionType.MultipleChoice
        ' Four choices with upper-case alphabetic bullets, matching the default multiple-choice
        ' type.
        NumberOfChoices = 4
        BulletStyle = TTBulletStyle.ALPHA_UPPER

        'TEXT
        QuestionFont = "Verdana"
        QuestionFontSize = 12
        AnswerFont = "Verdana"
        AnswerFontSize = 12

        'SHORT ANSWER
        ShowResults = True

        CorrectAnswerIndicator = False

        'COUNTDOWN TIMER
        CountdownTimer = False
        ' Nothing in this class ties this number to CountdownTimer, so it keeps 30 while the timer
        ' flag is False and is saved either way.
        CountdownTime = 30

        ResponseGrid = TTQuestion.TTResponseGrid.NONE

        'RATIONALE
        RationaleFont = "Verdana"
        RationaleFontSize = 12
        NarrativeFont = "Verdana"
        NarrativeFontSize = 12

        'Standard Font
        StandardFont = "Verdana"
        StandardFontSize = 12
    End Sub

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property
    Public Property CorrectValue As Double
        Get
            Return _CorrectValue
        End Get
        Set(value As Double)
            _CorrectValue = value
        End Set
    End Property
    Public Property IncorrectValue As Double
        Get
            Return _IncorrectValue
        End Get
        Set(value As Double)
            _IncorrectValue = value
        End Set
    End Property
    Public Property NumberOfQuestions As Integer
        Get
            Return _NumberOfQuestions
        End Get
        Set(value As Integer)
            _NumberOfQuestions = value
        End Set
    End Property

    'GENERAL
    Public Enum TTExternalQuestionType
        ''' <summary>
        ''' The explicit numbers matter because Load reads questiontype back as an integer and
        ''' assigns it to this enum, so renumbering a member changes the type of every saved
        ''' template.
        ''' </summary>
        MultipleChoice = 1
        ShortAnswer = 2
        NumericResponse = 3
        TrueFalse = 4
        Matching = 5
        GroupAssignment = 6
        PriorityRanking = 7
        Essay = 8
        Moment2Moment = 9
        HotSpot = 10
    End Enum

    Public Property QuestionType As TTExternalQuestionType
        Get
            Return _QuestionType
        End Get
        Set(value As TTExternalQuestionType)
            _QuestionType = value
        End Set
    End Property
    Public Property NumberOfChoices As Integer
        Get
            Return _NumberOfChoices
        End Get
        Set(value As Integer)
            _NumberOfChoices = value
        End Set
    End Property
    Public Property BulletStyle As TTBulletStyle
        Get
            Return _BulletStyle
        End Get
        Set(value As TTBulletStyle)
            _BulletStyle = value
        End Set
    End Property

    'TEXT
    Public Property QuestionFont As String
        Get
            Return _QuestionFont
        End Get
        Set(value As String)
            _QuestionFont = value
        End Set
    End Property
    Public Property QuestionFontSize As Integer
        Get
            Return _QuestionFontSize
        End Get
        Set(value As Integer)
            _QuestionFontSize = value
        End Set
    End Property
    Public Property AnswerFont As String
        Get
            Return _AnswerFont
        End Get
        Set(value As String)
            _AnswerFont = value
        End Set
    End Property
    Public Property AnswerFontSize As Integer
        Get
            Return _AnswerFontSize
        End Get
        Set(value As Integer)
            _AnswerFontSize = value
        End Set
    End Property

    'SHORT ANSWER
    Public Property ShowResults As Boolean
        Get
            Return _ShowResults
        End Get
        Set(value As Boolean)
            _ShowResults = value
        End Set
    End Property

    'CORRECT ANSWER INDICATOR
    Public Property CorrectAnswerIndicator As Boolean
        Get
            Return _CorrectAnswerIndicator
        End Get
        Set(value As Boolean)
            _CorrectAnswerIndicator = value
        End Set
    End Property

    'COUNTDOWN TIMER
    Public Property CountdownTimer As Boolean
        Get
            Return _CountdownTimer
        End Get
        Set(value As Boolean)
            _CountdownTimer = value
        End Set
    End Property
    Public Property CountdownTime As Integer
        Get
            Return _CountdownTime
        End Get
        Set(value As Integer)
            _CountdownTime = value
        End Set
    End Property
    Public Property ResponseGrid As TTQuestion.TTResponseGrid
        Get
            Return _ResponseGrid
        End Get
        Set(value As TTQuestion.TTResponseGrid)
            _ResponseGrid = value
        End Set
    End Property

    'RATIONALE
    Public Property RationaleFont As String
        Get
            Return _RationaleFont
        End Get
        Set(value As String)
            _RationaleFont = value
        End Set
    End Property
    Public Property RationaleFontSize As Integer
        Get
            Return _RationaleFontSize
        End Get
        Set(value As Integer)
            _RationaleFontSize = value
        End Set
    End Property

    Public Property NarrativeFont As String
        Get
            Return _NarrativeFont
        End Get
        Set(value As String)
            _NarrativeFont = value
        End Set
    End Property

    Public Property NarrativeFontSize As Integer
        Get
            Return _NarrativeFontSize
        End Get
        Set(value As Integer)
            _NarrativeFontSize = value
        End Set
    End Property

    'STANDARD FONT
    Public Property StandardFont As String
        Get
            Return _StandardFont
        End Get
        Set(value As String)
            _StandardFont = value
        End Set
    End Property
    Public Property StandardFontSize As Integer
        Get
            Return _StandardFontSize
        End Get
        Set(value As Integer)
            _StandardFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one questionlisttemplate element whose children mirror the properties; each element
    ''' name must match a Case label in Load, or the value is not restored when read. The writer is
    ''' passed ByRef but is only written to, never replaced.
    ''' </summary>
    Public Sub Save(ByRef xWriter As XmlWriter, Optional bIsTemplateSave As Boolean = False)
        xWriter.WriteStartElement("questionlisttemplate")

        ' Name and, below, the question count are written only when bIsTemplateSave is True; other
        ' saves carry just the scoring and formatting settings.
        If bIsTemplateSave Then
            SimpleNode(xWriter, "name", _Name)
        End If
        SimpleNode(xWriter, "correctvalue", _CorrectValue)
        SimpleNode(xWriter, "incorrectvalue", _IncorrectValue)
        If bIsTemplateSave Then
            SimpleNode(xWriter, "numberofquestions", _NumberOfQuestions)
        End If
        SimpleNode(xWriter, "questiontype", _QuestionType)
        SimpleNode(xWriter, "numberofchoices", _NumberOfChoices)
        SimpleNode(xWriter, "bulletstyle", BulletStyle)


        SimpleNode(xWriter, "questionfont", _QuestionFont)
        SimpleNode(xWriter, "questionfontsize", _QuestionFontSize)
        SimpleNode(xWriter, "answerfont", _AnswerFont)
        SimpleNode(xWriter, "answerfontsize", _AnswerFontSize)
        'RATIONALE
        SimpleNode(xWriter, "rationalefont", _RationaleFont)
        SimpleNode(xWriter, "rationalefontsize", _RationaleFontSize)
        'NARRATIVE
        SimpleNode(xWriter, "narrativefont", _NarrativeFont)
        SimpleNode(xWriter, "narrativefontsize", _NarrativeFontSize)

        SimpleNode(xWriter, "standardfont", _StandardFont)
        SimpleNode(xWriter, "standardfontsize", _StandardFontSize)

        SimpleNode(xWriter, "showresults", _ShowResults)

        ' These two flags go through ConditionalNode while every other value uses SimpleNode; Load
        ' handles either element being absent by keeping the current value.
        ConditionalNode(xWriter, "correctanswerindicator", _CorrectAnswerIndicator)

        ConditionalNode(xWriter, "countdowntimer", _CountdownTimer)
        SimpleNode(xWriter, "countdowntime", _CountdownTime)
        SimpleNode(xWriter, "responsegrid", _ResponseGrid)
        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Expects the reader on the questionlisttemplate start element: the first Read steps into its
    ''' children, each loop pass handles one child, and the final Read steps past the closing tag so
    ''' the caller continues at the next node.
    ''' </summary>
    Public Sub Load(ByVal srData As XmlReader)
        'move to first embedded node
        srData.Read()
        ' The loop stops at the first end element or at any node named questionlisttemplate,
        ' whichever comes first.
        While srData.NodeType <> XmlNodeType.EndElement AndAlso srData.Name <> "questionlisttemplate"
            ' Element order does not matter and repeats are allowed; a later element overwrites an
            ' earlier one, so questionfontsize 12 followed by questionfontsize 14 leaves 14.
            Select Case srData.Name
                Case "name"
                    Name = ReadXMLString(srData)
                Case "correctvalue"
                    CorrectValue = ReadXMLDouble(srData)
                Case "incorrectvalue"
                    IncorrectValue = ReadXMLDouble(srData)
                Case "numberofquestions"
                    NumberOfQuestions = ReadXMLInteger(srData)
                Case "questiontype"
                    ' The integer is assigned straight into the enum, so a number outside 1 to 10
                    ' is stored as it is, and GetDisplayName then gives the unknown label for it.
                    QuestionType = ReadXMLInteger(srData)
                Case "numberofchoices"
                    NumberOfChoices = ReadXMLInteger(srData)
                Case "bulletstyle"
                    BulletStyle = ReadXMLInteger(srData)
                Case "questionfont"
                    QuestionFont = ReadXMLString(srData)
                Case "questionfontsize"
                    QuestionFontSize = ReadXMLInteger(srData)
                Case "answerfont"
                    AnswerFont = ReadXMLString(srData)
                Case "answerfontsize"
                    AnswerFontSize = ReadXMLInteger(srData)
                    'RATIONALE
                Case "rationalefont"
                    RationaleFont = ReadXMLString(srData)
                Case "rationalefontsize"
                    RationaleFontSize = ReadXMLInteger(srData)
                    'NARRATIVE
                Case "narrativefont"
                    NarrativeFont = ReadXMLString(srData)
                Case "narrativefontsize"
                    NarrativeFontSize = ReadXMLInteger(srData)
                    'STANDARD FONT
                Case "standardfont"
                    StandardFont = ReadXMLString(srData)
                Case "standardfontsize"
                    StandardFontSize = ReadXMLInteger(srData)
                Case "showresults"
                    ShowResults = ReadXMLBoolean(srData)
                Case "correctanswerindicator"
                    CorrectAnswerIndicator = ReadXMLBoolean(srData)
                Case "countdowntimer"
                    CountdownTimer = ReadXMLBoolean(srData)
                Case "countdowntime"
                    CountdownTime = ReadXMLInteger(srData)
                Case "responsegrid"
                    ResponseGrid = ReadXMLInteger(srData)
                ' A child name without a Case goes to DestroyUnknownNode, and no property changes
                ' for it.
                Case Else
                    DestroyUnknownNode(srData)
            End Select
            ' Runs after every child, known or not, before the loop condition is tested again.
            EatWhiteSpace(srData)
        End While
        'move off of the end element, we're done here
        srData.Read()
    End Sub

    Public Overrides Function ToString() As String
        'used by templates system
        Return Name
    End Function

    ''' <summary>
    ''' The object initializer runs the constructor first and then overwrites every property with
    ''' this instance's value; all values are numbers, booleans, enums or strings, so the copy
    ''' shares no mutable object with the original. A property added to the class must also be added
    ''' here, or the copy keeps its default.
    ''' </summary>
    Public Function CreateCopy() As TTQuestionListTemplate
        Dim qt As New TTQuestionListTemplate With {
            .Name = Name,
            .CorrectValue = CorrectValue,
            .IncorrectValue = IncorrectValue,
            .NumberOfQuestions = NumberOfQuestions,
            .QuestionType = QuestionType,
            .NumberOfChoices = NumberOfChoices,
            .BulletStyle = BulletStyle,
            .QuestionFont = QuestionFont,
            .QuestionFontSize = QuestionFontSize,
            .AnswerFont = AnswerFont,
            .AnswerFontSize = AnswerFontSize,
            .RationaleFont = RationaleFont,
            .RationaleFontSize = RationaleFontSize,
            .NarrativeFont = NarrativeFont,
            .NarrativeFontSize = NarrativeFontSize,
            .StandardFont = StandardFont,
            .StandardFontSize = StandardFontSize,
            .ShowResults = ShowResults,
            .CorrectAnswerIndicator = CorrectAnswerIndicator,
            .CountdownTimer = CountdownTimer,
            .CountdownTime = CountdownTime,
            .ResponseGrid = ResponseGrid
            }
        Return qt
    End Function

    ''' <summary>
    ''' Maps a question type to a localized label taken from the resources, for display rather than
    ''' storage.
    ''' </summary>
    Public Shared Function GetDisplayName(ByVal value As TTExternalQuestionType) As String
        'gets a friendly name for this question type
        Select Case value
            Case TTExternalQuestionType.Essay
                Return My.Resources.Localization.QuestionTypeEssay
            Case TTExternalQuestionType.GroupAssignment
                Return My.Resources.Localization.QuestionTypeDemo
            Case TTExternalQuestionType.Matching
                Return My.Resources.Localization.QuestionTypeMatching
            Case TTExternalQuestionType.Moment2Moment
                Return My.Resources.Localization.QuestionTypeM2M
            Case TTExternalQuestionType.MultipleChoice
                Return My.Resources.Localization.QuestionTypeChoice
            Case TTExternalQuestionType.NumericResponse
                Return My.Resources.Localization.QuestionTypeNumeric
            Case TTExternalQuestionType.PriorityRanking
                Return My.Resources.Localization.QuestionTypePriority
            Case TTExternalQuestionType.ShortAnswer
                Return My.Resources.Localization.QuestionTypeShort
            Case TTExternalQuestionType.TrueFalse
                Return My.Resources.Localization.QuestionTypeTrue
            ' HotSpot has no case of its own and lands here along with any undefined number,
            ' returning the unknown label.
            Case Else
                Return My.Resources.Localization.QuestionTypeUnknown
        End Select
    End Function

End Class
