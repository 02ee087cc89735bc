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
                    resourceMan = New Global.System.Resources.ResourceManager("TTMessaging.Localization", GetType(Localization).Assembly)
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

        Friend Shared ReadOnly Property AllChatName() As String
            Get
                Return ResourceManager.GetString("AllChatName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceCannotReceiveMessage() As String
            Get
                Return ResourceManager.GetString("DeviceCannotReceiveMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceLeftSessionAlertMessage() As String
            Get
                Return ResourceManager.GetString("DeviceLeftSessionAlertMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceLeftSessionAlertTitle() As String
            Get
                Return ResourceManager.GetString("DeviceLeftSessionAlertTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnterMessagePlaceHolderText() As String
            Get
                Return ResourceManager.GetString("EnterMessagePlaceHolderText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EveryoneName() As String
            Get
                Return ResourceManager.GetString("EveryoneName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MessageFailedAlertMessage() As String
            Get
                Return ResourceManager.GetString("MessageFailedAlertMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MessageFailedAlertTitle() As String
            Get
                Return ResourceManager.GetString("MessageFailedAlertTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MessageFromPresenter() As String
            Get
                Return ResourceManager.GetString("MessageFromPresenter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoGroupMessaging() As String
            Get
                Return ResourceManager.GetString("NoGroupMessaging", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendToEveryone() As String
            Get
                Return ResourceManager.GetString("SendToEveryone", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendToRecipient() As String
            Get
                Return ResourceManager.GetString("SendToRecipient", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToMessageMessage() As String
            Get
                Return ResourceManager.GetString("UnableToMessageMessage", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
