Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the part's AccessibilityText strings (AccessibilityText.resx beside this file).
    '''</summary>
    Friend Class AccessibilityText

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("PPTAddin.AccessibilityText", GetType(AccessibilityText).Assembly)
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

        Friend Shared ReadOnly Property AnswerNowPrompt() As String
            Get
                Return ResourceManager.GetString("AnswerNowPrompt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AnswerText() As String
            Get
                Return ResourceManager.GetString("AnswerText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CorrectAnswerIndicator() As String
            Get
                Return ResourceManager.GetString("CorrectAnswerIndicator", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CountdownTimer() As String
            Get
                Return ResourceManager.GetString("CountdownTimer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollingShape() As String
            Get
                Return ResourceManager.GetString("PollingShape", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionText() As String
            Get
                Return ResourceManager.GetString("QuestionText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ResponseCounter() As String
            Get
                Return ResourceManager.GetString("ResponseCounter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Stat_Mean() As String
            Get
                Return ResourceManager.GetString("Stat_Mean", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Stat_Median() As String
            Get
                Return ResourceManager.GetString("Stat_Median", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Stat_StdDev() As String
            Get
                Return ResourceManager.GetString("Stat_StdDev", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Stat_Variance() As String
            Get
                Return ResourceManager.GetString("Stat_Variance", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
