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
                    resourceMan = New Global.System.Resources.ResourceManager("TTParticipantEditor.Localization", GetType(Localization).Assembly)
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

        Friend Shared ReadOnly Property AddHeader() As String
            Get
                Return ResourceManager.GetString("AddHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AddParticipant() As String
            Get
                Return ResourceManager.GetString("AddParticipant", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteParticipant() As String
            Get
                Return ResourceManager.GetString("DeleteParticipant", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DuplicateDevices() As String
            Get
                Return ResourceManager.GetString("DuplicateDevices", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HeaderName() As String
            Get
                Return ResourceManager.GetString("HeaderName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ListName() As String
            Get
                Return ResourceManager.GetString("ListName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NameRequired() As String
            Get
                Return ResourceManager.GetString("NameRequired", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantList() As String
            Get
                Return ResourceManager.GetString("ParticipantList", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RenameHeader() As String
            Get
                Return ResourceManager.GetString("RenameHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Save() As String
            Get
                Return ResourceManager.GetString("Save", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveChangesPrompt() As String
            Get
                Return ResourceManager.GetString("SaveChangesPrompt", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
