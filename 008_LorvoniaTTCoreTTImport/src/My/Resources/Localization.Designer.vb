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
                    resourceMan = New Global.System.Resources.ResourceManager("Lorvonia.TTCore.TTImport.Localization", GetType(Localization).Assembly)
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

        Friend Shared ReadOnly Property AnswerText() As String
            Get
                Return ResourceManager.GetString("AnswerText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorConstructedQuestionFound() As String
            Get
                Return ResourceManager.GetString("ErrorConstructedQuestionFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorNoQuestions() As String
            Get
                Return ResourceManager.GetString("ErrorNoQuestions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorUnknown() As String
            Get
                Return ResourceManager.GetString("ErrorUnknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MatchText() As String
            Get
                Return ResourceManager.GetString("MatchText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TorleViaQuestionName() As String
            Get
                Return ResourceManager.GetString("TorleViaQuestionName", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
