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
                    resourceMan = New Global.System.Resources.ResourceManager("CYVIRO.Localization", GetType(Localization).Assembly)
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

        Friend Shared ReadOnly Property _Exit() As String
            Get
                Return ResourceManager.GetString("_Exit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property _Ok() As String
            Get
                Return ResourceManager.GetString("_Ok", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdobeReaderDownloadLink() As String
            Get
                Return ResourceManager.GetString("AdobeReaderDownloadLink", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CouldNotFind() As String
            Get
                Return ResourceManager.GetString("CouldNotFind", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CustomQuestion_NoAnswer() As String
            Get
                Return ResourceManager.GetString("CustomQuestion_NoAnswer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CustomQuestion_NoQuestion() As String
            Get
                Return ResourceManager.GetString("CustomQuestion_NoQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FastestResponders() As String
            Get
                Return ResourceManager.GetString("FastestResponders", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IndeterminateCharacter() As String
            Get
                Return ResourceManager.GetString("IndeterminateCharacter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JavaDownloadLink() As String
            Get
                Return ResourceManager.GetString("JavaDownloadLink", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MarkAnswerCorrect() As String
            Get
                Return ResourceManager.GetString("MarkAnswerCorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MarkAnswerIncorrect() As String
            Get
                Return ResourceManager.GetString("MarkAnswerIncorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NameContainsInvalid() As String
            Get
                Return ResourceManager.GetString("NameContainsInvalid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NameRequiredField() As String
            Get
                Return ResourceManager.GetString("NameRequiredField", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property No() As String
            Get
                Return ResourceManager.GetString("No", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoMoreOccurrences() As String
            Get
                Return ResourceManager.GetString("NoMoreOccurrences", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Ok() As String
            Get
                Return ResourceManager.GetString("Ok", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantLeaderboard() As String
            Get
                Return ResourceManager.GetString("ParticipantLeaderboard", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordMismatch() As String
            Get
                Return ResourceManager.GetString("PasswordMismatch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordMismatch_Title() As String
            Get
                Return ResourceManager.GetString("PasswordMismatch_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Percent() As String
            Get
                Return ResourceManager.GetString("Percent", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectColor() As String
            Get
                Return ResourceManager.GetString("SelectColor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TeamLeaderboard() As String
            Get
                Return ResourceManager.GetString("TeamLeaderboard", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TryAgain() As String
            Get
                Return ResourceManager.GetString("TryAgain", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TTExceptionForm_CausedBy() As String
            Get
                Return ResourceManager.GetString("TTExceptionForm_CausedBy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TTExceptionForm_OccuredAt() As String
            Get
                Return ResourceManager.GetString("TTExceptionForm_OccuredAt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TTMsgBox_ShowAgain() As String
            Get
                Return ResourceManager.GetString("TTMsgBox_ShowAgain", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XAsnwers() As String
            Get
                Return ResourceManager.GetString("XAsnwers", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XResponses() As String
            Get
                Return ResourceManager.GetString("XResponses", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
