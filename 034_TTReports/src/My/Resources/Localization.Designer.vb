Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the part's Localization strings (Localization.resx beside this file).
    '''</summary>
    Friend Class Localization

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Turning.TTReports.Localization", GetType(Localization).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property Answer() As String
            Get
                Return ResourceManager.GetString("Answer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AnswerKey() As String
            Get
                Return ResourceManager.GetString("AnswerKey", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AttendancePoints() As String
            Get
                Return ResourceManager.GetString("AttendancePoints", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AverageScore() As String
            Get
                Return ResourceManager.GetString("AverageScore", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Benchmark() As String
            Get
                Return ResourceManager.GetString("Benchmark", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Close() As String
            Get
                Return ResourceManager.GetString("Close", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Correct() As String
            Get
                Return ResourceManager.GetString("Correct", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CorrectAnswer() As String
            Get
                Return ResourceManager.GetString("CorrectAnswer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Course() As String
            Get
                Return ResourceManager.GetString("Course", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DateText() As String
            Get
                Return ResourceManager.GetString("DateText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Device() As String
            Get
                Return ResourceManager.GetString("Device", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ID() As String
            Get
                Return ResourceManager.GetString("ID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MaxPoints() As String
            Get
                Return ResourceManager.GetString("MaxPoints", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Participant() As String
            Get
                Return ResourceManager.GetString("Participant", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Participants() As String
            Get
                Return ResourceManager.GetString("Participants", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantScores() As String
            Get
                Return ResourceManager.GetString("ParticipantScores", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PercentCorrect() As String
            Get
                Return ResourceManager.GetString("PercentCorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PerformancePoints() As String
            Get
                Return ResourceManager.GetString("PerformancePoints", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PerformanceScale() As String
            Get
                Return ResourceManager.GetString("PerformanceScale", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Points() As String
            Get
                Return ResourceManager.GetString("Points", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PointsPossible() As String
            Get
                Return ResourceManager.GetString("PointsPossible", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Print() As String
            Get
                Return ResourceManager.GetString("Print", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Question() As String
            Get
                Return ResourceManager.GetString("Question", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Questions() As String
            Get
                Return ResourceManager.GetString("Questions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Responses() As String
            Get
                Return ResourceManager.GetString("Responses", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Session() As String
            Get
                Return ResourceManager.GetString("Session", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SessionSummary() As String
            Get
                Return ResourceManager.GetString("SessionSummary", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Standards() As String
            Get
                Return ResourceManager.GetString("Standards", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StudentCopy() As String
            Get
                Return ResourceManager.GetString("StudentCopy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TeacherCopy() As String
            Get
                Return ResourceManager.GetString("TeacherCopy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Total() As String
            Get
                Return ResourceManager.GetString("Total", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
