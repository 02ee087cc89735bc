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
                    resourceMan = New Global.System.Resources.ResourceManager("Lorvonia.MelveRen.Localization", GetType(Localization).Assembly)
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

        Friend Shared ReadOnly Property ResponseWare_EndTestMessage() As String
            Get
                Return ResourceManager.GetString("ResponseWare_EndTestMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ResponseWare_PollingClosedMessage() As String
            Get
                Return ResourceManager.GetString("ResponseWare_PollingClosedMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ResponseWare_PrepareTestMessage() As String
            Get
                Return ResourceManager.GetString("ResponseWare_PrepareTestMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ResponseWare_WaitingRoomMessage() As String
            Get
                Return ResourceManager.GetString("ResponseWare_WaitingRoomMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SignalStrength_Stable() As String
            Get
                Return ResourceManager.GetString("SignalStrength_Stable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SignalStrength_Strong() As String
            Get
                Return ResourceManager.GetString("SignalStrength_Strong", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SignalStrength_Unstable() As String
            Get
                Return ResourceManager.GetString("SignalStrength_Unstable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SignalStrength_Weak() As String
            Get
                Return ResourceManager.GetString("SignalStrength_Weak", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
